' Shared helpers for ASP.NET list and query pages: constants for list-view buttons, access keys,
' query operators and data types, plus functions that fill operator drop-downs, build and
' substitute client script, and convert recordsets, tables and XML. A query operator travels as an
' integer. InitQryCbo stores it as each item's Value, GetCboValue and SetCboValue read and restore
' it, and ConvertQryOperator turns it into SQL text. Script templates carry @ParaN@ placeholders
' that ConvertListViewPara fills from a ten-slot array. The helpers that take SysServer use it
' only for captions, system values, login parameters or debug logging.
Imports CalvoBex

Public Module modCtlCommon

    ''' <summary>
    ''' Numeric codes for the standard list-view buttons; the codes are not contiguous, since the
    ''' extended search entry sits at 15 while the rest run from 0 to 9.
    ''' </summary>
    Public Enum LVStdBtn
        BTN_NO = 0

        BTN_New = 1

        BTN_Edit = 2

        BTN_View = 3

        BTN_Del = 4

        BTN_Search = 5

        BTN_Print = 6

        BTN_DirPrt = 7

        BTN_Refresh = 8

        BTN_Excel = 9

        BTN_SearchEx = 15

    End Enum
    'CtlMT.ControlType 的取值(1 = 树形下拉)
    Public Enum ListViewUserMTType
        TreeView = 1
    End Enum
    ''' <summary>
    ''' Both newline constants resolve to vbNewLine, so switching between them changes no output.
    ''' </summary>
    Public Const ConNewLine As String = vbNewLine
    Public Const conNewLineDebug As String = vbNewLine
    Public Const G_conQryCtlWid = 250
    Public Const conLVBtnDefHei As Integer = 20
    Public Const conLVBtnDefWid As Integer = 50
    Public Const conLVBtnMenuDefWid As Integer = 70
    ''' <summary>
    ''' Default pixel sizes for generated controls; these are module-level variables rather than
    ''' constants, so a change made by one page is seen by every later caller in the same
    ''' application domain.
    ''' </summary>
    Public G_lDateWidth As Integer = 90
    Public G_lDateTimeWidth As Integer = 125
    Public G_lNumWidth As Integer = 80
    Public G_lTextWidth As Integer = 80
    Public G_lCapWidth As Integer = 60
    Public G_lCtlHei As Integer = 20
    Public G_lQryWidth As Integer = 40
    ''' <summary>
    ''' Attribute fragments written into tags as they stand; the doubled quotes produce markup such
    ''' as ACCESSKEY="N".
    ''' </summary>
    Public Const conAccessKeyNew = "ACCESSKEY=""N"""
    Public Const conAccessKeyCopy = "ACCESSKEY=""C"""
    Public Const conAccessKeySave = "ACCESSKEY=""S"""
    Public Const conAccessKeyBack = "ACCESSKEY=""B"""
    Public Const conAccessKeyRefresh = "ACCESSKEY=""R"""
    Public Const conAccessKeyEdit = "ACCESSKEY=""U"""
    Public Const conAccessKeyView = "ACCESSKEY=""W"""
    Public Const conAccessKeyDelete = "ACCESSKEY=""L"""
    Public Const conAccessKeyQuery = "ACCESSKEY=""Q"""
    Public Const conAccessKeyPrint = "ACCESSKEY=""P"""
    Public Const conAccessKeyExcel = "ACCESSKEY=""E"""
    ''' <summary>
    ''' The joiners are padded with spaces so that conditions can be concatenated directly.
    ''' </summary>
    Public Const conSQLOP_AND = " AND "
    Public Const conSQLOP_OR = " OR "
    '   条件操作符定义值
    Public Const conSQLEqual = 0
    ''' <summary>
    ''' Operator codes 0 to 7 are the Values stored in the query drop-down and the inputs to
    ''' ConvertQryOperator.
    ''' </summary>
    Public Const conSQLLike = 1
    Public Const conSQLGreater = 2      '大于
    Public Const conSQLGreaterOrEqual = 3       '大于或等于
    Public Const conSQLLess = 4     '小于
    Public Const conSQLLessOrEqual = 5      '小于或等于
    Public Const conSQLNotEqual = 6
    Public Const conSQLNotLike = 7

    ''' <summary>
    ''' Data-type codes that InitQryCbo uses to decide which operators a field offers.
    ''' </summary>
    Public Const conDataTypeConst As Integer = 0
    Public Const conDataTypeMaintain = 1
    Public Const conDataTypeText = 2
    Public Const conDataTypeNumber = 3
    Public Const conDataTypeDate = 4
    Public Const conDataTypeID = 5

    Public Const conGridStdName = "obj"
    Public Const conGridStdNameJQ = "listviewgrid"
    ''' <summary>
    ''' Client-side function names emitted into grid buttons; the view and edit entries share one
    ''' function name.
    ''' </summary>
    Public Const conGridBtnNew = "DoOpNew"      '新增
    Public Const conGridBtnEdit = "DoOpEdit"        '编辑
    Public Const conGridBtnView = "DoOpEdit"        '浏览
    Public Const conGridBtnDel = "DoOpDel"      '删除
    Public Const conGridBtnPrint = "DoOpPrint"      '打印
    Public Const conGridBtnPrtDirect = "DoOpPrtDir"     '直接打印
    Public Const conCssLVBtnNormal As String = "LVBtnNormal"
    Public Const conCssLVBtnBold As String = "LVBtnBold"

    Public Const conQryIdxViewState = "G_CtlQryIdx"
    Public Const ConLGUSBKEY As String = "USBKEY"

    '   标题对其方式
    Public Enum Align
        Left = 0 '标题左对齐
        Right = 1 '标题右对齐
        Center = 2 '标题居中
        Top = 3 '标题置于上面
    End Enum
    Public Const conCtlCapAlign = Align.Left
    ''' <summary>
    ''' Returns caption text for a field. A negative index returns "" before any lookup. With
    ''' bCapPrivirity True, a non-empty strCaption is kept and only an empty one is looked up by
    ''' lCapIdx. With False, the lookup always replaces it. Any exception from the lookup also
    ''' yields "".
    ''' </summary>
    Public Function SetCtlCaption(ByRef G_oSvc As SysServer, ByVal strCaption As String, ByVal lCapIdx As Integer, Optional ByVal bCapPrivirity As Boolean = True) As String
        If lCapIdx < 0 Then
            Return ""
        End If
        Try
            If bCapPrivirity Then
                If Len(strCaption) = 0 Then
                    strCaption = G_oSvc.DB_GetFieldCaption(lCapIdx)
                End If
            Else
                strCaption = G_oSvc.DB_GetFieldCaption(lCapIdx)
            End If
            Return strCaption
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Const conColIdxLen1 As String = "20"
    Public Const conColIdxLen2 As String = "25"
    Public Const conColIdxLen3 As String = "32"
    Public Const conColIdxLen4 As String = "38"
    ''' <summary>
    ''' Rebuilds the operator list for a query field of type lType. "=" is always added first.
    ''' Const, number, date and ID types add the ordering comparisons and !=. Maintain adds Like, !=
    ''' and !Like. Text adds Like, the comparisons, !Like and !=. Any other type leaves only "=".
    ''' Each item's Value is its operator code as text, so "&gt;=" carries "3".
    ''' </summary>
    Public Sub InitQryCbo(ByVal lType As Integer, ByRef cboQry As System.Web.UI.WebControls.DropDownList)
        cboQry.Items.Clear()
        ' Setting Value on the item just added pairs the display text with its code.
        cboQry.Items.Add("=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLEqual)
        Select Case lType
            Case conDataTypeConst, conDataTypeNumber, conDataTypeDate, conDataTypeID
                cboQry.Items.Add(">") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLGreater)
                cboQry.Items.Add(">=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLGreaterOrEqual)
                cboQry.Items.Add("<") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLess)
                cboQry.Items.Add("<=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLessOrEqual)
                cboQry.Items.Add("!=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLNotEqual)
            Case conDataTypeMaintain ' = 1
                cboQry.Items.Add("Like") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLike)
                cboQry.Items.Add("!=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLNotEqual)
                cboQry.Items.Add("!Like") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLNotLike)
            Case conDataTypeText 'Text   Like + 其他
                cboQry.Items.Add("Like") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLike)
                cboQry.Items.Add(">") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLGreater)
                cboQry.Items.Add(">=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLGreaterOrEqual)
                cboQry.Items.Add("<") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLess)
                cboQry.Items.Add("<=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLLessOrEqual)
                cboQry.Items.Add("!Like") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLNotLike)
                cboQry.Items.Add("!=") : cboQry.Items(cboQry.Items.Count - 1).Value = Convert.ToString(conSQLNotEqual)

        End Select
    End Sub
    ''' <summary>
    ''' Maps an operator code to SQL text with surrounding spaces, ready to sit between a column and
    ''' a value. Any code not listed, conSQLEqual included, falls back to " = ". For example, 7
    ''' gives " Not Like ".
    ''' </summary>
    Public Function ConvertQryOperator(ByVal lOperator As Integer) As String
        Dim strOP As String = " = "
        Select Case lOperator
            Case conSQLNotEqual 'NotEqu
                strOP = " != "
            Case conSQLLike
                strOP = " Like "
            Case conSQLGreater '>
                strOP = " > "
            Case conSQLGreaterOrEqual '>=
                strOP = " >= "
            Case conSQLLess '<
                strOP = " < "
            Case conSQLLessOrEqual
                strOP = " <= "
            Case conSQLNotLike
                strOP = " Not Like "
        End Select
        Return strOP
    End Function

    Public Function ConvertListViewPara(ByRef G_oSvc As SysServer, ByVal strScript As String, ByVal m_ArrPara() As Object) As String
        Try
            If m_ArrPara(0) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara1, m_ArrPara(0).ToString)
            End If
            If m_ArrPara(1) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara2, m_ArrPara(1).ToString)
            End If
            If m_ArrPara(2) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara3, m_ArrPara(2).ToString)
            End If
            If m_ArrPara(3) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara4, m_ArrPara(3).ToString)
            End If
            If m_ArrPara(4) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara5, m_ArrPara(4).ToString)
            End If
            If m_ArrPara(5) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara6, m_ArrPara(5).ToString)
            End If
            If m_ArrPara(6) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara7, m_ArrPara(6).ToString)
            End If
            If m_ArrPara(7) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara8, m_ArrPara(7).ToString)
            End If
            If m_ArrPara(8) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara9, m_ArrPara(8).ToString)
            End If
            If m_ArrPara(9) IsNot Nothing Then
                strScript = strScript.Replace(conScriptPara10, m_ArrPara(9).ToString)
            End If
        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("ConvertListViewPara", ex.Message)
        End Try
        Return strScript
    End Function
    ''' <summary>
    ''' Selects the first item whose Value equals lValue as text and returns True. A negative code
    ''' returns False at once, and when nothing matches the current selection is left untouched.
    ''' </summary>
    Public Function SetCboValue(ByRef cbo As System.Web.UI.WebControls.DropDownList, ByVal lValue As Integer) As Boolean
        Dim bRtn As Boolean = False
        If lValue < 0 Then Return False
        Dim lLp As Integer
        Dim strVal As String = Convert.ToString(lValue)
        For lLp = 0 To cbo.Items.Count - 1
            If cbo.Items(lLp).Value = strVal Then
                cbo.SelectedIndex = lLp
                bRtn = True
                Exit For
            End If
        Next
        Return bRtn
    End Function
    ''' <summary>
    ''' Returns the selected item's Value as an Integer, or -1 when nothing is selected. The
    ''' string-to-Integer conversion is implicit, so a non-numeric Value raises an exception to the
    ''' caller.
    ''' </summary>
    Public Function GetCboValue(ByRef cbo As System.Web.UI.WebControls.DropDownList) As Integer
        Dim lRtn As Integer = -1
        If cbo.SelectedIndex >= 0 Then
            lRtn = cbo.Items(cbo.SelectedIndex).Value
        Else
            lRtn = -1
        End If
        Return lRtn
    End Function
    Public Const conScriptBtnID As String = "@BtnID@"
    Public Const conScriptTempletIndex As String = "@PrtIdx@"
    Public Const conScriptTempletAttSQL As String = "@PrtSQL@"
    'scripy PARA
    Public Const conScriptPara1 As String = "@Para1@"
    Public Const conScriptPara2 As String = "@Para2@"
    Public Const conScriptPara3 As String = "@Para3@"
    Public Const conScriptPara4 As String = "@Para4@"
    Public Const conScriptPara5 As String = "@Para5@"
    Public Const conScriptPara6 As String = "@Para6@"
    Public Const conScriptPara7 As String = "@Para7@"
    Public Const conScriptPara8 As String = "@Para8@"
    Public Const conScriptPara9 As String = "@Para9@"
    Public Const conScriptPara10 As String = "@Para10@"
    ''' <summary>
    ''' Builds a call to a grid script function whose arguments are the grid object, the form index,
    ''' the parameter (0 when strPara is empty) and the current row. A single grid uses the fixed
    ''' name obj, while multiple grids append the form index to choose one. Example: DoOpEdit with
    ''' form 2 and para 5 gives DoOpEdit(obj2,2,5,GetRowCurr(obj2)) when multi and
    ''' DoOpEdit(obj,2,5,GetRowCurr()) otherwise.
    ''' </summary>
    Public Function ConvertGridJSFuntion(ByVal m_bMultiGrid As Boolean, ByVal strPara As String, ByVal lFormIdx As Integer, ByVal strJsFun As String, Optional ByVal lJsFunType As Integer = 0) As String
        Dim strForm As String = Convert.ToString(lFormIdx), strRtn As String = ""
        If m_bMultiGrid = False Then
            If Len(strPara) > 0 Then
                strRtn = strJsFun + "(obj," + strForm + "," + strPara + ",GetRowCurr())" '2+para
            Else
                strRtn = strJsFun + "(obj," + strForm + ",0,GetRowCurr())" '2+para
            End If
        Else
            '   MultiGrid      
            If Len(strPara) > 0 Then
                strRtn = strJsFun + "(obj" + strForm + "," + strForm + "," + strPara + ",GetRowCurr(obj" + strForm + "))" '2+para
            Else
                strRtn = strJsFun + "(obj" + strForm + "," + strForm + ",0,GetRowCurr(obj" + strForm + "))" '2+para
            End If
        End If
        Return strRtn
    End Function
    ''' <summary>
    ''' Adds a change handler chosen by control type. HtmlTextWriter.AddAttribute applies to the
    ''' next tag begun, so this must run before the control's begin tag is rendered. Type 3 and any
    ''' type not listed get no handler.
    ''' </summary>
    Public Sub GetFormChangeScript(ByVal writer As System.Web.UI.HtmlTextWriter, ByVal lCtlType As Integer)
        Dim strAttr As String = ""
        Select Case lCtlType
            Case 0
                writer.AddAttribute("onchange", "OnFormChg()")
            Case 1
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 2
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 3
                '   不做思索
            Case 4
                writer.AddAttribute("onkeypress", "OnFormChg()")
            Case 5
                writer.AddAttribute("onkeypress", "OnFormChg()")
        End Select
    End Sub
    '   2014/10/21                  新使用的方式
    Public Sub GetFormChangeScriptNew(ByVal oCtl As System.Web.UI.WebControls.WebControl, ByVal lCtlType As Integer)
        ' Uses the same type mapping as GetFormChangeScript, but sets the attribute on the control
        ' itself, so it can be called at any point before rendering. Here type 1 uses onkeyup
        ' instead of onkeypress.
        Dim strAttr As String = ""
        Select Case lCtlType
            Case 0
                oCtl.Attributes.Add("onchange", "OnFormChg()")
            Case 1
                oCtl.Attributes.Add("onkeyup", "OnFormChg()")
            Case 2
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
            Case 3
                '   不做思索
            Case 4
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
            Case 5
                oCtl.Attributes.Add("onkeypress", "OnFormChg()")
            Case Else
                '   不处理
        End Select
    End Sub
    ''' <summary>
    ''' For each direct child of oForm that is a CtlMT with MTType 7, appends a space and a system
    ''' value to its AttSQL; the value's index is 10120 plus login parameter 200. Nested controls
    ''' are not visited. Each call appends again, so running it twice on the same form adds the
    ''' suffix twice.
    ''' </summary>
    Public Sub SetMTControlAttSQL(ByRef G_oSvc As SysServer, ByRef oForm As System.Web.UI.Control)
        If oForm IsNot Nothing Then
            Dim lLp As Integer = oForm.Controls.Count - 1
            Dim oCtlTemp As CustomControls.CtlMT
            For lCtl As Integer = 0 To lLp
                ' Controls are matched by their full type name string, so a subclass or a type in
                ' another namespace is not picked up.
                If oForm.Controls(lCtl).ToString = "WelraVio.CustomControls.CtlMT" Then
                    oCtlTemp = oForm.Controls(lCtl)
                    If oCtlTemp.MTType = 7 Then
                        oCtlTemp.AttSQL = oCtlTemp.AttSQL + " " + G_oSvc.DB_GetSystemValue(10120 + G_oSvc.LG_GetParaInt(200))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies an ADO recordset into a new DataTable through OleDbDataAdapter.Fill, then closes the
    ''' recordset, so the caller must not read rs afterwards. A Nothing recordset returns Nothing.
    ''' </summary>
    Public Function RsToDt(ByVal rs As ADODB.Recordset) As System.Data.DataTable
        If rs Is Nothing Then
            Return Nothing
        End If
        Dim dt As New Data.DataTable
        Dim ada As New System.Data.OleDb.OleDbDataAdapter
        ada.Fill(dt, rs)
        rs.Close()
        Return dt
    End Function
    ''' <summary>
    ''' Serializes each row as a dictionary from column name to string, giving a JSON array of
    ''' objects. String columns are trimmed in place, so dt itself is changed. Every value, numbers
    ''' and dates included, becomes its ToString text, and DBNull becomes "". MaxJsonLength is
    ''' raised so large tables are not rejected by the serializer's default limit.
    ''' </summary>
    Public Function DtToJson(ByVal dt As System.Data.DataTable) As String
        Dim jss As New System.Web.Script.Serialization.JavaScriptSerializer
        jss.MaxJsonLength = Integer.MaxValue
        Dim al As New System.Collections.ArrayList
        Dim dic As System.Collections.Generic.Dictionary(Of String, Object)
        For Each dr As System.Data.DataRow In dt.Rows
            dic = New System.Collections.Generic.Dictionary(Of String, Object)
            For Each dc As System.Data.DataColumn In dt.Columns
                If dc.DataType Is System.Type.GetType("System.String") = True Then
                    dr(dc.ColumnName) = dr(dc.ColumnName).ToString.Trim
                End If
                dic.Add(dc.ColumnName, dr(dc.ColumnName).ToString)
            Next
            al.Add(dic)
        Next
        Return jss.Serialize(al)
    End Function
    'Function Fun:                             通过URL获得URL的页面HTML内容
    'Parameter:strUrl string 需要获得HMTL内容的地址
    '          page --- page 获得HTML的页面
    'Return:   strRtn 获得的HTML页面的内容
    'Date:     2014/05/19
    Public Function GetUrlContent(ByVal strUrl As String, ByVal page As System.Web.UI.Page, ByVal Svc As SysServer) As String
        If strUrl.StartsWith("http", StringComparison.CurrentCultureIgnoreCase) = False Then
            '   处理带回切换的形式
            If strUrl.StartsWith("..") Then
                strUrl = strUrl.Substring(2)
            End If
            If strUrl.StartsWith("/") = False Then
                strUrl = "/" + strUrl
            End If
            Dim strAppPath As String = page.Request.ApplicationPath
            If strAppPath = "/" Then
                strAppPath = ""
            End If
            strUrl = page.Request.Url.Scheme + Uri.SchemeDelimiter + page.Request.Url.Authority + strAppPath + strUrl
        End If
        Dim strRtn As String
        Try
            ' The page is fetched by a separate server-side request, and nothing from the incoming
            ' request is copied onto it.
            Dim objReq As System.Net.WebRequest = System.Net.WebRequest.Create(strUrl)
            Using objRsp As System.Net.WebResponse = objReq.GetResponse()
                Using objStream As System.IO.Stream = objRsp.GetResponseStream()
                    ' The body is decoded with Encoding.Default, the server's system code page,
                    ' regardless of any charset the response declares.
                    Using objReader As System.IO.StreamReader = New System.IO.StreamReader(objStream, System.Text.Encoding.Default)
                        strRtn = objReader.ReadToEnd()
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' Any failure is logged together with the resolved URL, and the function returns "".
            Svc.Sys_WriteDebug("GetUrlContent", "URL: " + strUrl + " Error:" + ex.Message)
            strRtn = ""
        End Try
        Return strRtn
    End Function
    ''' <summary>
    ''' Loads XML text into a new DataSet using ReadXml. Any parse error is swallowed and Nothing is
    ''' returned instead.
    ''' </summary>
    Public Function ConvertXMLToDataSet(xmlData As String) As DataSet
        Dim xmlSR As System.IO.StringReader = Nothing
        Dim xmlTR As System.Xml.XmlTextReader = Nothing
        Try
            Dim xds As New DataSet()
            xmlSR = New System.IO.StringReader(xmlData)
            xmlTR = New System.Xml.XmlTextReader(xmlSR)
            ' With no resolver, the reader does not fetch external entities or DTDs referenced by
            ' the XML.
            xmlTR.XmlResolver = Nothing
            xds.ReadXml(xmlTR)
            Return xds
        Catch ex As Exception
        Finally
            If xmlTR IsNot Nothing Then
                ' Closing the text reader also closes the StringReader beneath it.
                xmlTR.Close()
            End If
        End Try
        Return Nothing
    End Function
End Module
