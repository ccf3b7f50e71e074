Imports System.Windows.Controls

Partial Public NotInheritable Class AddChatUserControl : Inherits UserControl
End Class
