' A user control whose constructor only loads its markup through InitializeComponent.
Imports Microsoft.VisualBasic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class SilverlightControl1
    Inherits UserControl
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
