' Shows the comments for a wall post or a photo in a list box. It reads which item to show from
' the navigation fragment parameters. It then loads the comments in pages into one observable
' collection that stays bound to the list. A load starts on the first fragment navigation, on a
' button click, when the user scrolls to the bottom, and after the send control reports a sent
' comment. The isLoading flag stops loads from overlapping, and callers that force a reload clear
' it first.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.Api.Enums
Partial Public NotInheritable Class ControlComments
    Implements IContent


    Private Sub CommentSendControl_OnSend()
        ' Clearing the flag lets this reload run even if an earlier load has not finished.
        isLoading = False
        LoadMore()
    End Sub

    Private Async Sub LoadMore()
        If Not isLoading Then
            isLoading = True
            LoadingProgressBar.IsIndeterminate = True
            Dim NewCollection As ObservableCollection(Of ApiTypes.comment)
            Dim offset = 0
            Dim comOffset = 0
            Select Case type
                Case NewsTypes.post
                    ' Post comments are paged by id: once comments are shown, the last comment's
                    ' id is passed as the starting point with an offset of 1. At most 50 are
                    ' requested per call. With nothing shown yet, both values stay 0.
                    Dim lastid = _commentsCollection?.LastOrDefault?.id
                    If lastid.HasValue Then
                        offset = lastid.Value
                        comOffset = 1
                    End If
                    NewCollection = (Await ApiClient.CurrentClient.Wall.GetComments(owner_id, post_id, comOffset, offset, 50)).ToObservableCollection
                Case NewsTypes.photo
                    ' Photo comments page by count: the next page starts after those already shown.
                    NewCollection = (Await ApiClient.CurrentClient.Photos.GetComments(owner_id, post_id, If(_commentsCollection?.Count, 0))).ToObservableCollection
            End Select
            ' If the type matches neither case, NewCollection stays Nothing and nothing is added.
            If NewCollection IsNot Nothing Then
                If _commentsCollection Is Nothing Then _commentsCollection = New ObservableCollection(Of ApiTypes.comment)
                For Each item As ApiTypes.comment In NewCollection
                    _commentsCollection.Add(item)
                Next
            End If
            ' The source is bound only once, and later additions reach the list through the
            ' collection's change notifications.
            If CommentsListBox1.ItemsSource Is Nothing Then CommentsListBox1.ItemsSource = _commentsCollection
            LoadingProgressBar.IsIndeterminate = False
            isLoading = False
        End If


    End Sub

    ''' <summary>
    ''' More comments load only when the vertical bar sits at its maximum, the last scroll moved
    ''' down and the list already has items. The empty initial layout therefore does not trigger a
    ''' load.
    ''' </summary>
    Private Sub CommentsListBox1_OnScrollChanged(ByVal sender As Object, ByVal e As ScrollChangedEventArgs)
        Dim ScrollViewer As ScrollViewer = DirectCast(e.OriginalSource, ScrollViewer)
        ScrollViewer.ApplyTemplate()
        Dim ScrollBar As ScrollBar = DirectCast(ScrollViewer.Template.FindName("PART_VerticalScrollBar", ScrollViewer), ScrollBar)
        If ScrollBar.Maximum = ScrollBar.Value Then
            If e.VerticalChange > 0 AndAlso CommentsListBox1.Items.Count > 0 Then
                LoadMore()
            End If
        End If
    End Sub

    Private Sub ButtonBase_OnClick(ByVal sender As Object, ByVal e As RoutedEventArgs)
        LoadMore()
    End Sub

    Private _commentsCollection As ObservableCollection(Of ApiTypes.comment)

    Private isLoading As Boolean

    Friend type As Api.Enums.NewsTypes
    Private owner_id, post_id As String
    Public Sub OnFragmentNavigation(ByVal e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation

        ' Only the first fragment navigation sets up the page, because later fragments are ignored
        ' once owner_id holds a value.
        If MyExtension.IsNullOrEmpty(owner_id) Then
            [Enum].TryParse(Of NewsTypes)(e.Fragment.GetParameter("type"), type)
            owner_id = e.Fragment.GetParameter("owner_id")
            post_id = e.Fragment.GetParameter("post_id")
            CommentSendControl.CommentSettings1 = New SendControl.CommentSettings
            CommentSendControl.CommentSettings1.OwnerId = owner_id.ToInt
            CommentSendControl.CommentSettings1.PostId = post_id.ToInt
            ' Removing the handler before adding it keeps a single subscription, so one send
            ' causes one reload.
            RemoveHandler CommentSendControl.OnSend, AddressOf CommentSendControl_OnSend
            AddHandler CommentSendControl.OnSend, AddressOf CommentSendControl_OnSend
            ' Clearing first keeps comments from an earlier item from mixing with the new ones.
            _commentsCollection?.Clear()
            isLoading = False
            LoadMore()
        End If

    End Sub

    Public Sub OnNavigatedFrom(ByVal e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatedTo(ByVal e As NavigationEventArgs) Implements IContent.OnNavigatedTo

    End Sub

    Public Sub OnNavigatingFrom(ByVal e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    Private Sub CommentsListBox1_OnInitialized(ByVal sender As Object, ByVal e As EventArgs)
        ' Pixel scrolling changes the scroll bar values that the scroll handler compares.
        VirtualizingPanel.SetScrollUnit(CommentsListBox1, ScrollUnit.Pixel)
    End Sub
End Class
