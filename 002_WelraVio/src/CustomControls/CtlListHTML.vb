' Renders a grid as a raw HTML table, driven by a form-list definition that is loaded by its
' index. Render loads the definition and writes a hover script, the table opening tag and a header
' row. It then writes the data rows, taken either from a table handed in through SetData or from a
' query built from the definition plus extra SQL. WritToHTML turns each data row into a TR, and
' any image columns registered through ImageColAdd become links whose @COL(n)@ placeholders are
' filled from that row. The header step must run before the rows, because it scales the field
' widths that the row step then tests.
Imports System.ComponentModel.Design
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AWSysScript.SysScriptVar
Imports CalvoBex.SysAppType
Imports CalvoBex.SysFormType


Namespace CustomControls

Public Class CtlListHTML
    Inherits WebControl
    Implements INamingContainer
#Region "Property"
    ''' <summary>
    ''' Page-level service, fetched in OnInit; every query, SQL helper and debug log goes through
    ''' it.
    ''' </summary>
    Dim G_oSvc As CalvoBex.SysServer
    Dim oForm As New CalvoBex.SysFormList

    Dim m_lFormIndex As Integer
    ''' <summary>
    ''' Set only on the query path in GetHTMLList; rows supplied through SetData leave it unchanged.
    ''' </summary>
    Dim m_lTotalRow As Integer = 0

    Dim m_strAttSQL As String
    Dim m_bDblClickEvent As Boolean = False
    ''' <summary>
    ''' When False, Render writes the header but no data rows.
    ''' </summary>
    Private m_bRunning As Boolean = True

    Dim m_strTRBKColor0 As String = "white"
    Dim m_strTRBKColor1 As String = "#EFF8EA"
    Dim m_strTRMVColor As String = "#AAC6E7"
    Dim m_lHeightRow As Integer = 25

    Dim m_bAddBlank As Boolean = True
    Dim m_bWithHead As Boolean = False
    '
    Dim lArrImageCount As Integer = 0
    ''' <summary>
    ''' Five slots (indices 0 to 4), kept in step with ArrImageColScritp by slot index.
    ''' </summary>
    Dim ArrImageColIdx(4) As Integer
    Dim ArrImageColScritp(4) As String
#End Region

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)
        ' The service must be set on oForm here, before Render calls LoadFormList and GetSQLList.
        G_GetPageSvc(Me.Page, G_oSvc)
        oForm.SetService(G_oSvc)
    End Sub


#Region "控制器属性"
    Public Property FormIndex() As Integer
        Get
            Return m_lFormIndex
        End Get
        Set(value As Integer)
            m_lFormIndex = value
        End Set
    End Property

    Public Property AttSQL() As String
        Get
            Return m_strAttSQL
        End Get
        Set(value As String)
            m_strAttSQL = value
        End Set
    End Property

    Public ReadOnly Property ListPrvAttSQL() As String
        Get
            Return oForm.ListPrvAttSQL
        End Get
    End Property

    Public Property Running() As Boolean
        Get
            Return m_bRunning
        End Get
        Set(value As Boolean)
            m_bRunning = value
        End Set
    End Property
    Public Property IsDblClickEvent() As Boolean
        Get
            Return m_bDblClickEvent
        End Get
        Set(value As Boolean)
            m_bDblClickEvent = value
        End Set
    End Property

    Public Property IsHead() As Boolean
        Get
            Return m_bWithHead
        End Get
        Set(value As Boolean)
            m_bWithHead = value
        End Set
    End Property
    Public Property HeightRow() As Integer
        Get
            Return m_lHeightRow
        End Get
        Set(value As Integer)
            m_lHeightRow = value
        End Set
    End Property
#End Region


    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim strTRID As String = ""
        Dim strJAVASC As String = ""

        On Error GoTo ErrHand
        ' With an index of 0 or less, or a definition that fails to load, the control writes
        ' nothing at all.
        If m_lFormIndex > 0 Then
            If oForm.LoadFormList(m_lFormIndex) Then
                writer.Write(GetGridHTMLScript())
                writer.Write("<TABLE style='cellSpacing:0;cellPadding:0;border:1;border-collapse:collapse;'>")
                writer.Write(GetGridHTMLHead(m_bWithHead))

                If m_bRunning Then
                    ' Data passed in through SetData takes priority, but only when it has rows;
                    ' Nothing or an empty table falls back to running the query.
                    If Not m_oDataTable Is Nothing Then
                        If m_oDataTable.Rows.Count > 0 Then
                            writer.Write(WritToHTML(True, m_oDataTable))
                            writer.Write("</TABLE>")

                            Return
                        End If

                    End If
                    writer.Write(GetHTMLList(m_lFormIndex, "", 0))
                End If
                writer.Write("</TABLE>")
            End If
        End If
        Exit Sub

' Any error is only logged, so output already written stays on the page, possibly without a
' closing TABLE tag.
ErrHand:
        G_oSvc.Sys_WriteDebug("CtlListView Render", ErrorToString())
    End Sub


    Private Function GetGridHTMLHead(ByVal bWithHead As Boolean) As String
        Dim strTableHead As String = ""

        strTableHead = "<TR>"
        Dim I As Integer

        ' Starts at 1 because field 0 matches the key column, which the row step also skips.
        For I = 1 To oForm.FieldCount - 1
            ' Overwrites the stored width in place. A width of 300 becomes 20 and is shown, while
            ' 150 becomes 10 and is hidden, both here and in WritToHTML.
            oForm.Fields(I).Width = oForm.Fields(I).Width / 15

            If bWithHead And oForm.Fields(I).Width > 10 Then
                strTableHead = strTableHead & "<TD  class='GridHeader' width=" & oForm.Fields(I).Width & "px" & ">" & oForm.Fields(I).CurrentCaption & "</TD>"
            End If
        Next

        ' When bWithHead is False the result is an empty "<TR></TR>" row.
        strTableHead = strTableHead & "</TR>"

        Return strTableHead
    End Function


    Private Function GetGridHTMLScript() As String
        Dim strJAVASC As String = ""

        strJAVASC = "<script language=javascript>"
        ' One shared global holds the colour under the pointer, so OnTROut restores whatever the
        ' last OnTROver saved.
        strJAVASC = strJAVASC & "var strOldColor;"
        strJAVASC = strJAVASC & "function OnTROver(me){strOldColor=me.bgColor;me.bgColor='" & m_strTRMVColor & "'}"
        strJAVASC = strJAVASC & "function OnTROut(me){me.bgColor=strOldColor}"
        strJAVASC = strJAVASC & "</script>" & vbNewLine

        Return strJAVASC
    End Function

    Private Function GetHTMLList(ByVal lListIndex As Integer, ByVal strAttSQL As String, Optional ByVal lMaxRow As Integer = 0) As String
        Dim strSQL As String
        Dim oDataTable As System.Data.DataTable
        On Error GoTo ErrHand

        ' The user condition in m_strAttSQL is appended first, then the caller's strAttSQL, before
        ' variables in the SQL are converted.
        strSQL = oForm.GetSQLList(True)
        strSQL = G_oSvc.SB_AddSQLString(strSQL, m_strAttSQL) ''追加语句
        strSQL = G_oSvc.SB_AddSQLString(strSQL, strAttSQL)
        strSQL = G_oSvc.PV_ConvertSQLVar(strSQL)
        oDataTable = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)

        ' The count covers every row returned; no cap is applied here.
        m_lTotalRow = oDataTable.Rows.Count ''记录行数

        Return WritToHTML(True, oDataTable)


ErrHand:
        G_oSvc.Sys_WriteDebug("GetXMLList", Err.Description)
        ' On error this returns the function's own return variable, which is never assigned, so it
        ' yields Nothing and Render writes nothing for the rows.
        Return GetHTMLList
    End Function

    Private m_oDataTable As DataTable = Nothing
    Public Sub SetData(ByRef oData As DataTable)
        m_oDataTable = oData
    End Sub


    Private Function WritToHTML(ByVal bConvert As Boolean, ByRef rs As System.Data.DataTable) As String
        Dim strHTML As String = ""
        Dim column As Integer
        Dim i As Integer
        Dim lForm As CalvoBex.SysFormField
        Dim sTRBKColor As String
        Dim strTRCell As String = ""
        Dim lPicCol As Integer
        Dim lIdx As Integer
        On Error GoTo ErrHand
        lPicCol = 0
        For i = 0 To rs.Rows.Count - 1
            If rs.Rows.Count = -1 Then Exit For
            ' lPicCol is i + 1, so the first row (1, odd) gets the "#EFF8EA" colour and the second
            ' gets white; it also numbers the row ids MyTr1, MyTr2 and so on.
            lPicCol = lPicCol + 1
            If lPicCol Mod 2 = 0 Then
                sTRBKColor = m_strTRBKColor0
            Else
                sTRBKColor = m_strTRBKColor1
            End If

            ' The double-click handler passes the value of column 0 as the row key; DblClickRow
            ' must exist in the page's script.
            strTRCell = "<TR id='MyTr" & lPicCol & "' " & "height=" & Me.m_lHeightRow & " bgcolor='" & sTRBKColor & "' onmouseover='javascript:OnTROver(this)' onmouseout='javascript:OnTROut(this)' style='cursor:hand;' " & IIf(m_bDblClickEvent, "ondblclick='DblClickRow(" & GetRowKeyScript(rs.Rows(i).Item(0).ToString) & ")'", "") & ">"

            Dim strAlign As String = ""

            ' Columns are matched to oForm.Fields by position, so the query's column order must
            ' follow the definition.
            For column = 1 To rs.Columns.Count - 1
                ' This reuses the widths already divided by 15 in GetGridHTMLHead, which keeps the
                ' data cells aligned with the header cells.
                If oForm.Fields(column).Width > 10 Then
                    lIdx = CvtToImageCol(column) '图标列

                    If lIdx < 0 Then '非图标
                        strTRCell = strTRCell & "<TD class='GridCell'>"
                        Select Case CType(oForm.Fields(column).DataType, Integer)
                            Case 0, 4
                                strAlign = " Align=center"
                            Case 3  '数字
                                strAlign = " Align=right"
                            Case Else
                                strAlign = ""
                        End Select
                        lForm = oForm.Fields(column)
                        strTRCell = strTRCell & "<DIV class='GridDiv'" & strAlign & ">"
                        ' Cell text is trimmed and HTML-encoded before output.
                        strTRCell = strTRCell & HttpUtility.HtmlEncode(G_oSvc.SB_MyTrim(rs.Rows(i).Item(column).ToString))
                        strTRCell = strTRCell & "</DIV>"
                    Else '图标列
                        strTRCell = strTRCell & "<TD class='GridCell' Align=center>"

                        strTRCell = strTRCell & ConvertPara(ArrImageColScritp(lIdx), rs.Rows(i))
                    End If

                    strTRCell = strTRCell & "</TD>"
                End If
            Next

            strTRCell = strTRCell & "</TR>"

            strHTML = strHTML & strTRCell
        Next

        Return strHTML
ErrHand:
        G_oSvc.Sys_WriteDebug("Error", ErrorToString() & "**WritToHTML " & Convert.ToString(i) & "**" & CDbl(Convert.ToString(column)))
        ' On error the partly built rows are dropped, and the unassigned return variable (Nothing)
        ' is returned.
        Return WritToHTML
    End Function

    ''' <summary>
    ''' 添加图表列
    ''' </summary>
    Public Sub ImageColAdd(ByVal lCol As Integer, ByVal strImage As String, ByVal strFun As String, ByVal strImgTips As String, Optional ByVal strBefScript As String = "", Optional ByVal strOpenMode As String = "_blank")
        ' Stores an image link for column lCol. A sixth call overruns the five slots and raises
        ' IndexOutOfRangeException. Placeholders such as @COL(2)@ in strFun or the other strings
        ' are filled per row by ConvertPara.
        Dim strScript As String
        ArrImageColIdx(lArrImageCount) = lCol
        strScript = ""
        If strBefScript.Length > 0 Then strScript = "<SCRIPT>" & strBefScript & "</SCRIPT>"
        strScript = strScript & "<A href='" & strFun & "' target='" & strOpenMode &
            "'><img src='" & strImage & "' alt='" & strImgTips & "' border='0' /></A>"
        ArrImageColScritp(lArrImageCount) = strScript
        lArrImageCount += 1
    End Sub
    Private Function ConvertPara(ByVal strPara As String, ByVal rs As DataRow) As String
        Dim sArr() As String
        Dim lT As Integer
        Dim strT As String
        Dim lCol As Integer

        ' For "a.aspx?id=@COL(2)@", the split gives "a.aspx?id=", "COL(2)" and "". The piece
        ' "COL(2)" becomes column 2, and "@COL(2)@" is replaced by that row's encoded value.
        sArr = (strPara).Split("@")   ''分析参数
        For lT = 0 To sArr.Length - 1
            If Left(sArr(lT).ToUpper(), 4) = "COL(" Then
                strT = Replace(sArr(lT).ToUpper(), "COL(", "")
                strT = Replace(strT, ")", "")
                lCol = G_oSvc.SB_MyVal(strT)
                ' The prefix test ignores case, but only the uppercase form @COL(n)@ is actually
                ' replaced.
                strPara = strPara.Replace("@COL(" & lCol.ToString & ")@", HttpUtility.HtmlEncode(G_oSvc.SB_MyTrim(CStr(rs(lCol).ToString))))
            End If
        Next
        Return strPara
    End Function

    Private Function GetRowKeyScript(ByVal strKey As String) As String
        Dim dValue As Double
        ' A numeric key such as "42" is emitted as a bare JavaScript number.
        If Double.TryParse(strKey, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, dValue) Then
            Return HttpUtility.HtmlAttributeEncode(strKey.Trim())
        End If
        ' Text keys are quoted as JavaScript strings and then attribute-encoded, because they sit
        ' inside a single-quoted ondblclick attribute; "AB" becomes &quot;AB&quot;, which the
        ' browser decodes back to "AB".
        Return HttpUtility.HtmlAttributeEncode(HttpUtility.JavaScriptStringEncode(strKey, True))
    End Function

    ''' <summary>
    ''' 是否转化为图片列
    ''' </summary>
    Private Function CvtToImageCol(ByVal lCol As Integer) As Integer
        Dim lIdx As Integer
        ' All five slots are scanned whatever lArrImageCount is. Unused slots hold 0, which never
        ' matches because data columns start at 1. If a column is registered twice, the lower slot
        ' wins.
        For lIdx = 0 To 4
            If lCol = ArrImageColIdx(lIdx) Then
                Return lIdx
            End If
        Next
        Return -1
    End Function
End Class
End Namespace
