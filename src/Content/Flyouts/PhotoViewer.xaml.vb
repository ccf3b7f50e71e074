Imports System.Collections.ObjectModel

''' <summary>
''' The flyout that shows attachments one at a time, flipped by the arrow keys or the wheel.
''' Attachments and CurrentIndex are set before it opens and are read when it is built.
''' </summary>
Public NotInheritable Class PhotoViewer
    Public Shared Attachments As ObservableCollection(Of Object)
    Public Shared CurrentIndex As Integer

    Public Sub New()
        InitializeComponent()
        FlipView1.ItemsSource = Attachments
        FlipView1.SelectedIndex = CurrentIndex
    End Sub

    Private Sub PhotoViewer_OnLoaded(sender As Object, e As RoutedEventArgs)
        FlipView1.Focus()
    End Sub
End Class
