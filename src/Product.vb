''' <summary>
''' String properties start as Nothing.
''' </summary>
Public Class Product
    Property product As String
    Property productdesc As String
    Property productid As String
    Property price As Decimal
    Property lossProfit As Decimal
    Property quantities As Integer
End Class
