Option Strict On
Option Explicit On


Partial Public Class MonthTabPage
End Class
