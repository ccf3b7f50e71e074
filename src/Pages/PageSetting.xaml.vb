Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Windows.Navigation

''' <summary>
''' The settings page: one tab a settings screen, each shown in its own frame so that pages with
''' IContent are told when they load.
''' </summary>
Public NotInheritable Class PageSetting
    Implements IContent

    ''' <summary>"page=ConnectionSettings" selects the tab showing Content/ConnectionSettings.xaml.</summary>
    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        Dim page = e.Fragment.GetParameter("page")
        For Each item As TabItem In PagesTabControl.Items
            If IO.Path.GetFileNameWithoutExtension(DirectCast(item.Content, ModernFrame).Source.OriginalString) = page Then PagesTabControl.SelectedItem = item
        Next
    End Sub

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub
End Class
