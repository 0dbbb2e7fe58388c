Imports CalvoBex
Imports LanleTec

Partial Public Class FunReport

End Class
