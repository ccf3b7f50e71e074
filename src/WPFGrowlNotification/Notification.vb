' GrowlNotification is the bindable model behind one notification card. Most setters skip equal
' values and raise PropertyChanged with the property's name, so bound views refresh. Content holds
' the displayed element, and IsUser, UserId and full_name read a NotificationModel from that
' element's DataContext. IsPinned also forwards the new state to the card once the card has
' attached itself through growParentContent.
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Presentation

Namespace WPFGrowlNotification
Public Class GrowlNotification
    Inherits NotifyPropertyChanged

    Public Property Type As Integer
    Private m_message As String
    Public Property Message As String
        Get
            Return m_message
        End Get
        Set(value As String)
            ' VB's string equality treats Nothing and "" as equal, so changing one to the other
            ' raises no notification.
            If m_message = value Then Return
            m_message = value
            OnPropertyChanged("Message")
        End Set
    End Property
    Private m_content As UIElement
    Public Property Content As UIElement
        Get
            Return m_content
        End Get
        Set(value As UIElement)
            ' There is no equality check here, so assigning the same element again still raises
            ' Content.
            m_content = value
            OnPropertyChanged("Content")
        End Set
    End Property
    Private m_id As Integer
    Public Property Id As Integer
        Get
            Return m_id
        End Get
        Set(value As Integer)
            If m_id = value Then Return
            m_id = value
            OnPropertyChanged("Id")
        End Set
    End Property

    Public Property ImageUrl() As String
        Get
            Return _mImageUrl
        End Get
        Set(ByVal value As String)
            If _mImageUrl = value Then Return
            _mImageUrl = value
            OnPropertyChanged("ImageUrl")
        End Set
    End Property
    Private _mImageUrl As String
    Private m_title As String
    Public Property Title As String
        Get
            Return m_title
        End Get
        Set(value As String)
            If m_title = value Then Return
            m_title = value
            OnPropertyChanged("Title")
        End Set
    End Property
    Private m_mytag As String
    Public Property MyTag As String
        Get
            Return m_mytag
        End Get
        Set(value As String)
            If m_mytag = value Then Return
            m_mytag = value
            OnPropertyChanged("MyTag")
        End Set
    End Property

    Private _isPinned As Boolean

    Public Property IsPinned As Boolean
        Get
            Return _isPinned
        End Get
        Set(value As Boolean)
            _isPinned = value
            ' If no card has attached yet, the null-conditional skips the call and only the stored
            ' flag changes.
            growParentContent?.Pin(value)
            OnPropertyChanged("IsPinned")
        End Set
    End Property

    ''' <summary>
    ''' The card that shows this notification; it sets itself here when it gets it as DataContext.
    ''' </summary>
    Public growParentContent As GrowNotificationContent

    ''' <summary>
    ''' True only when Content is a UserControl whose DataContext is a NotificationModel with a
    ''' nonzero user_id; the program's own notices carry user 0.
    ''' </summary>
    Public ReadOnly Property IsUser As Boolean
        Get
            Dim model = TryCast(TryCast(Content, UserControl)?.DataContext, MicroVKTypes.NotificationModel)
            If model IsNot Nothing Then
                Return model.user_id <> 0
            End If
            Return False
        End Get

    End Property

    Public ReadOnly Property full_name As String
        Get
            ' A program notice has user 0, so it returns "" without ever creating the converter.
            If (UserId <> 0) Then
                Return New Converter.ConverterNameGet().Convert(UserId, GetType(String), Nothing, Nothing).ToString
            End If
            Return ""
        End Get
    End Property
    Public ReadOnly Property UserId As Integer
        Get
            ' This accepts any FrameworkElement, while IsUser accepts only a UserControl, so
            ' UserId can be nonzero while IsUser is False. A missing Content or another
            ' DataContext type yields Nothing, which falls back to 0.
            Return If(TryCast(TryCast(Content, FrameworkElement)?.DataContext, MicroVKTypes.NotificationModel)?.user_id, 0)
        End Get
    End Property
End Class
End Namespace
