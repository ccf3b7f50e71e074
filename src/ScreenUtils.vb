' Extension methods that convert between WPF device-independent units and device pixels using the
' transforms of the element's presentation source. When the element isn't connected to one, a
' temporary HwndSource is created and disposed just to read its transforms. The width and height
' helpers go through SizeToScreen with the other dimension set to 0.
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media
Imports System.Runtime.CompilerServices

Public Module ScreenUtils
 <Extension> Public Function HeightToScreen(ByVal element As FrameworkElement, ByVal height As Double) As Double
        Return SizeToScreen(element, New System.Windows.Size(0, height)).Height
    End Function

    <Extension> Public Function SizeFromScreen(
        ByVal element As FrameworkElement, ByVal s As System.Windows.Point) _
        As System.Windows.Point
        ' Maps device pixels back with TransformFromDevice; it takes and returns a Point.
        Dim source As System.Windows.PresentationSource = PresentationSource.FromVisual(element)
        If source IsNot Nothing Then
            Dim matrix As System.Windows.Media.Matrix = source.CompositionTarget.TransformFromDevice
            Return matrix.Transform(s)
        Else
            Using source2 As New HwndSource(New HwndSourceParameters())
                Dim matrix As System.Windows.Media.Matrix = source2.CompositionTarget.TransformFromDevice
                Return matrix.Transform(s)
            End Using
        End If
    End Function

    <Extension> Public Function SizeToScreen(
        ByVal element As FrameworkElement, ByVal s As System.Windows.Size) _
        As System.Windows.Size
        Dim source As System.Windows.PresentationSource = PresentationSource.FromVisual(element)
        If source IsNot Nothing Then
            Dim matrix As System.Windows.Media.Matrix = source.CompositionTarget.TransformToDevice
            ' Transforming a Vector ignores the matrix offset, so only scaling applies: at 144 DPI
            ' a width of 100 becomes 150.
            Return CType(matrix.Transform(CType(s, Vector)), System.Windows.Size)
        Else
            Using source2 As New HwndSource(New HwndSourceParameters())
                Dim matrix As System.Windows.Media.Matrix = source2.CompositionTarget.TransformToDevice
                Return CType(matrix.Transform(CType(s, Vector)), System.Windows.Size)
            End Using
        End If
    End Function

    <Extension> Public Function WidthToScreen(ByVal element As FrameworkElement, ByVal width As Double) As Double
        Return SizeToScreen(element, New System.Windows.Size(width, 0)).Width
    End Function
End Module
