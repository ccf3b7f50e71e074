Friend Class ImagePath
    Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged

#Region "Public Properties"

    Public Property Path As String

    Private _title1 As String

    ''' <summary>
    ''' Only Title raises change notifications; bound views won't see later changes to Path, Status,
    ''' Response or IsDoc.
    ''' </summary>
    Public Property Title As String
        Get
            Return _title1
        End Get
        Set(value As String)
            _title1 = value
            OnPropertyChanged(NameOf(Title))
        End Set
    End Property

    Public Property Status As Boolean
    Public Property Response As ApiTypes.ResponseUploadServer
    Public Property IsDoc As Boolean

#End Region

End Class
