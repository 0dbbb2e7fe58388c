' Serves lookup rows for one maintenance type, either as paged JSON for an easyui grid when
' ResType is json or as a flat XML recordset otherwise. Page_Load starts from the Select statement
' returned by MT_GetMaintainSelSQL and turns the search text into an OR filter over four of the
' type's fields. It then adds the optional AttSQL condition and keeps only rows with ValidFlag=1.
' WriteToJson and WritToXML name columns C0, C1 and so on by position, so callers read each column
' by its index in the select list.
Imports System.Xml
Public Class SysBase_SysData_GetDataMTReq
    Inherits WelraVio.SysPageBase


    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此处放置使用设计器初始化页的用户代码
        '定义不校验权限

        m_bCheckLogin = False
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim rst As ADODB.Recordset
        Dim strParaSQL As String
        Dim strAttSQL As String
        Dim strWhere As String
        Dim iParaMTType As Integer
        'change for easyui
        Dim strResType As String
        Dim strSQL As String

        strResType = Request("ResType")
        iParaMTType = G_objService.SB_MyVal(Request.QueryString("ParaMTType"))
        strSQL = G_objService.MT_GetMaintainSelSQL(iParaMTType)
        If strResType = "json" Then
            If String.IsNullOrEmpty(Request("q")) Then
                strParaSQL = ""
            Else
                strParaSQL = Request("q")
            End If

        Else
            ' The XML path gets ParaSQL as Base64 over URL-encoded text. It is Base64-decoded here
            ' and URL-decoded after the debug write.
            strParaSQL = G_objService.SB_Base64Decode(G_objService.SB_MyTrim(Request.QueryString("ParaSQL")))

            '将信息记录到评估一下记录
            Try
                G_objService.Sys_WriteDebug("strParaInput", strParaSQL)
            Catch ex As Exception

            End Try
            strParaSQL = System.Web.HttpUtility.UrlDecode(strParaSQL)
        End If
        Try
            G_objService.Sys_WriteDebug("strParaInput-DECODE", strParaSQL)
        Catch ex As Exception

        End Try
        strAttSQL = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))

        G_objService.Sys_WriteDebug("AttSQL", strAttSQL)
        ' AttSQL is decoded only when present and is used as raw SQL. The JSON path concatenates
        ' it directly after strWhere, so it has to begin with its own connector such as AND.
        If Len(strAttSQL) > 0 Then
            strAttSQL = G_objService.SB_Base64Decode(strAttSQL)
            strAttSQL = System.Web.HttpUtility.UrlDecode(strAttSQL)
        End If
        Try
            G_objService.Sys_WriteDebug("AttSQL88", strAttSQL)
        Catch ex As Exception

        End Try

        strWhere = ""
        ' A row matches when any of field indexes 1 to 4 contains the text. For q = ab the filter
        ' is AND (F2 Like '%ab%' OR F3 ... OR F4 ... OR F1 Like '%ab%').
        If strParaSQL.Length > 0 Then
            strParaSQL = strParaSQL.Replace("'", "''")
            strWhere = G_objService.MT_GetMaintainFieldName(iParaMTType, 2) & " Like '%" & strParaSQL & "%'"
            strWhere = strWhere & " OR " & G_objService.MT_GetMaintainFieldName(iParaMTType, 3) & " Like '%" & strParaSQL & "%'"
            strWhere = strWhere & " OR " & G_objService.MT_GetMaintainFieldName(iParaMTType, 4) & " Like '%" & strParaSQL & "%'"
            strWhere = strWhere & " OR " & G_objService.MT_GetMaintainFieldName(iParaMTType, 1) & " Like '%" & strParaSQL & "%'"
            strWhere = " AND (" & strWhere & ")"
        End If

        Response.Expires = 0
        Response.Buffer = False

        'change for easyui
        If Request("ResType") = "json" Then
            Response.Charset = "utf-8"
            Response.ContentEncoding = System.Text.Encoding.UTF8
            Response.ContentType = "text/plain"

            Dim strTableName As String

            ' The table name is the text after the last space, so the base SQL has to end with its
            ' table name. Select A,B From T gives " T".
            strTableName = strSQL.Substring(strSQL.LastIndexOf(" "))
            strWhere += strAttSQL
            Dim strSQLCount As String
            strSQLCount = "select count(*) from " & strTableName & " where ValidFlag=1 " & strWhere
            G_objService.Sys_WriteDebug("Sql_Count", strSQLCount)
            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(strSQLCount, False)
            Dim icount As Integer
            If Not rs Is Nothing AndAlso rs.RecordCount > 0 Then
                rs.MoveFirst()
                Integer.TryParse(rs.Fields(0).Value, icount)
            End If
            Response.Write("{""total"":" & icount & ", ""rows"":[")
            Dim iRows, iPage As Integer

            ' A missing or non-numeric rows value parses to 0, which gives the range 1 to 0 and
            ' returns no rows.
            Integer.TryParse(Request("rows"), iRows)
            Integer.TryParse(Request("page"), iPage)
            Dim strOrd, strSort, strOldFields, strSQLPage As String
            strOrd = Request("order")
            strSort = Request("sort")
            '处理分页
            If iPage < 1 Then
                iPage = 1
            End If
            If String.IsNullOrEmpty(strOrd) Then
                strOrd = "ContainerTypeNo"
            End If
            If String.IsNullOrEmpty(strSort) Then
                strSort = "Asc"
            End If
            ' Only Asc or Desc, in any letter case, is kept, and any other sort value falls back
            ' to Asc.
            If Not String.Equals(strSort, "Asc", StringComparison.OrdinalIgnoreCase) AndAlso Not String.Equals(strSort, "Desc", StringComparison.OrdinalIgnoreCase) Then
                strSort = "Asc"
            End If
            ' strOldFields is the select list between the first space and the last " From ". The
            ' order column then becomes its first field, whatever order value came in.
            strOldFields = strSQL.Substring(strSQL.IndexOf(" "), strSQL.LastIndexOf(" From ") - strSQL.IndexOf(" "))
            strOrd = strOldFields.Substring(0, strOldFields.IndexOf(","))
            '加入分页
            strSQL = strSQL.Replace("Select ", "Select Row_Number() Over(Order By " & strOrd & " " & strSort & ") As _Num,")
            ' For page 3 with rows 10, the bounds are (3-1)*10+1 = 21 and 3*10 = 30.
            strSQLPage = "Select " & strOldFields & " From (" & strSQL & " Where ValidFlag=1 " & strWhere & ") As Un Where _Num between " & CType((iPage - 1) * iRows + 1, String) & " and " & CType(iPage * iRows, String)
            rst = G_objService.DB_ExecSelectSQL(strSQLPage, False)

            Response.Write(WriteToJson(rst))

            Response.Write("]}")
        Else


            ' The XML path has no paging. AttSQL and the search filter are joined after
            ' ValidFlag=1 by SB_AddSQLString.
            strSQL = strSQL & " Where ValidFlag=1 "
            strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

            rst = G_objService.DB_ExecSelectSQL(G_objService.SB_AddSQLString(strSQL, strWhere), False)


            Response.Charset = "gb2312"
            Response.ContentType = "text/xml"

            Response.Write(WritToXML(rst))
        End If

        Response.End()
    End Sub
#Region " Web 窗体设计器生成的代码 "
    '该调用是 Web 窗体设计器所必需的。
    Private Sub InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Each row becomes an object with keys C0, C1 and so on in field order. Values are trimmed and
    ''' escaped, LF and tab become spaces, and CR is removed. Because the last comma is cut, an
    ''' empty recordset yields an empty string.
    ''' </summary>
    Private Function WriteToJson(ByVal rs As ADODB.Recordset) As String
        Dim strValue As String
        Dim iIdx As Integer
        Dim sbr As New System.Text.StringBuilder("")
        strValue = ""

        While Not rs.EOF
            sbr.Append("{")
            For iIdx = 0 To rs.Fields.Count - 1
                sbr.Append("""C" & CType(iIdx, String) & """:")

                ' Backslashes are doubled before quotes are escaped, so a\"b becomes a\\\"b.
                strValue = System.Text.RegularExpressions.Regex.Replace(CStr(G_objService.SB_MyTrim(rs.Fields(iIdx).Value)).Replace("\", "\\"), """", "\""", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, vbLf, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, vbCr, "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                strValue = System.Text.RegularExpressions.Regex.Replace(strValue, vbTab, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

                sbr.Append("""" & strValue & """")
                If iIdx < (rs.Fields.Count - 1) Then
                    sbr.Append(",")
                End If
            Next
            sbr.Append("},")
            rs.MoveNext()
        End While
        strValue = sbr.ToString
        If strValue.Length > 0 Then
            strValue = strValue.Substring(0, strValue.Length - 1)
        End If
        Return strValue
    End Function

    ''' <summary>
    ''' Builds &lt;Recordset&gt;&lt;Row&gt;&lt;C0&gt;...&lt;/C0&gt;&lt;/Row&gt;&lt;/Recordset&gt;
    ''' with no declaration or indentation, and XmlWriter escapes the text. Any exception returns an
    ''' empty string instead of partial XML.
    ''' </summary>
    Private Function WritToXML(ByVal rs As ADODB.Recordset) As String
        Dim iIdx As Integer
        Dim sbr As New System.Text.StringBuilder("")
        Dim settings As New System.Xml.XmlWriterSettings()

        settings.OmitXmlDeclaration = True       '省略XML定义语句
        settings.Indent = False                  '自动缩进
        settings.NewLineOnAttributes = False     '属性写入新行


        Try
            Using writer As XmlWriter = XmlWriter.Create(sbr, settings)
                writer.WriteStartDocument()
                writer.WriteStartElement("Recordset")

                While Not rs.EOF
                    writer.WriteStartElement("Row")
                    For iIdx = 0 To rs.Fields.Count - 1
                        writer.WriteStartElement("C" & CType(iIdx, String))
                        writer.WriteValue(G_objService.SB_MyTrim(rs.Fields(iIdx).Value))
                        writer.WriteEndElement()
                    Next
                    writer.WriteEndElement()
                    rs.MoveNext()
                End While
                writer.WriteEndElement()
                writer.WriteEndDocument()
                writer.Flush()
            End Using
            WritToXML = sbr.ToString
        Catch ex As Exception

            WritToXML = ""
        End Try



    End Function
    ''' <summary>
    ''' Returns True when the text has at least one character in the range U+4E00 to U+9FA5, so
    ''' "abc" gives False.
    ''' </summary>
    Private Function IsHZString(ByVal strValue As String) As Boolean
        Dim strTemp As String
        Dim match As System.Text.RegularExpressions.Match
        Dim rex As New System.Text.RegularExpressions.Regex("[\u4e00-\u9fa5]+")

        strTemp = strValue
        match = rex.Match(strTemp)
        If match.Length = 0 Then
            Return False
        End If
        Return True
    End Function
End Class
