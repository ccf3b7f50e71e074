' Extension helpers for query-string parsing and building, lenient integer conversion, lookups
' that return a default instead of throwing, JSON and visual-tree utilities, file-size and
' file-name formatting, and resource-based translation. GetParameter relies on SplitEx, whose
' Split returns the whole string as element 0 when the delimiter is absent.
' ToUrlParameterWithRandom chains ToUrlParameter into AddRandomParameter.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Newtonsoft.Json
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media
Imports FirstFloor.ModernUI.Windows.Media
Imports System.Collections

Module MyExtension

    <Extension()>
    Public Function IsNullOrEmpty(s As String) As Boolean
        Return String.IsNullOrEmpty(s)
    End Function

    ''' <summary>
    ''' Uses "&amp;" as the separator if the fragment has one, else ",". It returns the URL-decoded
    ''' text after the first "name=" up to the next separator, so
    ''' "access_token=abc,expires_in=86400" with "expires_in" yields "86400". The search is a plain
    ''' substring match, so "id" also matches inside "uid=". Null or empty input, or no match, gives
    ''' an empty string.
    ''' </summary>
    <Extension()>
    Public Function GetParameter(fragment As String, name As String) As String
        If String.IsNullOrEmpty(fragment) OrElse String.IsNullOrEmpty(name) Then Return ""
        Dim delim = If(fragment.IndexOf("&", StringComparison.Ordinal) >= 0, "&", ",")
        If InStr(fragment, name & "=") > 0 Then
            Dim rest = SplitEx(fragment, name & "=")(1)
            Return NetHelper.UrlDecode(SplitEx(rest, delim)(0))
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Val reads the leading number and ignores the rest, so "12px" gives 12 and empty or
    ''' non-numeric text gives 0. CInt then rounds half to even, so "2.5" gives 2, and it throws on
    ''' values beyond the Integer range.
    ''' </summary>
    <Extension()>
    Public Function GetIntParameter(fragment As String, name As String) As Integer
        Return ToInt(GetParameter(fragment, name))
    End Function

    ''' <summary>
    ''' A missing key returns the type's default, Nothing or 0 for numbers, instead of throwing.
    ''' </summary>
    <Extension()>
    Public Function GetSafeValue(Of TKey, TValue)(dictionary As Dictionary(Of TKey, TValue), key As TKey) _
        As TValue
        Dim value As TValue = Nothing
        dictionary.TryGetValue(key, value)
        Return value
    End Function

    <Extension()>
    Public Function ToInt(a As String) As Integer
        Return CInt(Val(a))
    End Function

    <Extension()>
    Public Function ToInt(a As Boolean) As Integer
        Return If(a, 1, 0)
    End Function

    <Extension()>
    Public Function ToInt(a As Object) As Integer
        Return CInt(Val(a))
    End Function

    <Extension()>
    Public Function ToEmptyStringIfZero(a As Integer) As String
        Return If(a = 0, "", a.ToString())
    End Function

    ''' <summary>
    ''' Appends a rnd12 value from Rnd, rounded to 10 decimals, after "#" for a path ending in .xaml
    ''' and after "&amp;" otherwise.
    ''' </summary>
    <Extension()>
    Public Function AddRandomParameter(str As String) As String
        If str.EndsWith(".xaml", StringComparison.Ordinal) Then
            Return str & "#rnd12=" & Math.Round(CDbl(Rnd()), 10)
        Else
            Return str & "&rnd12=" & Math.Round(CDbl(Rnd()), 10)
        End If
    End Function

    ''' <summary>
    ''' An index outside 0 to Length - 1 yields the default of T rather than an exception.
    ''' </summary>
    <Extension()>
    Public Function GetSafeValue(Of T)(arr As T(), index As Integer) As T
        Dim value As T = Nothing
        If index >= 0 AndAlso index < arr.Length Then
            value = CType(arr.GetValue(index), T)
        End If
        Return value
    End Function

    <Extension()>
    Public Function GetVerticalOffset(list As ListBox, item As Object) As Double
        Dim container = DirectCast(list.ItemContainerGenerator.ContainerFromItem(item), UIElement)

        ' An item with no realized container, such as a virtualized item off screen, gives 0.
        If container Is Nothing Then Return 0.0

        Dim viewport = container.Ancestors.OfType(Of ScrollContentPresenter).FirstOrDefault()

        If viewport Is Nothing Then Return 0.0

        ' Chooses the element whose offsets are read. With content scrolling on, this is the
        ' presenter's content if it scrolls itself, else the items panel under an ItemsPresenter
        ' if that one does, else the presenter. With content scrolling off, it is the presenter.
        Dim scrollInfo As IScrollInfo = If(viewport.CanContentScroll,
            If(TryCast(viewport.Content, IScrollInfo),
               If(TryCast(FirstVisualChild(TryCast(viewport.Content, ItemsPresenter)), IScrollInfo), viewport)),
            viewport)

        Dim renderSize = container.RenderSize
        Dim elementOffset =
            container.TransformToVisual(CType(scrollInfo, UIElement)).Transform(New Point(renderSize.Width / 2, 0))
        elementOffset.Y += scrollInfo.VerticalOffset
        elementOffset.X += scrollInfo.HorizontalOffset
        If TypeOf scrollInfo Is StackPanel OrElse TypeOf scrollInfo Is VirtualizingStackPanel Then
            Dim index = CDbl(list.ItemContainerGenerator.IndexFromContainer(container)) + 0.5
            Dim panelOrientation = If(TypeOf scrollInfo Is StackPanel,
                CType(scrollInfo, StackPanel).Orientation,
                CType(scrollInfo, VirtualizingStackPanel).Orientation)
            If panelOrientation = Orientation.Horizontal Then
                elementOffset.X = index
            Else
                elementOffset.Y = index
            End If
        End If

        ' The result is the container's top edge in the scrolling element's coordinates plus that
        ' element's current VerticalOffset, or, for a vertical stacking panel, the item's index
        ' plus a half, as that panel scrolls by item.
        Return elementOffset.Y
    End Function


    Private Function FirstVisualChild(visual As DependencyObject) As DependencyObject
        If visual Is Nothing Then Return Nothing
        If VisualTreeHelper.GetChildrenCount(visual) = 0 Then Return Nothing
        Return VisualTreeHelper.GetChild(visual, 0)
    End Function

    <Extension()>
    Public Function UrlEncode(str As String) As String
        Return NetHelper.UrlEncode(str)
    End Function

    <Extension()>
    Public Function UrlDecode(str As String) As String
        Return NetHelper.UrlDecode(str)
    End Function

    <Extension()>
    Public Function Join(Of T)(values As List(Of T), separator As String) As String
        Return String.Join(separator, values)
    End Function

    ''' <summary>
    ''' Measures the block with no width limit (no wrapping) or with no limit at all (wrapping),
    ''' then compares the wanted width or height with the actual one. Before the first layout the
    ''' actual size is 0, so any text that needs space counts as trimmed.
    ''' </summary>
    <Extension()>
    Public Function IsTrimmed(tb As TextBlock) As Boolean
        If tb.TextWrapping = TextWrapping.NoWrap Then
            tb.Measure(New Size(Double.MaxValue, tb.ActualHeight))
            Return tb.DesiredSize.Width > tb.ActualWidth
        Else
            tb.Measure(New Size(Double.PositiveInfinity, Double.PositiveInfinity))
            Return tb.DesiredSize.Height > tb.ActualHeight
        End If
    End Function

    <Extension()>
    Public Function ToJson(Of T)(o As T) As String
        Return JsonConvert.SerializeObject(o)
    End Function

    ''' <summary>
    ''' Min is checked before max, so Clamp(5, 0, 3) gives 3 and Clamp(-1, 0, 3) gives 0. If min
    ''' exceeds max, values below min return min.
    ''' </summary>
    <Extension()>
    Public Function Clamp(Of T As IComparable(Of T))(val As T, min As T, max As T) As T
        If val.CompareTo(min) < 0 Then
            Return min
        End If
        If val.CompareTo(max) > 0 Then
            Return max
        End If
        Return val
    End Function

    <Extension()>
    Public Function ClampMin(Of T As IComparable(Of T))(val As T, min As T) As T
        If val.CompareTo(min) < 0 Then
            Return min
        End If
        Return val
    End Function

    ''' <summary>
    ''' Pairs with a null or empty value are skipped, values are URL-encoded but names are not, and
    ''' every pair ends with "&amp;". So {{"a","1"},{"b",""}} gives "a=", the encoded 1, and a
    ''' trailing "&amp;".
    ''' </summary>
    <Extension()>
    Public Function ToUrlParameter(args As String(,)) As String
        Dim param = ""
        For i = 0 To args.GetLength(0) - 1
            If Not String.IsNullOrEmpty(args(i, 1)) Then _
                param = $"{param}{args(i, 0)}={NetHelper.UrlEncode(args(i, 1))}&"
        Next
        Return param
    End Function

    <Extension()>
    Public Function ToUrlParameterWithRandom(args As String(,)) As String
        Return AddRandomParameter(ToUrlParameter(args))
    End Function

    ''' <summary>
    ''' The format takes decimalPlaces optional digits, so 2 builds "0.##".
    ''' </summary>
    <Extension()>
    Public Function SizeSuffix(value As Long, Optional decimalPlaces As Integer = 1) As String
        Return ByteSizeLib.ByteSize.FromBytes(value).ToString("0." & New String("#"c, decimalPlaces))
    End Function

    <Extension()>
    Public Function SizeSuffix(value As Integer, Optional decimalPlaces As Integer = 1) As String
        Return ByteSizeLib.ByteSize.FromBytes(value).ToString("0." & New String("#"c, decimalPlaces))
    End Function

    ''' <summary>
    ''' Maps by member name, not by number: the source value's name is parsed as T, and a name T
    ''' lacks returns T's zero value. An undefined source value prints as its number and so parses
    ''' to that number in T.
    ''' </summary>
    <Extension()>
    Public Function CastToEnum(Of T As Structure)(value As [Enum]) As T
        Dim Res As T = Nothing
        If [Enum].TryParse(value.ToString, Res) Then Return Res
        Return CType(Nothing, T)
    End Function

    <Extension()>
    Public Function CleanFileName(fileName As String) As String
        ' Each character that is invalid in a file name becomes "_", path separators included, so
        ' "a/b:c" gives "a_b_c".
        For Each ch In Path.GetInvalidFileNameChars()
            fileName = fileName.Replace(ch, "_")
        Next
        Return fileName
    End Function


    <Extension()>
    Function ToObservableCollection(Of T)(list As IEnumerable(Of T)) As ObjectModel.ObservableCollection(Of T)
        ' Nothing passes through as Nothing; otherwise the elements are copied into a new
        ' collection.
        If list Is Nothing Then Return Nothing
        Return New ObjectModel.ObservableCollection(Of T)(list)
    End Function

    <Extension()>
    Public Function ToJson(o As Object, formatting As Boolean) As String
        Return JsonConvert.SerializeObject(o, If(formatting, Newtonsoft.Json.Formatting.Indented, Newtonsoft.Json.Formatting.None))
    End Function

    <Extension()>
    Public Function ToVisibility(o As Boolean) As Visibility
        Return If(o, Visibility.Visible, Visibility.Collapsed)
    End Function

    <Extension()>
    Public Function SplitEx(expression As String, delimiter As String) As String()
        Return Split(expression, delimiter)
    End Function


    <Extension()>
    Public Function Translate(value As String) As String
        ' IgnoreCase is set on the shared resource manager on every call, so lookups ignore case.
        ' A missing key returns the unknown resource and is reported.
        My.Resources.ResourceManager.IgnoreCase = True
        Dim Res = My.Resources.ResourceManager.GetString(value)
        If IsNullOrEmpty(Res) Then
            Res = My.Resources.unknown
            MetricaManager.ReportError(New Exception("Не найден перевод строки: " & value))
        End If
        Return Res
    End Function

    <Extension()>
    Public Function Translate(value As [Enum]) As String
        Return Translate(value.ToString)
    End Function

End Module
