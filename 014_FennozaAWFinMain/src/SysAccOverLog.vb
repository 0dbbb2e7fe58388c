Imports CalvoBex

''' <summary>
''' Adds nothing here; all behaviour comes from the LanleTec base class.
''' </summary>
Public Class SysAccOverLog
    Inherits LanleTec.SysAccOverLog

End Class
