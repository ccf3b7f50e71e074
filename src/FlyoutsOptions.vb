''' <summary>
''' Holds one flyout's side, content address, title, width settings and reload flag.
''' </summary>
Public Class FlyoutsOptions
    Public Pos As MahApps.Metro.Controls.Position
    Public Uri As String
    Public TitleFlyout As String
    Public Stretch As Boolean
    Public CustomWidth As Integer
    Public IsReload As Boolean
End Class
