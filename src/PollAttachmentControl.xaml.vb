' Shows a poll attachment and lets the user cast or withdraw one vote. A DataContext change caches
' the attachment and its poll, then UpdateView marks the answer whose id equals the poll's
' answer_id as selected. A click adds a vote when answer_id is 0, deletes it when the clicked
' answer is the current one, and otherwise sends nothing.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Public Class PollAttachmentControl
    Dim _poll As ApiTypes.poll
    Dim _attachment As ApiTypes.attachment

    Private Sub PollAttachmentControl_OnDataContextChanged(sender As Object, e As DependencyPropertyChangedEventArgs)
        _attachment = TryCast(DataContext, ApiTypes.attachment)
        _poll = _attachment?.poll
        UpdateView()
    End Sub

    Private Sub UpdateView()
        If _poll IsNot Nothing Then
            For Each answer In _poll.answers
                answer.IsSelected = answer.id = _poll.answer_id
            Next
            If _poll.answer_id > 0 Then
            End If
        End If
    End Sub

    Private Async Sub ButtonBase_OnClick(sender As Object, e As RoutedEventArgs)
        ' The radio button's Tag holds the answer id, read here from its text form.
        Dim answer_id = TryCast(sender, RadioButton).Tag.ToString.ToInt
        Dim isSuccess = False
        If _poll.answer_id = 0 Then
            Dim ret = Await Api.Ex.ApiClients.ApiClient.CurrentClient.Polls.AddVote(_poll.owner_id, _poll.id, answer_id, False)
            ' The answer_id changes only on a positive result, so a failed call keeps the old
            ' selection.
            If ret > 0 Then
                _poll.answer_id = answer_id
                isSuccess = True
            End If
        ElseIf answer_id = _poll.answer_id Then
            Dim ret = Await Api.Ex.ApiClients.ApiClient.CurrentClient.Polls.DeleteVote(_poll.owner_id, _poll.id, answer_id, False)
            If ret > 0 Then
                _poll.answer_id = 0
                isSuccess = True
            End If
        End If
        ' A click checks the radio button directly. Refresh rebuilds the items so IsChecked is
        ' read again from IsSelected, also after a vote that failed or was not sent.
        AnswersItemsControl.Items.Refresh()
        UpdateView()
    End Sub
End Class
