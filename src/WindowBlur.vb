Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Interop

''' <summary>
''' Blurs what lies behind a window, as the acrylic themes show it (the accent policy of Windows 10,
''' set through user32's SetWindowCompositionAttribute), or turns that off.
''' </summary>
Public Module WindowBlur
    Private Const AccentDisabled As Integer = 0
    Private Const AccentEnableBlurBehind As Integer = 3
    Private Const AttributeAccentPolicy As Integer = 19

    <StructLayout(LayoutKind.Sequential)>
    Private Structure AccentPolicy
        Public AccentState As Integer
        Public AccentFlags As Integer
        Public GradientColor As Integer
        Public AnimationId As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure WindowCompositionAttributeData
        Public Attribute As Integer
        Public Data As IntPtr
        Public SizeOfData As Integer
    End Structure

    <DllImport("user32.dll")>
    Private Function SetWindowCompositionAttribute(hwnd As IntPtr, ByRef data As WindowCompositionAttributeData) As Integer
    End Function

    <Extension>
    Public Sub EnableBlur(window As Window)
        SetAccent(window, AccentEnableBlurBehind)
    End Sub

    <Extension>
    Public Sub DisableBlur(window As Window)
        SetAccent(window, AccentDisabled)
    End Sub

    ''' <summary>
    ''' A window without its handle yet (before SourceInitialized) is left as it is: the call fails
    ''' for the empty handle, and MicroVKGlowWindowBehavior calls again once the handle exists.
    ''' </summary>
    Private Sub SetAccent(window As Window, state As Integer)
        Dim accent As New AccentPolicy With {.AccentState = state}
        Dim size = Marshal.SizeOf(accent)
        Dim pointer = Marshal.AllocHGlobal(size)
        Try
            Marshal.StructureToPtr(accent, pointer, False)
            Dim data As New WindowCompositionAttributeData With {.Attribute = AttributeAccentPolicy, .Data = pointer, .SizeOfData = size}
            SetWindowCompositionAttribute(New WindowInteropHelper(window).Handle, data)
        Finally
            Marshal.FreeHGlobal(pointer)
        End Try
    End Sub
End Module
