' Project-level subclass of the library customs bill that adds no members; SvcCusDetail uses it to
' load declarations.
Imports LanleTec
Imports CalvoBex

Public Class SvcCusbill
    Inherits LanleTec.SvcCusBill

End Class
