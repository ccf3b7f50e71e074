' Holds a poll as plain settable properties, with answers as an array and anonymous kept as an
' integer.
Imports MicroVK.Api.Enums

Namespace ApiTypes
Public Class poll
    Public Property answer_id As Integer
    Public Property answers As answer()
    Public Property created As Integer
    Public Property id As Integer
    Public Property owner_id As Integer
    Public Property question As String
    Public Property votes As Integer
    Public Property anonymous As Integer
End Class
End Namespace
