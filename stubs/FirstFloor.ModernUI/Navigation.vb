' Stand-in for the FirstFloor.ModernUI library: navigation events and the IContent contract.
Imports FirstFloor.ModernUI.Windows.Controls

Namespace FirstFloor.ModernUI.Windows.Navigation
    Public Enum NavigationType
        [New]
        Back
        Refresh
    End Enum

    Public Class NavigationBaseEventArgs
        Inherits EventArgs
        Public Property Frame As ModernFrame
        Public Property Source As Uri
    End Class

    Public Class FragmentNavigationEventArgs
        Inherits EventArgs
        Public Property Fragment As String
    End Class

    Public Class NavigationEventArgs
        Inherits NavigationBaseEventArgs
        Public Property NavigationType As NavigationType
        Public Property Content As Object
    End Class

    Public Class NavigatingCancelEventArgs
        Inherits NavigationBaseEventArgs
        Public Property NavigationType As NavigationType
        Public Property Cancel As Boolean
    End Class
End Namespace

Namespace FirstFloor.ModernUI.Windows
    Public Interface IContent
        Sub OnFragmentNavigation(e As Navigation.FragmentNavigationEventArgs)
        Sub OnNavigatedFrom(e As Navigation.NavigationEventArgs)
        Sub OnNavigatedTo(e As Navigation.NavigationEventArgs)
        Sub OnNavigatingFrom(e As Navigation.NavigatingCancelEventArgs)
    End Interface

    Public Interface IContentLoader
        Function LoadContentAsync(uri As Uri, cancellationToken As Threading.CancellationToken) As Threading.Tasks.Task(Of Object)
    End Interface

    ''' <summary>Loads the XAML component the URI names, from this application's resources.</summary>
    Public Class DefaultContentLoader
        Implements IContentLoader

        ''' <summary>
        ''' This loads at once and ignores cancellationToken; the library's loader runs LoadContent
        ''' as a task on the current synchronization context.
        ''' </summary>
        Public Function LoadContentAsync(uri As Uri, cancellationToken As Threading.CancellationToken) As Threading.Tasks.Task(Of Object) Implements IContentLoader.LoadContentAsync
            Return Threading.Tasks.Task.FromResult(LoadContent(uri))
        End Function

        ''' <summary>
        ''' This always calls LoadComponent, unlike the library's loader, which gives null in design
        ''' mode.
        ''' </summary>
        Protected Overridable Function LoadContent(uri As Uri) As Object
            Return Application.LoadComponent(uri)
        End Function
    End Class

    ''' <summary>An Image whose Source may be bound to a web address.</summary>
    Public Class AutoDownloadImage
        Inherits Image
    End Class
End Namespace

Namespace FirstFloor.ModernUI.Windows.Media
    Public Module VisualTreeHelperEx
        ''' <summary>The visual parents of an element, nearest first.</summary>
        <Runtime.CompilerServices.Extension>
        Public Iterator Function Ancestors(dependencyObject As DependencyObject) As IEnumerable(Of DependencyObject)
            Dim parent = VisualTreeHelper.GetParent(dependencyObject)
            While parent IsNot Nothing
                Yield parent
                parent = VisualTreeHelper.GetParent(parent)
            End While
        End Function
    End Module
End Namespace
