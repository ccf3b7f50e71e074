' Data holder for a single notification: the source message, the sender and chat ids, a title,
' text, a tag and a date. It also carries an untyped extra value and an Index. It does not inherit
' a notifying base and its setters raise no change events, so edits made after the object is
' displayed are not announced.
Namespace MicroVKTypes
Public Class NotificationModel
    ''' <summary>
    ''' A public field rather than a property, unlike every other member here.
    ''' </summary>
    Public Index As Integer
    Private _Message As ApiTypes.message

    Public Property Message As ApiTypes.message
        Get
            Return _Message
        End Get
        Set(value As ApiTypes.message)
            _Message = value
        End Set
    End Property


    Private _type As Integer

    Public Property type As Integer
        Get
            Return _type
        End Get
        Set(value As Integer)
            _type = value
        End Set
    End Property


    Private _user_id As Integer

    Public Property user_id As Integer
        Get
            Return _user_id
        End Get
        Set(value As Integer)
            _user_id = value
        End Set
    End Property


    Private _chat_id As Integer

    Public Property chat_id As Integer
        Get
            Return _chat_id
        End Get
        Set(value As Integer)
            _chat_id = value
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


    Private _text As String

    Public Property text As String
        Get
            Return _text
        End Get
        Set(value As String)
            _text = value
        End Set
    End Property


    Private _tag As String

    Public Property tag As String
        Get
            Return _tag
        End Get
        Set(value As String)
            _tag = value
        End Set
    End Property


    ''' <summary>
    ''' The date is kept as ready-made text; it is not parsed or checked.
    ''' </summary>
    Private _date As String

    Public Property [date] As String
        Get
            Return _date
        End Get
        Set(value As String)
            _date = value
        End Set
    End Property


    ''' <summary>
    ''' my_tag can hold any object, so readers must cast it to whatever type the writer stored.
    ''' </summary>
    Private _my_tag As Object

    Public Property my_tag As Object
        Get
            Return _my_tag
        End Get
        Set(value As Object)
            _my_tag = value
        End Set
    End Property


End Class
End Namespace
