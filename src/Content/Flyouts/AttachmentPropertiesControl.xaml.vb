Imports System.Windows
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Navigation
Imports Newtonsoft.Json.Linq

''' <summary>
''' Interaction logic for AttachmentPropertiesControl.xaml
''' </summary>
Public NotInheritable Class AttachmentPropertiesControl
    Implements IContent
    ''' <summary>
    ''' Shared, so every instance shows the same attachment. It must be set before navigating here,
    ''' because it is read only on navigation.
    ''' </summary>
    Public Shared attachment As ApiTypes.attachment

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        ' Opened again while shown, the page gets only a new fragment, and shows the attachment set now.
        ViewContentControl.Content = attachment
    End Sub


    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom
    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo

        ' Non-visual content is displayed through WPF data templating for its type.
        ViewContentControl.Content = attachment
    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom
    End Sub

    Private Sub AttachmentPropertiesControl_OnLoaded(sender As Object, e As RoutedEventArgs)


    End Sub
End Class
