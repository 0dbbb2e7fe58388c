Option Strict On
Option Explicit On

Partial Public Class SysAction
End Class
