' Groups four document preview kinds as separate properties; any not set remain Nothing.
Imports Newtonsoft.Json
Namespace types
Public Class doc_preview
#Region "Structure"
    Public Property photo As doc_preview_photo
    Public Property video As doc_preview_video
    Public Property audio_msg As audio_msg
    Public Property graffiti As graffiti
#End Region
End Class

End Namespace
