''' <summary>
''' Adds nothing to the inherited LanleTec.SvcSalesPlan model; all behaviour comes from the base
''' class.
''' </summary>
Public Class SvcSalesPlan
    Inherits LanleTec.SvcSalesPlan

End Class
