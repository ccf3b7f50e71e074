''' <summary>
''' The program's icon in the notification area. It shows how many new messages came while the
''' main window was not active; a double-click brings the window back.
''' </summary>
Public Class TrayIconManager
    Public Shared UnreadLocalEvent As Integer
    Private Shared _notifyIcon As System.Windows.Forms.NotifyIcon

    Public Shared Sub Init()
        _notifyIcon = New System.Windows.Forms.NotifyIcon With {
            .Icon = System.Drawing.SystemIcons.Application,
            .Text = "MicroVK",
            .Visible = True
        }
        AddHandler _notifyIcon.DoubleClick, Sub() Call New Command.ShowWindowCommand().Execute(Nothing)
    End Sub

    Public Shared Sub SetUnreadTaskBarEvent(count As Integer)
        UnreadLocalEvent = count
        If _notifyIcon IsNot Nothing Then _notifyIcon.Text = If(count > 0, $"MicroVK ({count})", "MicroVK")
    End Sub

    Public Shared Sub Close()
        _notifyIcon?.Dispose()
        _notifyIcon = Nothing
    End Sub
End Class
