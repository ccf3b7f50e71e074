' Declares MicroVKArray as an ArrayList subclass with no members of its own.
Option Strict On


Class MicroVKArray
    Inherits ArrayList
End Class
