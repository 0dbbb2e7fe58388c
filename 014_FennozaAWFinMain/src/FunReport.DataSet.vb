Partial Public Class FunReport

#Region "数据集函数"

#End Region


End Class
