' Holds per-user notification choices plus name and photo fields, stored both as JSON and as a
' SQLite row keyed by Id. The two integer arrays go into JSON under short names but are excluded
' from the table. The table keeps them through ActiveString and NotActiveString instead. These
' join an array into a comma list and parse one back through the array setters.
Imports MicroVK.MyExtension
Imports Newtonsoft.Json
Imports SQLite
Imports System

Public Class NoticeSettings
    ''' <summary>
    ''' Serialized to JSON as "ignoreN" and skipped by SQLite, so its only database form is
    ''' NotActiveString.
    ''' </summary>
    <JsonProperty(PropertyName:="ignoreN"), Ignore> Public Property NotActiveNotifications As Integer()
        Get
            Return _notActiveNotifications
        End Get
        Set(value As Integer())
            ' The types are kept as given (41 stays 41), as NotificationsManager looks them up.
            _notActiveNotifications = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized to JSON as "favoriteN" and skipped by SQLite, so its only database form is
    ''' ActiveString.
    ''' </summary>
    <JsonProperty(PropertyName:="favoriteN"), Ignore> Public Property ActiveNotifications As Integer()
        Get
            Return _activeNotifications
        End Get
        Set(value As Integer())
            _activeNotifications = value
        End Set
    End Property

    Public Property Ignore As Boolean

    Public Property Favorite As Boolean

    ''' <summary>
    ''' One row per Id, so saving the same Id again targets the same row.
    ''' </summary>
    <PrimaryKey> Public Property Id As String

    Public Property ActiveString As String
        Get
            ' Each zero becomes an empty entry, and a comma is added only after a non-empty
            ' prefix. So {0,5,9} gives "5,9" and {5,0,9} gives "5,,9". A Nothing or empty array
            ' gives "".
            Return If(ActiveNotifications?.Any(), ActiveNotifications?.Select(Function(i)
                                                                                  If i = 0 Then
                                                                                      Return ""
                                                                                  End If
                                                                                  Return i.ToString()
                                                                              End Function)?.Aggregate(Function(joined, item) joined & If(joined.IsNullOrEmpty(), "", ",") & item), "")
        End Get
        Set(value As String)
            ' This assigns through ActiveNotifications, so values loaded from the database fill it.
            ActiveNotifications = value?.SplitEx(",").Select(Function(s) MyExtension.ToInt(s)).ToArray()
        End Set
    End Property

    Public Property NotActiveString As String
        Get
            Return If(NotActiveNotifications?.Any(), NotActiveNotifications?.Select(Function(i)
                                                                                        If i = 0 Then
                                                                                            Return ""
                                                                                        End If
                                                                                        Return i.ToString()
                                                                                    End Function)?.Aggregate(Function(joined, item) joined & If(joined.IsNullOrEmpty(), "", ",") & item), "")
        End Get
        Set(value As String)
            ' This assigns through NotActiveNotifications, so values loaded from the database fill it.
            NotActiveNotifications = value?.SplitEx(",").Select(Function(s) MyExtension.ToInt(s)).ToArray()
        End Set
    End Property

    Public Property photo As String

    Public Property first_name As String

    Public Property last_name As String

    ''' <summary>
    ''' Backing fields for the two array properties.
    ''' </summary>
    Private _notActiveNotifications() As Integer
    Private _activeNotifications() As Integer
End Class
