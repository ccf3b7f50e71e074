Imports FirstFloor.ModernUI.Presentation
Imports FirstFloor.ModernUI.Windows.Controls
''' <summary>
''' Empty dialog shell; its markup declares no content or buttons.
''' </summary>
Public NotInheritable Class DownloadControl
    Inherits ModernDialog
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
