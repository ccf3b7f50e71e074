' Wraps the polls methods of the VK API for adding a vote, deleting a vote and reading a poll by
' id. Each async method builds a name-to-value parameter table from its arguments and awaits
' MicroVkApi.GetResponse with the API method name, typing the result as Integer or poll. All three
' methods send owner_id, poll_id and is_board the same way and pass the same trailing False, 0
' arguments, so they stay consistent with one another.
Imports MicroVK.ApiTypes
Namespace Api
''' <summary>
''' https://vk.com/dev/polls
''' </summary>
Partial Public Class Polls
    Inherits Ex.ApiClients.VkClientBase
    ''' <summary>
    ''' https://vk.com/dev/polls.addVote
    ''' </summary>
    Public Async Function AddVote(owner_id As Integer, poll_id As Integer, answer_id As Integer, Optional is_board As Boolean = False) As Task(Of Integer)
        ' The Integer response is returned as given. Only owner_id goes through
        ' ToEmptyStringIfZero; the other ids use plain ToString, and ToVKInt converts is_board.
        Return Await MicroVkApi.GetResponse(Of Integer)("polls.addVote", {
                                                    {"owner_id", owner_id.ToEmptyStringIfZero},
                                                    {"poll_id", poll_id.ToString},
                                                    {"answer_id", answer_id.ToString},
                                                    {"is_board", is_board.ToVKInt}}, False, 0)
    End Function
    ''' <summary>
    ''' https://vk.com/dev/polls.deleteVote
    ''' </summary>
    Public Async Function DeleteVote(owner_id As Integer, poll_id As Integer, answer_id As Integer, Optional is_board As Boolean = False) As Task(Of Integer)
        ' Sends the same parameters as AddVote, so withdrawing a vote needs the same owner,
        ' poll and answer ids.
        Return Await MicroVkApi.GetResponse(Of Integer)("polls.deleteVote", {
                                                    {"owner_id", owner_id.ToEmptyStringIfZero},
                                                    {"poll_id", poll_id.ToString},
                                                    {"answer_id", answer_id.ToString},
                                                    {"is_board", is_board.ToVKInt}}, False, 0)
    End Function
    ''' <summary>
    ''' https://vk.com/dev/polls.getById
    ''' </summary>
    Public Async Function GetById(owner_id As Integer, poll_id As Integer, Optional is_board As Boolean = False) As Task(Of poll)
        ' The result is read into the poll type. This call takes no answer_id, so only owner, poll
        ' and board flag are sent.
        Return Await MicroVkApi.GetResponse(Of poll)("polls.getById", {
                                                    {"owner_id", owner_id.ToEmptyStringIfZero},
                                                    {"poll_id", poll_id.ToString},
                                                    {"is_board", is_board.ToVKInt}}, False, 0)
    End Function
End Class
End Namespace
