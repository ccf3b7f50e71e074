' Code-behind for a post view whose DataContext is expected to be a wall_post. Long post text is
' cut to a fixed height behind a "show more" link, which expands it. The like, share and comment
' buttons each stop silently when DataContext is not a wall_post. Sharing passes the repost string
' and the post through shared fields on SharePostDialog before opening a flyout.
Imports System.Windows.Controls.Primitives
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Логика взаимодействия для PostViewControl.xaml
''' </summary>
Public NotInheritable Class PostViewControl
	Public Sub New()

		' Этот вызов является обязательным.
		InitializeComponent()

		' Добавьте все инициализирующие действия после вызова InitializeComponent().

	End Sub

    Private Sub FrameworkElement_OnSizeChanged(sender As Object, e As SizeChangedEventArgs)
        ' After the link sets MaxHeight to infinity, this guard stops later resizes from
        ' collapsing the text again.
        If TextTextBlock.MaxHeight > 250 Then Exit Sub
        ' For example, text 180 high is capped at 200 and the link appears.
        If TextTextBlock.ActualHeight > 150 Then
            TextTextBlock.MaxHeight = 200
            ShowMoreTextBlock.Visibility = Visibility.Visible
        End If


    End Sub

    Private Sub Hyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        TextTextBlock.MaxHeight = Double.PositiveInfinity
        TextTextBlock.TextTrimming = TextTrimming.None
        ShowMoreTextBlock.Visibility = Visibility.Collapsed
    End Sub

    Private Sub LikeButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim post = TryCast(DataContext, ApiTypes.wall_post)
        If post Is Nothing Then Exit Sub

        ' The post's current likes object goes along with its type, converted to LikeTypes.
        ApiClient.CurrentClient.Likes _
            .LikeToggle(post.likes, post.type.CastToEnum(Of Api.Enums.LikeTypes), post.owner_id, post.id)
    End Sub

    Private Sub ShareButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim post = TryCast(DataContext, ApiTypes.wall_post)
        If post Is Nothing Then Exit Sub
        ' A "post" type is sent as "wall"; other types keep their own name. Example: type post,
        ' owner_id 5, id 7 gives "wall5_7".
        SharePostDialog.repost_object =
            $"{If((post.type.ToString = "post"), "wall", post.type.ToString)}{post.owner_id}_{post.id}"
        ' Both shared fields are set before the flyout is shown.
        SharePostDialog.wall_post1 = post
        OtherApi.MyWindow1.ShowFlyout(MahApps.Metro.Controls.Position.Right, "Content/Flyouts/SharePostDialog.xaml", My.Resources.Share, False, 0, True)
    End Sub

    Private Sub CommentButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim post = TryCast(DataContext, ApiTypes.wall_post)
        If post Is Nothing Then Exit Sub

        NavigationManager.OpenComments(post)
    End Sub
End Class
