Imports System.Collections.ObjectModel
Imports System.IO

Namespace OtherLib
    ''' <summary>Where the program keeps its files.</summary>
    Public Class SettingSystem
        ''' <summary>%LocalAppData%\MicroVK, the folder of the user's data.</summary>
        Public Shared ReadOnly Property RootPath As String =
            Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "MicroVK")

        ''' <summary>The folder of the program's own files.</summary>
        Public Shared ReadOnly Property ExePath As String
            Get
                Return DeploymentManager.ExeFolder
            End Get
        End Property

        ''' <summary>
        ''' The smiles picked last, newest first, kept in the settings file "RecentSmiles"
        ''' (MicroVKSetting). The smile list of the "RecentSmiles" tab shows this collection.
        ''' </summary>
        Public Shared ReadOnly Property RecentSmiles As New ObservableCollection(Of String)

        ''' <summary>The "RecentSmiles" tab of the smile panel.</summary>
        Public Shared Property RecentSmilesProducts As ApiTypes.Product

        ''' <summary>Reads the saved recent smiles into RecentSmiles.</summary>
        Public Shared Async Function UpdateRecentSmiles() As Task
            Dim saved = Await MicroVKSetting.LoadSettingsAsync(Of List(Of String))("RecentSmiles", False)
            RecentSmiles.Clear()
            For Each code In saved
                RecentSmiles.Add(code)
            Next
        End Function

        ''' <summary>The recent smiles list is read again each time it is shown.</summary>
        Public Shared Async Sub SmilePopup1_Loaded(sender As Object, e As RoutedEventArgs)
            Await UpdateRecentSmiles()
        End Sub
    End Class
End Namespace
