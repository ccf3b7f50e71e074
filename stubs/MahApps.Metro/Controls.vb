' Stand-in for the MahApps.Metro library, which is not served here. Only the members the program
' calls, written from their callers: the side flyout, its position, the flip view and the text-box
' helper properties.
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input

<Assembly: Markup.XmlnsDefinition("http://metro.mahapps.com/winfx/xaml/controls", "MahApps.Metro.Controls")>

Namespace MahApps.Metro.Controls
    Public Enum Position
        Left
        Right
        Top
        Bottom
    End Enum

    ''' <summary>
    ''' A panel that slides over the window from one side: shown while IsOpen, with a header row
    ''' holding the title and a back button that closes it.
    ''' </summary>
    Public Class Flyout
        Inherits HeaderedContentControl

        Public Shared ReadOnly IsOpenProperty As DependencyProperty =
            DependencyProperty.Register("IsOpen", GetType(Boolean), GetType(Flyout),
                                        New FrameworkPropertyMetadata(False, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                      Sub(o, e) DirectCast(o, Flyout).OnIsOpenChanged()))
        Public Shared ReadOnly PositionProperty As DependencyProperty =
            DependencyProperty.Register("Position", GetType(Position), GetType(Flyout),
                                        New PropertyMetadata(Position.Left, Sub(o, e) DirectCast(o, Flyout).OnPositionChanged()))

        Public Event IsOpenChanged As RoutedEventHandler
        ''' <summary>Raised by the header's back button before the flyout closes itself.</summary>
        Public Event CloseButtonClick As RoutedEventHandler

        Public Property IsOpen As Boolean
            Get
                Return CBool(GetValue(IsOpenProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsOpenProperty, value)
            End Set
        End Property

        Public Property Position As Position
            Get
                Return CType(GetValue(PositionProperty), Position)
            End Get
            Set(value As Position)
                SetValue(PositionProperty, value)
            End Set
        End Property

        Public Sub New()
            ' Opening and closing only switch Visibility at once, with no slide animation as
            ' MahApps has.
            Visibility = Visibility.Collapsed
            Dim root As New FrameworkElementFactory(GetType(DockPanel))
            root.SetBinding(Panel.BackgroundProperty, New Data.Binding("Background") With {.RelativeSource = Data.RelativeSource.TemplatedParent})
            Dim header As New FrameworkElementFactory(GetType(DockPanel))
            header.SetValue(DockPanel.DockProperty, Dock.Top)
            Dim back As New FrameworkElementFactory(GetType(Button))
            back.SetValue(ContentControl.ContentProperty, "←")
            back.SetValue(MarginProperty, New Thickness(8))
            back.AddHandler(ButtonBase.ClickEvent, New RoutedEventHandler(AddressOf OnBackClick))
            Dim title As New FrameworkElementFactory(GetType(ContentPresenter))
            title.SetValue(ContentPresenter.ContentSourceProperty, "Header")
            title.SetValue(VerticalAlignmentProperty, VerticalAlignment.Center)
            header.AppendChild(back)
            header.AppendChild(title)
            Dim body As New FrameworkElementFactory(GetType(ContentPresenter))
            root.AppendChild(header)
            root.AppendChild(body)
            Template = New ControlTemplate(GetType(Flyout)) With {.VisualTree = root}
            OnPositionChanged()
        End Sub

        Private Sub OnBackClick(sender As Object, e As RoutedEventArgs)
            RaiseEvent CloseButtonClick(Me, e)
            If Not e.Handled Then IsOpen = False
        End Sub

        Private Sub OnIsOpenChanged()
            Visibility = If(IsOpen, Visibility.Visible, Visibility.Collapsed)
            RaiseEvent IsOpenChanged(Me, New RoutedEventArgs)
        End Sub

        Private Sub OnPositionChanged()
            Select Case Position
                Case Position.Left : HorizontalAlignment = HorizontalAlignment.Left : VerticalAlignment = VerticalAlignment.Stretch
                Case Position.Right : HorizontalAlignment = HorizontalAlignment.Right : VerticalAlignment = VerticalAlignment.Stretch
                Case Position.Top : HorizontalAlignment = HorizontalAlignment.Stretch : VerticalAlignment = VerticalAlignment.Top
                Case Position.Bottom : HorizontalAlignment = HorizontalAlignment.Stretch : VerticalAlignment = VerticalAlignment.Bottom
            End Select
        End Sub
    End Class

    ''' <summary>Shows one item at a time; the keys and the mouse wheel step through them.</summary>
    Public Class FlipView
        Inherits Selector

        Public Sub New()
            ' Only the selected item is drawn, with no previous and next buttons or banner, unlike
            ' the MahApps FlipView.
            Dim host As New FrameworkElementFactory(GetType(ContentPresenter))
            host.SetBinding(ContentPresenter.ContentProperty, New Data.Binding("SelectedItem") With {.RelativeSource = Data.RelativeSource.TemplatedParent})
            host.SetBinding(ContentPresenter.ContentTemplateProperty, New Data.Binding("ItemTemplate") With {.RelativeSource = Data.RelativeSource.TemplatedParent})
            Template = New ControlTemplate(GetType(FlipView)) With {.VisualTree = host}
            Focusable = True
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Key = Key.Left OrElse e.Key = Key.Right Then
                e.Handled = True
                Flip(If(e.Key = Key.Left, -1, 1))
            End If
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseWheelEventArgs)
            MyBase.OnMouseWheel(e)
            Flip(If(e.Delta > 0, -1, 1))
        End Sub

        Private Sub Flip(direction As Integer)
            Dim target = SelectedIndex + direction
            If target >= 0 AndAlso target < Items.Count Then SelectedIndex = target
        End Sub
    End Class

    ''' <summary>Attached text-box settings: a watermark, a search icon and a clear button.</summary>
    Public NotInheritable Class TextBoxHelper
        Public Shared ReadOnly WatermarkProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("Watermark", GetType(String), GetType(TextBoxHelper),
                                                New PropertyMetadata(Nothing, Sub(o, e) ShowWatermark(TryCast(o, TextBox))))
        Public Shared ReadOnly ShowSearchIconProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ShowSearchIcon", GetType(Boolean), GetType(TextBoxHelper))
        ''' <summary>
        ''' Only stored in this stub: no clear button is drawn, whereas MahApps shows one inside the
        ''' box that empties it.
        ''' </summary>
        Public Shared ReadOnly ClearTextButtonProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ClearTextButton", GetType(Boolean), GetType(TextBoxHelper))
        Public Shared ReadOnly ButtonCommandProperty As DependencyProperty =
            DependencyProperty.RegisterAttached("ButtonCommand", GetType(ICommand), GetType(TextBoxHelper),
                                                New PropertyMetadata(Nothing, Sub(o, e) HookCommand(TryCast(o, TextBox))))

        Public Shared Function GetWatermark(o As DependencyObject) As String
            Return CStr(o.GetValue(WatermarkProperty))
        End Function
        Public Shared Sub SetWatermark(o As DependencyObject, value As String)
            o.SetValue(WatermarkProperty, value)
        End Sub
        Public Shared Function GetShowSearchIcon(o As DependencyObject) As Boolean
            Return CBool(o.GetValue(ShowSearchIconProperty))
        End Function
        Public Shared Sub SetShowSearchIcon(o As DependencyObject, value As Boolean)
            o.SetValue(ShowSearchIconProperty, value)
        End Sub
        Public Shared Function GetClearTextButton(o As DependencyObject) As Boolean
            Return CBool(o.GetValue(ClearTextButtonProperty))
        End Function
        Public Shared Sub SetClearTextButton(o As DependencyObject, value As Boolean)
            o.SetValue(ClearTextButtonProperty, value)
        End Sub
        Public Shared Function GetButtonCommand(o As DependencyObject) As ICommand
            Return CType(o.GetValue(ButtonCommandProperty), ICommand)
        End Function
        Public Shared Sub SetButtonCommand(o As DependencyObject, value As ICommand)
            o.SetValue(ButtonCommandProperty, value)
        End Sub

        ''' <summary>The watermark shows as the tool tip; Enter runs the button command with the text box.</summary>
        Private Shared Sub ShowWatermark(box As TextBox)
            ' The watermark only becomes the tool tip here; MahApps draws it as placeholder text
            ' inside the empty box.
            If box IsNot Nothing Then box.ToolTip = GetWatermark(box)
        End Sub

        Private Shared Sub HookCommand(box As TextBox)
            If box Is Nothing Then Return
            RemoveHandler box.KeyDown, AddressOf OnKeyDown
            AddHandler box.KeyDown, AddressOf OnKeyDown
        End Sub

        ''' <summary>
        ''' The command runs on Enter with the text box as parameter; in MahApps it runs when the
        ''' button drawn inside the box is clicked.
        ''' </summary>
        Private Shared Sub OnKeyDown(sender As Object, e As KeyEventArgs)
            If e.Key <> Key.Enter Then Return
            Dim command = GetButtonCommand(DirectCast(sender, DependencyObject))
            If command IsNot Nothing AndAlso command.CanExecute(sender) Then command.Execute(sender)
        End Sub
    End Class
End Namespace
