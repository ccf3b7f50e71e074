' Lists the enabled installed speech voices, restores the saved voice by name and saves each new
' choice; the test button speaks the typed text through the shared Speak helper.
Imports System.Speech.Synthesis
Imports System.Windows
Imports System.Windows.Controls

Public NotInheritable Class NotificationVoice

    Private Sub ComboBox1_OnSelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        If (ComboBox1.SelectedItem IsNot Nothing) Then

            ' Only the voice name is stored, and load matches on it to restore the selection.
            My.Settings.Voice = (TryCast(ComboBox1.SelectedItem, VoiceInfo)).Name
        End If
    End Sub
    Private Sub NotificationVoice_OnLoaded(sender As Object, e As RoutedEventArgs)
        ' Speak.Init runs first so that SpeechSynthesizer1 is ready before its voices are listed.
        Speak.Init()
        ' Clearing the items resets the selection, and the null check in the selection handler
        ' stops that from saving anything.
        ComboBox1.Items.Clear()
        'Get the list of voices.
        ErrorTextBlock.Text = ""

        Try
            For Each voice As InstalledVoice In Speak.SpeechSynthesizer1.GetInstalledVoices
                If voice.Enabled Then
                    ComboBox1.Items.Add(voice.VoiceInfo)
                End If
            Next


            For Each info As VoiceInfo In ComboBox1.Items
                If info.Name = My.Settings.Voice Then
                    ComboBox1.SelectedItem = info
                    Exit For
                End If
            Next
        Catch ex As Exception
            ErrorTextBlock.Text = ex.Message
            MetricaManager.ReportError(ex.Message, ex)
        End Try

        ' When the saved voice is not found, the first voice is chosen, and the selection handler
        ' then saves it as the new setting.
        If (ComboBox1.Items.Count > 0 AndAlso ComboBox1.SelectedItem Is Nothing) Then
            ComboBox1.SelectedIndex = 0
        End If
    End Sub


    Private Sub TestButton_OnClick(sender As Object, e As RoutedEventArgs)
        Speak.Say(VoiceTestTextBox.Text)
    End Sub

End Class
