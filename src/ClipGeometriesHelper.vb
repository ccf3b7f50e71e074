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
            Dim round = Application.Current.Resources.MergedDictionaries.FirstOrDefault(Function(dictionary) dictionary.Contains("EllipseGeometry50"))
            Dim index = Application.Current.Resources.MergedDictionaries.IndexOf(round)
            Application.Current.Resources.MergedDictionaries.Remove(round)
            ' The square shapes take the round ones' place. A later dictionary overrides keys from
            ' earlier ones, so this position decides precedence.
            Application.Current.Resources.MergedDictionaries.Insert(index,
                                              New Windows.ResourceDictionary() With {
                                              .Source = New Uri("Styles/VK/ClipGeometry/ClipGeometries.xaml", UriKind.RelativeOrAbsolute)
                                              })
        End If
    End Sub
End Class
