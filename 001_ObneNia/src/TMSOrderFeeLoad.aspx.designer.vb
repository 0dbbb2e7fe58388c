Option Strict On
Option Explicit On


Partial Public Class TMSOrderFeeLoad
End Class
