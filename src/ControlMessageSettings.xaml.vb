''' <summary>
''' Holds no controls or logic; the panel is an empty grid.
''' </summary>
Public NotInheritable Class ControlMessageSettings
    Public Sub New()

        ' Этот вызов является обязательным.
        InitializeComponent()

        ' Добавьте все инициализирующие действия после вызова InitializeComponent().

    End Sub
End Class
