''' <summary>
''' Adds nothing; all behaviour comes from LanleTec.SvcBillingInfo.
''' </summary>
Public Class SvcBillingInfo
    Inherits LanleTec.SvcBillingInfo

End Class
