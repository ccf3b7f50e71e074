' Handles size changes by working out how many 400-pixel-wide slots fit the panel width, with a
' minimum of one. It returns early when that count is unchanged.
Imports MicroVK.ApiTypes
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class WallWrapPanel : Inherits UserControl
    Public ItemsSource As ObservableCollection(Of wall_post)
    Private Sub WallWrapPanel_OnSizeChanged(sender As Object, e As SizeChangedEventArgs)

        Dim newCount = CInt(RootStackPanel.ActualWidth) \ 400

        If newCount = 0 Then newCount = 1

        If newCount = _rowCount Then Exit Sub

    End Sub

    Private _rowCount As Integer
End Class
