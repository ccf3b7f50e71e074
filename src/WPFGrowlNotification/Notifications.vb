' Bindable notification list that adds nothing beyond ObservableCollection's change notifications.
Imports System.Collections.ObjectModel

Namespace WPFGrowlNotification
    Public Class Notifications
        Inherits ObservableCollection(Of GrowlNotification)
    End Class

End Namespace
