Partial Public Class GetDataPrint
End Class
