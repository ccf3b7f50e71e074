Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class SmilePopupControl
    ''' <summary>The smiles of the "MicroVKSmiles" tab.</summary>
    Public Shared ReadOnly Property MicroVKSmiles As String() = {
        "😀", "😃", "😄", "😁", "😆", "😅", "😂", "🙂", "😉", "😊", "😇", "😍", "😘", "😋", "😜", "😎",
        "🤔", "😐", "😏", "😒", "🙄", "😔", "😢", "😭", "😡", "😱", "😴", "😷", "👍", "👎", "👌", "👏",
        "🙏", "💪", "❤", "💔", "🔥", "🎉", "🌹", "☕"}

    Private _isInit As Boolean
    Private Async Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        ' Loaded can fire again each time the popup is shown; this flag keeps the tabs from being
        ' added twice.
        If _isInit Then Return
        _isInit = True
        Await OtherLib.SettingSystem.UpdateRecentSmiles()
        'Иконки в панели
        OtherLib.SettingSystem.RecentSmilesProducts = New ApiTypes.Product With {.type = "RecentSmiles"}
        AddProduct(OtherLib.SettingSystem.RecentSmilesProducts)
        AddProduct(New ApiTypes.Product With {.type = "MicroVKSmiles"})
        If OtherLib.SettingSystem.RecentSmiles?.Count = 0 Then SmileTabControl.SelectedIndex = 1
        ' Store packs come after the two fixed tabs; a Nothing result leaves just those two.
        Dim productList = Await Api.Ex.ApiClients.ApiClient.CurrentClient.Store.GetProducts()
        If productList IsNot Nothing Then
            For Each newItem In productList?.items
                AddProduct(newItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A tab for the product with a smile list of its own: a TabControl shows every tab's data
    ''' through one content, so its template would give all tabs one list.
    ''' </summary>
    Private Sub AddProduct(product As ApiTypes.Product)
        SmileTabControl.Items.Add(New TabItem With {
            .Header = product, .HeaderTemplate = CType(FindResource("ProductTitleTemplate"), DataTemplate),
            .Content = New ContentControl With {.Content = product, .ContentTemplate = CType(FindResource("SmileListTemplate"), DataTemplate)}})
    End Sub
End Class
