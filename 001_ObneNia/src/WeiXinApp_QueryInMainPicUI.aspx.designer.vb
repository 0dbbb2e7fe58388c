Option Strict On
Option Explicit On


Partial Public Class WeiXinApp_QueryInMainPicUI
End Class
