' Lists notifications in a grid whose rows are filtered when the search text changes or its button
' is pressed. The mode in the navigation fragment picks the source: "all" binds the in-memory
' notification list, "history" awaits the stored notification table, and other modes keep the
' current source. The filter is set on the bound source's default view, so it does nothing until a
' source exists.
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Windows
Imports FirstFloor.ModernUI.Windows.Controls
Imports FirstFloor.ModernUI.Windows.Navigation
Imports MicroVK.MicroVKDBTypes
Imports MicroVK.MicroVKDBTypes.Tables
Imports FirstFloor.ModernUI.Presentation
Imports MahApps.Metro.Controls

Partial Public Class ControlNotificationCenter
    Implements IContent

    Public Sub OnNavigatedFrom(e As NavigationEventArgs) Implements IContent.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatedTo(e As NavigationEventArgs) Implements IContent.OnNavigatedTo

    End Sub

    Public Sub OnNavigatingFrom(e As NavigatingCancelEventArgs) Implements IContent.OnNavigatingFrom

    End Sub

    ''' <summary>Keeps the rows that hold the search text in any column, in any case.</summary>
    Private Sub SearchTextBox_OnTextChanged(sender As Object, e As TextChangedEventArgs)
        If DataGrid1.ItemsSource Is Nothing Then Return
        Dim text = SearchTextBox1.Text
        ' Each item's public properties are read by reflection, and a null value counts as empty
        ' text.
        CollectionViewSource.GetDefaultView(DataGrid1.ItemsSource).Filter =
            Function(item) item.GetType().GetProperties().Any(Function(p) If(p.GetValue(item)?.ToString(), "").IndexOf(text, StringComparison.CurrentCultureIgnoreCase) >= 0)
    End Sub

    Private Sub SearchTextBox1_OnInitialized(sender As Object, e As EventArgs)
        TextBoxHelper.SetButtonCommand(SearchTextBox1, New RelayCommand(Sub(o)
                                                                            ' Nothing is passed for sender and e because the
                                                                            ' handler ignores both.
                                                                            SearchTextBox_OnTextChanged(Nothing, Nothing)
                                                                        End Sub))
    End Sub


    Public Async Sub OnFragmentNavigation(e As FragmentNavigationEventArgs) Implements IContent.OnFragmentNavigation
        Dim Mode As String = GetParameter(e.Fragment, "mode")
        ' The text block is hidden on every fragment navigation, even when no mode matches.
        TextBlock1.Visibility = Visibility.Collapsed
        Select Case Mode
            Case "all"
                DataGrid1.ItemsSource = NotificationsManager.AllNotifications
            Case "history"
                DataGrid1.ItemsSource = Await MicroVKDB.Client.Table(Of NotificationDB).ToListAsync
        End Select
    End Sub

End Class
