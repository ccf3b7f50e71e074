' Gives the vertical midpoint of a ListBox item in the coordinates of the list's parent, or
' Nothing while containers are still being generated or the item has none.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media

Public NotInheritable Class ListViewHelper

    Public Shared Function ListBoxItemBoundsFromObject(ByVal o As Object, ByVal listView As ListBox) As Double?

        Dim index As Integer = listView.Items.IndexOf(o)
        Dim container As ListBoxItem = GetListBoxItem(listView, o)

        If container Is Nothing Then Return Nothing

        Dim topLeft As Point = container.TransformToVisual(listView.Parent).Transform(New Point())
        Dim bounds As Rect = VisualTreeHelper.GetDescendantBounds(container)
        ' Shifts the container's own bounds by its top-left in parent coordinates; a top of 100
        ' and a height of 40 give 120.
        bounds.Offset(topLeft.X, topLeft.Y)
        Return bounds.Y + bounds.Height / 2
    End Function

    Private Shared Function GetListBoxItem(ByVal listView As ItemsControl, ByVal item As Object) As ListBoxItem
        If listView.ItemContainerGenerator.Status <> Primitives.GeneratorStatus.ContainersGenerated Then
            Return Nothing
        End If
        Return TryCast(listView.ItemContainerGenerator.ContainerFromItem(item), ListBoxItem)
    End Function
End Class
