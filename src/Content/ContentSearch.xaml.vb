Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' The forward picker (#mode=forward_messages&amp;selectIndex=N&amp;forward_messages=ids): people
''' and communities found by name, or the dialogs; the one picked opens with the messages to
''' forward in its send box.
''' </summary>
Public Class ContentSearch
    Implements IContent

    ''' <summary>
    ''' The forward_messages value exactly as the fragment gave it; it is passed unchanged to
    ''' OpenDialog for whichever peer is picked.
    ''' </summary>
    Private _forwardMessages As String

    ''' <summary>
    ''' Each navigation resets the stored ids and the chosen tab, rebinds the dialogs list to the
    ''' client's current conversations and reruns the search with the box's current text.
    ''' </summary>
    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        _forwardMessages = e.Fragment.GetParameter("forward_messages")
        ModeTabControl.SelectedIndex = e.Fragment.GetIntParameter("selectIndex")
        DialogsListBox.ItemsSource = ApiClient.CurrentClient.Messages.ConversationWithMessagesList
        Search()
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub

    Private Sub SearchTextBox_OnDelayedTextChanged()
        Search()
    End Sub

    ''' <summary>
    ''' Asks for at most 20 hints among friends, correspondents, groups and publics matching the
    ''' box's text, and replaces the list's items with the result.
    ''' </summary>
    Private Async Sub Search()
        HintsListBox.ItemsSource = Await ApiClient.CurrentClient.Search.GetHints(SearchTextBox.Text, "", {GetHintsFilters.friends, GetHintsFilters.correspondents, GetHintsFilters.groups, GetHintsFilters.publics}, 20)
    End Sub

    Private Sub HintsListBox_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim hint = TryCast(HintsListBox.SelectedItem, ApiTypes.SearchHints)
        If hint IsNot Nothing Then Forward(hint.id)
    End Sub

    ''' <summary>
    ''' A dialog row forwards to its conversation's peer_id, the same kind of id a hint passes.
    ''' </summary>
    Private Sub DialogsListBox_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim conversation = TryCast(DialogsListBox.SelectedItem, conversation_with_message)
        If conversation IsNot Nothing Then Forward(conversation.conversation.peer_id)
    End Sub

    ''' <summary>Opens the picked dialog; the pick is cleared so that the same one can be picked again.</summary>
    Private Sub Forward(peerId As Integer)
        ' Clearing both selections raises SelectionChanged again with no item, which both handlers
        ' ignore through their TryCast checks.
        HintsListBox.SelectedItem = Nothing
        DialogsListBox.SelectedItem = Nothing
        ' The peer id is split into a user id and a chat id, with no start message; the flyout
        ' closes afterwards.
        ApiClient.CurrentManagers.MessagesManager.OpenDialog(ApiHelper.PeerIdToUserId(peerId), ApiHelper.PeerIdToChatId(peerId), "", _forwardMessages)
        OtherApi.MyWindow1.Flyout1.IsOpen = False
    End Sub
End Class
