' Holds one language option: a culture name, a description and an auto-translate flag.
Namespace ApiTypes
Public Class LanguageItem
    Public Property Culture As String
    Public Property Description As String
    Public Property AutoTranslate As Boolean
End Class
End Namespace
