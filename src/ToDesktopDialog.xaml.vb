' Dialog that asks for a name and a compact-view choice, starting with the name given to the
' constructor. Its initialization handler fills and selects the name box, builds cancel and
' confirm buttons, and focuses the input. Confirm copies the edited values into the public fields
' and sets Result before hiding. Cancel only hides, so Result stays False and the fields keep
' their earlier values for the caller to read.
Imports System.Windows
Imports System.Windows.Controls
Imports FirstFloor.ModernUI.Presentation
Imports FirstFloor.ModernUI.Windows.Controls
Public NotInheritable Class ToDesktopDialog
    Inherits ModernDialog

    ''' <summary>
    ''' Stays False unless the confirm button ran.
    ''' </summary>
    Public Result As Boolean
    Public UserName As String
    ''' <summary>
    ''' Nullable because it takes CheckBox.IsChecked as is, and stays Nothing unless confirmed.
    ''' </summary>
    Public IsCompactView As Boolean?
    ''' <summary>
    ''' The name is stored before InitializeComponent so the Initialized handler, which runs during
    ''' it, can copy the name into the text box.
    ''' </summary>
    Public Sub New(name As String)
        UserName = name
        InitializeComponent()
    End Sub

    Private Sub ToDesktopDialog_OnInitialized(sender As Object, e As EventArgs)
        NameTextBox.Text = UserName
        NameTextBox.SelectAll()
        ' The right margin on cancel spaces it from the confirm button.
        Buttons = New List(Of Button)({New Button With {.Content = My.Resources.cancel, .Style = FindResource("MySystemButton"), .Margin = New Thickness(0, 0, 8, 0), .Command = New RelayCommand(Sub() Hide())}, New Button With {.Content = My.Resources.confirmation, .Command = New RelayCommand(Sub()
                                                                                                                                                                                                                                                                          Result = True
                                                                                                                                                                                                                                                                          UserName = NameTextBox.Text
                                                                                                                                                                                                                                                                          IsCompactView = CompactViewCheckBox.IsChecked
                                                                                                                                                                                                                                                                          Me.Hide()
                                                                                                                                                                                                                                                                      End Sub)}})

        ' Focus comes last, so typing replaces the selected name at once.
        NameTextBox.Focus()
    End Sub
End Class
