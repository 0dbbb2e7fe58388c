Option Strict On
Option Explicit On

Partial Public Class SysPrint
End Class
