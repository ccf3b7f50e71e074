' Code-behind for a notification window. Right-clicking a notification removes it through
' NotificationsManager, and its settings button opens a context menu tagged with that
' notification. The menu's two check items keep per-user, per-type preferences in a SQLite
' NoticeSettings table: opening the menu reads the stored row to set the checks, and toggling an
' item writes the row back. SettingsButton_OnClick must set ContextMenu.Tag before the Opened and
' item handlers run, since they read the notification from it. The window also refuses to close or
' minimize, and it repositions notifications whenever it is shown or resized.
Imports MicroVK.Command
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports System.Windows.Media.Animation
Imports MicroVK.ApiTypes
Imports MicroVK.Converter
Imports SQLite

Namespace WPFGrowlNotification
Public Class GrowlNotifications
    Public IndexCounter As Integer
    Private Sub ContentControl1_MouseRightButtonDown(sender As Object, e As MouseButtonEventArgs)
        ' Matches the visible notification whose Content is the clicked element, and stops after
        ' the first match.
        For Each notification In NotificationsManager.VisibleNotifications
            If notification.Content.Equals(e.Source) Then
                NotificationsManager.RemoveNotification(notification)
                Exit For
            End If
        Next
    End Sub

    Private Sub SettingsButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, Button)
        Dim notification = TryCast(btn.Tag, GrowlNotification)
        If notification IsNot Nothing Then
            ' Item 0 of the menu is expected to be a TextBlock, which is filled with the user's
            ' name via ConverterNameGet.
            Dim tbName = TryCast(btn.ContextMenu.Items(0), TextBlock)
            tbName.Text = New ConverterNameGet().Convert(notification.UserId, GetType(String), Nothing, Nothing).ToString()
            notification.IsPinned = True
            btn.ContextMenu.Tag = notification
        End If


        ' Toggles the menu, so a second click closes it; this runs even when the Tag held no
        ' GrowlNotification.
        btn.ContextMenu.IsOpen = Not btn.ContextMenu.IsOpen
    End Sub

    Private Sub ShowUserListNotifySettings_OnClick(sender As Object, e As RoutedEventArgs)
        Dim cmd As New ShowWindowCommand

        cmd.Execute(Nothing)
        ' The shared window is brought up first, then switched to the list-settings page.
        OtherApi.MyWindow1.ContentSource = New Uri("Content/ControlNotifyListSetting.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub WhiteListMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        UpdateList(sender, True)
    End Sub

    Private Sub GrayListMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        UpdateList(sender, False)
    End Sub

    ''' <summary>
    ''' Loads the user's row, or starts a new one, and edits one type list: the white list for
    ''' favourites, the gray list for ignores. It then recomputes the matching flag and saves the
    ''' row.
    ''' </summary>
    Private Shared Async Sub UpdateList(sender As Object, isFavorite As Boolean)
        Dim menuItem = TryCast(sender, MenuItem)
        Dim notification = TryCast(CType(menuItem.Parent, ContextMenu).Tag, GrowlNotification)
        Dim userId = notification.UserId.ToString

        Dim nstSettings = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Id = userId).FirstOrDefaultAsync

        ' Records whether a row already existed, which later decides between UpdateAsync and
        ' InsertAsync.
        Dim nstSettingsOld = nstSettings

        If nstSettings Is Nothing Then nstSettings = New NoticeSettings()

        If menuItem.IsChecked Then
            If isFavorite Then
                If nstSettings.ActiveNotifications Is Nothing Then
                    nstSettings.ActiveNotifications = {notification.Type}
                Else
                    Dim ActiveNotifications = nstSettings.ActiveNotifications.ToList()
                    ' Removing before adding keeps the type in the list once, at its end, even if
                    ' it was already present.
                    ActiveNotifications.Remove(notification.Type)
                    ActiveNotifications.Add(notification.Type)
                    nstSettings.ActiveNotifications = ActiveNotifications.ToArray
                End If

                nstSettings.Favorite = True

            Else
                If nstSettings.NotActiveNotifications Is Nothing Then
                    nstSettings.NotActiveNotifications = {notification.Type}
                Else
                    Dim notActiveNotifications = nstSettings.NotActiveNotifications.ToList
                    notActiveNotifications.Remove(notification.Type)
                    notActiveNotifications.Add(notification.Type)
                    nstSettings.NotActiveNotifications = notActiveNotifications.ToArray
                End If

                nstSettings.Ignore = True

            End If


        Else
            If isFavorite Then
                If nstSettings IsNot Nothing Then
                    If nstSettings.ActiveNotifications IsNot Nothing Then
                        Dim ActiveNotifications = nstSettings.ActiveNotifications.ToList
                        ActiveNotifications.Remove(notification.Type)

                        nstSettings.ActiveNotifications = ActiveNotifications.ToArray
                    End If
                End If
                ' A missing list counts as length 0. For example, unchecking B in {A, B} leaves
                ' {A} and Favorite stays True; unchecking A then leaves {} and Favorite becomes
                ' False.
                nstSettings.Favorite = If(nstSettings.ActiveNotifications?.Length, 0) > 0
            Else
                If nstSettings IsNot Nothing Then
                    If nstSettings.NotActiveNotifications IsNot Nothing Then
                        Dim notActiveNotifications = nstSettings.NotActiveNotifications.ToList
                        notActiveNotifications.Remove(notification.Type)

                        nstSettings.NotActiveNotifications = notActiveNotifications.ToArray
                    End If
                End If
                nstSettings.Ignore = If(nstSettings.NotActiveNotifications?.Length, 0) > 0
            End If
        End If

        ' The row is saved only when the user lookup returns a user; otherwise the edits are
        ' dropped. Id is set here so that a new row gets its key.
        Dim userInfo = TryCast(New ConverterUserGet().Convert(userId, GetType(String), Nothing, Nothing), user)
        If userInfo IsNot Nothing Then
            nstSettings.Id = userId
            nstSettings.first_name = userInfo.first_name
            nstSettings.last_name = userInfo.last_name
            nstSettings.photo = userInfo.photo
            If nstSettingsOld IsNot Nothing Then
                Await MicroVKDB.Client.UpdateAsync(nstSettings)
            Else
                Await MicroVKDB.Client.InsertAsync(nstSettings)
            End If

        End If

    End Sub

    Private Sub ContextMenu_OnClosed(sender As Object, e As RoutedEventArgs)

    End Sub

    ''' <summary>
    ''' An item shows as checked only when its flag is set and the notification's type is in the
    ''' matching list; when no row exists, both items are cleared.
    ''' </summary>
    Private Async Sub ContextMenu_OnOpened(sender As Object, e As RoutedEventArgs)
        Dim contextMenu = TryCast(sender, ContextMenu)
        Dim notification = TryCast(contextMenu.Tag, GrowlNotification)
        Dim userId = notification.UserId.ToString

        Dim nstSettings = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Id = userId).FirstOrDefaultAsync
        If nstSettings IsNot Nothing Then
            TryCast(contextMenu.Items(1), MenuItem).IsChecked = nstSettings.Favorite AndAlso
                                                                Array.IndexOf(nstSettings.ActiveNotifications, notification.Type) >= 0
            TryCast(contextMenu.Items(2), MenuItem).IsChecked = nstSettings.Ignore AndAlso
                                                                Array.IndexOf(nstSettings.NotActiveNotifications, notification.Type) >= 0
        Else
            TryCast(contextMenu.Items(1), MenuItem).IsChecked = False
            TryCast(contextMenu.Items(2), MenuItem).IsChecked = False
        End If

    End Sub

    Private Sub GrowlNotifications_OnStateChanged(sender As Object, e As EventArgs)
        ' Forces the window back to Normal, so a minimize or maximize snaps straight back.
        Me.WindowState = Windows.WindowState.Normal
    End Sub

    Private Sub GrowlNotifications_OnClosing(sender As Object, e As CancelEventArgs)
        ' Cancels every close request, so the window only hides or stays open.
        e.Cancel = True
    End Sub

    Private Sub GrowlNotifications_OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' Positions are recomputed only when the window becomes visible, not when it is hidden.
        If IsVisible Then
            NotificationsManager.UpdatePositions()
        End If
    End Sub

    Private Sub GrowlNotifications_OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' Any resize of the window re-lays out the notifications.
        NotificationsManager.UpdatePositions()
    End Sub
End Class
End Namespace
