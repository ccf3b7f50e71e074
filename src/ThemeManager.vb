' Switches the app between four theme files and applies blur to open windows. SetTheme loads the
' theme, stores the index, saves the settings and refreshes every window except growl popups. Init
' applies the stored theme at startup. Update enables blur only for the two acrylic themes.
Imports System.Windows
Imports FirstFloor.ModernUI.Presentation
Imports WPFSpark

Public Class ThemeManager
    Public Shared Sub SetTheme(ByVal index As Integer)
        ' Indexes 0-3 map to theme files and are stored as the Theme setting. Any other value keeps
        ' the current ThemeSource and setting, but the settings are still saved and the windows
        ' still updated.
        Select Case index
            Case 0
                AppearanceManager.Current.ThemeSource = New Uri("Themes/ThemeMyImage.xaml", UriKind.RelativeOrAbsolute)
            Case 1
                AppearanceManager.Current.ThemeSource = New Uri("Themes/ThemeMyImageDark.xaml", UriKind.RelativeOrAbsolute)
            Case 2
                AppearanceManager.Current.ThemeSource = New Uri("Themes/ThemeAcrylic.xaml", UriKind.RelativeOrAbsolute)
            Case 3
                AppearanceManager.Current.ThemeSource = New Uri("Themes/ThemeAcrylicDark.xaml", UriKind.RelativeOrAbsolute)
        End Select
        If index >= 0 AndAlso index <= 3 Then My.Settings.Theme = index

        UpdateTheme()
        My.Settings.Save()

        ' Windows are refreshed only once the main window exists, so Init can run earlier. The
        ' growl popup window is skipped, so blur is never toggled on it.
        If MyWindow1 IsNot Nothing Then
            For Each _window As Window In Application.Current.Windows
                If _window IsNot Nothing Then
                    If TypeOf _window Is WPFGrowlNotification.GrowlNotifications Then Continue For
                    Update(_window)
                End If
            Next
        End If
    End Sub

    Public Shared Sub Init()
        SetTheme(My.Settings.Theme)
    End Sub

    Public Shared Function IsAcrylic() As Boolean
        ' Indexes 2 and 3 are the acrylic themes chosen in SetTheme.
        Return My.Settings.Theme = 2 OrElse My.Settings.Theme = 3
    End Function

    Public Shared Sub Update(ByVal _window As Window)
        If IsAcrylic() Then
            _window.EnableBlur()
        Else
            _window.DisableBlur()
        End If
    End Sub
End Class
