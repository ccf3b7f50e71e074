' Stand-in for the WPF assembly PresentationCore, for the test run only: WPF does not run on Mono, and Mono
' refuses the reference assemblies, so this holds the named types (no members) that the program,
' the stubs and the tests refer to, so that classes holding such fields load. Each keeps the real
' kind (class, structure, enum …). Built delay-signed with the WPF public key (wpf.pub).

Namespace System.Windows
    ''' <summary>
    ''' Each type is declared with only what the loader needs to resolve its name. A class with no
    ''' members still gets the implicit public parameterless constructor, so New Clipboard()
    ''' compiles.
    ''' </summary>
    Public Class Clipboard
    End Class
    Public Structure Duration
        ''' <summary>
        ''' Visual Basic rejects a structure with no instance field or event, so this private
        ''' Integer gives Duration a member. The same holds for each structure below whose only
        ''' field is _value.
        ''' </summary>
        Private _value As Integer
    End Structure
    Public Structure FontStyle
        Private _value As Integer
    End Structure
    Public Class FontStyles
    End Class
    Public Structure FontWeight
        Private _value As Integer
    End Structure
    Public Class FontWeights
    End Class
    Public Interface IInputElement
    End Interface
    Public Class PresentationSource
    End Class
    Public Class RoutedEvent
    End Class
    Public Class RoutedEventArgs
    End Class
    ''' <summary>
    ''' Declared with no parameters, because only the type name has to resolve for fields and events
    ''' of this type to load. No sender or event arguments can be passed through it.
    ''' </summary>
    Public Delegate Sub RoutedEventHandler()
    Public Enum SizeToContent
        ''' <summary>
        ''' A single member keeps the enum legal. None is 0, the value an unset field of this type
        ''' holds.
        ''' </summary>
        None
    End Enum
    Public Class TextDecorationCollection
    End Class
    Public Class TextDecorations
    End Class
    Public Enum TextTrimming
        None
    End Enum
    Public Enum TextWrapping
        None
    End Enum
    Public Class UIElement
    End Class
    Public Enum Visibility
        None
    End Enum
End Namespace

Namespace System.Windows.Input
    Public Class CommandManager
    End Class
    Public Class KeyEventArgs
    End Class
    Public Delegate Sub KeyEventHandler()
    Public Class Keyboard
    End Class
    Public Class MouseButtonEventArgs
    End Class
    Public Delegate Sub MouseButtonEventHandler()
    Public Class MouseEventArgs
    End Class
    Public Delegate Sub MouseEventHandler()
    Public Class MouseWheelEventArgs
    End Class
End Namespace

Namespace System.Windows.Interop
    Public Class HwndSource
    End Class
    Public Structure HwndSourceParameters
        Private _value As Integer
    End Structure
    Public Class HwndTarget
    End Class
End Namespace

Namespace System.Windows.Media
    Public Class Brush
    End Class
    Public Class BrushConverter
    End Class
    Public Class Brushes
    End Class
    Public Structure Color
        Private _value As Integer
        Public Property R As Byte
        Public Property G As Byte
        Public Property B As Byte
        ''' <summary>
        ''' The alpha argument is never read. FromArgb(128, 10, 20, 30) gives R = 10, G = 20, B =
        ''' 30, and _value stays 0.
        ''' </summary>
        Public Shared Function FromArgb(a As Byte, r As Byte, g As Byte, b As Byte) As Color
            Return New Color With {.R = r, .G = g, .B = b}
        End Function
    End Structure
    Public Class ColorConverter
        ''' <summary>
        ''' The string is ignored and a default Color comes back boxed. Any input yields R = G = B =
        ''' 0, and callers must cast or unbox the result to Color.
        ''' </summary>
        Public Shared Function ConvertFromString(value As String) As Object
            Return New Color
        End Function
    End Class
    Public Class CompositionTarget
    End Class
    Public Class DrawingContext
    End Class
    Public Class GeneralTransform
    End Class
    Public Class Geometry
    End Class
    Public Class ImageSource
    End Class
    Public Class ImageSourceConverter
    End Class
    Public Class MediaPlayer
    End Class
    Public Class Pen
    End Class
    Public Class ScaleTransform
    End Class
    Public Class SolidColorBrush
        Inherits Brush
        ''' <summary>
        ''' The color argument is not kept. Inheriting Brush lets the new brush be stored wherever a
        ''' Brush is expected.
        ''' </summary>
        Public Sub New(color As Color)
        End Sub
    End Class
    Public Class StreamGeometry
    End Class
    Public Class StreamGeometryContext
    End Class
    Public Enum Stretch
        None
    End Enum
    Public Class Transform
    End Class
    Public Class Visual
    End Class
    Public Class VisualTreeHelper
    End Class
End Namespace

Namespace System.Windows.Media.Animation
    Public Class DoubleAnimation
    End Class
    Public Class Timeline
    End Class
    Public Class TimelineCollection
    End Class
    Public Class TimelineGroup
    End Class
End Namespace

Namespace System.Windows.Media.Imaging
    Public Enum BitmapCacheOption
        None
    End Enum
    Public Class BitmapImage
    End Class
    Public Class BitmapSource
    End Class
End Namespace
