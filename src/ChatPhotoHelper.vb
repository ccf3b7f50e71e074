' Lays out up to four participant photos inside one 48 by 48 chat avatar tile. Setting the
' attached Dock property on an Image runs OnDockChanged. That handler takes the conversation from
' the DataContext of the ItemsControl found through ParentOfType and finds the image's Tag among
' the chat_active4 ids. It then sizes and aligns the enclosing ContentPresenter by that position
' and the id count. The Boolean value is never read; only its change matters.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports MicroVK.CSharp.Controls

Public Class ChatPhotoHelper

#Region "Dock"

    ''' <summary>
    ''' The change callback does all the work, so setting the same value again triggers no relayout.
    ''' </summary>
    Public Shared ReadOnly DockProperty As DependencyProperty =
    DependencyProperty.RegisterAttached("Dock", GetType(Boolean), GetType(ChatPhotoHelper),
    New PropertyMetadata(AddressOf OnDockChanged))

    ''' <summary>
    ''' A Tag missing from chat_active4 gives index -1, which matches no inner case and leaves the
    ''' presenter as it was; an id count above four is ignored the same way.
    ''' </summary>
    Private Shared Sub OnDockChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim img As System.Windows.Controls.Image = TryCast(d, System.Windows.Controls.Image)
        Dim msg As conversation_with_message = TryCast(img.ParentOfType(Of ItemsControl)()?.DataContext, conversation_with_message)
        Dim contant As ContentPresenter = img.ParentOfType(Of ContentPresenter)()

        ' Null propagation makes the comparison Nothing when the conversation, settings or array
        ' is missing, and If treats that as false.
        If img IsNot Nothing AndAlso msg IsNot Nothing AndAlso msg?.conversation?.chat_settings?.chat_active4?.Length > 0 Then
            ' For example, with three ids, the image whose Tag is at position 0 takes the left
            ' half while positions 1 and 2 share the right half.
            Dim index As Integer = Array.IndexOf(msg.conversation?.chat_settings?.chat_active4, MyExtension.ToInt(img.Tag.ToString))
            Select Case msg?.conversation?.chat_settings?.chat_active4.Length
                ' One id fills the whole tile.
                Case 1
                    contant.Width = 48
                    contant.Height = 48
                ' Two ids split the tile into 24 by 48 halves; UniformToFill crops each photo to
                ' its half instead of squashing it.
                Case 2
                    Select Case index
                        Case 0
                            contant.Width = 24
                            contant.Height = 48
                            img.Stretch = Stretch.UniformToFill
                            contant.HorizontalAlignment = HorizontalAlignment.Left
                            contant.VerticalAlignment = VerticalAlignment.Stretch
                        Case 1
                            contant.Width = 24
                            contant.Height = 48
                            img.Stretch = Stretch.UniformToFill
                            contant.HorizontalAlignment = HorizontalAlignment.Right
                            contant.VerticalAlignment = VerticalAlignment.Stretch
                    End Select
                ' The first id takes the left half; the other two stack as 24 by 24 squares on the
                ' right, top then bottom.
                Case 3
                    Select Case index
                        Case 0
                            contant.Width = 24
                            contant.Height = 48
                            img.Stretch = Stretch.UniformToFill
                            contant.HorizontalAlignment = HorizontalAlignment.Left
                            contant.VerticalAlignment = VerticalAlignment.Stretch
                        Case 1
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Right
                            contant.VerticalAlignment = VerticalAlignment.Top
                        Case 2
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Right
                            contant.VerticalAlignment = VerticalAlignment.Bottom
                    End Select
                ' Four ids fill the quadrants in reading order: top-left, top-right, bottom-left,
                ' bottom-right.
                Case 4
                    Select Case index
                        Case 0
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Left
                            contant.VerticalAlignment = VerticalAlignment.Top
                        Case 1
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Right
                            contant.VerticalAlignment = VerticalAlignment.Top
                        Case 2
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Left
                            contant.VerticalAlignment = VerticalAlignment.Bottom
                        Case 3
                            contant.Width = 24
                            contant.Height = 24
                            contant.HorizontalAlignment = HorizontalAlignment.Right
                            contant.VerticalAlignment = VerticalAlignment.Bottom
                    End Select
            End Select
        End If
    End Sub

    Public Shared Sub SetDock(element As DependencyObject, value As Boolean)
        element.SetValue(DockProperty, value)
    End Sub

    Public Shared Function GetDock(element As DependencyObject) As Boolean
        Return CBool(element.GetValue(DockProperty))
    End Function

#End Region

End Class
