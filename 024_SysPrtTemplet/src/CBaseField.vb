' Holds one template field as public data with no methods of its own: its rectangle, font, caption
' and value, colour, barcode and watermark settings, grid and column indexes, and table-relative
' placement, all read and set directly by other code.
Imports System.Drawing

''' <summary>
''' 模板中的一个字段(外部、系统、内部、图章、合计、列字段)。位置和尺寸以0.1毫米为单位。
''' </summary>
Public Class CBaseField
    Friend m_Font As LogFont
    Public m_rcRect As New Rectangle(0, 0, 0, 0)
    Public m_strCaption As String = ""
    Public m_strValue As String = ""
    Public m_strValueBack As String = ""
    Public m_bVisible As Boolean
    Public m_iPageType As Integer
    Public m_lDTFormat As Integer
    Public m_bAutoHeight As Boolean
    Public m_bAutoWidth As Boolean
    Public m_lColor As Color = Color.Black
    Public m_lBarCode As Integer
    Public m_lBarCodeType As Integer
    ''' <summary>
    ''' The QR size starts at 1 and the colour starts at black; every other numeric field starts at
    ''' 0.
    ''' </summary>
    Public m_lQRSize As Integer = 1
    Public m_bWaterMark As Boolean
    Public m_conType As Integer
    Public m_lGridIndex As Integer
    Public m_lColIndex As Integer
    '相对表格定位
    Public m_bRelateTable As Boolean
    Public m_lRelateIdx As Integer
    Public m_lRelateTop As Integer
    Public m_lRelatePage As Integer
End Class
