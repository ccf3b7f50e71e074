' Plain holder for a place's id, title, type, country, city, address and showmap value. It has no
' validation and no change notification. Numeric ids stay 0 and strings stay Nothing until they
' are assigned.
Namespace ApiTypes
Public Class Geo
    Private _place_id As Integer

    Public Property place_id As Integer
        Get
            Return _place_id
        End Get
        Set(value As Integer)
            _place_id = value
        End Set
    End Property


    Private _title As String

    Public Property title As String
        Get
            Return _title
        End Get
        Set(value As String)
            _title = value
        End Set
    End Property


    Private _type As String

    Public Property type As String
        Get
            Return _type
        End Get
        Set(value As String)
            _type = value
        End Set
    End Property


    Private _country_id As Integer

    Public Property country_id As Integer
        Get
            Return _country_id
        End Get
        Set(value As Integer)
            _country_id = value
        End Set
    End Property


    Private _city_id As Integer

    Public Property city_id As Integer
        Get
            Return _city_id
        End Get
        Set(value As Integer)
            _city_id = value
        End Set
    End Property


    Private _address As String

    Public Property address As String
        Get
            Return _address
        End Get
        Set(value As String)
            _address = value
        End Set
    End Property


    ''' <summary>
    ''' showmap is kept as a String rather than a Boolean, so callers must interpret its text
    ''' themselves.
    ''' </summary>
    Private _showmap As String

    Public Property showmap As String
        Get
            Return _showmap
        End Get
        Set(value As String)
            _showmap = value
        End Set
    End Property
End Class
End Namespace
