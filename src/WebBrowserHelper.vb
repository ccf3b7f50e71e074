' Adds an attached Boolean property for WPF WebBrowser controls; each change passes the new value
' to HideScriptErrors, which sets the hidden COM browser's Silent property by reflection to
' suppress or restore script error dialogs.
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Controls

Public Class WebBrowserHelper
    Public Shared ReadOnly DisableErrorProperty As DependencyProperty =
        DependencyProperty.RegisterAttached("DisableError", GetType(Boolean), GetType(WebBrowserHelper), New PropertyMetadata(New PropertyChangedCallback(AddressOf DisableErrorChanged)))


    Private Shared Sub DisableErrorChanged(ByVal d As DependencyObject, ByVal e As DependencyPropertyChangedEventArgs)
        ' True hides script errors, False shows them again.
        HideScriptErrors(TryCast(d, WebBrowser), CBool(e.NewValue))
    End Sub

    Public Shared Function GetDisableError(ByVal element As DependencyObject) As Boolean
        Return CBool(element.GetValue(DisableErrorProperty))
    End Function
    Public Shared Sub SetDisableError(ByVal element As DependencyObject, ByVal value As Boolean)
        element.SetValue(DisableErrorProperty, value)
    End Sub

    Public Shared Sub HideScriptErrors(ByVal wb As WebBrowser, ByVal hide As Boolean)
        ' The COM browser is held in a private field found by name; if no such field exists,
        ' nothing changes.
        Dim fiComWebBrowser = GetType(WebBrowser).GetField("_axIWebBrowser2", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fiComWebBrowser Is Nothing Then
            Return
        End If

        Dim objComWebBrowser = fiComWebBrowser.GetValue(wb)
        ' Before the control loads, the COM object is not yet created, so the call is retried from
        ' the Loaded event with the same value.
        If objComWebBrowser Is Nothing Then
            AddHandler wb.Loaded, Sub(sender, args) HideScriptErrors(wb, hide)

            Return
        End If

        objComWebBrowser.GetType().InvokeMember("Silent", BindingFlags.SetProperty, Nothing, objComWebBrowser, New Object() {hide})
    End Sub

End Class
