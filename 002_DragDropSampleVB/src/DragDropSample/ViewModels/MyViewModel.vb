' Holds a priced, dated and titled item that raises change notifications, so bound views refresh
' when a property is set. The shared GetItems factory builds fifteen items into an
' ObservableCollection, which also notifies on adds and removes. Each setter compares the new
' value with its backing field and only then stores it and calls OnPropertyChanged, which passes
' the property name to any PropertyChanged subscribers.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace DragDropSample.ViewModels
    Public Class MyViewModel
        Implements INotifyPropertyChanged
        Public Shared Function GetItems(ByVal name As String) As IList(Of MyViewModel)
            Dim list As New ObservableCollection(Of MyViewModel)()
            For Each i As Integer In Enumerable.Range(1, 15)
                Dim item As New MyViewModel()
                ' Negation binds before Mod, so the offset runs from 0 to -4: for i = 7, -7 Mod 5
                ' = -2, two days before today.
                item.DateCreated = DateTime.Today.AddDays(-i Mod 5)
                ' The / operator is floating division, so i = 3 gives 300.03.
                item.Price = i * 100 + i / 100
                item.Title = String.Format("{0} {1}", name, i)
                list.Add(item)
            Next
            Return list
        End Function

#Region "Public Properties"

        Private m_price As Double
        Public Property Price() As Double
            Get
                Return m_price
            End Get
            Set(ByVal value As Double)
                If m_price = value Then
                    Return
                End If

                m_price = value
                Me.OnPropertyChanged("Price")
            End Set
        End Property

        Private m_dateCreated As DateTime
        Public Property DateCreated() As DateTime
            Get
                Return m_dateCreated
            End Get
            Set(ByVal value As DateTime)
                If m_dateCreated = value Then
                    Return
                End If

                m_dateCreated = value
                Me.OnPropertyChanged("DateCreated")
            End Set
        End Property

        Private m_title As String
        Public Property Title() As String
            Get
                Return m_title
            End Get
            Set(ByVal value As String)
                ' VB string = treats Nothing as equal to an empty string, so switching between
                ' them raises no event.
                If m_title = value Then
                    Return
                End If

                m_title = value
                Me.OnPropertyChanged("Title")
            End Set
        End Property
#End Region

#Region "INotifyPropertyChanged Members"
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Overridable Sub OnPropertyChanged(ByVal propertyName As String)
            If String.IsNullOrEmpty(propertyName) Then
                Return
            End If

            ' PropertyChangedEvent is the event's hidden backing field; copying it keeps the null
            ' check and the call on the same delegate.
            Dim handler As PropertyChangedEventHandler = Me.PropertyChangedEvent
            If handler IsNot Nothing Then
                handler(Me, New PropertyChangedEventArgs(propertyName))
            End If
        End Sub
#End Region
    End Class

End Namespace
