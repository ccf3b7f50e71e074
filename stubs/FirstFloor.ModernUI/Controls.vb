' Stand-in for the FirstFloor.ModernUI library: the window, frame, dialog and small controls the
' program uses, each doing its job in the plainest way.
Imports System.Text.RegularExpressions
Imports System.Windows.Documents
Imports System.Windows.Shapes
Imports FirstFloor.ModernUI.Windows.Navigation

Namespace FirstFloor.ModernUI.Windows.Controls
    ''' <summary>A window that shows the page its ContentSource names (through a ModernFrame bound to it).</summary>
    Public Class ModernWindow
        Inherits Window

        ''' <summary>
        ''' This window has no template or frame of its own, so ContentSource shows a page only when
        ''' its content binds a ModernFrame to it; the library's ModernWindow carries that frame,
        ''' with its menu and title links, in its own template.
        ''' </summary>
        Public Shared ReadOnly ContentSourceProperty As DependencyProperty =
            DependencyProperty.Register("ContentSource", GetType(Uri), GetType(ModernWindow),
                                        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault))

        Public Property ContentSource As Uri
            Get
                Return CType(GetValue(ContentSourceProperty), Uri)
            End Get
            Set(value As Uri)
                SetValue(ContentSourceProperty, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Shows the XAML page its Source names. A new address loads the page; an address that differs
    ''' only in its fragment (after #) keeps the page and hands it the fragment. Pages that implement
    ''' IContent are told of each step.
    ''' </summary>
    Public Class ModernFrame
        Inherits ContentControl

        Public Shared ReadOnly SourceProperty As DependencyProperty =
            DependencyProperty.Register("Source", GetType(Uri), GetType(ModernFrame),
                                        New FrameworkPropertyMetadata(Nothing, FrameworkPropertyMetadataOptions.BindsTwoWayByDefault,
                                                                      AddressOf OnSourceChanged))

        Public Property Source As Uri
            Get
                Return CType(GetValue(SourceProperty), Uri)
            End Get
            Set(value As Uri)
                SetValue(SourceProperty, value)
            End Set
        End Property

        Public Property ContentLoader As IContentLoader = New DefaultContentLoader

        Public Event Navigated As EventHandler(Of NavigationEventArgs)

        Private _loadedPage As String
        Private _isReverting As Boolean

        Private Shared Sub OnSourceChanged(o As DependencyObject, e As DependencyPropertyChangedEventArgs)
            DirectCast(o, ModernFrame).Navigate(CType(e.OldValue, Uri), CType(e.NewValue, Uri))
        End Sub

        ''' <summary>Splits "page#fragment" into its two parts; the fragment is Nothing when absent.</summary>
        Public Shared Function SplitFragment(uri As Uri, ByRef fragment As String) As String
            fragment = Nothing
            If uri Is Nothing Then Return Nothing
            Dim text = uri.OriginalString
            Dim index = text.IndexOf("#"c)
            If index < 0 Then Return text
            fragment = text.Substring(index + 1)
            Return text.Substring(0, index)
        End Function

        Private Async Sub Navigate(oldValue As Uri, newValue As Uri)
            If _isReverting Then Return
            Dim fragment As String = Nothing
            Dim page = SplitFragment(newValue, fragment)
            If page IsNot Nothing AndAlso page = _loadedPage AndAlso Content IsNot Nothing Then
                If fragment IsNot Nothing Then TryCast(Content, IContent)?.OnFragmentNavigation(New FragmentNavigationEventArgs With {.Fragment = fragment})
                Return
            End If

            Dim oldContent = TryCast(Content, IContent)
            If oldContent IsNot Nothing Then
                ' NavigationType is never set in this stub, so every handler sees New. The
                ' library's frame also reports Back and Refresh, and keeps a back history, which
                ' this stub does not.
                Dim cancelArgs As New NavigatingCancelEventArgs With {.Frame = Me, .Source = newValue}
                oldContent.OnNavigatingFrom(cancelArgs)
                If cancelArgs.Cancel Then
                    _isReverting = True
                    Source = oldValue
                    _isReverting = False
                    Return
                End If
                oldContent.OnNavigatedFrom(New NavigationEventArgs With {.Frame = Me, .Source = newValue})
            End If

            _loadedPage = page
            If page Is Nothing Then
                Content = Nothing
                Return
            End If
            ' Each navigation loads a new instance of the page here. The library's frame can keep
            ' loaded content alive and reuse it.
            Dim newContent = Await ContentLoader.LoadContentAsync(New Uri(page, UriKind.RelativeOrAbsolute), Threading.CancellationToken.None)
            If page <> _loadedPage Then Return ' a newer navigation won
            Content = newContent
            Dim args As New NavigationEventArgs With {.Frame = Me, .Source = newValue, .Content = newContent}
            TryCast(newContent, IContent)?.OnNavigatedTo(args)
            If fragment IsNot Nothing Then TryCast(newContent, IContent)?.OnFragmentNavigation(New FragmentNavigationEventArgs With {.Fragment = fragment})
            RaiseEvent Navigated(Me, args)
        End Sub
    End Class

    ''' <summary>A dialog window: its content above a row of the Buttons.</summary>
    Public Class ModernDialog
        Inherits Window

        ''' <summary>
        ''' Buttons has no default, so the button row stays empty until it is assigned; the
        ''' library's dialog starts with its Close button.
        ''' </summary>
        Public Shared ReadOnly ButtonsProperty As DependencyProperty =
            DependencyProperty.Register("Buttons", GetType(IEnumerable(Of Button)), GetType(ModernDialog))

        Public Property Buttons As IEnumerable(Of Button)
            Get
                Return CType(GetValue(ButtonsProperty), IEnumerable(Of Button))
            End Get
            Set(value As IEnumerable(Of Button))
                SetValue(ButtonsProperty, value)
            End Set
        End Property

        Public Sub New()
            SizeToContent = SizeToContent.WidthAndHeight
            WindowStartupLocation = WindowStartupLocation.CenterOwner
            Dim root As New FrameworkElementFactory(GetType(DockPanel))
            root.SetBinding(Panel.BackgroundProperty, New Data.Binding("Background") With {.RelativeSource = Data.RelativeSource.TemplatedParent})
            Dim buttonRow As New FrameworkElementFactory(GetType(ItemsControl))
            buttonRow.SetValue(DockPanel.DockProperty, Dock.Bottom)
            buttonRow.SetValue(HorizontalAlignmentProperty, HorizontalAlignment.Right)
            buttonRow.SetValue(MarginProperty, New Thickness(16))
            buttonRow.SetValue(ItemsControl.ItemsPanelProperty, New ItemsPanelTemplate(New FrameworkElementFactory(GetType(WrapPanel))))
            buttonRow.SetBinding(ItemsControl.ItemsSourceProperty, New Data.Binding("Buttons") With {.RelativeSource = Data.RelativeSource.TemplatedParent})
            Dim body As New FrameworkElementFactory(GetType(ContentPresenter))
            body.SetValue(MarginProperty, New Thickness(16))
            root.AppendChild(buttonRow)
            root.AppendChild(body)
            Template = New ControlTemplate(GetType(ModernDialog)) With {.VisualTree = root}
        End Sub
    End Class

    ''' <summary>A button that draws IconData when it has no other content.</summary>
    Public Class ModernButton
        Inherits Button

        Public Shared ReadOnly IconDataProperty As DependencyProperty =
            DependencyProperty.Register("IconData", GetType(Geometry), GetType(ModernButton),
                                        New PropertyMetadata(Nothing, Sub(o, e) DirectCast(o, ModernButton).ShowIcon()))

        Public Property IconData As Geometry
            Get
                Return CType(GetValue(IconDataProperty), Geometry)
            End Get
            Set(value As Geometry)
                SetValue(IconDataProperty, value)
            End Set
        End Property

        Private Sub ShowIcon()
            ' The icon takes the place of empty content, where the library's ModernButton draws it
            ' in a circle beside the content, so a button with text shows no icon.
            If Content IsNot Nothing AndAlso Not TypeOf Content Is Path Then Return
            Dim icon As New Path With {.Data = IconData, .Stretch = Stretch.Uniform, .Width = 12, .Height = 12}
            icon.SetBinding(Shape.FillProperty, New Data.Binding("Foreground") With {.Source = Me})
            Content = icon
        End Sub
    End Class

    ''' <summary>A busy indicator: an endless progress bar, hidden while not IsActive.</summary>
    Public Class ModernProgressRing
        Inherits ProgressBar

        Public Shared ReadOnly IsActiveProperty As DependencyProperty =
            DependencyProperty.Register("IsActive", GetType(Boolean), GetType(ModernProgressRing),
                                        New PropertyMetadata(True, Sub(o, e)
                                                                       Dim ring = DirectCast(o, ModernProgressRing)
                                                                       ring.IsIndeterminate = CBool(e.NewValue)
                                                                       ring.Visibility = If(CBool(e.NewValue), Visibility.Visible, Visibility.Hidden)
                                                                   End Sub))

        Public Property IsActive As Boolean
            Get
                Return CBool(GetValue(IsActiveProperty))
            End Get
            Set(value As Boolean)
                SetValue(IsActiveProperty, value)
            End Set
        End Property

        Public Sub New()
            IsIndeterminate = True
        End Sub
    End Class

    ''' <summary>A text block that shows BBCode: [b], [i], [u] and [url=…] spans over plain text.</summary>
    Public Class BBCodeBlock
        Inherits TextBlock

        Public Shared ReadOnly BBCodeProperty As DependencyProperty =
            DependencyProperty.Register("BBCode", GetType(String), GetType(BBCodeBlock),
                                        New PropertyMetadata(Nothing, Sub(o, e) DirectCast(o, BBCodeBlock).Render(CStr(e.NewValue))))

        Public Property BBCode As String
            Get
                Return CStr(GetValue(BBCodeProperty))
            End Get
            Set(value As String)
                SetValue(BBCodeProperty, value)
            End Set
        End Property

        ''' <summary>
        ''' Only b, i, u and url are matched. A tag such as the library's color or size is left in
        ''' the text as written.
        ''' </summary>
        Private Shared ReadOnly CodeTag As New Regex("\[(/?)(b|i|u|url)(?:=([^\]]*))?\]", RegexOptions.IgnoreCase)

        Private Sub Render(code As String)
            Inlines.Clear()
            If String.IsNullOrEmpty(code) Then Return
            Dim bold = 0, italic = 0, underline = 0
            Dim link As String = Nothing
            Dim position = 0
            For Each m As Match In CodeTag.Matches(code)
                AddRun(code.Substring(position, m.Index - position), bold, italic, underline, link)
                position = m.Index + m.Length
                Dim closing = m.Groups(1).Value = "/"
                Dim stepValue = If(closing, -1, 1)
                Select Case m.Groups(2).Value.ToLowerInvariant()
                    Case "b" : bold = Math.Max(0, bold + stepValue)
                    Case "i" : italic = Math.Max(0, italic + stepValue)
                    Case "u" : underline = Math.Max(0, underline + stepValue)
                    Case "url" : link = If(closing, Nothing, m.Groups(3).Value)
                End Select
            Next
            AddRun(code.Substring(position), bold, italic, underline, link)
        End Sub

        Private Sub AddRun(text As String, bold As Integer, italic As Integer, underline As Integer, link As String)
            If text.Length = 0 Then Return
            Dim run As New Run(text)
            If bold > 0 Then run.FontWeight = FontWeights.Bold
            If italic > 0 Then run.FontStyle = FontStyles.Italic
            If underline > 0 Then run.TextDecorations = System.Windows.TextDecorations.Underline
            Dim target As Uri = Nothing
            ' A link that is not an absolute URI shows as plain text. The library's block sends
            ' links through its link navigator, which can also open pages in a frame.
            If link IsNot Nothing AndAlso Uri.TryCreate(link, UriKind.Absolute, target) Then
                Dim hyperlink As New Hyperlink(run) With {.NavigateUri = target}
                AddHandler hyperlink.RequestNavigate, Sub(s, e) Process.Start(e.Uri.AbsoluteUri)
                Inlines.Add(hyperlink)
            Else
                Inlines.Add(run)
            End If
        End Sub
    End Class
End Namespace
