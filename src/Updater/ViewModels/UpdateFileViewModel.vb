Namespace Updater.ViewModels
''' <summary>One file of an update as the update flyout lists it.</summary>
Public Class UpdateFileViewModel
    Public Property FileName As String
    Public Property DisplayState As FileState
    Public Property LocalFileVersion As String
    Public Property ServerFileVersion As String
End Class
End Namespace
