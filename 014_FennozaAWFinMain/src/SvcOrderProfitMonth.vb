' Defines a class that inherits all of LanleTec.SvcOrderProfitMonth's behavior and adds no
' members.
Imports CalvoBex

Public Class SvcOrderProfitMonth
    Inherits LanleTec.SvcOrderProfitMonth

End Class
