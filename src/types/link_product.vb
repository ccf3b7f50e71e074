Imports Newtonsoft.Json
Namespace types
''' <summary>
''' Price stays Nothing when the source data carries no price object.
''' </summary>
Public Class link_product
#Region "Structure"
    ''' <summary>
    ''' Объект описатель ценника
    ''' </summary>
    Public Property price As price
#End Region
End Class
End Namespace
