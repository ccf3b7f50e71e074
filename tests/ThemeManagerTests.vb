''' <summary>
''' Sets the shared Theme setting to each index from 0 to 3 in turn, keeps those for which
''' ThemeManager.IsAcrylic is true, expects exactly 2 and 3, and restores the saved theme
''' afterwards.
''' </summary>
Public Class ThemeManagerTests
    <Fact>
    Public Sub OnlyThemesTwoAndThreeAreAcrylic()
        Dim saved = MicroVK.My.Settings.Theme
        Try
            Dim acrylic = Enumerable.Range(0, 4).Where(
                Function(index)
                    MicroVK.My.Settings.Theme = index
                    Return ThemeManager.IsAcrylic()
                End Function).ToArray()
            Assert.Equal({2, 3}, acrylic)
        Finally
            MicroVK.My.Settings.Theme = saved
        End Try
    End Sub
End Class
