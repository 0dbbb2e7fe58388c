Option Strict On
Option Explicit On


Partial Public Class ShpWithDetailMain
End Class
