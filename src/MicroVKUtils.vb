Imports System.Net
Imports System.Net.Http
Imports System.Threading
Imports System.Text
Imports System.Windows
Imports Hardcodet.Wpf.TaskbarNotification.Interop
Imports MicroVK.Api.Ex
Imports MicroVK.Api.Ex.Execute
Imports MicroVK.CSharp.Others
Imports MicroVK.WebClient
Imports MicroVK.Api
Imports MicroVK.Api.Ex.ApiClients
Imports MicroVK.CSharp
Imports MicroVK.CSharp.StylerDesigner
Imports Octokit
Imports System.IO
Imports MahApps.Metro.Controls
Imports System.Deployment.Application
Imports System.Windows.Interop

Public Class MicroVKUtils
    ''' <summary>
    ''' Async Sub, so callers can't await it; for each file it looks up the smile text for the file
    ''' name and saves the matching vk.com image under the same name in SmilesVK.
    ''' </summary>
    Public Shared Async Sub UpdateSmiles()
        Dim files = Directory.GetFiles("D:\Project\MicroVK_Git\MicroVK\MicroVK.Smiles\Smile")
        Dim w = New System.Net.WebClient

        Dim total = files.Count()
        Dim current = 0
        For Each file In files
            current += 1
            Dim fileName = Path.GetFileNameWithoutExtension(file)

            Dim unicode = OtherApi.GetVkSmile(fileName)
            ' The smile text is encoded with code page 1201 and its bytes written as hex with
            ' dashes removed, so bytes 0x00 0x41 give 0041.
            Dim result = BitConverter.ToString(Encoding.GetEncoding(1201).GetBytes(unicode)).Replace("-", "")
            Try
                Await w.DownloadFileTaskAsync("https://vk.com/images/emoji/" + result + ".png",
                                              "D:\Project\MicroVK_Git\MicroVK\MicroVK.Smiles\SmilesVK\" + fileName +
                                              ".png")
            Catch ex As Exception
                ' A failed download is logged and the loop moves on, after the 500 ms pause, to
                ' the next file.
                NetworkManager.AddError(ex)
            End Try

            Await NetHelper.Delay(500, CancellationToken.None)
        Next

    End Sub
    ''' <summary>
    ''' Returns the address the request ends at after redirects; url is captured by the delegate and
    ''' overwritten there, and keeps its input value if the request fails.
    ''' </summary>
    Shared Async Function GetRedirect(url As String) As Task(Of String)
        Await NetHelper.RunTask(
            Sub()
                Dim req As System.Net.WebRequest
                req = System.Net.WebRequest.Create(url)
                Try
                    Using resp As System.Net.WebResponse = req.GetResponse
                        url = If(resp.ResponseUri.ToString(), url)
                    End Using
                Catch ex As Exception
                    NetworkManager.AddError(ex)
                End Try
            End Sub)
        Return url
    End Function

End Class
Public Class ProtocolHandler

    Public Shared Sub ProcessingCommandLineArg(activationData As String)
        Dim sel As Integer
        Dim chatId As Integer

        ' Empty input yields no parts, so fdata is Nothing, action stays empty and only the window
        ' is shown.
        Dim fdata = (From item In activationData.Split({"microvk://"}, StringSplitOptions.RemoveEmptyEntries)
                     Select item).FirstOrDefault()
        Dim action = ""
        If fdata IsNot Nothing AndAlso fdata.IndexOf("?", StringComparison.Ordinal) < 0 Then
            action = (From item In fdata.Split({"/"}, StringSplitOptions.RemoveEmptyEntries)
                      Select item).FirstOrDefault()
        ElseIf fdata IsNot Nothing AndAlso fdata.IndexOf("?", StringComparison.Ordinal) >= 0 Then
            action = (From item In fdata.Split({"?"}, StringSplitOptions.RemoveEmptyEntries)
                      Select item).FirstOrDefault()
        End If
        Dim showWindow = True

        If action IsNot Nothing Then
            action = action.Replace("/", "")
            Select Case action
                Case "im"
                    Dim param = activationData.GetParameter("sel")
                    Dim compact = activationData.GetIntParameter("compact")

                    ' A sel value starting with c names a chat: c5 sets chatId to 5 and leaves sel
                    ' at 0; otherwise chatId stays 0.
                    If param.StartsWith("c", StringComparison.Ordinal) Then
                        chatId = param.Substring(1).ToInt()
                    Else
                        sel = param.ToInt()
                    End If

                    Api.Ex.ApiClients.ApiClient.CurrentManagers.MessagesManager.OpenDialog(sel, chatId, "", "", compact)

                    ' The main window is only brought forward when compact is 0.
                    showWindow = compact = 0

                    Exit Select
                Case "2048"
                    OtherApi.MyWindow1.ShowFlyout(Position.Right, "_2048/Game2048.xaml",
                                                  My.Resources.Game, True, 0, False)
                    My.Settings.isButton = True
                    showWindow = True
                    Exit Select
            End Select
        End If


        If showWindow Then
            ' A minimized window is restored before Show and Activate; a failing Show is reported
            ' and Activate still runs.
            If OtherApi.MyWindow1.WindowState = WindowState.Minimized Then _
                OtherApi.MyWindow1.WindowState = WindowState.Normal
            Try
                OtherApi.MyWindow1.Show()
            Catch ex As Exception
                MetricaManager.ReportError(ex.Message, ex)
            End Try

            OtherApi.MyWindow1.Activate()
        End If
    End Sub

    Public Shared Function GetQueryString() As String
        Dim activationData = ""
        ' ClickOnce deployments supply activation through the activation URI; otherwise the first
        ' argument after the program path is used.
        If DeploymentManager.IsNetworkDeployed Then
            Dim firstRun = True
            If ApplicationDeployment.CurrentDeployment.ActivationUri IsNot Nothing Then
                activationData = ApplicationDeployment.CurrentDeployment.ActivationUri.ToString()
            End If
        Else
            Dim args = Environment.GetCommandLineArgs()

            If args.Length > 1 Then
                activationData = args(1)
            Else
                activationData = String.Empty
            End If

        End If
        ' The --squirrel-firstrun flag is stripped and the text trimmed, so the result is never
        ' Nothing and is empty when nothing was passed.
        activationData = activationData.Replace("--squirrel-firstrun", "").Trim()
        Return activationData
    End Function

    Public Shared Sub UrlShortcutToDesktop(name As String, url As String, imgUrl As String, Optional iconName As String = "")
        Dim nameDialog As ToDesktopDialog = New ToDesktopDialog(name)
        nameDialog.ShowDialog()

        ' Cancelling stops here, whatever name was passed in.
        If nameDialog.Result = False Then
            nameDialog.Close()
            Return
        End If
        name = nameDialog.UserName
        ' The flag is appended with &, so url is expected to carry a query already.
        If nameDialog.CompactViewCheckBox.IsChecked Then url &= "&compact=1"
        nameDialog.Close()

        Dim localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
        Dim iconsFolder = Path.Combine(Path.Combine(localAppData, "MicroVK"), "Icons")
        If Not Directory.Exists(iconsFolder) Then Directory.CreateDirectory(iconsFolder)
        Dim desktopDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
        Dim imagePath = Path.Combine(iconsFolder, iconName + ".jpg")
        Dim icoPath = Path.Combine(iconsFolder, iconName + ".ico")
        ' The picture is downloaded with a 5000 ms timeout, overwriting any earlier file, and
        ' converted to a 48-pixel icon; without an image URL IconFile is left blank.
        If Not imgUrl.IsNullOrEmpty() Then
            My.Computer.Network.DownloadFile(imgUrl, imagePath, "", "", True, 5000, True)
            ImagingHelper.ConvertToIcon(imagePath, icoPath, 48, False)
        Else
            icoPath = ""
        End If

        ' StreamWriter overwrites any existing desktop shortcut of the same name.
        Using writer = New StreamWriter(desktopDirectory & "\\" & name & ".url")
            writer.WriteLine("[InternetShortcut]")
            writer.WriteLine("URL=" & url)
            writer.WriteLine("IconIndex=0")
            writer.WriteLine("IconFile=" & icoPath)
            writer.Flush()
        End Using

        ' Only the downloaded picture is removed; the .ico stays because the shortcut points to
        ' it, and File.Delete does nothing when no picture was downloaded.
        File.Delete(imagePath)
    End Sub

End Class
