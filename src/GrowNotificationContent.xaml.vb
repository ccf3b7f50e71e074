' Code-behind for a pop-up notification card that grows in, dims, then collapses and asks
' NotificationsManager to remove its notification. On Loaded, PlayShowAnimation starts a
' storyboard whose Completed event calls PlayHideAnimation, and the end of that hide storyboard
' removes the GrowlNotification taken from DataContext. Hovering pauses and rewinds the show
' storyboard, and Pin tears it down so the auto-hide no longer fires. A settings button opens a
' context menu whose two check items read and write a NoticeSettings row in MicroVKDB, keyed by
' RuleKey.
Imports System.Runtime.CompilerServices
Imports System.Windows.Media.Animation
Imports MicroVK.WPFGrowlNotification

Partial Public Class GrowNotificationContent
    ''' <summary>
    ''' Both are 300 ms: ShowAnimationTime times the three grow-in animations and HideAnimationTime
    ''' times the collapse.
    ''' </summary>
    Private Shared ReadOnly ShowAnimationTime As Duration = TimeSpan.FromMilliseconds(300)
    Private Shared ReadOnly HideAnimationTime As Duration = TimeSpan.FromMilliseconds(300)
    ''' <summary>
    ''' Set by the first PlayHideAnimation call, so the close button and the storyboard's completion
    ''' start the collapse at most once.
    ''' </summary>
    Private isClosed As Boolean
    Private fadeOutAnimation As DoubleAnimation
    ''' <summary>
    ''' Kept so the mouse handlers and Pin can pause, seek, resume or remove it; it is only created
    ''' in PlayShowAnimation, so those members assume Loaded has already run.
    ''' </summary>
    Private showStoryboard As Storyboard
    ''' <summary>
    ''' Filled from DataContext and passed to RemoveNotification when the hide animation ends; it
    ''' stays Nothing if DataContext is not a GrowlNotification.
    ''' </summary>
    Private _notify As GrowlNotification

    ''' <summary>
    ''' Right-click removes the first visible notification whose Content equals the event source,
    ''' then stops looking.
    ''' </summary>
    Private Sub ContentControl1_MouseRightButtonDown(sender As Object, e As Input.MouseButtonEventArgs)
        For Each notify In NotificationsManager.VisibleNotifications
            If notify.Content.Equals(e.Source) Then
                NotificationsManager.RemoveNotification(notify)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' The button's Tag carries the notification. The handler writes the sender's name into the
    ''' menu's first item, marks the notification pinned and puts it on the menu's Tag, where
    ''' ContextMenu_OnOpened and UpdateList read it. The final line toggles the menu, so a second
    ''' click closes it.
    ''' </summary>
    Private Sub SettingsButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim btn = TryCast(sender, Button)
        Dim notify = TryCast(btn.Tag, GrowlNotification)
        If notify IsNot Nothing Then
            Dim name = TryCast(btn.ContextMenu.Items(0), TextBlock)
            name.Text = ((New Converter.ConverterNameGet).Convert(notify.UserId, GetType(String), Nothing, Nothing)).ToString
            notify.IsPinned = True
            btn.ContextMenu.Tag = notify
        End If
        btn.ContextMenu.IsOpen = Not btn.ContextMenu.IsOpen
    End Sub

    Private Sub ShowUserListNotifySettings_OnClick(sender As Object, e As RoutedEventArgs)
        ' Brings the main window up through ShowWindowCommand, then navigates it to the
        ' notification-list settings page.
        Dim openMainWin = New Command.ShowWindowCommand
        openMainWin.Execute(Nothing)
        OtherApi.MyWindow1.ContentSource = New Uri("Content/ControlNotifyListSetting.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Private Sub ContextMenu_OnClosed(sender As Object, e As RoutedEventArgs)
    End Sub

    Private Sub WhiteListMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        ' True makes UpdateList edit the Favorite/ActiveNotifications list.
        UpdateList(sender, True)
    End Sub

    Private Sub GrayListMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        ' False makes UpdateList edit the Ignore/NotActiveNotifications list.
        UpdateList(sender, False)
    End Sub

    Private Sub GrowNotificationContent_OnLoaded(sender As Object, e As RoutedEventArgs)
        Me.PlayShowAnimation()
    End Sub

    ''' <summary>
    ''' The grow animations take ScaleY, ScaleX and Opacity from 0 to 1 in 0.3 s, so RenderTransform
    ''' must be a scale transform. The fade starts at 4.5 s and runs 2 s from 1 to 0.5, so the whole
    ''' storyboard completes at 6.5 s and the card then hides.
    ''' </summary>
    Sub PlayShowAnimation()
        Me.showStoryboard = New Storyboard
        Me.fadeOutAnimation = New DoubleAnimation() With {.Duration = TimeSpan.FromSeconds(2), .From = 1, .To = 0.5, .BeginTime = TimeSpan.FromSeconds(4.5)}
        Dim scaleYAnimation = New DoubleAnimation() With {.Duration = ShowAnimationTime, .From = 0, .To = 1}
        Me.showStoryboard.Children.Add(scaleYAnimation)
        Dim scaleXAnimation = New DoubleAnimation() With {.Duration = ShowAnimationTime, .From = 0, .To = 1}
        Me.showStoryboard.Children.Add(scaleXAnimation)
        Dim opacityAnimation = New DoubleAnimation() With {.Duration = ShowAnimationTime, .From = 0, .To = 1}
        Me.showStoryboard.Children.Add(opacityAnimation)
        Storyboard.SetTargetProperty(scaleYAnimation, New PropertyPath("RenderTransform.ScaleY"))
        Storyboard.SetTarget(scaleYAnimation, Me.GrowNotificationContent1)
        Storyboard.SetTargetProperty(scaleXAnimation, New PropertyPath("RenderTransform.ScaleX"))
        Storyboard.SetTarget(scaleXAnimation, Me.GrowNotificationContent1)
        Storyboard.SetTargetProperty(opacityAnimation, New PropertyPath("Opacity"))
        Storyboard.SetTarget(opacityAnimation, Me.GrowNotificationContent1)
        Me.showStoryboard.Children.Add(Me.fadeOutAnimation)
        Storyboard.SetTargetProperty(Me.fadeOutAnimation, New PropertyPath("Opacity"))
        Storyboard.SetTarget(Me.fadeOutAnimation, Me.GrowNotificationContent1)
        ' Completed fires only after the longest child ends, which is the 6.5 s fade.
        AddHandler Me.showStoryboard.Completed, New EventHandler(AddressOf Me.showStoryboard_Completed)
        Me.showStoryboard.Begin()
    End Sub

    Private Sub showStoryboard_Completed(sender As Object, e As EventArgs)
        Me.PlayHideAnimation()
    End Sub

    Sub PlayHideAnimation()
        If Me.isClosed Then Return
        Me.isClosed = True
        ' MinHeight is cleared so the Height animation can reach 0.
        Me.GrowNotificationContent1.MinHeight = 0.0
        ' DirectCast throws if RenderTransform is not a ScaleTransform.
        Dim scaleTransform = DirectCast(Me.GrowNotificationContent1.RenderTransform, ScaleTransform)
        scaleTransform.CenterY = 0.5
        scaleTransform.CenterX = 0.5
        Dim storyboard = New Storyboard
        ' Height runs from the current ActualHeight to 0, for example 80 px to 0 over 300 ms,
        ' while ScaleX shrinks from 1 to 0.
        Dim sizeAnimation = New DoubleAnimation() With {.Duration = HideAnimationTime, .From = Me.GrowNotificationContent1.ActualHeight, .To = 0}
        storyboard.Children.Add(sizeAnimation)
        Dim scaleXAnimation = New DoubleAnimation() With {.Duration = HideAnimationTime, .From = 1, .To = 0}
        storyboard.Children.Add(scaleXAnimation)
        Storyboard.SetTargetProperty(sizeAnimation, New PropertyPath("Height"))
        Storyboard.SetTarget(sizeAnimation, Me.GrowNotificationContent1)
        Storyboard.SetTargetProperty(scaleXAnimation, New PropertyPath("RenderTransform.ScaleX"))
        Storyboard.SetTarget(scaleXAnimation, Me.GrowNotificationContent1)
        ' When the collapse ends, Storyboard_Completed removes the notification from the manager.
        AddHandler storyboard.Completed, New EventHandler(AddressOf Me.Storyboard_Completed)
        storyboard.Begin()
    End Sub

    Private Sub Storyboard_Completed(sender As Object, e As EventArgs)
        NotificationsManager.RemoveNotification(Me._notify)
    End Sub

    Private Sub OnCloseButton(sender As Object, e As RoutedEventArgs)
        Me.PlayHideAnimation()
    End Sub

    ''' <summary>
    ''' Seeking to 3 s puts the clock before the 4.5 s fade start, so a hovered card is not dimmed.
    ''' </summary>
    Private Sub GrowNotificationContent_OnMouseEnter(sender As Object, e As Input.MouseEventArgs)
        Me.showStoryboard.Pause()
        Me.showStoryboard.Seek(TimeSpan.FromSeconds(3))
    End Sub

    Private Sub GrowNotificationContent_OnMouseLeave(sender As Object, e As Input.MouseEventArgs)
        ' Rewinds to 3 s again and resumes, so the fade starts 1.5 s after the mouse leaves and
        ' the card hides about 3.5 s after that.
        Me.showStoryboard.Seek(TimeSpan.FromSeconds(3))
        Me.showStoryboard.Resume()
    End Sub

    Private Sub GrowNotificationContent_OnDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' The back-reference lets the notification reach this card.
        _notify = TryCast(e.NewValue, GrowlNotification)

        If _notify IsNot Nothing Then
            _notify.growParentContent = Me
        End If
    End Sub

    ''' <summary>
    ''' Only the pin icon depends on value. Either way, the storyboard is rewound, loses its
    ''' Completed handler and is removed, so the card no longer hides by itself.
    ''' </summary>
    Sub Pin(value As Boolean)
        Me.PinPath.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
        Me.showStoryboard.Seek(TimeSpan.FromSeconds(3))
        ' The new delegate is equal to the one added in PlayShowAnimation (same instance and
        ' method), so the removal matches it.
        RemoveHandler Me.showStoryboard.Completed, New EventHandler(AddressOf Me.showStoryboard_Completed)
        Me.showStoryboard.Remove()
    End Sub

    ''' <summary>
    ''' Items(1) is checked only when the rule is Favorite and notify.Type is in
    ''' ActiveNotifications. Items(2) follows the same test with Ignore and NotActiveNotifications.
    ''' If no row exists for the key, both are cleared.
    ''' </summary>
    Private Async Sub ContextMenu_OnOpened(sender As Object, e As RoutedEventArgs)
        Dim notify = TryCast(TryCast(sender, ContextMenu).Tag, GrowlNotification)
        Dim id = RuleKey(notify)
        ' FirstOrDefaultAsync yields Nothing when no row has this key.
        Dim notice = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Id = id).FirstOrDefaultAsync
        If notice IsNot Nothing Then
            DirectCast(DirectCast(sender, ContextMenu).Items(1), MenuItem).IsChecked =
                        notice.Favorite AndAlso Not Array.IndexOf(notice.ActiveNotifications, notify.Type) < 0
            DirectCast(DirectCast(sender, ContextMenu).Items(2), MenuItem).IsChecked =
                    notice.Ignore AndAlso Not Array.IndexOf(notice.NotActiveNotifications, notify.Type) < 0
        Else
            DirectCast(DirectCast(sender, ContextMenu).Items(1), MenuItem).IsChecked = False
            DirectCast(DirectCast(sender, ContextMenu).Items(2), MenuItem).IsChecked = False
        End If
    End Sub

    ''' <summary>The card's message when it came from a group chat, else Nothing.</summary>
    Private Shared Function ChatOf(notify As GrowlNotification) As MicroVKTypes.NotificationModel
        ' If model is Nothing, the lifted comparison gives Nothing, which If treats as False. A
        ' chat_id of 0 or below also returns Nothing.
        Dim model = TryCast(TryCast(notify.Content, FrameworkElement)?.DataContext, MicroVKTypes.NotificationModel)
        Return If(model?.chat_id > 0, model, Nothing)
    End Function

    ''' <summary>
    ''' The key of the card's rule, as ShowNotify looks it up: "c" plus the chat id for a chat's
    ''' pop-up, the sender's user id otherwise.
    ''' </summary>
    Private Shared Function RuleKey(notify As GrowlNotification) As String
        Dim chat = ChatOf(notify)
        ' For example, chat_id 42 gives "c42", and user 123 with no chat gives "123".
        Return If(chat IsNot Nothing, "c" & chat.chat_id, notify.UserId.ToString())
    End Function

    ''' <summary>
    ''' Loads the rule for the card, then adds or removes notify.Type in one list based on the
    ''' clicked item's IsChecked. It refreshes the name and photo and then updates or inserts the
    ''' row.
    ''' </summary>
    Private Shared Async Sub UpdateList(sender As Object, isFavorite As Boolean)
        Dim menuItem = TryCast(sender, MenuItem)
        Dim notify = TryCast(TryCast(menuItem.Parent, ContextMenu).Tag, GrowlNotification)
        Dim id = RuleKey(notify)
        Dim notice = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Id = id).FirstOrDefaultAsync
        ' Records whether a row already existed, which picks UpdateAsync or InsertAsync at the
        ' end.
        Dim savedNotice = notice
        If notice Is Nothing Then
            notice = New NoticeSettings
        End If
        If menuItem.IsChecked Then
            If isFavorite Then
                If notice.ActiveNotifications Is Nothing Then
                    notice.ActiveNotifications = New Integer() {notify.Type}
                Else
                    ' Remove then Add keeps each type once: adding 5 to {2,5} gives {2,5}, and
                    ' adding 7 gives {2,5,7}.
                    Dim tempList = notice.ActiveNotifications.ToList()
                    tempList.Remove(notify.Type)
                    tempList.Add(notify.Type)
                    notice.ActiveNotifications = tempList.ToArray
                End If
                notice.Favorite = True
            Else
                If notice.NotActiveNotifications Is Nothing Then
                    notice.NotActiveNotifications = New Integer() {notify.Type}
                Else
                    Dim tempList = notice.NotActiveNotifications.ToList()
                    tempList.Remove(notify.Type)
                    tempList.Add(notify.Type)
                    notice.NotActiveNotifications = tempList.ToArray
                End If
                notice.Ignore = True
            End If
        Else
            If isFavorite Then
                If notice IsNot Nothing Then
                    If notice.ActiveNotifications IsNot Nothing Then
                        Dim tempList = notice.ActiveNotifications.ToList()
                        tempList.Remove(notify.Type)
                        notice.ActiveNotifications = tempList.ToArray()
                    End If
                End If
                ' Favorite stays True only while the list is non-empty: removing 5 from {5} gives
                ' an empty list and False, and a Nothing list counts as length 0.
                notice.Favorite = If(notice.ActiveNotifications?.Length, 0) > 0
            Else
                If notice IsNot Nothing Then
                    If notice.NotActiveNotifications IsNot Nothing Then
                        Dim tempList = notice.NotActiveNotifications.ToList()
                        tempList.Remove(notify.Type)
                        notice.NotActiveNotifications = tempList.ToArray()
                    End If
                End If
                ' Ignore follows the same rule, based on NotActiveNotifications.
                notice.Ignore = If(notice.NotActiveNotifications?.Length, 0) > 0
            End If
        End If
        Dim chat = ChatOf(notify)
        ' A group chat has no user record: its title and the camera image stand in, as on the
        ' per-contact page.
        Dim user = If(chat IsNot Nothing, New ApiTypes.user With {.first_name = chat.title, .photo = "https://vk.com/images/camera_50.png"},
                      TryCast(New Converter.ConverterUserGet().Convert(id, GetType(String), Nothing, Nothing), ApiTypes.user))
        ' If no user can be resolved for the key, nothing is saved and the list edit is dropped.
        If user IsNot Nothing Then
            ' The key is written every time, so a freshly created NoticeSettings gets its Id
            ' before insert.
            notice.Id = id
            notice.first_name = user.first_name
            notice.last_name = user.last_name
            notice.photo = user.photo
            If savedNotice IsNot Nothing Then
                Await MicroVKDB.Client.UpdateAsync(notice)
            Else
                Await MicroVKDB.Client.InsertAsync(notice)
            End If
        End If
    End Sub
End Class
