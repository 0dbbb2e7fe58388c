Imports Fennoza.CalvoBex


''' <summary>
''' 业务分析
''' </summary>
Partial Public Class FinBusinessAnalysis

    Inherits LanleTec.SvcHBill

End Class
