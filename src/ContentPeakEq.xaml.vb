' Declares a sealed user control that adds no members or behaviour in code.
Imports System.Windows.Controls

Public NotInheritable Class ContentPeakEq
	Inherits UserControl
End Class
