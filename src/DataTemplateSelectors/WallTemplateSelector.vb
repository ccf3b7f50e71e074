' Gives wall items whose post_type is "post" the wall post template and returns no template for
' anything else.
Imports System.Windows.Controls
Imports System.Windows

Namespace DataTemplateSelectors
    Class WallTemplateSelector
        Inherits DataTemplateSelector

        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
            Dim post As ApiTypes.wall_post = TryCast(item, ApiTypes.wall_post)
            Dim element As FrameworkElement = TryCast(container, FrameworkElement)

            ' Photo posts, which the copy-history selector accepts, get no template here.
            If post.post_type = "post" Then
                Return element.FindResource("WallPostTemplate")
            End If

            Return Nothing
        End Function


    End Class
End Namespace
