' Describes one purchasable item: its purchase, active and promoted flags, its title and base URL,
' and arrays of stickers and preview images.
Namespace ApiTypes
Public Class Product
    Public Property id As Integer
    Public Property type As String
    Public Property purchased As Boolean
    Public Property active As Boolean
    Public Property promoted As Boolean
    Public Property purchase_date As String
    Public Property title As String
    Public Property base_url As String
    Public Property stickers As sticker()
    Public Property previews As vk_image()
    ''' <summary>
    ''' Keeps a WPF ListBox reference alongside the data, which ties this type to the WPF assembly.
    ''' </summary>
    Public Property ListBox1 As System.Windows.Controls.ListBox

End Class
End Namespace
