Imports CalvoBex
Imports LanleTec

''' <summary>
''' Adds nothing here; all behaviour comes from the LanleTec base class.
''' </summary>
Public Class SvcInvoiceFee
    Inherits LanleTec.SvcInvoiceFee

End Class
