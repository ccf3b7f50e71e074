' Declares a public class with no members of its own.
Imports FirstFloor.ModernUI.Windows.Controls
Imports MicroVK.Class.Messages
Imports MicroVK.Dialogs
Imports MicroVK.User_Controls

Public Class VKCommands

End Class
