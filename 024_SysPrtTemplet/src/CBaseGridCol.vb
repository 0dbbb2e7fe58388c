''' <summary>
''' 表格的一列。宽度以0.1毫米为单位; m_lDTFormat 为对齐方式(0 左, 1 居中, 2 右)。
''' </summary>
Public Class CBaseGridCol
    Public m_strPrintCaption As String = ""
    Public m_strTotalRowCaption As String = ""
    Public m_bVisible As Boolean
    ''' <summary>
    ''' MakeGetParaAlign reads only the low two bits: a value of 3 falls back to left, and 5 acts
    ''' like 1, centred.
    ''' </summary>
    Public m_lDTFormat As Integer
    Public m_iShowFormat As Integer
    Public m_DataIndex As Integer
    Public m_lWidth As Integer
    Public m_iColType As Integer
    Public m_bTotal As Boolean
    Public m_bSameRemove As Boolean
    Public m_bBarCode As Boolean
End Class
