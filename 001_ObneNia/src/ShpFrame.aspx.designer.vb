Option Strict On
Option Explicit On


Partial Public Class ShpFrame
End Class
