' Photo preview of a document, given as an array of photo_size entries.
Imports Newtonsoft.Json
Namespace types
Public Class doc_preview_photo
#Region "Structure"
    Public Property sizes As photo_size()
#End Region
End Class
End Namespace
