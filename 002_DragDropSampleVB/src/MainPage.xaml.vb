Imports System
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media.Animation
Imports Telerik.Windows.Controls
Imports System.Collections.Generic
Imports Telerik.Windows.Controls.DragDrop

Partial Class MainPage
  Inherits UserControl
    Public Sub New()
        ' Shared setting, so it applies to every drag run by RadDragAndDropManager, not only this
        ' page.
        Telerik.Windows.Controls.DragDrop.RadDragAndDropManager.DragStartThreshold = 2
        InitializeComponent()

        ' Sets the items source of the ListBox and the GridView
        ' to a list of MyViewModel items.
        Me.listBoxElement.ItemsSource = DragDropSample.ViewModels.MyViewModel.GetItems("ListBox Item")
        Me.gridViewElement.ItemsSource = DragDropSample.ViewModels.MyViewModel.GetItems("GridView Item")

        ' Adds handler for "DragQuery" event. This event will be raised to each UIElement from the root to the source of the event.
        ' To tell the queries apart use the DragOptions Status property.
        RadDragAndDropManager.AddDragQueryHandler(Me, AddressOf OnDragQuery)

        ' Adds handler for "DragInfo" event. This event will be raised to each UIElement from the root to the source of the event.
        ' DragDropEventArgs.Options.Status specifies the event type.
        RadDragAndDropManager.AddDragInfoHandler(Me, AddressOf OnDragInfo)

        ' Adds handler for "DropQuery" event. This event will be raised to each UIElement from the source to the root of the event.
        ' To process only the destination query use the DragOptions Status property.
        RadDragAndDropManager.AddDropQueryHandler(Me, AddressOf OnDropQuery)

        ' Adds handler for "DropInfo" event. This event will be also raised to each UIElement from the source to the root of the event.
        ' DragDropEventArgs.Options.Status specifies the event type.
        RadDragAndDropManager.AddDropInfoHandler(Me, AddressOf OnDropInfo)
    End Sub

#Region "Drop"
    Private Sub OnDropQuery(ByVal sender As Object, ByVal e As DragDropQueryEventArgs)
        If e.Options.Status = DragStatus.DropDestinationQuery Then
            ' A drop back onto the view it came from is refused; Handled stops further elements
            ' from answering this query.
            e.QueryResult = Not Object.Equals(e.Options.Destination, e.Options.Source)
            e.Handled = True
        End If
    End Sub

    Private Sub OnDropInfo(ByVal sender As Object, ByVal e As DragDropEventArgs)
        ' Only DropComplete changes data; the possible and impossible states are ignored.
        If e.Options.Status = DragStatus.DropPossible Then
        ElseIf e.Options.Status = DragStatus.DropImpossible Then
        ElseIf e.Options.Status = DragStatus.DropComplete Then

            ' Adds the payload that was stored in the options object to the items of the destination.
            Dim list As IList = Nothing

            ' Any destination that is not a ListBox is taken to be the RadGridView.
            If Not e.Options.Destination Is Nothing AndAlso TypeOf e.Options.Destination Is ListBox Then
                list = TryCast(TryCast(e.Options.Destination, ListBox).ItemsSource, IList)
            Else
                list = TryCast(TryCast(e.Options.Destination, RadGridView).ItemsSource, IList)
            End If

            ' The list is an ObservableCollection from GetItems, so the destination view shows the
            ' added item without a refresh.
            list.Add(e.Options.Payload)
        End If
    End Sub
  #End Region
  #Region "Drag"
    Private Sub OnDragInfo(ByVal sender As Object, ByVal e As DragDropEventArgs)

        If e.Options.Status = DragStatus.DragComplete Then
            Dim list As IList = Nothing

            If Not e.Options.Source Is Nothing AndAlso TypeOf e.Options.Source Is ListBox Then
                list = TryCast(TryCast(e.Options.Source, ListBox).ItemsSource, IList)
            Else
                list = TryCast(TryCast(e.Options.Source, RadGridView).ItemsSource, IList)
            End If

            list.Remove(e.Options.Payload)
        End If
    End Sub

    Private Sub OnDragQuery(ByVal sender As Object, ByVal e As DragDropQueryEventArgs)

        If e.Options.Status = DragStatus.DragQuery Then

            ' Every drag start is approved here; whether the drop is accepted is decided only in
            ' OnDropQuery.
            e.QueryResult = True
            e.Handled = True
            ' OriginalSource is the dragged ListBoxItem or GridViewRow (AllowDrag is set on those
            ' in XAML); its DataContext is the MyViewModel that OnDropInfo adds.
            e.Options.Payload = TryCast(e.OriginalSource, FrameworkElement).DataContext
            e.Options.ArrowCue = RadDragAndDropManager.GenerateArrowCue()

        ElseIf e.Options.Status = DragStatus.DropSourceQuery Then

            ' The source side always agrees to the drop.
            e.QueryResult = True
            e.Handled = True
        End If
    End Sub
  #End Region
End Class
