Imports Newtonsoft.Json
Namespace types
''' <summary>
''' Amount holds whole numbers only, and text keeps a ready display form.
''' </summary>
Public Class price
#Region "Structure"
    ''' <summary>
    ''' Величина цены
    ''' </summary>
    Public Property amount As Integer
    ''' <summary>
    ''' Валюта цены
    ''' </summary>
    Public Property currency As currency
    ''' <summary>
    ''' ценник в виде строки
    ''' </summary>
    Public Property text As String
#End Region
End Class
End Namespace
