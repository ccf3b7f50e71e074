Imports Octokit

Namespace Updater
Public Class InnoSetup
    Inherits Updater

    ''' <summary>The GitHub API the releases are read from.</summary>
    Public Shared BaseAddress As Uri = GitHubClient.GitHubApiUrl

#Disable Warning CC0022 ' Should be disposed
    Public Async Overrides Function Check(showUI As Boolean) As Task
        Dim github = New GitHubClient(New ProductHeaderValue("MicroVK"), BaseAddress)
        Dim releases = Await github.Repository.Release.GetAll("Telvorio", "MicroVK")


        ' Takes the first release returned; an empty list throws to the caller.
        UpdateInfo = New UpdateInformation(releases(0))

    End Function
#Enable Warning CC0022 ' Should be disposed

End Class
End Namespace
