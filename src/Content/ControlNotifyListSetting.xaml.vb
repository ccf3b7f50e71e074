' Lists the friends and chats that have stored NoticeSettings rows and shows notification options
' for the one selected. On navigation the page wires its handlers, then loads the rows picked by
' FriendsListBox1 into FriendSelectControl1 as checked users. Selecting a checked entry shows
' CheckBoxesPanel and passes the user to NotifySettings1. Unchecking an entry through
' UpdateSettings deletes its stored row.
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.ApiTypes
Imports SQLite

Public NotInheritable Class ControlNotifyListSetting
    Implements IContent

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) _
        Implements IContent.OnFragmentNavigation
    End Sub

    Private Sub FriendSelectControl1_SelectionChanged(
        sender As Object,
        e As SelectionChangedEventArgs)
        Dim [friend] = TryCast(FriendSelectControl1.FriendsViewListBox1.SelectedItem, UserSelect)
        ' SelectedUser?.IsSelected is Nothing when no user is current, and Nothing counts as
        ' False, so the panel shows only for a checked selection.
        If If(FriendSelectControl1.FriendsViewListBox1.SelectedIndex >= 0,
              FriendSelectControl1.SelectedUser?.IsSelected, False) Then
            CheckBoxesPanel.Visibility = Visibility.Visible
            NameTextBlock.Text = [friend]?.full_name

            UpdateCheckBoxPanel([friend])
        Else
            CheckBoxesPanel.Visibility = Visibility.Collapsed
        End If

    End Sub

    Private Sub UpdateCheckBoxPanel(Optional u As UserSelect = Nothing)
        ' With no argument, the current list item is used instead.
        If u Is Nothing Then u = TryCast(FriendSelectControl1.FriendsViewListBox1.SelectedItem, UserSelect)

        ' NotifySettings1 is refreshed only for a checked user; otherwise it keeps its previous
        ' content.
        If FriendSelectControl1.SelectedUser IsNot Nothing AndAlso FriendSelectControl1.SelectedUser.IsSelected Then
            NotifySettings1.UpdateView(u)
        End If
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        ' Each handler is removed before it is added, so repeated navigation never attaches it
        ' twice.
        RemoveHandler FriendSelectControl1.FriendsViewListBox1.SelectionChanged, AddressOf FriendSelectControl1_SelectionChanged
        AddHandler FriendSelectControl1.FriendsViewListBox1.SelectionChanged, AddressOf FriendSelectControl1_SelectionChanged
        RemoveHandler FriendSelectControl1.CheckedFriend, AddressOf FriendSelectControl1_CheckedFriend
        AddHandler FriendSelectControl1.CheckedFriend, AddressOf FriendSelectControl1_CheckedFriend
        RemoveHandler FriendSelectControl1.UnCheckedFriend, AddressOf FriendSelectControl1_UnCheckedFriend
        AddHandler FriendSelectControl1.UnCheckedFriend, AddressOf FriendSelectControl1_UnCheckedFriend
        SetSelectedFriends()
    End Sub

    Private Sub FriendSelectControl1_UnCheckedFriend()
        UpdateSettings()
    End Sub

    Private Sub FriendSelectControl1_CheckedFriend()
        UpdateSettings()
    End Sub


    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub

    Private Sub FriendsListBox1_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Changes made while the page is hidden are skipped; OnNavigatedTo reloads the list.
        If Not Me.IsVisible Then Return
        ' An empty selection falls back to index 0, which lists every stored row.
        If FriendsListBox1.SelectedIndex < 0 Then FriendsListBox1.SelectedIndex = 0
        SetSelectedFriends()
    End Sub

    Private Async Sub SetSelectedFriends()
        Dim stored As List(Of NoticeSettings)
        ' Index 0 loads all rows, 1 only Favorite rows, and any other index only Ignore rows.
        If FriendsListBox1.SelectedIndex = 0 Then
            stored = Await MicroVKDB.Client.Table(Of NoticeSettings).ToListAsync()
        ElseIf FriendsListBox1.SelectedIndex = 1 Then
            stored = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Favorite).ToListAsync()
        Else
            stored = Await MicroVKDB.Client.Table(Of NoticeSettings).Where(Function(s) s.Ignore).ToListAsync()
        End If

        If stored IsNot Nothing AndAlso stored.Any() Then
            ' An Id starting with c marks a chat: c12 gives chat_id 12 and id 0, while 345 gives
            ' id 345 and chat_id 0.
            Dim selectedFriends = stored.Select(
                Function(settings) New UserSelect With{
                    .id = If(settings.Id.StartsWith("c", StringComparison.Ordinal), 0, settings.Id.ToInt()),
                    .chat_id = If(settings.Id.StartsWith("c", StringComparison.Ordinal), settings.Id.Substring(1).ToInt(), 0),
                    .first_name = settings.first_name,
                    .last_name = settings.last_name,
                    .photo_50 = settings.photo,
                    .IsSelected = True
                }).ToList()
            FriendSelectControl1.SetSelectedUsers(selectedFriends)
        Else
            ' With no rows, the previous selection is cleared so that it does not carry over from
            ' another filter.
            FriendSelectControl1.ClearSelectedUsers()
        End If
    End Sub

    Public Sub UpdateVisibility()
        ' A Nothing from the cast or from the null-safe access takes the Else branch.
        If TryCast(FriendSelectControl1.FriendsViewListBox1.SelectedItem, UserSelect)?.IsSelected Then
            CheckBoxesPanel.Visibility = Visibility.Visible
        Else
            CheckBoxesPanel.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Async Sub UpdateSettings()
        UpdateVisibility()
        If FriendSelectControl1.SelectedUser Is Nothing Then Return
        ' The key matches the one parsed in SetSelectedFriends: chat_id 12 becomes c12, and
        ' otherwise the plain user id is used.
        Dim settingId = If(FriendSelectControl1.SelectedUser.chat_id > 0,
                       "c" & FriendSelectControl1.SelectedUser.chat_id,
                       FriendSelectControl1.SelectedUser.id.ToString)
        Dim setting As NoticeSettings = Await MicroVKDB.Client.Table(Of NoticeSettings)().
            Where(Function(s) s.Id = settingId).
            FirstOrDefaultAsync()
        Dim removed As Boolean = FriendSelectControl1.SelectedUser.IsSelected
        ' Only deletion happens here: a user who is no longer checked loses its stored row, if
        ' there is one.
        If Not removed AndAlso setting IsNot Nothing Then Await MicroVKDB.Client.DeleteAsync(setting)
    End Sub
End Class
