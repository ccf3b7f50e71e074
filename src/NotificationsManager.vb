' Shows incoming notifications as stacked popups in one growl window and records every batch in
' history. ShowNotify stamps the batch and stores it through AddRangeToDB, then checks the bell
' state. For each notification it settles a Notify flag from the global switches, the per-dialog
' NoticeSettings row and the type-specific rules, then builds a control and passes it to
' AddNotification. At most MaxNotifications popups are visible; the rest wait in Buffer until
' RemoveNotification frees a slot. UpdatePositions places the window from the NotificationAligment
' setting: 0-2 stack from the top, 3-5 from the bottom.
Imports System.Threading
Imports System.Windows
Imports System.Windows.Media
Imports FirstFloor.ModernUI.Windows.Controls
Imports MicroVK.MicroVKDBTypes
Imports MicroVK.MicroVKTypes
Imports MicroVK.WPFGrowlNotification

Public Class NotificationsManager
    ''' <summary>
    ''' When set, ShowNotify stores the batch in history but shows no popups.
    ''' </summary>
    Public Shared IsBellOff As Boolean
    ''' <summary>
    ''' Popups stay suppressed until this time passes, but only while IsBellSleep is set.
    ''' </summary>
    Public Shared BellSleepTime As Date
    Public Shared IsBellSleep As Boolean
    ''' <summary>
    ''' Recomputed by UpdatePositions: 20 for alignment 2, otherwise 5.
    ''' </summary>
    Public Shared TopOffset As Double = 5
    Private Shared ReadOnly GrowlNotifications1 As New GrowlNotifications
    Public Shared SoundPlayer1 As New MediaPlayer
    Public Shared Property VisibleNotifications As New Notifications
    ''' <summary>
    ''' Emptied whenever AddRangeToDB reports rows inserted.
    ''' </summary>
    Friend Shared NotificationsCache As List(Of NotificationModel) = Nothing
    ''' <summary>
    ''' In-memory history, newest first, filled by AddRangeToDB.
    ''' </summary>
    Friend Shared AllNotifications As List(Of NotificationModel) = Nothing
    ''' <summary>
    ''' Holds popups that arrive while MaxNotifications are already visible, oldest first.
    ''' </summary>
    Private Shared ReadOnly Buffer As New Notifications
    Private Const MaxNotifications As Byte = 8
    Private Shared _count As Integer

    Public Shared Sub PlaySound()
        If SoundPlayer1.Source Is Nothing Then
            ' The first call loads vk.mp3. Later calls stop the player first, so each Play starts
            ' from the beginning.
            SoundPlayer1.Open(New Uri("vk.mp3", UriKind.Relative))
        Else
            StopSound()
        End If

        SoundPlayer1.Play()
    End Sub

    Public Shared Sub StopSound()
        SoundPlayer1.Stop()
    End Sub

    Public Shared Sub RemoveByType(ByVal type As Integer)
        ' Counts down because RemoveNotification shrinks the list inside the loop.
        For n As Integer = VisibleNotifications.Count - 1 To 0 Step -1
            Dim notification As GrowlNotification = VisibleNotifications(n)
            If notification.Type = type Then RemoveNotification(notification)
        Next
    End Sub

    Public Shared Async Sub ShowNotify(ByVal notifications As List(Of NotificationModel), Optional ByVal isIgnoreSetting As Boolean = False, Optional ByVal fromNotify As Boolean = False)
        Dim currentTime = Now

        ' The time is set before the batch is stored, so every history row has it.
        For Each notification In notifications
            notification.date = currentTime.ToString("HH:mm:ss  dd.MM.yy")
        Next

        AddRangeToDB(notifications)

        ' The bell is checked only after the batch is stored, so history is kept even when popups
        ' are off.
        If IsBellOff Then Return

        ' If the sleep time is still in the future, nothing is shown; once it has passed, the bell
        ' is switched back on before the batch is shown.
        If IsBellSleep Then
            If BellSleepTime > Now Then Return
            MyWindow1.BellChangeStatus(0)
        End If

        For Each notification In notifications
            notification.Index = GrowlNotifications1.IndexCounter
            GrowlNotifications1.IndexCounter += 1

            ' Wraps the counter to 0 when it reaches Integer.MaxValue, so the next increment
            ' cannot overflow.
            If GrowlNotifications1.IndexCounter = Integer.MaxValue Then GrowlNotifications1.IndexCounter = 0

            ' The per-type switch is read by name, e.g. type 3 reads "Notification3"; a type with
            ' no switch counts as off. isIgnoreSetting forces it on.
            Dim Notify As Boolean = My.Settings.PropertyValues("Notification" & notification.type)?.PropertyValue OrElse isIgnoreSetting

            ' When SendSuccessfullyNotify is set, send-success popups appear only for calls made
            ' with fromNotify or isIgnoreSetting. Example: a plain call with both False hides the
            ' popup.
            If notification.type = NotificationType.MessageSendSuccessfully AndAlso Notify Then
                If My.Settings.SendSuccessfullyNotify AndAlso fromNotify = False AndAlso isIgnoreSetting = False Then
                    Notify = False
                End If
            End If

            ' The per-dialog row can only be looked up when settings are honoured. Example:
            ' chat_id 5 gives key "c5"; chat_id 0 and user_id 42 give "42". Favorite turns a type
            ' on and Ignore then turns it off, so Ignore wins. OnlyFavorite then hides
            ' non-favourite dialogs and dialogs with no row. A failed lookup is reported, and the
            ' flag keeps the value it had before.
            If isIgnoreSetting = False Then
                Try
                    Dim dialogKey = If(notification.chat_id = 0, notification.user_id.ToString(), $"c{notification.chat_id}")
                    Dim NoticeSetting = Await MicroVKDB.Client.Table(Of NoticeSettings)().Where(Function(s) s.Id = dialogKey).FirstOrDefaultAsync()

                    If NoticeSetting IsNot Nothing Then
                        ' A missing list gives Nothing, and If treats that as False, so the type
                        ' counts as not listed.
                        Dim IsFav = NoticeSetting.Favorite AndAlso NoticeSetting.ActiveNotifications?.Contains(notification.type)
                        If IsFav Then
                            Notify = True
                        End If

                        Dim IsIgnored = NoticeSetting.Ignore AndAlso NoticeSetting.NotActiveNotifications?.Contains(notification.type)
                        If IsIgnored Then
                            Notify = False
                        End If

                        If Notify AndAlso NoticeSetting.Favorite = False AndAlso My.Settings.OnlyFavorite Then
                            Notify = False
                        End If
                    Else
                        If My.Settings.OnlyFavorite Then
                            Notify = False
                        End If
                    End If
                Catch ex As Exception
                    MetricaManager.ReportError(ex.Message, ex)
                End Try
            End If

            ' Notification30 hides delete popups while the window is active. Notification31 hides
            ' them for any dialog other than the active one.
            If notification.type = NotificationType.MessageDelete AndAlso Notify Then
                If My.Settings.Notification30 AndAlso IsWindowsNotActive() = False Then
                    Notify = False
                End If

                If My.Settings.Notification31 Then
                    Dim id = If(notification.chat_id > 0, "c" & notification.chat_id, notification.user_id.ToString)

                    If Not id = ActiveDialogKey Then
                        Notify = False
                    End If
                End If
            End If

            Dim NotificationControl As System.Windows.Controls.UserControl = Nothing

            If Notify Then
                ' Types without a Case leave NotificationControl as Nothing, so no popup is shown
                ' for them.
                Select Case notification.type
                    Case NotificationType.MessageDelete
                        NotificationControl = New ControlNotificationMessageDeleteFlags
                    Case NotificationType.MessageAdd, NotificationType.MessageAddChat
                        ' New messages also play the sound. While the window is inactive they fill
                        ' the taskbar progress and raise the unread count.
                        PlaySound()

                        If IsWindowsNotActive() Then
                            MyWindow1.TaskbarItemInfo.ProgressValue = 100
                            TrayIconManager.SetUnreadTaskBarEvent(TrayIconManager.UnreadLocalEvent + 1)
                        End If

                        NotificationControl = New ControlNotificationMessage
                    Case NotificationType.MessageSendSuccessfully
                        NotificationControl = New ControlMessageSendSuccessfully
                    Case NotificationType.FriendOnline
                        NotificationControl = New ControlNotificationFriendsOnline
                    Case NotificationType.FriendOffline
                        NotificationControl = New ControlNotificationFriendsOnline
                    Case NotificationType.LoadFriendsCount
                        ' Replaces an earlier LoadFriendsCount popup for the same user. The loop
                        ' exits right after the removal because changing the collection would
                        ' break the For Each enumerator.
                        For Each n As GrowlNotification In VisibleNotifications
                            Dim controlNotificationFriendsOnline = TryCast(n.Content, ControlNotificationFriendsOnline)
                            If controlNotificationFriendsOnline IsNot Nothing Then
                                Dim vkNotification = CType(controlNotificationFriendsOnline.DataContext, NotificationModel)

                                If vkNotification.user_id = notification.user_id AndAlso vkNotification.type = NotificationType.LoadFriendsCount Then
                                    RemoveNotification(n)
                                    Exit For
                                End If
                            End If
                        Next

                        NotificationControl = New ControlNotificationFriendsOnline
                    Case NotificationType.FriendOnlineList
                        ' Replaces any friends popup from the same user, whatever its type. The
                        ' loop exits after the removal for the same enumerator reason.
                        For Each n As GrowlNotification In VisibleNotifications
                            Dim controlNotificationFriendsOnline = TryCast(n.Content, ControlNotificationFriendsOnline)
                            If controlNotificationFriendsOnline IsNot Nothing Then
                                Dim vkNotification = CType(controlNotificationFriendsOnline.DataContext, NotificationModel)

                                If vkNotification.user_id = notification.user_id Then
                                    RemoveNotification(n)
                                    Exit For
                                End If
                            End If
                        Next

                        NotificationControl = New ControlNotificationFriendsOnline
                End Select

                If NotificationControl IsNot Nothing AndAlso Notify Then
                    NotificationControl.DataContext = notification

                    Dim growl = New GrowlNotification With {
                        .Content = NotificationControl,
                        .Type = notification.type
                    }

                    AddNotification(growl)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Each item is inserted at index 0, so the list stays newest first. Example: batch [A, B] on
    ''' top of [X] gives [B, A, X]. ShowNotify does not await this Sub, so it continues while the
    ''' insert runs.
    ''' </summary>
    Private Shared Async Sub AddRangeToDB(notifications As IEnumerable(Of NotificationModel))
        If NotificationsCache Is Nothing Then NotificationsCache = New List(Of NotificationModel)
        If AllNotifications Is Nothing Then AllNotifications = New List(Of NotificationModel)

        For Each notification In notifications
            AllNotifications.Insert(0, notification)
        Next

        Dim inserted = Await MicroVKDB.Client.InsertAllAsync(NotificationDB.ConvertAll(notifications))

        If inserted > 0 Then NotificationsCache.Clear()
    End Sub

    Public Shared Sub AddNotification(notification As GrowlNotification)
        ' Each popup gets its Id from the shared counter.
        Dim count As Integer = Math.Max(Interlocked.Increment(_count), _count - 1)
        notification.Id = count

        ' Once 8 popups are visible, the new one waits in Buffer and is not positioned.
        If VisibleNotifications.Count + 1 > MaxNotifications Then
            Buffer.Add(notification)
        Else
            ' Bottom-stacked modes (3-5) put the newest popup at the front of the list; top modes
            ' append it.
            If My.Settings.NotificationAligment > 2 Then
                VisibleNotifications.Insert(0, notification)
            Else
                VisibleNotifications.Add(notification)
            End If

            UpdatePositions()
        End If

        ' Shows the window only when it is inactive and has items. The items control is bound to
        ' VisibleNotifications only if it has no DataContext yet.
        If VisibleNotifications.Count > 0 AndAlso GrowlNotifications1.IsActive = False Then
            If GrowlNotifications1.NotificationItemsControl.DataContext Is Nothing Then GrowlNotifications1.NotificationItemsControl.DataContext = VisibleNotifications
            GrowlNotifications1.Show()
        End If
    End Sub

    ''' <summary>
    ''' These popups carry no Type, unlike those built in ShowNotify.
    ''' </summary>
    Public Shared Sub AddNotification(content As FrameworkElement, dataContext As Object)
        content.DataContext = dataContext
        Dim growl = New GrowlNotification With {
            .Content = content
        }
        AddNotification(growl)
    End Sub

    Public Shared Sub AddNotification(content As FrameworkElement, title As String, text As String)
        content.DataContext = New NotificationModel With {
            .title = title,
            .text = text
        }
        Dim growl As New GrowlNotification With {
            .Content = content
        }
        AddNotification(growl)
    End Sub

    Public Shared Sub RemoveNotification(notification As GrowlNotification)
        VisibleNotifications.Remove(notification)

        If Buffer.Count > 0 Then
            ' Promotes the oldest buffered popup to the same end AddNotification uses for this
            ' alignment, so the visible order is kept.
            If My.Settings.NotificationAligment < 3 Then
                VisibleNotifications.Add(Buffer(0))
            Else
                VisibleNotifications.Insert(0, Buffer(0))
            End If

            Buffer.RemoveAt(0)
        End If

        UpdatePositions()

        ' Hides the window once the last popup is gone.
        If VisibleNotifications.Count < 1 Then
            GrowlNotifications1.Hide()
        End If
    End Sub

    Public Shared Sub Clear()
        ' Only the visible list is emptied; Buffer and the window are left as they are.
        VisibleNotifications.Clear()
    End Sub

    Public Shared Sub UpdatePositions()
        ' Falls back to the first screen when the ActiveScreen index is past the screen count. If
        ' there are no screens at all, nothing is moved.
        Dim activeScreen As System.Windows.Forms.Screen = If(System.Windows.Forms.Screen.AllScreens.Count > My.Settings.ActiveScreen, System.Windows.Forms.Screen.AllScreens(My.Settings.ActiveScreen), System.Windows.Forms.Screen.AllScreens.FirstOrDefault)
        If activeScreen Is Nothing Then Return

        Dim area As System.Drawing.Rectangle = activeScreen.WorkingArea

        If My.Settings.NotificationAligment = 2 Then
            TopOffset = 20
        Else
            TopOffset = 5
        End If

        Dim left As Double
        ' Columns: 0/3 left, 1/4 centred, 2/5 right. An out-of-range value leaves left at 0.
        Select Case My.Settings.NotificationAligment
            Case 0, 3
                left = area.Left + GrowlNotifications1.WidthToScreen(TopOffset)
            Case 1, 4
                left = area.Left + area.Width / 2 - GrowlNotifications1.WidthToScreen(GrowlNotifications1.ActualWidth) / 2
            Case 2, 5
                left = area.Left + area.Width - GrowlNotifications1.WidthToScreen(GrowlNotifications1.ActualWidth + 5)
        End Select

        Dim top As Double = area.Top + GrowlNotifications1.HeightToScreen(TopOffset)
        Dim position As Point = GrowlNotifications1.SizeFromScreen(New Point(left, top))
        ' The window spans the working area height minus TopOffset and 5. Example: height 1040
        ' with alignment 2 gives 1040 - 20 - 5 = 1015 before conversion.
        Dim size As Point = GrowlNotifications1.SizeFromScreen(New Point(left, area.Height - TopOffset - 5))
        GrowlNotifications1.Left = position.X
        GrowlNotifications1.Top = position.Y
        GrowlNotifications1.Height = size.Y

        If My.Settings.NotificationAligment < 3 Then
            GrowlNotifications1.NotificationItemsControl.VerticalAlignment = VerticalAlignment.Top
        Else
            GrowlNotifications1.NotificationItemsControl.VerticalAlignment = VerticalAlignment.Bottom
        End If
    End Sub
End Class
