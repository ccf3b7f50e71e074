Namespace ApiTypes
Public Class topic
    Public Property id As Integer
    Public Property title As String
    Public Property created As String
    Public Property created_by As String
    Public Property updated As String
    Public Property updated_by As String
    Public Property is_closed As Integer
    Public Property is_fixed As Integer
    Public Property comments As Integer
    Public Property first_comment As String
    Public Property last_comment As String
End Class

Public Class FriendListItem
    Public Property name As String
    Public Property id As Integer
End Class

''' <summary>
''' Holds one dialog list together with the tab and list box that display it, so the unread setter
''' can update the tab directly.
''' </summary>
Public Class vk_list
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged
    Public Property count As Integer
    Public Property unread() As Integer
        Get
            Return _unread
        End Get
        Set(ByVal Value As Integer)
            If DialogTabItem IsNot Nothing Then
                If Value > 0 Then
                    DialogTabItem.Unread = "+" & Value
                    DialogTabItem.Title = DialogTabItem.RawTitle & " (+" & Value & ")"
                Else
                    DialogTabItem.Unread = "0"
                    Value = 0
                    DialogTabItem.Title = DialogTabItem.RawTitle
                End If
            End If
            _unread = Value
        End Set
    End Property
    Dim _unread As Integer
    Public Property items As ObjectModel.ObservableCollection(Of message)
    Public Property conversations() As Api.conversation()
        Get
            Return _conversations
        End Get
        Set(ByVal Value As Api.conversation())
            Me._conversations = Value
            conversation = Value.FirstOrDefault
        End Set
    End Property
    Dim _conversations As Api.conversation()
    Public Property conversation As Api.conversation
    Public Property profiles() As user()
    Public Property groups() As group()
    Public Property DialogTabItem As MyTabItem
    Public Property ListBoxDialog As System.Windows.Controls.ListBox
End Class

Public Class fwd_message
    Inherits message
End Class
End Namespace
