' Page content for a navigation frame that fills ListBox1 with notifications from the current API
' client each time the page is shown.
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients

Partial Public NotInheritable Class NewNotificationCenterControl
    Implements IContent

    Sub New()
        InitializeComponent()
    End Sub

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub

    Private Sub ListBox1_OnInitialized(sender As Object, e As EventArgs)
        ' Scrolls the list by pixels instead of jumping a whole item at a time.
        VirtualizingPanel.SetScrollUnit(ListBox1, ScrollUnit.Pixel)
    End Sub

    Private Sub ListBox1_ScrollChanged(sender As Object, e As ScrollChangedEventArgs)

    End Sub

    ''' <summary>
    ''' The navigation call returns before the fetch finishes, and every visit replaces the list's
    ''' items.
    ''' </summary>
    Public Async Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
        ListBox1.ItemsSource = Await ApiClient.CurrentClient.Notifications.Get("")
    End Sub
End Class
