' Handles clicks and context menus on the attachment thumbnail list. A left click copies the
' list's items into PhotoViewer.Attachments, sets PhotoViewer.CurrentIndex to the clicked item,
' and opens the photo viewer flyout on the right. A right click stores the thumbnail's attachment
' in AttachmentPropertiesControl.attachment, and the Properties menu item then opens the left
' flyout that shows it. These handlers pass data only through those shared members, each set
' before its flyout opens.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports MahApps.Metro
Imports MahApps.Metro.Controls

Partial Public Class ControlAttachments
    Private Sub ListBox_OnMouseLeftButtonDown(sender As Object, e As MouseButtonEventArgs)
        Dim element As FrameworkElement = TryCast(e.OriginalSource, FrameworkElement)
        Dim index As Integer = 0
        ' Only a hit on an element bound to an attachment selects one. A click on list padding or
        ' any other element leaves index at 0, so the viewer starts at the first item.
        If element IsNot Nothing AndAlso TypeOf element.DataContext Is ApiTypes.attachment Then
            Dim clickedIndex = TopAttachmentListBox.Items.IndexOf(element.DataContext)
            If clickedIndex >= 0 Then index = clickedIndex
        End If
        PhotoViewer.Attachments = New ObservableCollection(Of Object)(TryCast(TopAttachmentListBox.ItemsSource, List(Of ApiTypes.attachment)))
        ' CurrentIndex is set before ShowFlyout, so the viewer opens on the clicked item.
        PhotoViewer.CurrentIndex = index
        OtherApi.MyWindow1.FlyoutModernFrame1.Source = Nothing
        Dim baseAtt As ApiTypes.attachment = TryCast(PhotoViewer.Attachments.FirstOrDefault, ApiTypes.attachment)
        ' The count in the title is one-based, so the third of five thumbnails shows (3/5).
        OtherApi.MyWindow1.ShowFlyout(Position.Right, "Content/Flyouts/PhotoViewer.xaml",
                                     $"{OtherApi.AttachmentToString(baseAtt)} ({index + 1}/{TopAttachmentListBox.Items.Count})", True, 0, False)
    End Sub

    Private Sub ControlAttachments_OnContextMenuOpening(sender As Object, e As ContextMenuEventArgs)
        Dim contextObj As Object = (TryCast(e.OriginalSource, FrameworkElement))?.DataContext
        ' The menu opens only over a thumbnail, whose attachment is what Properties shows; marking
        ' the event handled keeps WPF from opening it elsewhere.
        AttachmentPropertiesControl.attachment = TryCast(contextObj, ApiTypes.attachment)
        e.Handled = AttachmentPropertiesControl.attachment Is Nothing
    End Sub

    Private Sub PropertiesMenuItem_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.MyWindow1.ShowFlyout(Position.Left, AddRandomParameter("Content/Flyouts/AttachmentPropertiesControl.xaml#"), My.Resources.properties, False, 0, False)
    End Sub
End Class
