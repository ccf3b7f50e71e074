''' <summary>
''' Classes that receive one GimmeProxy JSON response. GimmeProxyData is the root, and Websites and
''' OtherProtocols are nested objects. Property names match the JSON keys, so renaming one silently
''' leaves that value at its default. user_agent carries an explicit Newtonsoft mapping because its
''' key contains a hyphen. OtherProtocols declares no members, so that object's contents are
''' dropped.
''' </summary>
Public Class Websites

    Public Property example As Boolean
    Public Property google As Boolean
    Public Property amazon As Boolean
    Public Property yelp As Boolean
    Public Property google_maps As Boolean

End Class

Public Class OtherProtocols

End Class

Public Class GimmeProxyData
    Public Property supportsHttps As Boolean
    Public Property protocol As String
    Public Property ip As String
    Public Property port As Integer
    Public Property [get] As Boolean
    Public Property post As Boolean
    Public Property cookies As Boolean
    Public Property referer As Boolean
    <Newtonsoft.Json.JsonProperty(PropertyName:="user-agent")>
    Public Property user_agent As Boolean
    Public Property anonymityLevel As Integer
    Public Property websites As Websites
    Public Property country As String
    Public Property tsChecked As Integer
    Public Property curl As String
    Public Property ipPort As String
    Public Property type As String
    Public Property speed As Double
    Public Property otherProtocols As OtherProtocols
End Class
