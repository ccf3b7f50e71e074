' Stand-in for the FirstFloor.ModernUI library: the format string the program's XAML names
' from its converters namespace.
Namespace FirstFloor.ModernUI.Windows.Converters
    Public NotInheritable Class General
        ''' <summary>A binding's StringFormat that shows the value as a title: the value and a colon.</summary>
        Public Const TitleFromName_Colon As String = "{0}:"
    End Class
End Namespace
