''' <summary>
''' Classes that receive a PubProxy JSON response. PubProxyData wraps a data array of Datum entries
''' plus a count, and each Datum nests a Support object. Support flags are integers rather than
''' booleans, referer is untyped, and speed and last_checked stay as text.
''' </summary>
Public Class Support
    Public Property https As Integer
    Public Property [get] As Integer
       Public Property post As Integer
       Public Property cookies As Integer
       Public Property referer As Object
       Public Property user_agent As Integer
       Public Property google As Integer
   End Class
   
   Public Class Datum
       Public Property ipPort As String
       Public Property ip As String
       Public Property port As Integer
       Public Property country As String
       Public Property last_checked As String
       Public Property proxy_level As String
       Public Property type As String
       Public Property speed As String
       Public Property support As Support
   End Class
   
   Public Class PubProxyData
       Public Property data As Datum()
       Public Property count As Integer
   End Class
