' Gives the display name for a conversation: a chat's title, or the cached full name of a user
' peer. When that user is not cached, it gives the unknown resource. A parameter that converts to
' True uppercases whichever name is chosen.
Imports System.Globalization
Imports System.Windows.Data
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Imports MicroVK.ApiTypes
Imports MicroVK.Managers.MessagesManager
Namespace Converter
Class DialogGetName
    Implements IValueConverter

    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim cwm As conversation_with_message = CType(value, conversation_with_message)
        Dim dcv As conversation = cwm.conversation
        Dim name As String
        ' Every peer type other than chat is looked up in UserManager by the peer id.
        If Not (dcv.peer.type = peer_type.chat) Then
            If Not UserManager.Contains(dcv.peer.id) Then
                ' The parameter is used as a Boolean through late-bound conversion, so a Nothing
                ' parameter counts as False.
                If parameter Then
                    name = My.Resources.unknown.ToUpper()
                Else
                    name = My.Resources.unknown
                End If
            Else
                If parameter Then
                    name = (UserManager.GetUser(dcv.peer.id)?.full_name).ToUpper()
                Else
                    name = UserManager.GetUser(dcv.peer.id)?.full_name
                End If
            End If
        Else
            If parameter Then
                name = dcv.chat_settings.title.ToUpper()
            Else
                name = dcv.chat_settings.title
            End If
        End If
        Return name
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function

End Class
End Namespace
