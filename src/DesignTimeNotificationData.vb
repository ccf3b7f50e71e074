''' <summary>
''' Declares an empty class with no members, fields or behavior.
''' </summary>
Class DesignTimeNotificationData
End Class
