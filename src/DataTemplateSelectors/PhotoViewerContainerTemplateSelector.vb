' Style selector that returns no style for any item, so each container keeps the style it would
' otherwise get.
Imports System.Windows
Imports System.Windows.Controls

Namespace DataTemplateSelectors
    Friend Class PhotoViewerContainerTemplateSelector
        Inherits StyleSelector

#Region "Methods"
        Public Overrides Function SelectStyle(item As Object, container As DependencyObject) As Style
            Return Nothing

        End Function
#End Region
    End Class
End Namespace
