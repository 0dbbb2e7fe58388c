Option Strict On
Option Explicit On

Partial Public Class SysPrintMulti
End Class
