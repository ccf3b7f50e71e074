' Chooses the template for a copy-history entry by its post_type string, and both "post" and
' "photo" map to the same wall post template.
Imports System.Windows.Controls
Imports System.Windows

Namespace DataTemplateSelectors
    Class WallCopyHistoryTemplateSelector
        Inherits DataTemplateSelector

        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
            Dim post As ApiTypes.wall_post = TryCast(item, ApiTypes.wall_post)
            Dim element As FrameworkElement = TryCast(container, FrameworkElement)

            ' Items that are not wall posts get no template, and any other post_type also falls
            ' through to Nothing.
            If post Is Nothing Then Return Nothing

            Select Case post.post_type
                Case "post"
                    Return element.FindResource("WallPostTemplate")
                Case "photo"
                    Return element.FindResource("WallPostTemplate")
            End Select

            Return Nothing
        End Function


    End Class
End Namespace
