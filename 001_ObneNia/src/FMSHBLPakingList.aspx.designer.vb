Option Strict On
Option Explicit On

Partial Public Class FMSHBLPakingList
End Class
