Imports System.Windows
Imports FirstFloor.ModernUI.Windows
Imports MicroVK.Class.Messages
Imports MicroVK.Dialogs

''' <summary>
''' Replaces the round avatar clip shapes with square ones when round avatars are turned off; when
''' they are on, the resources are left as they are.
''' </summary>
Public Class ClipGeometriesHelper
    Public Shared Sub Update()
        If Not My.Settings.RoundAvatars Then
            Application.Current.Resources.MergedDictionaries.Remove(
                Application.Current.Resources.MergedDictionaries.FirstOrDefault(Function(dictionary) dictionary.Contains("EllipseGeometry50")))
            ' Insert throws unless at least six merged dictionaries exist. A later dictionary
            ' overrides keys from earlier ones, so this position decides precedence.
            Application.Current.Resources.MergedDictionaries.Insert(6,
                                              New Windows.ResourceDictionary() With {
                                              .Source = New Uri("Styles/VK/ClipGeometry/ClipGeometries.xaml", UriKind.RelativeOrAbsolute)
                                              })
        End If
    End Sub
End Class
