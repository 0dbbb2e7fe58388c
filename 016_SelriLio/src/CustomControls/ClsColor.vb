' Plain holders that pair a row index, or a cell index plus a cell value, with a background color
' string; CtlBaseGrid.GetBgColorAttr writes lists of them into a grid attribute.
Option Explicit On

Namespace CustomControls
Public Class ClsRowColor
    Public Row As Integer
    Public BgColor As String
    Public Sub New(lRow As Integer, strBgColor As String)
        Row = lRow
        BgColor = strBgColor
    End Sub
End Class

Public Class ClsCellColor
    Public Cell As Integer
    Public Value As String
    Public BgColor As String
    Public Sub New(lCell As Integer, strValue As String, strBgColor As String)
        Cell = lCell
        Value = strValue
        BgColor = strBgColor
    End Sub
End Class
End Namespace
