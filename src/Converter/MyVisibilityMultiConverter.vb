Imports System.Globalization
Imports System.Windows
Imports System.Windows.Data

Namespace Converter
Class MyVisibilityMultiConverter : Implements IMultiValueConverter

    Public Function Convert(values As Object(), targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim converter = New MyVisibilityConverter()
        ' This fold is an AND over visibility. Visibility.Visible is 0, so a step is True only
        ' when both sides convert to Visible. After the first step the running value is a Boolean,
        ' which maps back as True to Visible; it is converted without the parameter, so "inverse"
        ' does not flip it. At least one value is required.
        Dim res = values.Aggregate(Function(o, o1) CByte(converter.Convert(o, targetType, If(o Is values(0), parameter, Nothing), culture)) = 0 AndAlso
                                                            CByte(converter.Convert(o1, targetType, parameter, culture)) = 0)

        ' The folded result is converted once more, so "inverse" applies both to each part and to
        ' the final result. A single value is converted only here.
        Return converter.Convert(res, targetType, parameter, culture)
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function


End Class

Class MyVisibilityConverter : Implements IValueConverter
    ''' <summary>
    ''' Collapsed for null, empty text, integer zero, doubles at or below zero, False and any array.
    ''' Wall posts and everything else are Visible.
    ''' </summary>
    Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.Convert
        Dim visibility As System.Windows.Visibility

        If value Is Nothing Then
            visibility = Visibility.Collapsed
        ElseIf value.ToString.Length = 0 Then
            visibility = Visibility.Collapsed
        ElseIf TypeOf value Is ApiTypes.wall_post Then
            visibility = Visibility.Visible
        ElseIf TypeOf value Is Integer AndAlso CInt(value) = 0 Then
            visibility = Visibility.Collapsed
        ElseIf TypeOf value Is Double AndAlso CDbl(value) <= 0 Then
            visibility = Visibility.Collapsed
        ElseIf TypeOf value Is Boolean AndAlso CBool(value) = False Then
            visibility = Visibility.Collapsed
        ElseIf TypeOf value Is Array Then
            visibility = Visibility.Collapsed
        Else
            visibility = Visibility.Visible
        End If

        ' "inverse" swaps Visible and Collapsed. This converter never returns Hidden.
        If If(parameter?.ToString, vbNullString) = "inverse" Then
            If (visibility = Visibility.Visible) Then
                visibility = Visibility.Collapsed
            Else
                visibility = Visibility.Visible
            End If
        End If

        Return visibility
    End Function

    Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class

End Namespace
