''' <summary>
''' Exposes the user32 DestroyIcon function, which frees an icon handle, to this assembly.
''' </summary>
NotInheritable Class NativeMethods
    Friend Declare Auto Function DestroyIcon Lib "user32.dll" (ByVal uType As IntPtr) As Boolean
End Class
