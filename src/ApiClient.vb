' Keeps one process-wide VKClient in a shared field, created when the class is first used. Reading
' CurrentClient recreates it if it was set to Nothing. Assigning it raises StaticPropertyChanged
' so listeners on the static property can refresh. CurrentManagers reads through CurrentClient, so
' it always follows the client currently assigned.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices

Namespace Api.Ex.ApiClients
Public Class ApiClient
    Public Shared Event StaticPropertyChanged As PropertyChangedEventHandler


    Shared _currentClient As New VKClient()

    Public Shared Lang As String

    Public Shared Property CurrentClient As VKClient
        Get
            ' Recreating the client here raises no StaticPropertyChanged; only the setter
            ' notifies.
            If _currentClient Is Nothing Then _currentClient = New VKClient
            Return _currentClient
        End Get
        Set(value As VKClient)
            _currentClient = value
            NotifyStaticPropertyChanged()
        End Set
    End Property

    Public Shared ReadOnly Property CurrentManagers As VKManagers
        Get
            Return CurrentClient.Managers
        End Get
    End Property

    ''' <summary>
    ''' CallerMemberName fills in "CurrentClient" when this is called from that setter; the sender
    ''' is Nothing because the event is shared.
    ''' </summary>
    Private Shared Sub NotifyStaticPropertyChanged(<CallerMemberName> Optional propertyName As String = Nothing)
        RaiseEvent StaticPropertyChanged(Nothing, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class
End Namespace
