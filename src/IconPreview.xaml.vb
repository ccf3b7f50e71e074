''' <summary>
''' Sealed class that declares no members; its content is defined in markup.
''' </summary>
Public NotInheritable Class IconPreview
End Class
