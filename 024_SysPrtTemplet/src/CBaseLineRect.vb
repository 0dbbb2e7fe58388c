' Carries one template line or box as public data with no methods: geometry, border, line type,
' colour, fill and table-relative placement; the colour starts at black.
Imports System.Drawing

''' <summary>
''' 模板中的一条线或一个矩形框。位置和尺寸以0.1毫米为单位。
''' </summary>
Public Class CBaseLineRect
    Public m_rcRect As New Rectangle(0, 0, 0, 0)
    Public m_bVisible As Boolean
    Public m_iPageType As Integer
    Public m_lBorderWidth As Integer
    Public m_lLineType As Integer
    Public m_lMainType As Integer
    Public m_lSubValue As Integer
    Public m_lRectColor As Color = Color.Black
    Public m_lFillType As Integer
    '相对表格定位
    Public m_bRelateTable As Boolean
    Public m_lRelateIdx As Integer
    Public m_lRelateTop As Integer
    Public m_lRelatePage As Integer
End Class
