' Answers a lookup request with JSON by searching MTObject for rows whose Chinese name contains
' the ParaMT text. Page_Load runs the query and writes {"results":count,"rows":[...]}, with one
' object of four string fields per row. ProcessData escapes each field value so it can sit inside
' a JSON string.
Imports System.Web.UI.WebControls
Public Class GetDataMTList
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "
    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化页的用户代码
        '定义不校验权限
        InitializeComponent()
        m_bCheckLogin = False
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        Dim rst As ADODB.Recordset
        Dim strParaMT As String
        Dim strSQL As String
        Dim iCount As Integer = 0
        Dim strJson As String
        Dim strTotalJson As String


        strParaMT = G_objService.SB_MyTrim(Request("ParaMT"))

        ' Doubling single quotes keeps the search text inside the SQL literal, so O'Neil becomes
        ' O''Neil. An empty ParaMT gives Like '%%', which matches every non-null name.
        strSQL = "Select * from MTObject Where ObjectNameC Like '%" & Replace(strParaMT, "'", "''") & "%'"
        rst = G_objService.DB_ExecSelectSQL(strSQL, False)
        strTotalJson = ""
        While Not rst.EOF
            strJson = "{"
            strJson &= """ObjNo"":""" & ProcessData(rst.Fields("ObjectNo").Value) & ""","
            strJson &= """RemCode"":""" & ProcessData(rst.Fields("RemberCode").Value) & ""","
            strJson &= """NameC"":""" & ProcessData(rst.Fields("ObjectNameC").Value) & ""","
            strJson &= """NameE"":""" & ProcessData(rst.Fields("ObjectNameE").Value) & """"
            strJson &= "},"
            strTotalJson &= strJson
            iCount += 1
            rst.MoveNext()
        End While
        ' Each object is written with a trailing comma, so the last one is cut here. With no rows
        ' the string stays empty and rows becomes [].
        If strTotalJson.Length > 0 Then
            strTotalJson = Left(strTotalJson, strTotalJson.Length - 1)
        End If

        ' strSQL is reused to hold the final JSON text, and results equals the number of objects
        ' in rows.
        strSQL = "{""results"":" + iCount.ToString + ",""rows"":[" & strTotalJson & "]}"
        Response.Write(strSQL)
        Response.End()
    End Sub
    Private Function ProcessData(ByVal strValue As Object) As String
        strValue = G_objService.SB_MyTrim(strValue)
        ' CR-LF pairs become spaces first, so only lone CR or LF characters reach the \r and \n
        ' escapes. Backslashes are escaped before quotes so the added backslashes are not doubled.
        strValue = strValue.Replace(vbCrLf, " ").Trim
        strValue = strValue.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")
        Return strValue
    End Function
End Class
