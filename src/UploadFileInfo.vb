''' <summary>
''' One file in the send box's upload queue: where it is, its shown name and progress, and the
''' attachment it became ("photo12_345") once uploaded and saved.
''' </summary>
Friend Class UploadFileInfo
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged

#Region "Public Properties"

    Public Property Path As String

    Private _name As String

    ''' <summary>
    ''' Only Name and ProgressValue raise change notifications; bound views won't see later changes
    ''' to the other members.
    ''' </summary>
    Public Property Name As String
        Get
            Return If(_name, IO.Path.GetFileName(Path))
        End Get
        Set(value As String)
            _name = value
            OnPropertyChanged(NameOf(Name))
        End Set
    End Property

    Private _progressValue As Integer
    Public Property ProgressValue As Integer
        Get
            Return _progressValue
        End Get
        Set(value As Integer)
            _progressValue = value
            OnPropertyChanged(NameOf(ProgressValue))
        End Set
    End Property

    Public Property Status As Boolean
    Public Property Response As ApiTypes.ResponseUploadServer
    Public Property IsDoc As Boolean
    Public Property IsLoading As Boolean
    Public Property IsDone As Boolean
    Public Property IsError As Boolean
    Public Property ErrorMessage As String
    Public Property Attachment As String

#End Region

End Class
