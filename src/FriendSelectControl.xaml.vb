' A WPF control that lets the user tick people in a list box, keeping the ticked entries in
' FriendDictionary and showing their count in SelectedCountRun. The list is filled from several
' sources: the friends API when the control becomes visible or the "all" link is clicked, the
' search-hints API after typing pauses, or lists handed in by the caller. Each freshly built row
' starts ticked when its id is already a dictionary key, so ticks survive a change of source.
' Becoming visible attaches the timer's Tick handler, so the delayed search runs only after the
' control has been shown.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Windows.Threading
Imports FirstFloor.ModernUI
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Enums

''' <summary>
''' Логика взаимодействия для FriendSelectControl.xaml
''' </summary>
Partial Public Class FriendSelectControl
    Inherits UserControl
    'Поле источник
    Public FriendsList1 As ObjectModel.ObservableCollection(Of ApiTypes.UserSelect)
    'Словарь - контроль уникальности значений
    Public FriendDictionary As New Dictionary(Of Integer, ApiTypes.UserSelect)
    'Таймер для реализации поискового описания
    Private ReadOnly _timer1 As New DispatcherTimer With {.Interval = New TimeSpan(0, 0, 0, 0, 500)} 'таймер задержки

    ''' <summary>
    ''' Only Users changes what the timer does; in Friends mode a tick just hides the progress ring.
    ''' </summary>
    Public Enum FriendSelectMode
        Friends
        Users
    End Enum

    Public Property Mode As FriendSelectMode

    Sub New()
        InitializeComponent()
    End Sub

    Public Delegate Sub CheckedFriendEventHandler()
    Public Event CheckedFriend As CheckedFriendEventHandler

    Public Delegate Sub UnCheckedFriendEventHandler()
    Public Event UnCheckedFriend As UnCheckedFriendEventHandler

    ''' <summary>
    ''' Ticking or unticking selects the clicked row, so right after a click this is that row; it is
    ''' Nothing when the selection is not a UserSelect.
    ''' </summary>
    Public ReadOnly Property SelectedUser As ApiTypes.UserSelect
        Get
            Return TryCast(FriendsViewListBox1.SelectedItem, ApiTypes.UserSelect)
        End Get
    End Property

    ''' <summary>
    ''' This is read every time the control becomes visible, not only the first time.
    ''' </summary>
    Public Property NeedLoadDataOnStartup As Boolean
    Public ListId As Integer

    ''' <summary>
    ''' Stopping first makes the tick fire once per pause in typing.
    ''' </summary>
    Private Async Sub timer1_Tick(sender As Object, e As EventArgs)
        '--------------Таймер на задержку поискового запроса---------
        _timer1.Stop()
        Select Case Mode
            Case FriendSelectMode.Users

                ' Up to 50 hints matching the text are requested, with the friends and
                ' mutual_friends filters. Hints without a profile are dropped, and a Nothing
                ' result leaves the list empty. For example, if id 42 was ticked earlier, a hint
                ' for 42 comes back already ticked.
                FriendsViewListBox1.ItemsSource = (Await ApiClient.CurrentClient.Search.GetHints(TextBox1.Text, "1",
                        {GetHintsFilters.friends, GetHintsFilters.mutual_friends}, 50, Nothing))?.Where(Function(hints) hints.profile IsNot Nothing).
                    Select(Function(hints) New ApiTypes.UserSelect(hints.profile.id, hints.profile.first_name,
                            hints.profile.last_name, hints.profile.photo_50, FriendDictionary.ContainsKey(hints.profile.id)))
        End Select
        ' The ring is hidden whatever the mode.
        ModernProgressRing1.Visibility = Visibility.Collapsed
    End Sub

    Private Sub FriendsViewListBox1_OnPreviewMouseUp(sender As Object, e As MouseButtonEventArgs)
    End Sub

    Private Sub FriendsViewListBox1_OnChecked(e As RoutedEventArgs)
        ' The check box's Tag holds its row item.
        Dim selectControlSource = TryCast(TryCast(e.OriginalSource, CheckBox)?.Tag, ApiTypes.UserSelect)
        FriendsViewListBox1.SelectedItem = selectControlSource

        If selectControlSource IsNot Nothing Then
            ' The key is chat_id when it is positive, otherwise id: chat_id 7 gives key 7, while
            ' chat_id 0 with id 42 gives key 42. Assigning through the indexer replaces an
            ' existing entry instead of throwing.
            FriendDictionary(If(selectControlSource.chat_id > 0, selectControlSource.chat_id, selectControlSource.id)) = selectControlSource

            SelectedCountRun.Text = FriendDictionary.Count.ToString()
        End If

        ' Raised even when the Tag was not a UserSelect.
        RaiseEvent CheckedFriend()
    End Sub

    Private Sub FriendsViewListBox1_OnUnchecked(e As RoutedEventArgs)
        Dim selectControlSource = TryCast(TryCast(e.OriginalSource, CheckBox)?.Tag, ApiTypes.UserSelect)
        FriendsViewListBox1.SelectedItem = selectControlSource

        If selectControlSource IsNot Nothing Then
            ' Uses the same key rule as ticking; removing a key that is absent changes nothing.
            FriendDictionary.Remove(If(selectControlSource.chat_id > 0, selectControlSource.chat_id, selectControlSource.id))

            SelectedCountRun.Text = FriendDictionary.Count.ToString()
        End If

        RaiseEvent UnCheckedFriend()

    End Sub

    Private Sub Hyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        ' Shows only the ticked entries, as a copy taken now.
        FriendsViewListBox1.ItemsSource = FriendDictionary.Values.ToList()
    End Sub
    'Метод для назначения готовых списков из кэша
    Public Sub SetSelectedUsers(users As List(Of ApiTypes.UserSelect))
        ' The list given is also the baseline an edit is compared against (EditFriendList).
        FriendsList1 = users.ToObservableCollection()
        If users IsNot Nothing Then
            FriendsViewListBox1.ItemsSource = users
            ' ToDictionary throws on a duplicate key. The key is chat_id when it is positive,
            ' otherwise id, as ticking and unticking use it; two entries with the same key cannot
            ' be loaded.
            FriendDictionary = users.ToDictionary(Function([select]) If([select].chat_id > 0, [select].chat_id, [select].id))
        Else
            FriendsViewListBox1.ItemsSource = Nothing
            FriendDictionary.Clear()
        End If
        SelectedCountRun.Text = FriendDictionary.Count.ToString()
    End Sub

    ''' <summary>
    ''' Every converted user is marked ticked. Nothing is ignored here, whereas the other overload
    ''' clears the selection.
    ''' </summary>
    Public Sub SetSelectedUsers(users As ObjectModel.ObservableCollection(Of ApiTypes.user))
        If users IsNot Nothing Then
            SetSelectedUsers(users.Select(Function(user) _
                            New ApiTypes.UserSelect(user.id, user.first_name, user.last_name, user.photo_50, True)).ToList)
        End If

    End Sub

    ''' <summary>
    ''' FriendsList1 is left as it was.
    ''' </summary>
    Public Sub ClearSelectedUsers()
        FriendsViewListBox1.ItemsSource = Nothing
        FriendDictionary.Clear()
        SelectedCountRun.Text = FriendDictionary.Count.ToString()
    End Sub


    Private Sub FriendsViewListBox1_OnClick(sender As Object, e As RoutedEventArgs)
        Dim clickedCheckBox = TryCast(e.OriginalSource, CheckBox)
        ' Other buttons click here too (the scroll bar's arrows and track); only check boxes count.
        If clickedCheckBox Is Nothing Then Return
        ' IsChecked is nullable, and VB treats Nothing as False, so an indeterminate box takes the
        ' untick path.
        If clickedCheckBox.IsChecked Then
            FriendsViewListBox1_OnChecked(e)
        Else
            FriendsViewListBox1_OnUnchecked(e)
        End If

    End Sub

    Private Sub FriendsViewListBox1_OnInitialized(sender As Object, e As EventArgs)
        ' Scrolls by pixels rather than by whole items.
        VirtualizingPanel.SetScrollUnit(FriendsViewListBox1, ScrollUnit.Pixel)
    End Sub

    Private Async Sub FriendSelectControl_OnIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        If IsVisible AndAlso Not ModernUIHelper.IsInDesignMode Then
            ' Removing before adding keeps repeated showings from attaching the handler twice.
            RemoveHandler _timer1.Tick, AddressOf timer1_Tick
            AddHandler _timer1.Tick, AddressOf timer1_Tick

            If NeedLoadDataOnStartup Then
                ' Friends ordered by "hints" are loaded only when nothing is ticked; otherwise the
                ' ticked entries are shown.
                If FriendDictionary.Count = 0 Then
                    FriendsViewListBox1.ItemsSource = (Await ApiClient.CurrentClient.Friends.Get("", "", "", {fields.photo_50}, "", 0, "hints"))?.
                             items.
                         Select(Function(user) _
                                    New ApiTypes.UserSelect(user.id, user.first_name, user.last_name, user.photo_50,
                                                            FriendDictionary.ContainsKey(user.id)))

                Else
                    FriendsViewListBox1.ItemsSource = FriendDictionary.Values.ToList()
                End If
            End If

            SelectedCountRun.Text = FriendDictionary.Count.ToString()
        End If
    End Sub

    Private Async Sub AllHyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        ' Reloads the whole friends list, with ticks taken from the dictionary.
        FriendsViewListBox1.ItemsSource = (Await ApiClient.CurrentClient.Friends.Get("", "", "", {fields.photo_50}, "", 0, "hints"))?.items.
                Select(Function(user) _
                           New ApiTypes.UserSelect(user.id, user.first_name, user.last_name, user.photo_50,
                                                   FriendDictionary.ContainsKey(user.id)))
    End Sub

    Private Sub TextBox1_OnTextChanged(sender As Object, e As TextChangedEventArgs)
        '----------Отображение первой индикации----------------
        If Not TextBox1.Text.IsNullOrEmpty() Then
            _timer1.Stop()             'остановили процесс и заново запустили
            _timer1.Start()

            ' The ring stays visible until the tick hides it.
            ModernProgressRing1.Visibility = Visibility.Visible
        End If
    End Sub

End Class
