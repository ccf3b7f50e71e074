' Edits per-contact notification settings stored as NoticeSettings rows in the MicroVKDB SQLite
' table, with Key as the row id. A contact arrives either through navigation fragment parameters
' or through UpdateView(UserSelect). Both paths set the private fields and then call the
' parameterless UpdateView, which loads the row and fills the check boxes. MainStackPanel_OnClick
' reads the boxes back and inserts or updates the row, and DeleteHyperlink_OnClick removes it. All
' handlers share the fields, so Key follows whichever source set them last.
Imports System.ComponentModel
Imports System.Linq.Expressions
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.ApiTypes
Imports MicroVK.Converter
Imports SQLite

Partial Public NotInheritable Class NotifySettings
    Inherits UserControl
    Implements IContent

    Private _userId As String
    Private _chatId As String
    ''' <summary>
    ''' Set only by UpdateView(UserSelect) and cleared on fragment navigation; while set, it
    ''' supplies the name and photo for newly created rows.
    ''' </summary>
    Private _userSelect1 As UserSelect
    ''' <summary>
    ''' Used as the display name when a row is created for a chat.
    ''' </summary>
    Private _title As String

    Public ReadOnly Property Key As String
        Get
            ' A chat gets a "c" prefix so chat and user ids cannot collide: chat id "15" gives
            ' "c15", while chat id "0" with user id "123" gives "123".
            Return If(MyExtension.ToInt(_chatId) = 0, _userId, $"c{_chatId}")
        End Get
    End Property

    Public Sub OnFragmentNavigation(ByVal e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        _userId = e.Fragment.GetParameter("user_id")
        _chatId = e.Fragment.GetParameter("chat_id")
        _title = e.Fragment.GetParameter("title")
        ' Cleared so that name data from an earlier selection is not written into this contact's
        ' new row.
        _userSelect1 = Nothing
        UpdateView()
    End Sub

    Public Sub OnNavigatedFrom(ByVal e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatedTo(ByVal e As NavigationEventArgs) Implements IContent.OnNavigatedTo
    End Sub

    Public Sub OnNavigatingFrom(ByVal e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Public Sub UpdateView(ByVal selected As UserSelect)
        _userId = selected.id.ToString()
        _chatId = selected.chat_id.ToString()
        _userSelect1 = selected
        ' Hides the link to the settings list when the control is driven by a selection.
        HyperlinkSGrid.Visibility = Visibility.Collapsed
        UpdateView()
    End Sub

    Private Sub SettingsHyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        ' Closes the flyout before the main window navigates to the list of all settings.
        OtherApi.MyWindow1.Flyout1.IsOpen = False
        OtherApi.MyWindow1.ContentSource = New Uri("Content/ControlNotifyListSetting.xaml", UriKind.RelativeOrAbsolute)
    End Sub

    Public Async Sub UpdateView()

        ' FirstOrDefaultAsync yields Nothing when no row exists for Key.
        Dim nt = Await MicroVKDB.Client.Table(Of NoticeSettings)().Where(Function(s) s.Id = Key).FirstOrDefaultAsync()

        ' A missing row is created here only when a UserSelect supplies a name; otherwise the view
        ' shows defaults and nothing is stored.
        If nt Is Nothing AndAlso _userSelect1 IsNot Nothing Then
            nt = New NoticeSettings() With {.Id = Key}
            nt.first_name = _userSelect1.first_name
            nt.last_name = _userSelect1.last_name
            nt.photo = _userSelect1.photo_50
            Await MicroVKDB.Client.InsertAsync(nt)
        End If

        ' Tags must be set before the loops below, because membership is tested against each box's
        ' Tag.
        If MyExtension.ToInt(_chatId) = 0 Then
            FavoriteNewMessageCheckBox.Tag = 4
            IgnoreNewMessageCheckBox.Tag = 4
            Favorite61CheckBox.Visibility = Visibility.Visible
            Ignore61CheckBox.Visibility = Visibility.Visible
        Else
            FavoriteNewMessageCheckBox.Tag = 40
            IgnoreNewMessageCheckBox.Tag = 40
            Favorite61CheckBox.Visibility = Visibility.Collapsed
            Ignore61CheckBox.Visibility = Visibility.Collapsed
        End If

        If nt IsNot Nothing Then
            FavoriteCheckBox.IsChecked = nt.Favorite
            IgnoreCheckBox.IsChecked = nt.Ignore

            For Each box As CheckBox In FavoriteCheckBoxesPanel.Children.OfType(Of CheckBox)()
                If nt.Favorite Then
                    ' When ActiveNotifications is Nothing, the ?. call yields Nothing, so the box
                    ' is left indeterminate.
                    box.IsChecked = nt.ActiveNotifications?.Contains(CInt(box.Tag?.ToString().ToInt()))
                Else
                    ' With the master box off, every type box is shown checked as the starting
                    ' choice.
                    box.IsChecked = True
                End If
            Next
            For Each box As CheckBox In IgnoreCheckBoxesPanel.Children.OfType(Of CheckBox)()
                If nt.Ignore Then
                    box.IsChecked = nt.NotActiveNotifications?.Contains(CInt(box.Tag?.ToString().ToInt()))
                Else
                    box.IsChecked = True
                End If
            Next
        Else
            FavoriteCheckBox.IsChecked = False
            IgnoreCheckBox.IsChecked = False
            For Each box As CheckBox In FavoriteCheckBoxesPanel.Children.OfType(Of CheckBox)()
                box.IsChecked = True
            Next
            For Each box As CheckBox In IgnoreCheckBoxesPanel.Children.OfType(Of CheckBox)()
                box.IsChecked = True
            Next
        End If
    End Sub

    Private Async Sub MainStackPanel_OnClick(sender As Object, e As RoutedEventArgs)
        ' updateNt keeps the original lookup result, which later decides between insert and update
        ' after nt may have been replaced.
        Dim nt = Await MicroVKDB.Client.Table(Of NoticeSettings)().Where(Function(s) s.Id = Key).FirstOrDefaultAsync()
        Dim updateNt = nt

        Dim contact As user = Nothing
        ' Repeats the tag setup so the Tag values read below match the contact kind.
        If MyExtension.ToInt(_chatId) = 0 Then
            FavoriteNewMessageCheckBox.Tag = 4
            IgnoreNewMessageCheckBox.Tag = 4
            Favorite61CheckBox.Visibility = Visibility.Visible
            Ignore61CheckBox.Visibility = Visibility.Visible
            contact = TryCast(New ConverterUserGet().Convert(_userId, GetType(String), Nothing, Nothing), user)
        Else
            FavoriteNewMessageCheckBox.Tag = 40
            IgnoreNewMessageCheckBox.Tag = 40
            Favorite61CheckBox.Visibility = Visibility.Collapsed
            Ignore61CheckBox.Visibility = Visibility.Collapsed
        End If
        ' Name source order: cached user, then the UserSelect, then the chat title with a fixed
        ' placeholder photo.
        If contact Is Nothing AndAlso _userSelect1 IsNot Nothing Then
            If _userSelect1 IsNot Nothing Then
                contact = New user() With {.first_name = _userSelect1.first_name, .last_name = _userSelect1.last_name,
                                        .photo = _userSelect1.photo_50}
            End If
        ElseIf MyExtension.ToInt(_chatId) > 0 Then
            contact = New user() With {.first_name = _title, .photo = "https://vk.com/images/camera_50.png"}
        End If


        ' A checked box tagged 4 adds 4 to the array; unchecked and indeterminate boxes are
        ' skipped because GetValueOrDefault gives False.
        Dim favoriteTypes = Me.FavoriteCheckBoxesPanel.Children.OfType(Of CheckBox)().Where(Function(box) box.IsChecked.GetValueOrDefault()).[Select](Function(box) CInt(box.Tag?.ToString().ToInt())).ToArray()
        Dim ignoredTypes = Me.IgnoreCheckBoxesPanel.Children.OfType(Of CheckBox)().Where(Function(box) box.IsChecked.GetValueOrDefault()).[Select](Function(box) CInt(box.Tag?.ToString().ToInt())).ToArray()

        If nt Is Nothing Then
            nt = New NoticeSettings() With {.Id = Key}
            ' A person not in the user cache and not given as a UserSelect is stored without a name.
            nt.first_name = contact?.first_name
            nt.last_name = contact?.last_name
            nt.photo = contact?.photo
        End If

        ' Type lists are stored only while the master box is on, which is why UpdateView checks
        ' every box when the flag is off.
        nt.ActiveNotifications = If(FavoriteCheckBox.IsChecked.GetValueOrDefault(), favoriteTypes, Nothing)
        nt.Favorite = FavoriteCheckBox.IsChecked.Value
        nt.NotActiveNotifications = If(IgnoreCheckBox.IsChecked.GetValueOrDefault(), ignoredTypes, Nothing)
        nt.Ignore = IgnoreCheckBox.IsChecked.Value

        If updateNt Is Nothing Then
            Await MicroVKDB.Client.InsertAsync(nt)
        Else
            Await MicroVKDB.Client.UpdateAsync(nt)
        End If
    End Sub

    Private Async Sub DeleteHyperlink_OnClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Dim nt = Await MicroVKDB.Client.Table(Of NoticeSettings)().Where(Function(s) s.Id = Key).FirstOrDefaultAsync()
        If nt IsNot Nothing Then Await MicroVKDB.Client.DeleteAsync(nt)
        ' UpdateView is an Async Sub, so this call returns at its first Await; if a UserSelect is
        ' held, the refresh inserts a fresh row again.
        UpdateView()
    End Sub
End Class
