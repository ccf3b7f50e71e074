' SetDockAttachments raises change notifications and, when its list is assigned, splits it into a
' top list and a bottom list. Gifts, photos, stickers, videos, wall posts and gif documents go on
' top; everything else goes on the bottom. attachment holds one item: a slot for each payload
' kind, layout sizes, and a display string built by OtherApi.AttachmentToString.
Imports FirstFloor.ModernUI.Presentation
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiHelper

Namespace ApiTypes
    Public Class SetDockAttachments
        Inherits NotifyPropertyChanged
        ''' <summary>
        ''' Together with TopDocTypes, this decides which attachments go in the top list.
        ''' </summary>
        Private ReadOnly TopAttachmentTypes As AttachmentsTypes() = {
            AttachmentsTypes.gift,
            AttachmentsTypes.photo,
            AttachmentsTypes.sticker,
            AttachmentsTypes.video,
            AttachmentsTypes.wall
        }

        Private ReadOnly TopDocTypes As DocTypes() = {
            DocTypes.gif
        }

        Public Property attachments As List(Of attachment)
            Get
                Return _attachments
            End Get
            Set(value As List(Of attachment))
                ' AndAlso means doc.type is read only for doc items, but a doc item whose doc is
                ' Nothing would still throw. Assigning Nothing leaves both lists as Nothing.
                _topAttachment = If(value Is Nothing, Nothing, value.Where(Function(attachment) TopAttachmentTypes.Contains(attachment.type) OrElse (attachment.type = AttachmentsTypes.doc AndAlso TopDocTypes.Contains(attachment.doc.type))).ToList())
                ' This is the exact opposite of the top filter, so each item lands in one list
                ' with its order kept: [photo, gif doc, audio] gives top [photo, gif doc] and
                ' bottom [audio].
                _bottomAttachment = If(value Is Nothing, Nothing, value.Where(Function(attachment) Not TopAttachmentTypes.Contains(attachment.type) AndAlso (attachment.type <> AttachmentsTypes.doc OrElse Not TopDocTypes.Contains(attachment.doc.type))).ToList())
                _attachments = value
                ' On a Nothing list, value?.Count > 0 yields Nothing, which If treats as false, so
                ' the helper runs only on non-empty lists. It runs after both splits are stored,
                ' and the three notifications follow so bindings refresh.
                If value?.Count > 0 Then ProcessingAttachments(Me)
                OnPropertyChanged("attachments")
                OnPropertyChanged("TopAttachment")
                OnPropertyChanged("BottomAttachment")
            End Set
        End Property

        Public ReadOnly Property TopAttachment As List(Of attachment)
            Get
                Return _topAttachment
            End Get
        End Property

        Public ReadOnly Property BottomAttachment As List(Of attachment)
            Get
                Return _bottomAttachment
            End Get
        End Property

        Public ReadOnly Property AnyPhoto As Boolean?
            Get
                Return New Boolean?(False)
            End Get
        End Property

        Private _attachments As List(Of attachment)
        Private _topAttachment As List(Of attachment)
        Private _bottomAttachment As List(Of attachment)

    End Class

    Public Class attachment
        Public Property access_key As String
        Public Property optimized_preview As String
        Public isOld As Boolean
        Public Property type As AttachmentsTypes
        Public Property photo As photo
        Public Property video As video
        Public Property audio As audio
        Public Property link As link_vk
        Public Property sticker As sticker
        Public Property wall As wall_post
        Public Property wall_reply As comment
        Public Property doc As doc
        Public Property poll As poll
        Public Property gift As gift
        Public Property [call] As [call]

        Public Property Width As Double
        Public Property Height As Double
        Public Property ActualWidth As Double
        Public Property ActualHeight As Double

        Public ReadOnly Property typeString As String
            Get
                Return OtherApi.AttachmentToString(Me)
            End Get
        End Property
    End Class
End Namespace
