Imports System.Net.NetworkInformation
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports MahApps.Metro.Controls
Imports MicroVK.Api
Imports MicroVK.Api.Enums
Imports MicroVK.Api.Ex.ApiClients

''' <summary>
''' Setup panel that checks connectivity in three steps, shows a success or error icon for each, and
''' offers Repair or Start depending on the outcome.
''' </summary>
Public NotInheritable Class ProxyAutoSetup : Inherits UserControl
    Public Event ProxyUpdated As Action
    Public Event UpdateMemberCount As Action(Of Integer?)
    Public Event EndSetup As Action
    ''' <summary>
    ''' Set from local network availability; together with _step2 it decides whether Start replaces
    ''' Repair.
    ''' </summary>
    Private _step1 As Boolean
    Private _step2 As Boolean
    ''' <summary>
    ''' Result of the background internet check; it only changes its own icon and never gates Start.
    ''' </summary>
    Private _step3 As Boolean
    ''' <summary>
    ''' Replaced on every Update; cancelling the old token only prevents a queued check from
    ''' starting, because the running lambda never reads it.
    ''' </summary>
    Private _internetCheckCancellation As CancellationTokenSource

    Private Sub UpdateNetWorkStatus()
        Step1ErrorPath.Visibility = (Not _step1).ToVisibility()
        Step1Path.Visibility = _step1.ToVisibility()
        Step2ErrorPath.Visibility = (Not _step2).ToVisibility()
        Step2Path.Visibility = _step2.ToVisibility()
        Step3ErrorPath.Visibility = (Not _step3).ToVisibility()
        Step3Path.Visibility = _step3.ToVisibility()
        ' For example, _step1 True and _step2 False keeps Repair visible even if _step3 is True.
        Dim repaired = _step1 AndAlso _step2
        RepairButton.Visibility = (Not repaired).ToVisibility()
        StartButton.Visibility = repaired.ToVisibility()
    End Sub

    Private Async Sub RepairButton_OnClick(sender As Object, e As RoutedEventArgs)
        ProgressPanel.Visibility = Visibility.Visible
        RepairButton.IsEnabled = False
        Await NetworkManager.AutoSetupProxy(True)
        RaiseEvent ProxyUpdated()
        ' Update re-enables the button that was disabled above and reruns every check against the
        ' new proxy.
        Update()
    End Sub

    Private Sub ProxyButton_OnClick(sender As Object, e As RoutedEventArgs)
        OtherApi.MyWindow1.ShowFlyout(Position.Right, "Content/ConnectionSettings.xaml", My.Resources.Resources.Connection_settings, False, 0, False)
    End Sub

    Private Sub StartButton_OnClick(sender As Object, e As RoutedEventArgs)
        RaiseEvent EndSetup()
    End Sub

    Public Async Sub Update()
        RepairButton.IsEnabled = True
        _step1 = False
        _step2 = False
        _step3 = False
        ' Set synchronously so the first icon updates before the slower checks finish.
        _step1 = NetworkInterface.GetIsNetworkAvailable()
        UpdateNetWorkStatus()
        _internetCheckCancellation?.Cancel()
        _internetCheckCancellation = New CancellationTokenSource()
        Task.Run(Sub()
                     Dim checkInternet As Task(Of Boolean) = NetworkManager.CheckInternet()
                     checkInternet.Wait()
                     _step3 = checkInternet.Result
                     ' UpdateNetWorkStatus touches controls, so it must run on the UI thread.
                     Dispatcher.Invoke(New Action(AddressOf UpdateNetWorkStatus))
                 End Sub, _internetCheckCancellation.Token)
        Dim response = Await ApiClient.CurrentClient.Apps.Get("YOUR_APP_ID", Nothing, Platforms.none, False, False, Nothing, NameCases.none, True, 5)
        ' Yields Nothing when the response, its items, or the first item is missing; for example,
        ' an empty items list leaves _step2 False.
        Dim memberCount As Nullable(Of Integer) = response?.items?.FirstOrDefault()?.members_count
        ProgressPanel.Visibility = Visibility.Hidden
        RaiseEvent UpdateMemberCount(memberCount)
        _step2 = memberCount IsNot Nothing
        UpdateNetWorkStatus()
    End Sub

End Class
