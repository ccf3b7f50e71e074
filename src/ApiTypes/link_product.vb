Imports MicroVK.Api.Enums

Namespace ApiTypes
Public Class link_product
    Public Property price As price
End Class

Public Class price
    ''' <summary>
    ''' Example: amount 12300 in rubles is 123 rubles 00 kopecks.
    ''' </summary>
    Public Property amount As Integer 'Сумма в минимальный частях (00 для рублей и копеек)
    Public Property currency As currency
    Public Property text As String 'Текстовое представление суммы
End Class
End Namespace
