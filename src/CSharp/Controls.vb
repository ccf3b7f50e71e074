Imports System.Runtime.CompilerServices

Namespace CSharp.Controls
    Public Module VisualTreeExtensions
        ''' <summary>
        ''' The nearest visual parent of type T, or Nothing when none is above the element.
        ''' </summary>
        <Extension>
        Public Function ParentOfType(Of T As DependencyObject)(element As DependencyObject) As T
            Dim parent = VisualTreeHelper.GetParent(element)
            While parent IsNot Nothing AndAlso Not TypeOf parent Is T
                parent = VisualTreeHelper.GetParent(parent)
            End While
            Return CType(CObj(parent), T)
        End Function
    End Module
End Namespace
