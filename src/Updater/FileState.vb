Namespace Updater
''' <summary>How a file of an update differs from the installed one.</summary>
Public Enum FileState
    [New]
    Removed
    Conflicting
    Modified
    NotModified
End Enum
End Namespace
