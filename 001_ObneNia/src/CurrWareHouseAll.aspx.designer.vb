Option Strict On
Option Explicit On


Partial Public Class CurrWareHouseAll
End Class
