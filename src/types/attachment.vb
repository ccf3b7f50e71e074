' Splits an attachment list into a top group and a bottom group as it is assigned, then passes the
' owner to ApiHelper.ProcessingAttacments. The attachment class carries one attachment: its type
' tag, the payload matching that tag, and size values.
Namespace types
Public Class SetDockAttachments : Inherits FirstFloor.ModernUI.Presentation.NotifyPropertyChanged
    Private _attachments As List(Of attachment)
    ''' <summary>
    ''' Attachment types that go in the top group whatever their content.
    ''' </summary>
    Private ReadOnly TopAttachmentTypes As Api.Enums.AttachmentsTypes() = New Api.Enums.AttachmentsTypes() {Api.Enums.AttachmentsTypes.gift, Api.Enums.AttachmentsTypes.photo, Api.Enums.AttachmentsTypes.sticker, Api.Enums.AttachmentsTypes.video, Api.Enums.AttachmentsTypes.post}
    ''' <summary>
    ''' Document subtypes that also go on top; other documents go to the bottom.
    ''' </summary>
    Private ReadOnly TopDocTypes As Api.Enums.DocTypes() = New Api.Enums.DocTypes() {Api.Enums.DocTypes.gif}
    Public Property attachments As List(Of attachment)
        Set(value As List(Of attachment))
            ' A null list leaves both groups null. A doc attachment goes on top only if its doc
            ' subtype is listed, so a gif doc goes on top and any other doc goes below.
            _topAttachment = If(value IsNot Nothing, value.Where(Function(attachment) TopAttachmentTypes.Contains(attachment.type) OrElse (attachment.type = Api.Enums.AttachmentsTypes.doc AndAlso TopDocTypes.Contains(attachment.doc.type))).ToList, Nothing)
            ' Exact negation of the top test, so each attachment lands in one group, keeping list
            ' order.
            _bottomAttachment = If(value IsNot Nothing, value.Where(Function(attachment) Not TopAttachmentTypes.Contains(attachment.type) AndAlso (attachment.type <> Api.Enums.AttachmentsTypes.doc OrElse Not TopDocTypes.Contains(attachment.doc.type))).ToList, Nothing)
            _attachments = value
            ' Runs only after the list and both groups are stored, and is skipped for a null or
            ' empty list.
            If value?.Count > 0 Then
                ApiHelper.ProcessingAttacments(Me)
            End If
        End Set
        Get
            Return _attachments
        End Get
    End Property
    Private _topAttachment As List(Of attachment)
    Public ReadOnly Property TopAttachment As List(Of attachment)
        Get
            Return _topAttachment
        End Get
    End Property
    Private _bottomAttachment As List(Of attachment)
    Public ReadOnly Property BottomAttachment As List(Of attachment)
        Get
            Return _bottomAttachment
        End Get
    End Property
End Class
Public Class attachment
    Public isOld As Boolean
    Public Property access_key As String
    Public Property optimized_preview As String
    Public Property type As Api.Enums.AttachmentsTypes
    Public Property photo As photo
    Public Property video As video
    Public Property audio As audio
    Public Property link As linkvk
    Public Property sticker As sticker
    Public Property wall As wall_post
    Public Property doc As doc
    Public Property poll As poll
    Public Property gift As gift
    Public Property Width As Double
    Public Property Height As Double
    Public Property ActualWidth As Double
    Public Property ActualHeight As Double
    Public ReadOnly Property typeString As String
        Get
            Return OtherApi.AttachmentToString(type)
        End Get
    End Property
    Public Property wall_reply As comment
End Class
End Namespace
