Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' One open dialog: its message list, the typing line and its send box. It loads when first shown,
''' in a dialog tab (whose badge it keeps) or in a window of its own.
''' </summary>
Public Class DialogView
    Inherits UserControl
    Implements ComponentModel.INotifyPropertyChanged

    Public ReadOnly Property UserId As Integer
    Public ReadOnly Property ChatId As Integer
    Private ReadOnly _startMessageId As String
    Private _isLoaded As Boolean

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>The manager's record of this dialog, once its history has loaded.</summary>
    Public ReadOnly Property Dialog As Managers.MessagesManager.MicroVKDialog

    Public Sub New(userId As Integer, chatId As Integer, startMessageId As String)
        InitializeComponent()
        _UserId = userId
        _ChatId = chatId
        _startMessageId = startMessageId
        SendControl1.Type = SendControl.SendControlType.Messages
        SendControl1.UserId = userId
        SendControl1.ChatId = chatId
        DialogListBox.SendControl1 = SendControl1
    End Sub

    Private Async Sub DialogView_OnLoaded(sender As Object, e As RoutedEventArgs)
        If _isLoaded Then Return
        _isLoaded = True
        _Dialog = Await DialogListBox.LoadAsync(UserId, ChatId, TryCast(Parent, MyTabItem), _startMessageId)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(NameOf(Dialog)))
        If Dialog IsNot Nothing AndAlso ChatId = 0 Then Await Dialog.UpdateLastActivityAsync()
    End Sub
End Class
