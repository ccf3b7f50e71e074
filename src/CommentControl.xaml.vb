' Code-behind for one comment in a comment list. Its like and reply buttons find the enclosing
' ControlComments and work through that parent's CommentSendControl. Like toggles a like on the
' comment's id. Reply loads the comment's author into the send control's settings and pre-fills
' its editor, so the next send answers that comment.
Imports System.Windows
Imports System.Windows.Controls
Imports MicroVK.CSharp.Controls

Public NotInheritable Class CommentControl

    Private Sub LikeButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim myComment = TryCast(DataContext, ApiTypes.comment)
        ' Comment ids are counted per wall (or photo) owner, so the like names that owner, not the
        ' comment's author.
        Dim comments = Me.ParentOfType(Of ControlComments)()
        ' Photo lists use photo_comment likes and every other list type uses plain comment likes.
        ' The owner id is read from the send control's settings, so those settings must already
        ' hold the owner.
        Api.Ex.ApiClients.ApiClient.CurrentClient.Likes.LikeToggle(myComment.likes, If(comments.type = Api.Enums.NewsTypes.photo, Api.Enums.LikeTypes.photo_comment, Api.Enums.LikeTypes.comment),
                                                                   comments.CommentSendControl.CommentSettings1.OwnerId, myComment.id)
    End Sub

    Private Sub ReplyButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim sendControl = Me.ParentOfType(Of ControlComments)()?.CommentSendControl
        Dim myComment = TryCast(DataContext, ApiTypes.comment)
        ' If any piece is missing (no ControlComments ancestor, no settings, or a DataContext that
        ' is not a comment), the click does nothing.
        If sendControl IsNot Nothing Then
            If sendControl.CommentSettings1 IsNot Nothing Then
                If myComment IsNot Nothing Then
                    sendControl.CommentSettings1.ReplyToComment = myComment.id
                    sendControl.CommentSettings1.FromId = myComment.from_id
                    sendControl.CommentSettings1.FromName = myComment.from_first_name
                    sendControl.CommentReplyUserNameRun.Text = myComment.from_name
                    ' Clearing first means any draft in the editor is replaced by the address: the
                    ' author's first name followed by a comma and a space.
                    sendControl.SRichTextBox1.Document.Blocks.Clear()
                    sendControl.SRichTextBox1.Document.Blocks.Add(New System.Windows.Documents.Paragraph(New System.Windows.Documents.Run(myComment.from_first_name & ", ")))
                    sendControl.SRichTextBox1.Focus()
                    ' The caret moves to the document end after focusing, so typing continues
                    ' right after the pre-filled name.
                    sendControl.SRichTextBox1.CaretPosition = sendControl.SRichTextBox1.CaretPosition.DocumentEnd
                    ' Shows the reply banner, whose run was given the author's full name above.
                    sendControl.CommentReplyGrid.Visibility = Windows.Visibility.Visible
                End If
            End If
        End If
    End Sub

End Class
