' Holds the paper settings as public data; CBaseGrid.MakeCaculatePage reads m_iPaperLength and the
' top and bottom of m_rcMargin to decide where each table page ends.
Imports System.Drawing

''' <summary>
''' 模板的纸张定义。长度、宽度和边距以0.1毫米为单位。
''' </summary>
Public Class CBasePaper
    Public m_strTempletName As String = ""
    Public m_lVersion As Integer
    Public m_iPaperSize As Integer
    Public m_iOrientation As Integer = 1
    Public m_iPaperLength As Integer
    Public m_iPaperWidth As Integer
    Public m_rcMargin As New Rectangle(0, 0, 0, 0)
    Public m_lTitleID As Integer
    Public m_strTitleName As String = ""
    Public m_lReadOnly As Integer
    Public m_iMinPages As Integer
    Public m_iTotalPage As Integer = 1
    Friend G_DefSysFont As LogFont
End Class
