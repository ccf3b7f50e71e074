Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.ApiTypes

''' <summary>
''' A user's profile: "user_id=42" loads user 42 with the fields user_info declares and the last
''' activity; "margin=-360" moves the page that far left, past its photo column.
''' </summary>
Public NotInheritable Class PageUserInfo
    Implements IContent

    Private Const InfoFields = "photo_50,photo_100,photo_200_orig,sex,online,verified,nickname,bdate,city,home_town," &
        "contacts,connections,site,education,universities,personal,activities,interests,music,movies,tv,books,games," &
        "about,quotes,can_write_private_message,counters"

    Public Async Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        RootGrid.Margin = New Thickness(e.Fragment.GetIntParameter("margin"), 0, 0, 0)
        Dim userId = e.Fragment.GetIntParameter("user_id")
        Dim info As New GetUserInfo With {
            .user = (Await ApiClient.CurrentClient.Users.Get(Of user_info)(userId.ToString, InfoFields))?.FirstOrDefault(),
            .lastActivity = Await ApiClient.CurrentClient.Messages.GetLastActivity(userId)}
        ' Without a last activity the converter has nothing to read, so that line stays empty.
        LastActivityTextBlock.DataContext = If(info.lastActivity Is Nothing, Nothing, info)
        DataContext = info
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub
End Class
