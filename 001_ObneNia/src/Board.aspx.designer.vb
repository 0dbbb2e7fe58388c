Option Strict On
Option Explicit On

Partial Public Class Board 
End Class
