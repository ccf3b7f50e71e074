' Stand-in for the WPF assembly PresentationFramework, for the test run only: WPF does not run on Mono, and Mono
' refuses the reference assemblies, so this holds the named types (no members) that the program,
' the stubs and the tests refer to, so that classes holding such fields load. Each keeps the real
' kind (class, structure, enum …). Built delay-signed with the WPF public key (wpf.pub).

Namespace Microsoft.Win32
    ''' <summary>
    ''' CommonDialog, FileDialog, OpenFileDialog and SaveFileDialog each derive only from Object
    ''' here, so a SaveFileDialog cannot be assigned to a FileDialog variable.
    ''' </summary>
    Public Class CommonDialog
    End Class
    Public Class FileDialog
    End Class
    Public Class OpenFileDialog
    End Class
    Public Class SaveFileDialog
    End Class
End Namespace

Namespace System.ComponentModel
    Public Class DesignerProperties
    End Class
End Namespace

Namespace System.Windows
    Public Class Application
        ' Called by each generated InitializeComponent (a pop-up window the notifications hold): the
        ' view is not built here.
        Public Shared Sub LoadComponent(component As Object, resourceLocator As Uri)
        End Sub
    End Class
    Public Structure CornerRadius
        Private _value As Integer
    End Structure
    Public Class DataTemplate
    End Class
    Public Class ExceptionRoutedEventArgs
    End Class
    Public Class ExitEventArgs
    End Class
    Public Delegate Sub ExitEventHandler()
    ''' <summary>
    ''' DataContext and Tag are plain auto-properties that both start as Nothing, and a value set is
    ''' read back unchanged. There is no inheritance down a tree and no change event. Window below
    ''' does not inherit this class, so neither property exists on a Window.
    ''' </summary>
    Public Class FrameworkElement
        Public Property DataContext As Object
        Public Property Tag As Object
    End Class
    Public Class FrameworkElementFactory
    End Class
    Public Class FrameworkPropertyMetadata
    End Class
    Public Enum FrameworkPropertyMetadataOptions
        None
    End Enum
    Public Class FrameworkTemplate
    End Class
    Public Enum HorizontalAlignment
        None
    End Enum
    Public Class PropertyPath
    End Class
    Public Class ResourceDictionary
    End Class
    Public Class SizeChangedEventArgs
    End Class
    Public Delegate Sub SizeChangedEventHandler()
    Public Class StartupEventArgs
    End Class
    Public Delegate Sub StartupEventHandler()
    Public Class Style
    End Class
    Public Structure Thickness
        Private _value As Integer
    End Structure
    Public Enum VerticalAlignment
        None
    End Enum
    Public Class Window
        ''' <summary>
        ''' This property starts as Nothing. A caller must assign a TaskbarItemInfo before setting
        ''' ProgressValue through it, or a NullReferenceException follows.
        ''' </summary>
        Public Property TaskbarItemInfo As Shell.TaskbarItemInfo
    End Class
    Public Class WindowCollection
    End Class
    Public Enum WindowStartupLocation
        None
    End Enum
    Public Enum WindowState
        None
    End Enum
End Namespace

Namespace System.Windows.Controls
    ''' <summary>
    ''' None of the control classes inherits Control, FrameworkElement or UIElement, so a Button
    ''' cannot be passed where one of those types is expected.
    ''' </summary>
    Public Class Border
    End Class
    Public Class Button
    End Class
    Public Class Canvas
    End Class
    Public Class CheckBox
    End Class
    Public Class ComboBox
    End Class
    Public Class ContentControl
    End Class
    Public Class ContentPresenter
    End Class
    Public Class ContextMenu
    End Class
    Public Class ContextMenuEventArgs
    End Class
    Public Delegate Sub ContextMenuEventHandler()
    Public Class Control
    End Class
    Public Class ControlTemplate
    End Class
    Public Class DataGrid
    End Class
    Public Class DataTemplateSelector
    End Class
    Public Class Decorator
    End Class
    Public Enum Dock
        None
    End Enum
    Public Class DockPanel
    End Class
    Public Class Grid
    End Class
    Public Class HeaderedContentControl
    End Class
    Public Class HeaderedItemsControl
    End Class
    Public Class Image
    End Class
    Public Class ItemCollection
    End Class
    Public Class ItemContainerGenerator
    End Class
    Public Class ItemsControl
    End Class
    Public Class ItemsPanelTemplate
    End Class
    Public Class ItemsPresenter
    End Class
    Public Class ListBox
    End Class
    Public Class ListBoxItem
    End Class
    Public Class MediaElement
    End Class
    Public Class MenuItem
    End Class
    Public Enum Orientation
        None
    End Enum
    Public Class Panel
    End Class
    Public Class PasswordBox
    End Class
    Public Class ProgressBar
    End Class
    Public Class RadioButton
    End Class
    Public Class RichTextBox
    End Class
    Public Class ScrollChangedEventArgs
    End Class
    Public Delegate Sub ScrollChangedEventHandler()
    Public Class ScrollContentPresenter
    End Class
    Public Enum ScrollUnit
        None
    End Enum
    Public Class ScrollViewer
    End Class
    Public Class SelectionChangedEventArgs
    End Class
    Public Delegate Sub SelectionChangedEventHandler()
    Public Class StackPanel
    End Class
    Public Class StyleSelector
    End Class
    Public Class TabControl
    End Class
    Public Class TabItem
    End Class
    Public Class TextBlock
    End Class
    Public Class TextBox
    End Class
    Public Class TextChangedEventArgs
    End Class
    Public Delegate Sub TextChangedEventHandler()
    Public Class UIElementCollection
    End Class
    Public Class UserControl
    End Class
    Public Class VirtualizingPanel
    End Class
    Public Class VirtualizingStackPanel
    End Class
    Public Class WebBrowser
    End Class
    Public Class WrapPanel
    End Class
End Namespace

Namespace System.Windows.Controls.Primitives
    ''' <summary>
    ''' Like the controls, these primitives are unrelated to each other: ToggleButton does not
    ''' derive from ButtonBase, nor ScrollBar from RangeBase.
    ''' </summary>
    Public Class ButtonBase
    End Class
    Public Enum GeneratorStatus
        None
    End Enum
    ''' <summary>
    ''' An empty interface, so a class may implement it without adding any member.
    ''' </summary>
    Public Interface IScrollInfo
    End Interface
    Public Class Popup
    End Class
    Public Class RangeBase
    End Class
    Public Class ScrollBar
    End Class
    Public Class Selector
    End Class
    Public Class TextBoxBase
    End Class
    Public Class ToggleButton
    End Class
End Namespace

Namespace System.Windows.Data
    Public Class Binding
    End Class
    Public Class BindingBase
    End Class
    Public Class BindingExpressionBase
    End Class
    Public Class BindingOperations
    End Class
    Public Class CollectionView
    End Class
    Public Class CollectionViewSource
    End Class
    Public Interface IMultiValueConverter
        ''' <summary>
        ''' Unlike the other types, both converter interfaces keep their full members, because a
        ''' converter class that Implements one must name each method with this exact signature.
        ''' Globalization resolves to System.Globalization through the enclosing System namespace.
        ''' </summary>
        Function Convert(values As Object(), targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object
        Function ConvertBack(value As Object, targetTypes As Type(), parameter As Object, culture As Globalization.CultureInfo) As Object()
    End Interface
    Public Interface IValueConverter
        ''' <summary>
        ''' This ConvertBack returns one Object for one target type. The multi-value form above
        ''' returns an Object() against an array of target types.
        ''' </summary>
        Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object
        Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object
    End Interface
    Public Class RelativeSource
    End Class
End Namespace

Namespace System.Windows.Documents
    Public Class Block
    End Class
    Public Class BlockCollection
    End Class
    Public Class FlowDocument
    End Class
    Public Class Hyperlink
    End Class
    Public Class Inline
    End Class
    Public Class InlineCollection
    End Class
    Public Class Paragraph
    End Class
    Public Class Run
    End Class
    Public Class TextElement
    End Class
    ''' <summary>
    ''' The one type parameter gives the class arity 1, so TextElementCollection(Of Inline)
    ''' resolves, while the bare name without Of does not.
    ''' </summary>
    Public Class TextElementCollection(Of T0)
    End Class
    Public Class TextPointer
    End Class
    Public Class TextRange
    End Class
End Namespace

Namespace System.Windows.Interop
    ''' <summary>
    ''' System.Windows.Interop is opened again here, so types of one namespace come from both
    ''' assemblies. A full name declared in each would be ambiguous to code referencing both.
    ''' </summary>
    Public Class WindowInteropHelper
    End Class
End Namespace

Namespace System.Windows.Markup
    Public Interface IStyleConnector
    End Interface
End Namespace

Namespace System.Windows.Media.Animation
    Public Class Storyboard
    End Class
End Namespace

Namespace System.Windows.Navigation
    ''' <summary>
    ''' This delegate is parameterless, like every delegate in these files, so a handler method
    ''' taking a sender and event arguments cannot be bound to it with AddressOf.
    ''' </summary>
    Public Delegate Sub NavigatedEventHandler()
    Public Class NavigationEventArgs
    End Class
    Public Class RequestNavigateEventArgs
    End Class
    Public Delegate Sub RequestNavigateEventHandler()
End Namespace

Namespace System.Windows.Shapes
    ''' <summary>
    ''' Shapes.Path shares its simple name with System.IO.Path, so a file that imports both
    ''' namespaces must qualify Path.
    ''' </summary>
    Public Class Path
    End Class
    Public Class Rectangle
    End Class
    Public Class Shape
    End Class
End Namespace

Namespace System.Windows.Shell
    Public Class TaskbarItemInfo
        ''' <summary>
        ''' A plain Double that starts at 0. Nothing clamps it, so 1.5 is stored and read back as
        ''' 1.5.
        ''' </summary>
        Public Property ProgressValue As Double
    End Class
    ''' <summary>
    ''' Empty like the rest; in this namespace only TaskbarItemInfo carries a member.
    ''' </summary>
    Public Class WindowChrome
    End Class
End Namespace
