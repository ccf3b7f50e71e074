''' <summary>
''' Proxy class 
''' </summary>
Public Class Proxy
    Public Sub New(ip As String, port As Integer, country As String)
        Me.ip = ip
        Me.port = port
        Me.country = country
    End Sub

    Public Sub New(ip As String, port As Integer)
        Me.ip = ip
        Me.port = port
    End Sub

    ''' <summary>
    ''' Represents a failed lookup: ip, port and country keep their defaults, and IpPortCountry
    ''' yields an empty string.
    ''' </summary>
    Public Sub New(exception As Exception)
        Me.exception = exception
    End Sub

    Public ip As String
    Public port As Integer
    Public country As String
    Public Property server As String
    Public Property exception As Exception

    Public ReadOnly Property IpPortCountry As String
        Get
            If exception Is Nothing Then
                Return $"{ip}:{port} ({country})"
            Else
                Return String.Empty
            End If
        End Get
    End Property

End Class
