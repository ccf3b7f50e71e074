' Lets the user choose which monitor and which alignment notifications use, storing each choice in
' My.Settings and showing a test notification. Refresh rebuilds the screen list from the system's
' current monitors, each wrapped in an ImageScreen. It then reselects the saved screen and
' alignment, but only when those indices are still in range. Setting SelectedIndex there raises
' the selection handlers, so a refresh writes the same values back and shows a test notification.
Imports System.Collections.ObjectModel
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows
Imports System.Windows.Controls

Public Class NotificationAlignment

    Private allScreens As ObservableCollection(Of ImageScreen)
    Private Sub NotificationAlignment_OnLoaded(sender As Object, e As RoutedEventArgs)
        Refresh()
    End Sub
    Private Sub AllScreensListBox_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        ' Replacing ItemsSource in Refresh clears the selection, which reports index -1; skipping
        ' it keeps -1 out of the setting.
        If Not AllScreensListBox.SelectedIndex < 0 Then
            My.Settings.ActiveScreen = AllScreensListBox.SelectedIndex

            TestNotification()
        End If
    End Sub

    Private Sub RefreshHyperlink_OnClick(sender As Object, e As RoutedEventArgs)
        Refresh()
    End Sub

    Public Sub Refresh()
        allScreens = New ObservableCollection(Of ImageScreen)(Windows.Forms.Screen.AllScreens.Select(Function([screen]) New ImageScreen([screen])))
        AllScreensListBox.ItemsSource = allScreens

        ' If a monitor was removed, the saved index may be out of range; for example, saved 2 with
        ' two screens gives 2 > 2 false, so nothing is selected and the setting stays unchanged.
        If (Windows.Forms.Screen.AllScreens.Count > My.Settings.ActiveScreen) Then
            AllScreensListBox.SelectedIndex = My.Settings.ActiveScreen
        End If

        If (AlignmentsListBox.Items.Count > My.Settings.NotificationAligment) Then
            AlignmentsListBox.SelectedIndex = My.Settings.NotificationAligment
        End If

        For Each screen In allScreens
        Next
    End Sub

    Private Sub AlignmentsListBox_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If Not AlignmentsListBox.SelectedIndex < 0 Then
            My.Settings.NotificationAligment = AlignmentsListBox.SelectedIndex

            TestNotification()
        End If
    End Sub
    Private Sub TestNotification()
        OtherApi.ShowMicroVkNot("MicroVK", My.Resources.notifycation_aligment)
    End Sub

    Function GetScreenShotFromDisplay(screen As ImageScreen) As System.Windows.Media.Imaging.BitmapSource
        ' The bitmap is 200 by 200 while the copy uses the full screen size, so only the top-left
        ' 200 by 200 pixels of that screen are kept.
        Using imageFile As New Bitmap(200, 200, PixelFormat.Format32bppArgb), g As Graphics = Graphics.FromImage(imageFile)
            g.CopyFromScreen(screen.Bounds.X, screen.Bounds.Y, 0, 0, screen.Bounds.Size, CopyPixelOperation.SourceCopy) 'Собственно, сделальная на основе данного фрагмента рабочего стола всего лишь "фотография" экрана(ImageFile)
            ' Every call writes to the same temporary file name and replaces the previous preview.
            imageFile.Save(IO.Path.Combine(IO.Path.GetTempPath(), "MicroVK screen preview.png"), ImageFormat.Png)
            ' The conversion happens inside the Using block, before the bitmap and graphics are
            ' disposed.
            Return BitmapEx.BitmapToImageSource(imageFile)
        End Using
    End Function
End Class
