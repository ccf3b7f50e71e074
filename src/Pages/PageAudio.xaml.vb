Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Audio recommendations: "target_audio=5_7" lists the tracks like audio 7 of owner 5
''' (audio.getRecommendations); each can be added to the user's audio or lead to its own.
''' </summary>
Public NotInheritable Class PageAudio
    Implements IContent

    Public Async Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        AudioListBox.ItemsSource = Nothing
        AudioListBox.ItemsSource = (Await ApiClient.CurrentClient.Audio.GetRecommendations(target_audio:=e.Fragment.GetParameter("target_audio")))?.items
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub
End Class
