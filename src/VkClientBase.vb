' Base class for helpers that hold a VKClient reference. MicroVkApi and Managers simply forward to
' that client, so Client must be assigned before either is read, or the read throws a
' NullReferenceException.
Imports FirstFloor.ModernUI.Presentation

Namespace Api.Ex.ApiClients
''' <summary>
'''  Класс реализации некоторых элементов базового класса <see cref="VKClient"/>
''' </summary>
Public Class VkClientBase
    Inherits NotifyPropertyChanged

    Public ReadOnly Property MicroVkApi As MicroVkApi
        Get
            Return Client.MicroVkApi
        End Get
    End Property

    Public ReadOnly Property Managers As VKManagers
        Get
            Return Client.Managers
        End Get
    End Property


    Private _Client As VKClient
    Public Property Client As VKClient
        Get
            Return _Client
        End Get
        Set(value As VKClient)
            _Client = value
        End Set
    End Property
End Class
End Namespace
