' Picks no template: SelectTemplate casts the item to wall_post and the container to
' FrameworkElement, then returns Nothing for every input.
Imports System.Windows
Imports System.Windows.Controls
Imports MicroVK.ApiTypes

Namespace VK.DataTemplateSelectors
Friend Class NotificationDTS
    Inherits DataTemplateSelector
    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim news = TryCast(item, wall_post)
        Dim containerObj = TryCast(container, FrameworkElement)
        Return Nothing
    End Function
End Class
End Namespace
