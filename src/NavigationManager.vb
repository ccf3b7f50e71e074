' Keeps a history of flyout pages so the window's single flyout can step back to the previous page
' instead of just closing. OpenComments opens a comments page in the right-hand flyout. When the
' flyout is open, FlyoutOnIsOpenChanged moves the window's current FlyoutsOptions1 to the end of
' the history. When it closes, it either goes back one page or clears the history. The shared list
' is the only state, and it is always read against the window's current options.
Imports MahApps.Metro.Controls
Imports MicroVK.ApiTypes

Public Class NavigationManager
    Private Shared ReadOnly FlyoutsHistory As List(Of FlyoutsOptions) = New List(Of FlyoutsOptions)

    Public Shared Sub OpenComments(post As wall_post)
        ' The query string carries the post's owner, id and type. By the argument order used
        ' further down, the remaining arguments mean no stretch, width 0 and reload.
        OtherApi.MyWindow1.ShowFlyout(Position.Right, "Content/ControlComments.xaml#" &
                                      {
                                      {"owner_id", post.owner_id.ToString},
                                      {"post_id", post.id.ToString},
                                      {"type", post.type.ToString}
                                      }.ToUrlParameter, My.Resources.comments, False, 0, True)
    End Sub

    Public Shared Sub FlyoutOnIsOpenChanged(Optional from_button As Boolean = False)
        If Flyout1.IsOpen Then
            ' Removing the entry with the same Uri first keeps each page in the history at most
            ' once, so reopening a page moves it to the end. When nothing matches, Remove receives
            ' Nothing and the list is unchanged.
            FlyoutsHistory.Remove(FlyoutsHistory.FirstOrDefault(Function(options) options.Uri = OtherApi.MyWindow1.FlyoutsOptions1.Uri))
            FlyoutsHistory.Add(OtherApi.MyWindow1.FlyoutsOptions1)
        Else
            If from_button Then
                If FlyoutsHistory.Any Then
                    ' Drops the page just closed and reshows the one before it; for example,
                    ' history [A, B] becomes [A] and A is shown.
                    FlyoutsHistory.RemoveAt(FlyoutsHistory.Count - 1)
                    Dim flyoutsOption = FlyoutsHistory.LastOrDefault
                    If flyoutsOption IsNot Nothing Then _
                        OtherApi.MyWindow1.ShowFlyout(flyoutsOption.Pos, flyoutsOption.Uri, flyoutsOption.TitleFlyout, flyoutsOption.Stretch, flyoutsOption.CustomWidth, flyoutsOption.IsReload)
                End If
            Else
                ' A close that did not come from the button forgets the whole chain.
                FlyoutsHistory.Clear()
            End If
        End If
    End Sub

    Public Shared Sub FlyoutsClose()
        ' This is the same step back as the button path, but when no earlier page remains the
        ' flyout is closed explicitly.
        If FlyoutsHistory.Any Then
            FlyoutsHistory.RemoveAt(FlyoutsHistory.Count - 1)
            Dim flyoutsOption = FlyoutsHistory.LastOrDefault
            If flyoutsOption IsNot Nothing Then _
                        OtherApi.MyWindow1.ShowFlyout(flyoutsOption.Pos, flyoutsOption.Uri, flyoutsOption.TitleFlyout, flyoutsOption.Stretch, flyoutsOption.CustomWidth, flyoutsOption.IsReload) _
            Else OtherApi.MyWindow1.Flyout1.IsOpen = False
        Else
            OtherApi.MyWindow1.Flyout1.IsOpen = False
        End If
    End Sub


    Public Shared ReadOnly Property Flyout1 As Flyout
        Get
            Return OtherApi.MyWindow1.Flyout1
        End Get
    End Property
End Class
