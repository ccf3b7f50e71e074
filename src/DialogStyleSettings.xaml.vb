' Restores the dialog style settings shown on this page to their defaults when the reset button is
' clicked, overwriting the ten ds-prefixed values in My.Settings.
Imports System.Windows.Controls
Imports System.Windows

Public Class DialogStyleSettings
    Private Sub ResetButton_OnClick(sender As Object, e As RoutedEventArgs)
        With My.Settings
            ' Each default comes from the property's DefaultValue in the settings metadata rather
            ' than a literal; CBool converts the two avatar flags, and ToString turns the eight
            ' colour values into strings.
            .dsAvatar = CBool(.Properties("dsAvatar").DefaultValue)
            .dsAvatarOut = CBool(.Properties("dsAvatarOut").DefaultValue)
            .dsColor = .Properties("dsColor").DefaultValue.ToString
            .dsFontColor = .Properties("dsFontColor").DefaultValue.ToString
            .dsColorOut = .Properties("dsColorOut").DefaultValue.ToString
            .dsFontColorOut = .Properties("dsFontColorOut").DefaultValue.ToString
            .dsColorDark = .Properties("dsColorDark").DefaultValue.ToString
            .dsFontColorDark = .Properties("dsFontColorDark").DefaultValue.ToString
            .dsColorOutDark = .Properties("dsColorOutDark").DefaultValue.ToString
            .dsFontColorOutDark = .Properties("dsFontColorOutDark").DefaultValue.ToString
        End With
    End Sub
End Class
