''' <summary>
''' One area of a sale unit definition (SaleUnitDefination.Areas); no caller reads a member of it.
''' </summary>
Public Class clsArea

End Class
