' Template selector that picks the profile or the group template for a global search hint.
Imports System.Windows.Controls
Imports System.Windows

Imports MicroVK.ApiTypes
Imports MicroVK.Api.Enums

Namespace DataTemplateSelectors
Class SearhGlobalDT
    Inherits DataTemplateSelector

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
        Dim it As SearchHints = item
        Dim itemTemplateCont = TryCast(container, FrameworkElement)
        ' Only profile hints get the profile template; every other type uses the group template.
        If it.type = FromTypes.profile Then
            ' FindResource searches the resource tree upward from the container.
            Return itemTemplateCont.FindResource("ProfileSearchDataTemplate")
        Else
            Return itemTemplateCont.FindResource("GroupSearchDataTemplate")
        End If
    End Function
End Class
End Namespace
