' Shows the user's friend lists in one list box and the friends in the selected list in a second,
' and opens a clicked friend's profile page in a frame. On first navigation the lists are fetched
' and the first is selected. _id remembers which list's friends are loaded. Editing a list opens a
' flyout, and closing it reloads the lists and the shown list's friends.
Imports System.Windows.Controls
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiClients
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.ApiTypes
Public NotInheritable Class ControlFriendsLists
    Implements IContent

    ''' <summary>
    ''' Id of the list whose friends are loaded, or -1 when none is, so the first selection always
    ''' fetches.
    ''' </summary>
    Private _id As Integer = -1


    Public Sub New()

        ' Этот вызов является обязательным.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

    End Sub

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation

    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Private Sub FriendsListBox1_OnPreviewMouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        UpdateViewListBox()
    End Sub

    Private Sub FriendsViewListBox1_OnPreviewMouseUp(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        UpdateModernFrame()
    End Sub

    Private Sub UpdateModernFrame()
        If FriendsViewListBox1.SelectedItem IsNot Nothing Then
            Dim listitemuser = TryCast(FriendsViewListBox1.SelectedItem, user)
            ' For a user with id 5 the source becomes
            ' "/Pages/PageUserInfo.xaml#user_id=5&margin=-360", so the id and margin reach the
            ' page through the fragment.
            ModernFrame1.Source = New Uri("/Pages/PageUserInfo.xaml#user_id=" & listitemuser.id & "&margin=-360",
                                          UriKind.RelativeOrAbsolute)
        End If
    End Sub

    Public Async Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        ' Lists are fetched only on the first visit, and later navigations keep the loaded items
        ' and selection.
        If FriendsListBox1.ItemsSource Is Nothing Then
            FriendsListBox1.ItemsSource = (Await ApiClient.CurrentClient.Friends.GetLists())?.items 'перечень списков друзей 
            If FriendsListBox1.Items.Count > 0 Then
                FriendsListBox1.SelectedIndex = 0
                UpdateViewListBox()
            End If
        End If
    End Sub

    Public Async Sub UpdateViewListBox()
        If FriendsListBox1.SelectedItem Is Nothing Then Exit Sub
        Dim selecteditem = TryCast(FriendsListBox1.SelectedItem, FriendListItem)
        ' Clicking the list already shown again returns here without a second request.
        If selecteditem.id = _id Then Exit Sub
        _id = selecteditem.id
        ' Clearing the frame keeps the previous friend's profile from staying beside another
        ' list's friends.
        ModernFrame1.Source = Nothing
        FriendsViewListBox1.ItemsSource = (Await ApiClient.CurrentClient.Friends.Get("", "", "", {fields.photo_100}, "",
                                                                                     selecteditem.id, "name"))?.items 'содержимое списока друзей 
    End Sub

    Private Sub EditMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        Dim list = DirectCast(DirectCast(sender, MenuItem).DataContext, FriendListItem)
        OtherApi.MyWindow1.ShowFlyout(MahApps.Metro.Controls.Position.Right, "EditFriendList.xaml#" & {{"id", list.id.ToString}, {"name", list.name}}.ToUrlParameter(),
                                      "Изменить список", False, 0, True)
        ' EditFriendList closes the flyout when it has saved; the lists are read again then.
        RemoveHandler OtherApi.MyWindow1.Flyout1.IsOpenChanged, AddressOf Flyout1_OnIsOpenChanged
        ' Removing first keeps a single subscription however often the menu item is clicked.
        AddHandler OtherApi.MyWindow1.Flyout1.IsOpenChanged, AddressOf Flyout1_OnIsOpenChanged
    End Sub

    Private Async Sub Flyout1_OnIsOpenChanged(sender As Object, e As RoutedEventArgs)
        ' Only the closing of the flyout matters here.
        If OtherApi.MyWindow1.Flyout1.IsOpen Then Return
        RemoveHandler OtherApi.MyWindow1.Flyout1.IsOpenChanged, AddressOf Flyout1_OnIsOpenChanged
        ' The list shown stays selected, and its friends are loaded again.
        Dim shownId = _id
        FriendsListBox1.ItemsSource = (Await ApiClient.CurrentClient.Friends.GetLists())?.items
        ' If the shown list no longer exists, nothing is selected, and UpdateViewListBox then
        ' returns without loading.
        FriendsListBox1.SelectedItem = FriendsListBox1.Items.OfType(Of FriendListItem).FirstOrDefault(Function(item) item.id = shownId)
        ' Resetting to -1 passes the same-list check in UpdateViewListBox, so the friends are
        ' fetched again.
        _id = -1
        UpdateViewListBox()
    End Sub

End Class
