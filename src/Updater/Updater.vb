' Base for the install-specific updaters; Check stores its result in UpdateInfo.
Imports System.Threading.Tasks

Namespace Updater
Public MustInherit Class Updater

    Public MustOverride Function Check(showUI As Boolean) As Task
    Public UpdateInfo As UpdateInformation

End Class
End Namespace
