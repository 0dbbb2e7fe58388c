Option Strict On
Option Explicit On


Partial Public Class SysPrintVat
End Class
