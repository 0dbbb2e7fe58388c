Namespace Global.AWSysMonthGrp

    ''' <summary>
    ''' 月度分组分析的运行物件（页面 FormMonthGrp、AnalysisMonthSubGrid 持有；分析本身由 SysMonthGrp 表与 RenveTor 的 GetXMLMonthGrp 完成）。
    ''' </summary>
    Public Class SysMonthGrpRun
    End Class

End Namespace
