' Picks the WPF template for a chat message from the container's resources. Messages without an
' action get the list template, and service messages are matched by action type to a named
' template. Design mode, unmatched action types and invite-by-link all return Nothing, so no
' template is chosen.
Imports System.Windows.Controls
Imports System.Windows
Imports FirstFloor.ModernUI

Namespace DataTemplateSelectors
    Friend Class MessageDT
        Inherits DataTemplateSelector

        Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate

            Dim element As FrameworkElement = TryCast(container, FrameworkElement)

            ' Returning here, before the CType below, keeps design-time rendering away from that
            ' cast, which throws if the item is not a message.
            If ModernUIHelper.IsInDesignMode Then Return Nothing

            Dim message As ApiTypes.message = CType(item, ApiTypes.message)

            If message.action Is Nothing Then
                Return element.FindResource("SmallMessageListTemplate1")
            End If


            ' From here on, action is known to be non-null. Each branch maps one action type to a
            ' resource key, and TryCast gives Nothing if that resource is not a DataTemplate.
            If message.action?.type = Api.Enums.ChatActions.photo_update Then
                Return TryCast(element.FindResource("ChatPhotoUpdateAction"), DataTemplate)
            End If
            If message.action?.type = Api.Enums.ChatActions.photo_remove Then
                Return TryCast(element.FindResource("ChatPhotoRemoveAction"), DataTemplate)
            End If
            If message.action?.type = Api.Enums.ChatActions.chat_create Then
                Return TryCast(element.FindResource("ChatCreateAction"), DataTemplate)
            End If
            If message.action?.type = Api.Enums.ChatActions.title_update Then
                Return TryCast(element.FindResource("ChatTitleUpdateAction"), DataTemplate)
            End If

            If message.action?.type = Api.Enums.ChatActions.chat_invite_user Then
                Return TryCast(element.FindResource("ChatInviteUserAction"), DataTemplate)
            End If

            If message.action?.type = Api.Enums.ChatActions.chat_kick_user Then
                Return TryCast(element.FindResource("ChatKickUserAction"), DataTemplate)
            End If

            If message.action?.type = Api.Enums.ChatActions.pin_message Then
                Return TryCast(element.FindResource("ChatPinMessage"), DataTemplate)
            End If
            If message.action?.type = Api.Enums.ChatActions.unpin_message Then
                Return TryCast(element.FindResource("ChatUnpinMessage"), DataTemplate)
            End If

            If message.action?.type = Api.Enums.ChatActions.chat_invite_user_by_link Then
                Return Nothing
            End If

            Return Nothing
        End Function

    End Class

End Namespace
