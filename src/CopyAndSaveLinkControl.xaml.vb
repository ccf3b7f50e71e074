' Shows one link with its file name, upper-case extension and an optional size, with buttons to
' open, copy or save it. Each of the four dependency properties has a change callback that writes
' the new value straight into a named element of the markup. Because of this, the display follows
' the value whether it comes from a binding, a style or the CLR wrapper. The buttons read Url and
' FileName when clicked, so they always use the current values.
Imports System.Windows

Public NotInheritable Class CopyAndSaveLinkControl
    Public Shared ReadOnly UrlProperty As DependencyProperty = DependencyProperty.Register(
        name:="Url",
        propertyType:=GetType(String),
        ownerType:=GetType(CopyAndSaveLinkControl),
        typeMetadata:=New PropertyMetadata(New PropertyChangedCallback(AddressOf CopyAndSaveLinkControl.OnUrlChanged)))

    ''' <summary>
    ''' Change callbacks run only when a value changes, so the default False never reaches the
    ''' callback; SizeGrid starts collapsed in the markup to match it.
    ''' </summary>
    Public Shared ReadOnly ShowSizeProperty As DependencyProperty = DependencyProperty.Register(
        name:="ShowSize",
        propertyType:=GetType(Boolean),
        ownerType:=GetType(CopyAndSaveLinkControl),
        typeMetadata:=New PropertyMetadata(New PropertyChangedCallback(AddressOf CopyAndSaveLinkControl.OnShowSizeChanged)))

    Public Shared ReadOnly FileNameProperty As DependencyProperty = DependencyProperty.Register(
        name:="FileName",
        propertyType:=GetType(Object),
        ownerType:=GetType(CopyAndSaveLinkControl),
        typeMetadata:=New PropertyMetadata(New PropertyChangedCallback(AddressOf CopyAndSaveLinkControl.OnFileNameChanged)))

    Public Shared ReadOnly SizeProperty As DependencyProperty = DependencyProperty.Register(
        name:="Size",
        propertyType:=GetType(Long),
        ownerType:=GetType(CopyAndSaveLinkControl),
        typeMetadata:=New PropertyMetadata(New PropertyChangedCallback(AddressOf CopyAndSaveLinkControl.OnSizeChanged)))

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Size gets the Long default of 0, and callbacks run only on a change. Because of this,
    ''' SizeTextBlock keeps its markup text until Size is set to a non-zero value.
    ''' </summary>
    Private Shared Sub OnSizeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        TryCast(d, CopyAndSaveLinkControl).SizeTextBlock.Text = CType(e.NewValue, Long).SizeSuffix(1)
    End Sub

    Private Shared Sub OnFileNameChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        Dim name = TryCast(e.NewValue, String)
        ' A null or empty name returns here and leaves FileNameBlock and ExtTextBlock showing
        ' their previous text.
        If name.IsNullOrEmpty Then Return

        ' For a path, only the last piece from SplitEx is shown, so a value such as
        ' docs/report.pdf displays as its final segment.
        If name.IndexOf("/", StringComparison.Ordinal) >= 0 Then
            name = name.SplitEx("/").LastOrDefault
        End If

        TryCast(d, CopyAndSaveLinkControl).FileNameBlock.Text = name
        If name.IndexOf(".", StringComparison.Ordinal) >= 0 Then

            ' The last dot-separated piece is the extension, so archive.tar.gz shows GZ. If that
            ' piece is empty, ExtTextBlock keeps its old text.
            Dim ext As String = name?.SplitEx(".").LastOrDefault
            If Not ext.IsNullOrEmpty Then
                TryCast(d, CopyAndSaveLinkControl).ExtTextBlock.Text = ext.ToUpper
            End If
        Else
            ' A name without a dot has no extension.
            TryCast(d, CopyAndSaveLinkControl).ExtTextBlock.Text = ""
        End If
    End Sub

    Private Shared Sub OnShowSizeChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        If CType(e.NewValue, Boolean) Then
            TryCast(d, CopyAndSaveLinkControl).SizeGrid.Visibility = Visibility.Visible
        Else
            TryCast(d, CopyAndSaveLinkControl).SizeGrid.Visibility = Visibility.Collapsed
        End If
    End Sub

    Private Shared Sub OnUrlChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)
        TryCast(d, CopyAndSaveLinkControl).TextBox1.Text = TryCast(e.NewValue, String)
    End Sub

    Private Sub OpenInBrowserButton_OnClick(sender As Object, e As RoutedEventArgs)
        Dim link As Uri = Nothing
        ' Only absolute http or https addresses reach Process.Start, which opens them with the
        ' default handler. Relative text, file paths and other schemes do nothing on click.
        If Uri.TryCreate(Url, UriKind.Absolute, link) AndAlso
           (link.Scheme = Uri.UriSchemeHttp OrElse link.Scheme = Uri.UriSchemeHttps) Then
            System.Diagnostics.Process.Start(link.AbsoluteUri)
        End If
    End Sub

    Private Sub CopyButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' Clearing first removes every format the clipboard held, so only the Url text remains
        ' afterwards.
        Clipboard.Clear()
        Clipboard.SetDataObject(Url)
    End Sub

    Private Sub SaveButton_OnClick(sender As Object, e As RoutedEventArgs)
        ' Each click opens a new DownloadControl window holding the current Url and FileName. This
        ' control keeps no reference to it.
        Dim downloadWindow As New DownloadControl() With {.Url = Url, .FileName = FileName}
        downloadWindow.Show()
    End Sub

    ''' <summary>
    ''' Bindings call GetValue and SetValue directly and skip these wrappers. Any logic tied to a
    ''' change therefore belongs in the static callbacks, not in these accessors.
    ''' </summary>
    Public Property Url As String
        Get
            Return DirectCast(GetValue(UrlProperty), String)
        End Get
        Set(value As String)
            SetValue(UrlProperty, value)
        End Set
    End Property

    Public Property ShowSize As Boolean
        Get
            Return DirectCast(GetValue(ShowSizeProperty), Boolean)
        End Get
        Set(value As Boolean)
            SetValue(ShowSizeProperty, value)
        End Set
    End Property

    Public Property FileName As String
        Get
            Return DirectCast(GetValue(FileNameProperty), String)
        End Get
        Set(value As String)
            SetValue(FileNameProperty, value)
        End Set
    End Property

    Public Property Size As Long
        Get
            Return DirectCast(GetValue(SizeProperty), Long)
        End Get
        Set(value As Long)
            SetValue(SizeProperty, value)
        End Set
    End Property
End Class
