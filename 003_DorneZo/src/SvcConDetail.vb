' Project-level subclass of the library container detail that adds no members.
Imports LanleTec
Imports CalvoBex

Public Class SvcConDetail
    Inherits LanleTec.SvcConDetail

End Class
