Imports FirstFloor.ModernUI.Windows.Navigation
Imports MahApps.Metro.Controls

''' <summary>
''' The main window: the page frame (ContentSource), the side flyout that shows one page at a time
''' with its back history in NavigationManager, the links to the pages, the notification bell, the 2048
''' button and the update button.
''' </summary>
Public Class MainWindow
    Private Const DefaultFlyoutWidth As Integer = 400

    ''' <summary>What the flyout shows now; NavigationManager keeps these as its history.</summary>
    Public FlyoutsOptions1 As FlyoutsOptions

    Public Sub New()
        ' The first page (InitPage) loads while the window is built and already reaches it here.
        OtherApi.MyWindow1 = Me
        InitializeComponent()
    End Sub

    Public Sub ShowFlyout(position As Position, uri As String, title As String, stretch As Boolean,
                          customWidth As Integer, isReload As Boolean)
        FlyoutsOptions1 = New FlyoutsOptions With {.Pos = position, .Uri = uri, .TitleFlyout = title,
                                                   .Stretch = stretch, .CustomWidth = customWidth, .IsReload = isReload}
        Flyout1.Position = position
        Flyout1.Header = title
        If stretch Then
            Flyout1.Width = Double.NaN
            Flyout1.HorizontalAlignment = HorizontalAlignment.Stretch
        Else
            Flyout1.Width = If(customWidth > 0, customWidth, DefaultFlyoutWidth)
        End If
        If isReload Then FlyoutModernFrame1.Source = Nothing
        FlyoutModernFrame1.Source = New Uri(uri, UriKind.RelativeOrAbsolute)
        ' Opening raises IsOpenChanged, which records the options; an open flyout is told here.
        If Flyout1.IsOpen Then
            NavigationManager.FlyoutOnIsOpenChanged()
        Else
            Flyout1.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' The notification bell: 0 shows pop-ups, 1 turns them off, 2 holds them until
    ''' NotificationsManager.BellSleepTime.
    ''' </summary>
    Public Sub BellChangeStatus(status As Integer)
        NotificationsManager.IsBellOff = status = 1
        NotificationsManager.IsBellSleep = status = 2
        BellButton.Content = If(status = 1, "Уведомления выкл.",
                                If(status = 2, "Уведомления выкл. до " & NotificationsManager.BellSleepTime.ToString("HH:mm"), "Уведомления"))
    End Sub

    Protected Overrides Sub OnActivated(e As EventArgs)
        MyBase.OnActivated(e)
        ' The new-message marks are for messages that came while the window was not active.
        TaskbarItemInfo.ProgressValue = 0
        TrayIconManager.SetUnreadTaskBarEvent(0)
    End Sub

    Private Sub ContentFrame_OnNavigated(sender As Object, e As NavigationEventArgs)
        ' Signed in means a token: StartPage has none (InitPage clears it), and InitPage is still
        ' checking a saved one.
        LinksPanel.Visibility = (My.Settings.AccessToken <> "" AndAlso Not TypeOf ContentFrame.Content Is InitPage).ToVisibility()
    End Sub

    ''' <summary>The links and the bell's notification centres open the page their Tag names.</summary>
    Private Sub LinkButton_OnClick(sender As Object, e As RoutedEventArgs)
        ContentSource = New Uri(CStr(DirectCast(sender, FrameworkElement).Tag), UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub BellButton_OnClick(sender As Object, e As RoutedEventArgs)
        BellButton.ContextMenu.IsOpen = True
    End Sub

    Private Sub BellMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        Dim status = CInt(DirectCast(sender, MenuItem).Tag)
        If status = 2 Then NotificationsManager.BellSleepTime = Now.AddHours(1)
        BellChangeStatus(status)
    End Sub

    Private Sub Game2048Button_OnClick(sender As Object, e As RoutedEventArgs)
        ' As the microvk://2048 link opens it (ProtocolHandler).
        ShowFlyout(Position.Right, "_2048/Game2048.xaml", My.Resources.Game, True, 0, False)
    End Sub

    Private Sub UpdateButton_OnClick(sender As Object, e As RoutedEventArgs)
        ShowFlyout(Position.Left, "Content/Flyouts/UpdateAvailable.xaml", My.Resources.UpdateAvailable, False, 0, True)
    End Sub

    Private Sub Flyout1_OnIsOpenChanged(sender As Object, e As RoutedEventArgs)
        NavigationManager.FlyoutOnIsOpenChanged()
    End Sub

    Private Sub Flyout1_OnCloseButtonClick(sender As Object, e As RoutedEventArgs)
        ' The back button steps to the previous panel, and closes the flyout after the first one.
        e.Handled = True
        NavigationManager.FlyoutsClose()
    End Sub
End Class
