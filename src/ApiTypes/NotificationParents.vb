' Extends the post, comment, photo and video types with extra fields that appear on the objects a
' notification points to. Notification converts its raw parent JSON into parent_post only when its
' type is mention_comments, and each class here keeps every member of its base type.
Imports MicroVK.Api
Imports MicroVK.Attributes
Imports Newtonsoft.Json

#Region "parents"
Namespace ApiTypes
Public Class parent_post
    Inherits wall_post

    ''' <summary>
    ''' Information about the location
    ''' </summary>
    Public Property geo As Api.geo

    ''' <summary>
    ''' Copied post id
    ''' </summary>
    Public Property copy_post_id As Int32

End Class

Public Class parent_comment
    Inherits comment

    Public Property owner_id As Int32
    Public Property post As wall_post
    Public Property photo As photo
    Public Property video As video
    Public Property topic As String

End Class

Public Class parent_photo
    Inherits photo

    Public Property aid As Int32
    Public Property src As String
    Public Property src_big As String
    Public Property src_small As String
    Public Property created As String

End Class

Public Class parent_video
    Inherits video

    Public Property image As String
    Public Property image_medium As String

End Class
End Namespace
#End Region
