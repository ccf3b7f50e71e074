' Links a Product to the ListBox that shows it and reports whether the product has stickers. Each
' evaluation stores the ListBox on the product and re-attaches the shared selection handler. It
' returns "stickers" when the product's stickers value is set and Nothing otherwise.
Imports System.Globalization
Imports System.Windows.Controls
Imports System.Windows.Data
Imports MicroVK.ApiTypes
Namespace Converter
Class ListBoxToProduct
    Implements IMultiValueConverter
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements IMultiValueConverter.Convert
        Dim it As Product = CType(values(0), Product)
        Dim ls = TryCast(values(1), ListBox)
        ' Without a ListBox in values(1), the product is left unlinked, but the stickers result is
        ' still returned.
        If Not ls Is Nothing Then
            it.ListBox1 = ls
            ' A RecentSmiles list box is filled from the settings' recent smiles only while its
            ' ItemsSource is still empty. The Loaded handler is therefore attached on the first
            ' evaluation only.
            If (it.type = "RecentSmiles" AndAlso it.ListBox1.ItemsSource Is Nothing) Then
                it.ListBox1.ItemsSource = OtherLib.SettingSystem.RecentSmiles
                AddHandler it.ListBox1.Loaded, AddressOf OtherLib.SettingSystem.SmilePopup1_Loaded
            End If
            ' Removing before adding keeps each evaluation for the same list box from attaching
            ' the handler again.
            RemoveHandler it.ListBox1.SelectionChanged, AddressOf OtherApi.ListBox1_SelectionChanged
            AddHandler it.ListBox1.SelectionChanged, AddressOf OtherApi.ListBox1_SelectionChanged
        End If
        If it.stickers Is Nothing Then
            Return Nothing
        Else
            Return "stickers"
        End If
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements IMultiValueConverter.ConvertBack
        Throw New NotSupportedException()
    End Function
End Class
End Namespace
