' Shares a wall post in one of three ways chosen by radio buttons: a repost to the user's own
' wall, a repost to a selected community, or a private message to the friends picked in the friend
' selector. The Shared fields carry the object to share and the displayed post, so both must be
' set before Share is clicked. After a successful repost, the post's repost and like counts are
' refreshed from the response, and then the flyout is closed.
Imports System.Windows
Imports System.Windows.Controls
Imports MicroVK.Api.Ex
Imports MicroVK.ApiTypes

Public NotInheritable Class SharePostDialog
    Public Shared repost_object As String
    Public Shared wall_post1 As wall_post

    Private Sub SendAPrivateMessageRadioButton_OnChecked(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub FriendSelectControl1_OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        ' This checks the dialog's own visibility, not the sender's. Each time it is shown, the
        ' selector is forced into Users mode.
        If IsVisible Then
            If FriendSelectControl1.Mode <> FriendSelectControl.FriendSelectMode.Users Then
                FriendSelectControl1.Mode = FriendSelectControl.FriendSelectMode.Users
            End If
        End If
    End Sub

    Private Sub SharePostDialog_OnInitialized(sender As Object, e As EventArgs)
        ' With its own buttons hidden, SendControl1 serves only as the comment editor, and
        ' ShareButton does the sending.
        SendControl1.SendButton1.Visibility = Visibility.Collapsed
        SendControl1.SendSettingButton.Visibility = Visibility.Collapsed
        SendControl1.AddAttachmentButton.Visibility = Visibility.Collapsed
        SendControl1.SeparatorRectangle1.Visibility = Visibility.Collapsed
    End Sub

    Private Async Sub ShareButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim wallpostresponse As Api.Wall.WallPostResponse = Nothing
        If FriendsAndSubscribersRadioButton.IsChecked Then
            wallpostresponse = Await ApiClients.ApiClient.CurrentClient.Wall.Repost(repost_object, SendControl1.GetText(False), "")
        ElseIf SubscribersCommunityRadioButton.IsChecked Then
            Dim selectedGroup = TryCast(GroupSelectControl1.GroupsComboBox.SelectedItem, group)
            wallpostresponse = Await ApiClients.ApiClient.CurrentClient.Wall.Repost(repost_object, SendControl1.GetText(False),
                                                                                    selectedGroup?.id.ToString())
        ElseIf SendAPrivateMessageRadioButton.IsChecked Then
            ' The selected friends' ids are joined with commas, so ids 5 and 9 give "5,9", and an
            ' empty selection gives an empty string.
            Dim uids = String.Join(",", FriendSelectControl1.FriendDictionary.Select(Function(pair) pair.Value.id.ToString()))
            Await ApiClients.ApiClient.CurrentClient.Messages.Send("", SendControl1.GetText(False), repost_object, "", uids, "")
        End If
        ' wallpostresponse stays Nothing on the private-message path, so the comparison is not
        ' True and the counts stay unchanged.
        If wallpostresponse?.success = 1 Then
            wall_post1.reposts.count = wallpostresponse.reposts_count
            wall_post1.reposts.user_reposted = True
            wall_post1.likes.count = wallpostresponse.likes_count
        End If
        MyWindow1.Flyout1.IsOpen = False
    End Sub
End Class
