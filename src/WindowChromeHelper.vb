Imports System.Windows
Imports System.Windows.Shell

''' <summary>
''' The window chrome helper.
''' </summary>
Public Class WindowChromeHelper
#Region "Constants and Fields"

    ''' <summary>
    ''' The is hitTestVisible in chrome property.
    ''' </summary>
    Public Shared ReadOnly IsHitTestVisibleInChromeProperty As DependencyProperty =
        DependencyProperty.Register(
            "IsHitTestVisibleInChrome",
            GetType(Boolean),
            GetType(Window),
            New PropertyMetadata(CType(Nothing, PropertyChangedCallback)))

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The get is hit test visible in chrome.
    ''' </summary>
    ''' <param name="element">
    ''' The element.
    ''' </param>
    ''' <returns>
    ''' The <see cref="Boolean"/>.
    ''' </returns>
    Public Shared Function GetIsHitTestVisibleInChrome(ByVal element As DependencyObject) As Boolean
        ' This reads WindowChrome's attached property, not the one registered above. When
        ' True, the element gets mouse input even though it lies in the caption area.
        Return CBool(element.GetValue(WindowChrome.IsHitTestVisibleInChromeProperty))
    End Function

    ''' <summary>
    ''' The set is hit test visible in chrome.
    ''' </summary>
    ''' <param name="element">
    ''' The element.
    ''' </param>
    ''' <param name="value">
    ''' The value.
    ''' </param>
    Public Shared Sub SetIsHitTestVisibleInChrome(ByVal element As DependencyObject, ByVal value As Boolean)
        ' Set True on controls in a custom title bar. Otherwise clicks on them drag the window
        ' instead of reaching the control.
        element.SetValue(WindowChrome.IsHitTestVisibleInChromeProperty, value)
    End Sub

#End Region
End Class
