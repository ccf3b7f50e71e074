' Style selector that returns Nothing for every item, so it assigns no style to any container.
Imports System.Windows.Controls
Imports System.Windows

Namespace DataTemplateSelectors
Class PhotoVieverContainerTemplateSelector
    Inherits StyleSelector

    Public Overrides Function SelectStyle(item As Object, container As DependencyObject) As Style
        Return Nothing
    End Function
End Class
End Namespace
