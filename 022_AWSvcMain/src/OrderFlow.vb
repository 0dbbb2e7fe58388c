''' <summary>
''' Flow number types passed to SysServer.FL_GenerateFlowNo for order documents.
''' </summary>
Public Class OrderFlow
    Public Enum FlowType
        ftOrderPreBill = 130    '预配单号
    End Enum
End Class
