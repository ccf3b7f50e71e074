' Edits an existing friend list. Fragment navigation reads the list id and name from the URL
' fragment and loads the list's current members into the friend selector. Save compares those
' members with the current selection, sends the additions and removals to the API and then closes
' the flyout. The other IContent handlers do nothing.
Imports System.Windows
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Interaction logic for EditFriendList.xaml
''' </summary>
Public NotInheritable Class EditFriendList
    Implements IContent

    ''' <summary>
    ''' Set only in OnFragmentNavigation and read by save, so saving relies on fragment navigation
    ''' having run first.
    ''' </summary>
    Private _listId As Integer

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Private Sub EditFriendList_OnInitialized(sender As Object, e As EventArgs)

    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo

    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Public Async Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation


        FriendSelectControl1.Mode = FriendSelectControl.FriendSelectMode.Friends
        _listId = e.Fragment.GetIntParameter("id")
        Dim members = (Await ApiClient.CurrentClient.Friends.Get("", "", "", Nothing, "", _listId, "hints"))?.items
        FriendSelectControl1.SetSelectedUsers(members.ToObservableCollection)
        ' GetParameter already URL-decodes the name.
        ListNameTextBox.Text = e.Fragment.GetParameter("name")

    End Sub

    Private Async Sub FriendsListSave_OnClick(sender As Object, e As RoutedEventArgs)
        ' Keys the list's users by id, so duplicate ids would make ToDictionary throw.
        Dim baseline = FriendSelectControl1.FriendsList1.ToDictionary(Function(user) user.id)
        ' Selected ids missing from the baseline are additions and baseline ids no longer selected
        ' are deletions; e.g. baseline {1,2} and selection {2,3} give add [3] and delete [1].
        Dim addList = FriendSelectControl1.FriendDictionary.Where(Function(pair) Not baseline.ContainsKey(pair.Key)).Select(Function(pair) pair.Key).ToList
        Dim deleteList = baseline.Where(Function(pair) Not FriendSelectControl1.FriendDictionary.ContainsKey(pair.Key)).Select(Function(pair) pair.Key).ToList
        Await ApiClient.CurrentClient.Friends.EditList(ListNameTextBox.Text, _listId, addList, deleteList)
        OtherApi.MyWindow1.Flyout1.IsOpen = False
    End Sub
End Class
