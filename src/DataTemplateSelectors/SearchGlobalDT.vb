' Chooses the template for a global search hint. Profile hints get the profile template, and every
' other hint type falls back to the group template.
Imports System.Windows.Controls
Imports System.Windows

Namespace DataTemplateSelectors
    Friend Class SearchGlobalDT
        Inherits DataTemplateSelector
        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
            ' CType throws if the item is not a SearchHints, so the bound list must hold only that
            ' type.
            Dim hint As ApiTypes.SearchHints = CType(item, ApiTypes.SearchHints)
            Dim elem As FrameworkElement = TryCast(container, FrameworkElement)

            If hint.type = Api.Enums.FromTypes.profile Then
                Return elem.FindResource("ProfileSearchDataTemplate")
            Else
                Return elem.FindResource("GroupSearchDataTemplate")
            End If

        End Function
    End Class
End Namespace
