Imports CalvoBex

''' <summary>
''' Adds nothing here; all behaviour comes from the LanleTec base class.
''' </summary>
Public Class TsInputFee
    Inherits LanleTec.TsInputFee

End Class
