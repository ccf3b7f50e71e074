' Lays out attachment previews in justified rows. MeasureOverride scales each item to height 130.
' When a row would overflow the width, it shrinks that row to one shared height so the row spans
' the width exactly, then measures every child with its computed size. ArrangeOverride places the
' children left to right by those desired sizes and wraps when the next one no longer fits. A lone
' attachment is only scaled down, to fit the width and a height of 300.
Imports System.Windows.Controls
Imports System.Windows
Imports FirstFloor.ModernUI

Public Class AttachmentsWrapPanel : Inherits Panel
    Protected Overrides Function MeasureOverride(ByVal constraint As Size) As Size
        If ModernUIHelper.IsInDesignMode Then Return New Size(400, 400)
        If constraint.Width = 0.0R Then constraint.Width = 400.0R
        Dim lineW As Double = 0.0R
        Dim lastStart As Integer = 0
        Dim lineH As Double = 0.0R
        Dim lKid(InternalChildren.Count) As Size
        Dim list = InternalChildren.OfType(Of ContentPresenter)().Select(Function(presenter) TryCast(presenter.Content, ApiTypes.attachment)).ToList()
        Dim breakLine As Boolean = False
        Dim nextLine As Boolean = False
        For t = 0 To list.Count - 1
            Dim att = list(t)
            ' Items flagged isOld get their natural size from an unconstrained measure, and the
            ' list position is used as the child index.
            If att.isOld Then
                Dim child = InternalChildren(t)
                child.Measure(constraint)
                att.Width = child.DesiredSize.Width
                att.Height = child.DesiredSize.Height
            End If
        Next
        If list.Count > 1 Then
            For i = 0 To list.Count - 1
                Dim info = list(i)
                Dim sz = New Size(info.Width, info.Height).LimitHeight(130, True)
                If lineW = 0.0R Then lastStart = i
                lKid(i) = sz
                ' On overflow the row is scaled to a common height. With width 400 and two items
                ' 250 wide at height 130, the row (500, 130) limits to (400, 104), so both become
                ' 200 wide. The last item's width is then set to whatever remains, so the row
                ' totals the width exactly.
                If lineW + sz.Width > constraint.Width Then
                    breakLine = True
                    Dim fixs As Size
                    If lineW = 0.0R Then
                        fixs = New Size(sz.Width, 130).LimitWidth(constraint.Width, True)
                    Else
                        fixs = New Size(lineW + sz.Width, 130).LimitWidth(constraint.Width, True)
                    End If
                    Dim calc = 0.0R
                    For j = lastStart To i
                        lKid(j) = New Size(list(j).Width, list(j).Height).LimitHeight(fixs.Height, True)
                        calc += lKid(j).Width
                        If j = i AndAlso calc <> constraint.Width Then
                            lKid(j).Width = constraint.Width - (calc - lKid(j).Width)
                        End If
                        lineW = 0
                    Next
                Else
                    lineW += sz.Width
                End If
                If i = 0 Then lineH = lKid(0).Height
                ' lineH sums the height of item 0 and of each item that follows a break, read at
                ' that item's own step. A final row that never overflows keeps height 130 and is
                ' not widened.
                If nextLine Then
                    lineH += lKid(i).Height
                    nextLine = False
                End If
                If breakLine AndAlso i <> list.Count - 1 Then
                    nextLine = True
                    breakLine = False
                End If
            Next
        ElseIf list.Count = 1 Then
            Dim element = list.FirstOrDefault()
            If element IsNot Nothing Then lKid(0) = New Size(element.Width, element.Height).Limit(constraint.Width, 300, False)
        End If

        For x = 0 To InternalChildren.Count - 1
            Dim i = InternalChildren(x)
            Dim child = lKid(x)
            ' An attachment with zero width and height yields 0/0 in the scaling, and Measure
            ' rejects NaN, so such a size is reported and replaced with 1 by 1.
            If Double.IsNaN(child.Width) OrElse Double.IsNaN(child.Height) Then
                MetricaManager.ReportError("MeasureOverride", New Exception(lKid(x).ToJson()))
                child = New Size(1.0R, 1.0R)
            End If
            i.Measure(child)
        Next
        Return If(list.Count > 1 OrElse list.Count = 0, New Size(constraint.Width, lineH), lKid(0))
    End Function

    Protected Overrides Function ArrangeOverride(finalSize As Size) As Size
        Dim x As Double = 0.0R
        Dim y As Double = 0.0R
        Dim bottom As Double = 0.0R
        For i = 0 To InternalChildren.Count - 1
            Dim uiElement = InternalChildren(i)
            ' The 5-pixel slack keeps a row whose widths sum slightly past the final width on one
            ' line. On a wrap, y advances by the previous child's height, which after measuring is
            ' the height of the row just ended.
            If x + uiElement.DesiredSize.Width > finalSize.Width + 5 Then
                If InternalChildren.Count > 0 AndAlso i > 0 Then
                    y += InternalChildren(i - 1).DesiredSize.Height
                Else
                    y += uiElement.DesiredSize.Height
                End If
                x = 0.0R
            End If
            uiElement.Arrange(New Rect(x, y, uiElement.DesiredSize.Width, uiElement.DesiredSize.Height))
            x += uiElement.DesiredSize.Width
            bottom = y + uiElement.DesiredSize.Height
        Next
        Return New Size(400.0R, bottom)
    End Function

End Class
