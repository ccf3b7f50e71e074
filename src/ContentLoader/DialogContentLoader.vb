' Loads dialog content by reusing ModernUI's DefaultContentLoader without changes.
Imports FirstFloor.ModernUI.Windows

Namespace ContentLoader
Public Class DialogContentLoader
    Inherits DefaultContentLoader
End Class
End Namespace
