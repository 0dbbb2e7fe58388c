' Shows an editable grid: its columns come from a field list loaded by GridIdx, and its rows are
' kept in the DataTable oData, with one child input control per cell. OnInit loads the field
' definitions and builds matching oData columns. OnPreRender then gets the rows in one of three
' ways: it runs the AttSQL query, keeps rows a caller already placed in FormData, or adds default
' rows. After that it creates the cell controls, copies the row values into them and applies the
' locks. Render writes the header, the rows, the add/copy and configured buttons, and client
' scripts for key movement, for adding, copying and deleting rows, and for the XML that FormXML
' reads on postback. The cell for row r, column c is Controls(r * FieldCount + c), and every step
' that reaches a cell depends on that layout.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports System.Web
Imports System.Text
Imports System.ComponentModel
Imports CalvoBex.SysConst
Imports CalvoBex
Imports Fennoza.SysScript

Namespace CustomControls
''' <summary>
''' The class is a naming container, so a child cell with ID Ctl_2_3 gets the client id
''' &lt;ID&gt;_Ctl_2_3. The row markers, the movement script and the XML script all build element
''' ids from that prefix.
''' </summary>
Public Class CtlEditGrid
    Inherits WebControl             'web控件基类
    Implements INamingContainer     '命名容器接口   

    ''' <summary>
    ''' The page service is fetched in OnInit. Database queries, value parsing, string splitting and
    ''' debug logging all go through it, so no member that uses it can run before OnInit.
    ''' </summary>
    Private G_oSvc As SysServer = Nothing                       '处理类
    Private oData As DataTable = New DataTable                  'Data Table
    ''' <summary>
    ''' Holds the field definitions (type, width, caption, default, lock operator, script tag) that
    ''' drive the columns, the cell controls and the generated SQL.
    ''' </summary>
    Private oForm As SysFormList = New SysFormList              '列表类
    ''' <summary>
    ''' Index of the form list whose fields define the columns. When it is 0, InitTableCol loads
    ''' nothing. The header reload in Render and the button lookup both need a value above 1.
    ''' </summary>
    Private m_lGridIdx As Integer = 0                           '创建表格索引 AudiCust=134 506=435
    Private m_lNewRow As Integer = 0                            '创建新行数
    Private m_strAttSQL As String = ""                          '附加选择语句 "GoodsCode='G001' And AudiNo='NSN0702007';"
    Private m_bIsCopyBtn As Boolean = True                      '是否需要加拷贝行
    ''' <summary>
    ''' Comma-separated column indices, for example "1,4". CheckLock locks every cell in those
    ''' columns and ignores indices outside the field range.
    ''' </summary>
    Private m_strLockCol As String = ""                         '锁定列
    ''' <summary>
    ''' Comma-separated row indices, for example "0,3". CheckLock locks every cell in those rows,
    ''' and Render leaves those rows without a delete image.
    ''' </summary>
    Private m_strLockRow As String = ""                         '锁定行
    ''' <summary>
    ''' When True, CheckLock locks every cell, Render drops every row's delete image, and
    ''' GetOneAddBtn disables the configured buttons.
    ''' </summary>
    Private m_bLocked As Boolean = False                        '全部锁定
    ''' <summary>
    ''' Only affects choice-type columns: when True, their hidden inputs start as "-1" whatever the
    ''' row holds.
    ''' </summary>
    Private m_bAllNew As Boolean = False
    ''' <summary>
    ''' Name of the generated key-movement function, &lt;ID&gt;_MV. It is set in OnInit because
    ''' CreateRowCtl builds each cell's call to it.
    ''' </summary>
    Private m_strGDMoveScript As String = ""                    '移动控制
    Private m_bDelete As Boolean = True                         '删除按钮
    ''' <summary>
    ''' When False, OnPreRender skips the query, and the NewShowFlag rules in InitSysFormListBtn
    ''' disable or hide buttons.
    ''' </summary>
    Private m_bRunning As Boolean = True
    ''' <summary>
    ''' Ten-slot parameter array passed to ConvertListViewPara and to each button's visibility
    ''' script. BtnPara exposes it so a page can fill the slots before Render.
    ''' </summary>
    Private m_ArrPara(9) As Object

    Public Property GridIdx() As Integer
        Get
            Return m_lGridIdx
        End Get
        Set(ByVal value As Integer)
            m_lGridIdx = value
        End Set
    End Property

    '创建新行数
    Public Property NewRowCount() As Integer
        Get
            Return m_lNewRow
        End Get
        Set(ByVal value As Integer)
            If m_lNewRow <> value Then
                m_lNewRow = value
            End If
        End Set
    End Property

    Public Property AttSQL() As String
        Get
            Return m_strAttSQL
        End Get
        Set(ByVal value As String)
            m_strAttSQL = value
        End Set
    End Property


    Public Property IsAllNew As Boolean
        Get
            Return m_bAllNew
        End Get
        Set(ByVal value As Boolean)
            m_bAllNew = value
        End Set
    End Property

    Public Property IsDelete As Boolean
        Get
            Return m_bDelete
        End Get
        Set(ByVal value As Boolean)
            m_bDelete = value
        End Set
    End Property

    Public Property IsCopy As Boolean
        Get
            Return m_bIsCopyBtn
        End Get
        Set(ByVal value As Boolean)
            m_bIsCopyBtn = value
        End Set
    End Property

    Public ReadOnly Property BtnPara As Object
        Get
            Return m_ArrPara
        End Get
    End Property
    '20100122ADD显示列表信息
    Public Property FormList() As Object
        Get
            Return oForm
        End Get
        Set(ByVal value As Object)
            oForm = value
        End Set
    End Property
    '20090908ADD显示数据信息
    Public Property FormData() As DataTable
        Get
            Return oData
        End Get
        Set(ByVal value As DataTable)
            oData = value
        End Set
    End Property

    Public Property FormXML() As String
        Get
            Dim xmlWriter As String
            ' Reads the posted value of the hidden input <ID>_ctlXml that Render writes empty at
            ' the top and GetGridXMLScript fills on submit. The setter ignores its value.
            xmlWriter = G_oSvc.SB_MyTrim(Me.Page.Request(ID + "_ctlXml"))
            Return xmlWriter
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property IsRunning As Boolean
        Get
            Return m_bRunning
        End Get
        Set(ByVal value As Boolean)
            m_bRunning = value
        End Set
    End Property

    ''' <summary>
    ''' Per-column client script kept in the field's Tag. RowDataWrite expands it with %ROW% and
    ''' %COL% for each cell. An index outside 0..FieldCount-1 reads as "" and is ignored on write.
    ''' </summary>
    Default Public Property ColAttScript(ByVal lCol As Integer) As String
        Get
            If lCol >= 0 And lCol < oForm.FieldCount Then
                Return oForm.Fields(lCol).Tag
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            If lCol >= 0 And lCol < oForm.FieldCount Then
                oForm.Fields(lCol).Tag = value
            End If
        End Set
    End Property

    Public Property Locked As Boolean
        Get
            Return m_bLocked
        End Get
        Set(ByVal value As Boolean)
            m_bLocked = value
        End Set
    End Property

    Public Property LockCols As String
        Get
            Return m_strLockCol
        End Get
        Set(ByVal value As String)
            m_strLockCol = value
        End Set
    End Property

    Public Property LockRows As String
        Get
            Return m_strLockRow
        End Get
        Set(ByVal value As String)
            m_strLockRow = value
        End Set
    End Property

    ''' <summary>
    ''' Matches without regard to case against either the base field name or the alias and returns
    ''' the first matching index. For example, with fields "GoodsCode" and "Qty", "qty" gives 1, and
    ''' a name that matches neither gives -1.
    ''' </summary>
    Public Function CvtColNameToIdx(ByVal strField As String) As Integer
        Dim I As Integer

        For I = 0 To oForm.FieldCount - 1
            If LCase(oForm.Fields(I).BaseField) = LCase(strField) Or LCase(oForm.Fields(I).FieldNameAS) = LCase(strField) Then
                Return I
            End If
        Next

        Return -1
    End Function
    'LS20140804根据attsql创建一个grid
    Public Function MakingData(strAttSQL As String) As Boolean
        ' Loads rows right away instead of at PreRender. Because oData then holds rows,
        ' OnPreRender skips both its own query and the default rows.
        If m_lGridIdx > 0 Then
            ShowDBData(strAttSQL)
        End If
    End Function


    Protected Overrides Sub OnInit(ByVal e As EventArgs)
        MyBase.OnInit(e)

        ' The service must be in place before InitTableCol, because loading the field list and
        ' logging both use it.
        G_GetPageSvc(Me.Page, G_oSvc)
        oForm.SetService(G_oSvc)

        ' Loads the field list and builds the oData columns early, so rows that a caller adds
        ' through FormData before PreRender fit the column layout.
        Call InitTableCol()
        m_strGDMoveScript = ID & "_MV"
    End Sub

    Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
        MyBase.OnPreRender(e)
        Dim I As Integer

        ' The form fills <ID>_ctlXml from the grid's cells (GetGridXMLScript) before it posts.
        Page.ClientScript.RegisterOnSubmitStatement(Me.GetType(), ID, ID & "_XML();")
        Try
            ' Queries only when a grid is set, the grid is running, a condition exists, and no
            ' caller has filled oData. Rows already in FormData are never replaced.
            If m_lGridIdx > 0 And m_bRunning And Len(m_strAttSQL) > 0 And oData.Rows.Count = 0 Then
                'LS顺序执行oForm.LoadQueryList尽量提前,ShowDBData中有一个对oForm的操作
                Call ShowDBData(m_strAttSQL)
            End If

            ' Leaving here still runs the Finally block, so cells are built for rows from FormData
            ' or from the query just as for default rows.
            If oData.Rows.Count > 0 Then
                Exit Sub
            End If

            ' A count of 0 means one blank row. For example, NewRowCount 3 with no data gives
            ' three rows filled with field defaults.
            If m_lNewRow = 0 Then
                m_lNewRow = 1
            End If
            For I = 0 To m_lNewRow - 1
                AddDataRowInit()
            Next I

        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("EditGrid_OnPreRender", ex.Message)
        Finally
            ' The cells are made here, before the children are pre-rendered, so that each cell's OnPreRender
            ' puts its value into its input: Mono pre-renders no control added later, in Render.
            Try
                ' The order matters: the cells must exist before GridDataWrite and CheckLock reach
                ' them by the r * FieldCount + c index.
                CreateGridCtl()
                GridDataWrite()
                CheckLock()
            Catch ex As Exception
                G_oSvc.Sys_WriteDebug("EditGrid_Render", ex.Message)
            End Try
        End Try
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim I As Integer
        Dim J As Integer
        Dim lCurrIdx As Integer
        Dim lLen As Integer
        Dim css As String
        Try
            'LS201408222create实例，rewrite获取按钮
            Call InitTableCol()
            Call InitSysFormListBtn()

            css = ""

            '加载 rowid 为了排除左右不一致的问题
            writer.Write("<input type='hidden' name=""" + ID + "_ctlXml"" id=""" + ID + "_ctlXml"" value='' />")
            writer.Write("<table align='center' height='100%'>")
            writer.Write("<TR><TD>")
            ' Width and Height are the control's own WebControl units. Only their numeric Value is
            ' written, as pixels.
            writer.Write("<div class='tableWrap' id='containerTable' style='width:" & Width.Value & "px; height:" & Height.Value & "px; margin: 0 auto; overflow:auto; position:relative;'>")
            writer.Write("<div id='tableHeader'>")
            writer.Write("<table class='tableHeaderTitle' align='left' height='28' style='border-top: 0px solid #ADAA9C' cellpadding=0 cellspacing=0 >")
            writer.Write("<Tr>")
            ' Empty spacer header that lines up with the status-image cell at the start of each
            ' body row.
            If oForm.FieldCount > 0 Then
                writer.Write("<TD><div style='width:19px;'></div></TD>")
            End If
            ' Reloads the field list just before the headers are written, so the captions and
            ' widths come from the current definitions.
            If m_lGridIdx > 1 Then
                oForm.LoadQueryList(m_lGridIdx, True)
            End If
            For I = 0 To oForm.FieldCount - 1
                ' Field 0 is hidden in both the header and the body, but its cell control is still
                ' rendered, so its value reaches the posted XML.
                If I <> 0 Then
                    lCurrIdx = oForm.Fields(I).Width
                    writer.Write("<TD style='width:" & oForm.Fields(I).Width & "px'><div class='GridHeader'  align='center' title='" & oForm.Fields(I).CurrentCaption & "' style='width:" & lCurrIdx & "px'>" & oForm.Fields(I).CurrentCaption & "</div></TD>" & vbCrLf)
                Else
                    writer.Write("<TD style='display:none'></TD>")
                End If
            Next I
            If Me.m_bDelete Then
                writer.Write("<TD><div class='GridHeader'  align='center' title='Delete Row'>DEL</div></TD>")
            End If

            writer.Write("</Tr>")
            writer.Write("</table>")
            writer.Write("</div>") 'end of tableHeader
            writer.Write("<table id='tb_" & Me.ID & "' align='left' width='" & Width.Value & "' border=0 cellpadding=1 cellspacing=1 >")
            For J = 0 To oData.Rows.Count - 1
                writer.Write("<Tr " + css + ">")
                ' Column 1's value, read through SB_MyVal, picks the image: above 0 gives the edit
                ' image, otherwise (including an empty value) the new-row image.
                If G_oSvc.SB_MyVal(oData.Rows(J).Item(1)) > 0 Then
                    ' The hidden rowid input holds Ctl_J. The XML script reads it to build each
                    ' row's id prefix, and the add-row script copies and renumbers it.
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/GDEdit.gif'><input type='hidden' id='" + ID + "_Ctl_" & J & "_00' name='rowid' value='Ctl_" & J & "' /></TD>")
                Else
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/GDNew.gif'><input type='hidden' id='" + ID + "_Ctl_" & J & "_00' name='rowid' value='Ctl_" & J & "' /></TD>")
                End If

                For I = 0 To oForm.FieldCount - 1
                    If I <> 0 Then
                        writer.Write("<TD>")
                    Else
                        writer.Write("<TD style='display:none'>")
                    End If

                    ' Cells were added row by row, field by field. For example, with 5 fields, row
                    ' 2, column 3 is child control 13.
                    Call Me.Controls(J * oForm.FieldCount + I).RenderControl(writer)
                    writer.Write("</TD>")
                Next I
                ' A locked grid or a row listed in LockRows gets an empty cell, so that row cannot
                ' be removed on the client.
                If Me.m_bDelete And Not Me.m_bLocked And Not IsRowLock(J) Then
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/Del.gif'  onclick='DoGridDelRow(this)'></TD>")
                Else
                    writer.Write("<TD></TD>")
                End If
                writer.Write("</Tr>")
            Next
            writer.Write("</table>")
            writer.Write("</div>")

            writer.Write("</TR></TD>")
            writer.Write("<TR><TD>")
            '添加删除行
            writer.Write("<table width ='" & Width.Value & "' class='MyCtlLv' cellSpacing='4px'>")
            writer.Write("<TR><TD width =""10""></TD><TD align ='left'>")
            ' Calls the client GridAddRow with the body table id tb_<ID>. That script is written
            ' by GetGridXMLScript below.
            writer.Write("<a href='#' class='easyui-linkbutton' title='Add' data-options= ""iconCls:'fa fa-plus iconBtn'""  id='btn_" & Me.ID & "_Add' onclick='GridAddRow(""tb_" & Me.ID & """);'>添加行</a>" & vbCrLf)

            If Me.m_bIsCopyBtn Then
                writer.Write("<a href='#' class='easyui-linkbutton' title='Copy' data-options= ""iconCls:'fa fa-files-o iconBtn'""  id='btn_" & Me.ID & "_Copy' onclick='GridCopyRow(""tb_" & Me.ID & """);'>拷贝行</a>" & vbCrLf)
            End If
            ' Configured buttons pass through ProcessDisableBtn a second time, so any
            ' "disabled:false" left in them is written as disabled.
            writer.Write(ProcessDisableBtn(strSettingAddBtn))
            writer.Write("</TD>")
            writer.Write("</table>")
            writer.Write("</TR></TD>")

            ' Function bodies from the button table are written inside one script block, only when
            ' at least one was kept.
            If strSettingAddBody.Length > 0 Then
                writer.Write("<script>" & vbCrLf)
                writer.Write(strSettingAddBody)
                writer.Write("</script>" & vbCrLf)
            End If
            writer.Write(GetGridMoveScript())
            writer.Write(GetGridXMLScript())

        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("EditGrid_Render", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a row from the field defaults and returns its index in oData. A default that cannot
    ''' be parsed for its type throws from the Convert call, and OnPreRender catches and logs it.
    ''' </summary>
    Private Function AddDataRowInit() As Integer
        Dim I As Integer
        Dim oRow As DataRow = oData.NewRow

        For I = 0 To oForm.FieldCount - 1
            ' With no default, each type gets a fallback: "" for text, -1 for choice, 0 for
            ' integer and currency, and 1900-01-01 for dates. The later CStr, CInt, CDate and CDbl
            ' calls in the cell code then have a value to convert.
            Select Case oForm.Fields(I).DataType

                Case SysFieldTypeConstants.SF_TYPE_STRING
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oRow.Item(I) = oForm.Fields(I).DefaultVal
                    Else
                        oRow.Item(I) = ""
                    End If
                Case SysFieldTypeConstants.SF_TYPE_SHORT
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oRow.Item(I) = oForm.Fields(I).DefaultVal
                    Else
                        oRow.Item(I) = ""
                    End If
                Case SysFieldTypeConstants.SF_TYPE_CHOICE
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oRow.Item(I) = Convert.ToInt32(oForm.Fields(I).DefaultVal)
                    Else
                        oRow.Item(I) = -1
                    End If
                Case SysFieldTypeConstants.SF_TYPE_INTEGER
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oRow.Item(I) = Convert.ToInt32(oForm.Fields(I).DefaultVal)
                    Else
                        oRow.Item(I) = 0
                    End If
                Case SysFieldTypeConstants.SF_TYPE_DATETIME
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oRow.Item(I) = Convert.ToDateTime(oForm.Fields(I).DefaultVal)
                    Else
                        ' The string goes into a DateTime column, and DataRow converts it when it
                        ' is assigned.
                        oRow.Item(I) = "1900-01-01"
                    End If
                Case SysFieldTypeConstants.SF_TYPE_CURRENCY
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then

                        oRow.Item(I) = Convert.ToDecimal(oForm.Fields(I).DefaultVal)
                    Else
                        oRow.Item(I) = 0
                    End If
                Case Else
                    oRow.Item(I) = ""

            End Select

        Next I

        oData.Rows.Add(oRow)
        Return oData.Rows.Count - 1
    End Function

    ''' <summary>
    ''' Replaces every row with the rows of the list query plus strAttSQL. It does nothing until a
    ''' field list is loaded (FormIndex above 0).
    ''' </summary>
    Private Sub ShowDBData(ByVal strAttSQL As String)
        Dim strSQL As String = ""
        Dim I, J, K As Integer

        J = 0
        K = 0

        If oForm.FormIndex <= 0 Then
            Exit Sub
        End If

        ' Clearing rows keeps the columns built by InitTableCol. New rows start at index 0, so K
        ' follows the query row number.
        oData.Rows.Clear()
        strSQL = oForm.GetSQLList(True)

        strSQL = G_oSvc.SB_AddSQLString(strSQL, strAttSQL)

        ' Each new row starts from the field defaults, and then query column J is copied into
        ' oData column J by position. The query's column order must therefore match the field
        ' order, and it cannot have more columns than oData.
        Dim oDataTable As DataTable = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)

        For I = 0 To oDataTable.Rows.Count - 1
            K = AddDataRowInit()
            For J = 0 To oDataTable.Columns.Count - 1
                oData.Rows(K).Item(J) = oDataTable.Rows(K).Item(J)
            Next J
        Next I
    End Sub

    ''' <summary>
    ''' Creates every cell control in row order. An error stops creation at the failing row and logs
    ''' that row number.
    ''' </summary>
    Private Sub CreateGridCtl()
        Dim I As Integer

        ' With no fields or no rows, no cells are created, and Render writes an empty body.
        If oForm.FieldCount = 0 Or oData.Rows.Count = 0 Then
            Exit Sub
        End If

        Try
            '控件创建的时候是按照行顺序创建的
            For I = 0 To oData.Rows.Count - 1
                Call CreateRowCtl(I)
            Next I

        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("EditGrid", "Row=" & I & "  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one control per field for row lRow, picking the control class by field type. Each
    ''' control gets the id Ctl_&lt;row&gt;_&lt;col&gt;, which the client scripts depend on.
    ''' </summary>
    Private Sub CreateRowCtl(ByVal lRow As Integer)
        Dim I As Integer
        Dim oCtl As Object = Nothing

        For I = 0 To oForm.FieldCount - 1
            Select Case oForm.Fields(I).DataType

                Case SysFieldTypeConstants.SF_TYPE_SHORT
                    Dim oMTCtl As CtlMT = New CtlMT
                    oMTCtl.CaptionIndex = -2
                    oMTCtl.IsEditGrid = True
                    ' Builds the call the cell makes on key movement. For example, grid "G1" at
                    ' row 2, column 3 gives "G1_MV(2,3,1)". The last number is the type code that
                    ' the movement script checks.
                    oMTCtl.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & I & ",1)"
                    oMTCtl.MTType = oForm.Fields(I).MstTypeIndex
                    oMTCtl.AttSQL = oForm.Fields(I).AttSQL
                    oMTCtl.EditGridRow = lRow
                    oMTCtl.ShowType = oForm.Fields(I).BracketLeft
                    ' A SubTypeIndex of 100 sets ControlType 1 on the control. No other value
                    ' changes it.
                    If oForm.Fields(I).SubTypeIndex = 100 Then
                        oMTCtl.ControlType = 1
                    End If
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oMTCtl.Value = oForm.Fields(I).DefaultVal
                    End If
                    ' A field with a SQL operator above SQL_OP_NONE is always created read-only,
                    ' whatever LockCols or LockRows say.
                    If oForm.Fields(I).SQLOperator > SysSQLOPConstants.SQL_OP_NONE Then
                        oMTCtl.Locked = True
                    End If
                    ' The row value is assigned after the default, so the default only matters
                    ' through what AddDataRowInit already put in the row.
                    oMTCtl.Value = CStr(oData.Rows(lRow).Item(I))
                    oCtl = oMTCtl

                Case SysFieldTypeConstants.SF_TYPE_CHOICE
                    Dim oHidden As HtmlInputHidden = New HtmlInputHidden
                    ' Choice fields have no visible editor: their value travels in a hidden input,
                    ' and the XML script reads it by the bare cell id.
                    If Not m_bAllNew Then
                        oHidden.Value = CStr(oData.Rows(lRow).Item(I))
                    Else
                        oHidden.Value = "-1"
                    End If
                    oCtl = oHidden

                Case SysFieldTypeConstants.SF_TYPE_INTEGER
                    Dim oConstCtl As CtlConst = New CtlConst
                    oConstCtl.CaptionIndex = -2
                    oConstCtl.IsEditGrid = True
                    oConstCtl.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & I & ",0)"
                    oConstCtl.ConstType = oForm.Fields(I).MstTypeIndex
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oConstCtl.Value = Convert.ToInt32(oForm.Fields(I).DefaultVal)
                    End If
                    If oForm.Fields(I).SQLOperator > SysSQLOPConstants.SQL_OP_NONE Then
                        oConstCtl.Locked = True
                    End If
                    oConstCtl.Value = CInt(oData.Rows(lRow).Item(I))
                    oCtl = oConstCtl

                Case SysFieldTypeConstants.SF_TYPE_DATETIME
                    Dim oDateCtl As CtlDate = New CtlDate
                    oDateCtl.CaptionIndex = -2
                    oDateCtl.IsEditGrid = True
                    oDateCtl.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & I & ",4)"
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oDateCtl.Value = Convert.ToDateTime(oForm.Fields(I).DefaultVal)
                    End If
                    If oForm.Fields(I).SQLOperator > SysSQLOPConstants.SQL_OP_NONE Then
                        oDateCtl.Locked = True
                    End If
                    oDateCtl.Value = CDate(oData.Rows(lRow).Item(I))

                    oCtl = oDateCtl

                Case SysFieldTypeConstants.SF_TYPE_CURRENCY
                    Dim oNumCtl As CtlNumber = New CtlNumber
                    oNumCtl.CaptionIndex = -2
                    oNumCtl.IsEditGrid = True
                    oNumCtl.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & I & ",3)"
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oNumCtl.Value = Convert.ToDouble(oForm.Fields(I).DefaultVal)
                    End If
                    If oForm.Fields(I).SQLOperator > SysSQLOPConstants.SQL_OP_NONE Then
                        oNumCtl.Locked = True
                    End If
                    oNumCtl.Value = CDbl(oData.Rows(lRow).Item(I))

                    oCtl = oNumCtl

                Case Else   '默认为文本输入控件
                    Dim oTextCtl As CtlText = New CtlText
                    oTextCtl.CaptionIndex = -2
                    oTextCtl.IsEditGrid = True
                    oTextCtl.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & I & ",2)"
                    If Len(oForm.Fields(I).DefaultVal) > 0 Then
                        oTextCtl.Value = oForm.Fields(I).DefaultVal
                    End If
                    If oForm.Fields(I).SQLOperator > SysSQLOPConstants.SQL_OP_NONE Then
                        oTextCtl.Locked = True
                    End If
                    oTextCtl.Value = CStr(oData.Rows(lRow).Item(I))

                    oCtl = oTextCtl

            End Select

            ' oCtl is typed as Object, so the ID and Width assignments are late-bound to whichever
            ' control class was created.
            oCtl.ID = "Ctl_" & Convert.ToString(lRow) & "_" & Convert.ToString(I)
            ' Choice cells are HtmlInputHidden, which has no Width property, so setting one
            ' late-bound would fail.
            If oForm.Fields(I).DataType <> SysFieldTypeConstants.SF_TYPE_CHOICE Then
                oCtl.Width = Unit.Pixel(oForm.Fields(I).Width)
            End If

            Controls.Add(oCtl)
        Next I
    End Sub

    ''' <summary>
    ''' Expands a column's script template for one cell. For example, "Calc(%ROW%,%COL%)" for row 2,
    ''' column 3 becomes "Calc(2,3)". An empty template gives "".
    ''' </summary>
    Private Function ConvertAddScript(ByVal lRow As Integer, ByVal lCol As Integer, ByVal strScript As String) As String
        Dim strOriScript As String

        If Len(strScript) = 0 Then
            Return ""
        End If

        strOriScript = Replace(strScript, "%ROW%", lRow.ToString)

        Return (Replace(strOriScript, "%COL%", lCol.ToString))
    End Function

    ''' <summary>
    ''' Replaces only %COL%, for templates that do not depend on the row.
    ''' </summary>
    Private Function ConvertAddScript(ByVal lCol As Integer, ByVal strScript As String) As String
        Dim strOriScript As String

        If Len(strScript) = 0 Then
            Return ""
        End If

        Return (Replace(strScript, "%COL%", lCol.ToString))
    End Function

    ''' <summary>
    ''' Loads the field list and rebuilds the oData columns only when forced or when the loaded form
    ''' differs from GridIdx. This makes repeated calls from OnInit and Render cheap.
    ''' </summary>
    Private Sub InitTableCol(Optional bForceLoad As Boolean = False)
        Dim I As Integer

        Try
            If bForceLoad Or (m_lGridIdx > 0 And oForm.FormIndex <> m_lGridIdx) Then
                If oForm.LoadQueryList(m_lGridIdx, True) Then
                    ' Columns are named by BaseField and typed by field type. A duplicate
                    ' BaseField makes Columns.Add throw, and the catch below logs it, leaving the
                    ' columns only partly built.
                    oData.Columns.Clear()
                    For I = 0 To oForm.FieldCount - 1
                        Select Case oForm.Fields(I).DataType

                            Case SysFieldTypeConstants.SF_TYPE_STRING
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.String"))
                            Case SysFieldTypeConstants.SF_TYPE_SHORT
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.String"))
                            Case SysFieldTypeConstants.SF_TYPE_CHOICE
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.Int32"))
                            Case SysFieldTypeConstants.SF_TYPE_INTEGER
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.Int32"))
                            Case SysFieldTypeConstants.SF_TYPE_DATETIME
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.DateTime"))
                            Case SysFieldTypeConstants.SF_TYPE_CURRENCY
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.Decimal"))
                            Case Else
                                oData.Columns.Add(oForm.Fields(I).BaseField, Type.GetType("System.String"))
                        End Select
                    Next I
                End If
            End If

        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("InitTableCol", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Applies LockCols, LockRows and Locked to cells that already exist, so it must run after
    ''' CreateGridCtl.
    ''' </summary>
    Private Sub CheckLock()
        Dim I As Integer
        Dim lLockCols As Integer = 0
        Dim lLockRows As Integer = 0
        Dim lCurrIdx As Integer = 0
        If m_bLocked Then
            For I = 0 To Controls.Count - 1
                LockCtl(I, oForm.Fields(I Mod oForm.FieldCount).DataType, True)
            Next I
            Exit Sub
        End If

        ' Items are counted and read 1-based through the service helpers. Row numbers outside the
        ' current rows are skipped rather than raising an error.
        lLockRows = G_oSvc.SB_SeperateGetCount(m_strLockRow, ",")
        If lLockRows > 0 Then
            For I = 1 To lLockRows
                lCurrIdx = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(m_strLockRow, I, ","))
                If lCurrIdx >= 0 And lCurrIdx < oData.Rows.Count Then
                    LockRow(lCurrIdx)
                End If
            Next I
        End If

        lLockCols = G_oSvc.SB_SeperateGetCount(m_strLockCol, ",")
        If lLockCols > 0 Then
            For I = 1 To lLockCols
                lCurrIdx = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(m_strLockCol, I, ","))
                If lCurrIdx >= 0 And lCurrIdx < oForm.FieldCount Then
                    LockCol(lCurrIdx)
                End If
            Next I
        End If
    End Sub

    ''' <summary>
    ''' Locks the FieldCount cells of one row, starting at child lIdx * FieldCount.
    ''' </summary>
    Private Sub LockRow(ByVal lIdx As Integer)
        Dim I As Integer

        For I = 0 To oForm.FieldCount - 1
            LockCtl(oForm.FieldCount * lIdx + I, oForm.Fields(I).DataType, True)
        Next I
    End Sub

    ''' <summary>
    ''' Locks column lIdx in every row by stepping through children FieldCount apart.
    ''' </summary>
    Private Sub LockCol(ByVal lIdx As Integer)
        Dim I As Integer

        For I = 0 To oData.Rows.Count - 1
            LockCtl(oForm.FieldCount * I + lIdx, oForm.Fields(lIdx).DataType, True)
        Next I
    End Sub

    ''' <summary>
    ''' Casts the child to the class CreateRowCtl used for that field type. Choice cells have
    ''' nothing to lock, and field types outside these cases stay as they are.
    ''' </summary>
    Private Sub LockCtl(ByVal lIdx As Integer, ByVal lFieldType As Integer, ByVal bLock As Boolean)
        If bLock Then
            Select Case lFieldType

                Case SysFieldTypeConstants.SF_TYPE_STRING
                    Dim oTmp As CtlText = CType(Me.Controls(lIdx), CtlText)
                    oTmp.Locked = bLock

                Case SysFieldTypeConstants.SF_TYPE_SHORT
                    Dim oTmp As CtlMT = CType(Me.Controls(lIdx), CtlMT)
                    oTmp.Locked = bLock

                Case SysFieldTypeConstants.SF_TYPE_CHOICE

                Case SysFieldTypeConstants.SF_TYPE_INTEGER
                    Dim oTmp As CtlConst = CType(Me.Controls(lIdx), CtlConst)
                    oTmp.Locked = bLock

                Case SysFieldTypeConstants.SF_TYPE_DATETIME
                    Dim oTmp As CtlDate = CType(Me.Controls(lIdx), CtlDate)
                    oTmp.Locked = bLock

                Case SysFieldTypeConstants.SF_TYPE_CURRENCY
                    Dim oTmp As CtlNumber = CType(Me.Controls(lIdx), CtlNumber)
                    oTmp.Locked = bLock

            End Select
        End If
    End Sub

    ''' <summary>
    ''' Copies every row of oData into its cells and attaches the per-column scripts. Cells must
    ''' already exist, which OnPreRender ensures.
    ''' </summary>
    Private Sub GridDataWrite()
        Dim I As Integer

        For I = 0 To oData.Rows.Count - 1
            Call RowDataWrite(I)
        Next I
    End Sub

    ''' <summary>
    ''' Choice cells get only their value. Editable cells also get the column's Tag script, expanded
    ''' for this row and column. Field types without a case keep the value CreateRowCtl set.
    ''' </summary>
    Private Sub RowDataWrite(ByVal lRow As Integer)
        Dim I As Integer
        Dim lCount As Integer = Me.Controls.Count

        For I = 0 To oForm.FieldCount - 1
            Select Case oForm.Fields(I).DataType

                Case SysFieldTypeConstants.SF_TYPE_STRING
                    Dim oTmp As CtlText = CType(Me.Controls(lRow * oForm.FieldCount + I), CtlText)
                    oTmp.Value = CStr(oData.Rows(lRow).Item(I))
                    oTmp.AttEvents = ConvertAddScript(lRow, I, oForm.Fields(I).Tag)

                Case SysFieldTypeConstants.SF_TYPE_SHORT
                    Dim oTmp As CtlMT = CType(Me.Controls(lRow * oForm.FieldCount + I), CtlMT)
                    oTmp.Value = CStr(oData.Rows(lRow).Item(I))
                    ' For this control type, the expanded Tag goes into SelPara instead of
                    ' AttEvents.
                    oTmp.SelPara = ConvertAddScript(lRow, I, oForm.Fields(I).Tag)
                Case SysFieldTypeConstants.SF_TYPE_CHOICE
                    Dim oTmp As HtmlInputHidden = CType(Me.Controls(lRow * oForm.FieldCount + I), HtmlInputHidden)
                    oTmp.Value = CStr(oData.Rows(lRow).Item(I))
                Case SysFieldTypeConstants.SF_TYPE_INTEGER
                    Dim oTmp As CtlConst = CType(Me.Controls(lRow * oForm.FieldCount + I), CtlConst)
                    oTmp.Value = CInt(oData.Rows(lRow).Item(I))
                    oTmp.AttEvents = ConvertAddScript(lRow, I, oForm.Fields(I).Tag)
                Case SysFieldTypeConstants.SF_TYPE_DATETIME
                    Dim oTmp As CtlDate = CType(Me.Controls(lRow * oForm.FieldCount + I), CtlDate)
                    oTmp.Value = CDate(oData.Rows(lRow).Item(I))
                    oTmp.AttEvents = ConvertAddScript(lRow, I, oForm.Fields(I).Tag)
                Case SysFieldTypeConstants.SF_TYPE_CURRENCY
                    Dim oTmp As CtlNumber = CType(Me.Controls(lRow * oForm.FieldCount + I), CtlNumber)
                    oTmp.Value = CDbl(oData.Rows(lRow).Item(I))
                    oTmp.AttEvents = ConvertAddScript(lRow, I, oForm.Fields(I).Tag)
            End Select
        Next I
    End Sub

    ' <ID>_XML, run on submit: one <row> per row of tb_<ID> (named by its rowid input), holding
    ' <c_N> with the value of cell N (its ctlMain input, or the hidden input of a type 0 column),
    ' written into <ID>_ctlXml as <root><row><c_0>..</c_0>..</row>..</root> for FormXML.
    ' The row buttons' functions: GridAddRow appends a copy of the last row under a new rowid with
    ' its inputs emptied (GridCopyRow keeps their values but the key of column 0, so it is stored
    ' as a new row), DoGridDelRow takes its row out of what is posted (the last row stays).
    Private Function GetGridXMLScript() As String
        ' When rows have been deleted, GridAddRow skips any number already in use. For example,
        ' after deleting Ctl_1 from three rows, two rows remain; n starts at 2, Ctl_2 exists, so
        ' the new row becomes Ctl_3.
        Return "<script>function " & ID & "_XML(){var d=document,t=d.getElementById('tb_" & ID & "'),x='',i,c,r,e;" &
            "for(i=0;i<t.rows.length;i++){r='" & ID & "_'+t.rows[i].getElementsByTagName('input')[0].value+'_';x+='<row>';" &
            "for(c=0;c<" & oForm.FieldCount & ";c++){e=d.getElementById(r+c+'_ctlMain')||d.getElementById(r+c);" &
            "x+='<c_'+c+'>'+(e?e.value.replace(/&/g,'&amp;').replace(/</g,'&lt;'):'')+'</c_'+c+'>';}x+='</row>';}" &
            "d.getElementById('" & ID & "_ctlXml').value='<root>'+x+'</root>';}" &
            "function GridAddRow(s,b){var d=document,t=d.getElementById(s),o=t.rows[t.rows.length-1],r=o.cloneNode(true)," &
            "a=r.getElementsByTagName('*'),f='_'+o.getElementsByTagName('input')[0].value+'_',n=t.rows.length,i,e;" &
            "while(d.getElementById(s.substring(3)+'_Ctl_'+n+'_00'))n++;" &
            "for(i=0;i<a.length;i++){e=a[i];if(e.id)e.id=e.id.replace(f,'_Ctl_'+n+'_');" &
            "if(e.tagName=='INPUT'&&e.name!='rowid'&&(!b||/_Ctl_\d+_0(_ctlMain)?$/.test(e.id)))e.value='';}" &
            "r.getElementsByTagName('input')[0].value='Ctl_'+n;o.parentNode.appendChild(r);}" &
            "function GridCopyRow(s){GridAddRow(s,1);}" &
            "function DoGridDelRow(m){var r=m.parentNode.parentNode;if(r.parentNode.rows.length>1)r.parentNode.removeChild(r);}</script>"
    End Function

    ''' <summary>
    ''' Builds &lt;ID&gt;_MV, which moves focus between cells on arrow keys. Moves wrap around the
    ''' grid edges, and column 0 is hidden and skipped.
    ''' </summary>
    Private Function GetGridMoveScript() As String
        Dim strScript As String = "<SCRIPT>"

        strScript &= "function " & m_strGDMoveScript & "(lRow,lCol,lCtlType)"
        strScript &= "{"
        strScript &= "var strGridName='" & Me.ID & "';"
        strScript &= "var lRows=GridGetRows(strGridName);"            '获取行数
        strScript &= "var lCols=" & oForm.FieldCount & ";"
        strScript &= "var ctlName='';"

        '左
        strScript &= "if(event.keyCode==37)"
        strScript &= "{"
        ' Left from column 1 or beyond goes one column back. From the first visible column it goes
        ' to the last column of the previous row. For example, with 5 columns, row 2, column 1
        ' moves to row 1, column 4.
        strScript &= "if (lCol>1){ctlName=strGridName+'_Ctl_'+lRow+'_'+(lCol-1)+'_ctlMain';}else{if (lRow>0){ctlName=strGridName+'_Ctl_'+(lRow-1)+'_'+(lCols-1)+'_ctlMain';}}"
        strScript &= "if (ctlName.length>0){document.all(ctlName).focus();return;}"
        strScript &= "}"
        '右
        strScript &= "if(event.keyCode==39)"
        strScript &= "{"
        ' Right past the last column goes to column 1 of the next row. On the last row it stays
        ' put.
        strScript &= "if (lCol<lCols-1){ctlName=strGridName+'_Ctl_'+lRow+'_'+(lCol+1)+'_ctlMain';}else{if (lRow<lRows-1){ctlName=strGridName+'_Ctl_'+(lRow+1)+'_1'+'_ctlMain';}}"
        strScript &= "if (ctlName.length>0){document.all(ctlName).focus();return;}"
        strScript &= "}"
        '--------------------------------------------------------------------------
        strScript &= "if(lCtlType==0)return;"   '除了HtmlText为0之外，都要跳到下一格

        '上
        strScript &= "if(event.keyCode==38)"
        strScript &= "{"
        ' Up and down only apply to cells whose type code is not 0, meaning integer cells. Up from
        ' row 0 wraps to the last row.
        strScript &= "if (lRow>0){ctlName=strGridName+'_Ctl_'+(lRow-1)+'_'+lCol+'_ctlMain';}else{if (lRows>0){ctlName=strGridName+'_Ctl_'+(lRows-1)+'_'+lCol+'_ctlMain';}}"
        strScript &= "if (ctlName.length>0){document.all(ctlName).focus();return;}"
        strScript &= "}"
        '下
        strScript &= "if(event.keyCode==40)"
        strScript &= "{"
        ' Down from the last row wraps to row 0. The row count comes from GridGetRows, which runs
        ' in the browser.
        strScript &= "if (lRow<lRows-1){ctlName=strGridName+'_Ctl_'+(lRow+1)+'_'+lCol+'_ctlMain';}else{if (lRow>=lRows-1){ctlName=strGridName+'_Ctl_0'+'_'+lCol+'_ctlMain';}}"
        strScript &= "if (ctlName.length>0){document.all(ctlName).focus();return;}"
        strScript &= "}"

        strScript &= "}"

        strScript &= "</SCRIPT>"

        Return strScript
    End Function
    ''20140805add---
    Dim strSettingAddBtn As String = ""
    ''' <summary>
    ''' Both strings are rebuilt by InitSysFormListBtn on each Render. The first holds button
    ''' markup, the second holds script bodies.
    ''' </summary>
    Dim strSettingAddBody As String = ""
    ''' <summary>
    ''' Reads the enabled button rows for this grid in type and order sequence. For each row it
    ''' decides whether to show and enable the button, then appends its markup and its function
    ''' body. If the table cannot be read, the error is logged and both strings end up empty.
    ''' </summary>
    Private Sub InitSysFormListBtn()
        Dim I As Integer
        Dim lCount As Integer = 0
        Dim strSQL As String = ""
        Dim strBody As String
        Dim SBAddBtn As StringBuilder = New StringBuilder("")
        Dim SBAddBody As StringBuilder = New StringBuilder("")
        Dim SBAddDetail As StringBuilder = New StringBuilder("")

        Dim strTitle As String
        Dim strCaption As String

        Try
            If m_lGridIdx > 1 Then
                strSQL = "Select * from SysFormListBtn Where (FormListIndex=" & m_lGridIdx & ") And ValidFlag=1 Order By ListBtnType,OrderIdx"

                Dim oTable As DataTable = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)
                For I = 0 To oTable.Rows.Count - 1

                    Dim bShow As Boolean = True
                    Dim bEnable As Boolean = True

                    '修正Body中的Caption，Error，Title内容 需要进行图形界面调试
                    strBody = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("VisibleBody"))
                    ' Placeholders in the visibility script are filled from m_ArrPara and the page
                    ' before it runs.
                    strBody = ConvertListViewPara(G_oSvc, strBody, m_ArrPara, Me.Page)

                    If strBody.Length > 0 Then
                        Dim strReturn() = New Object(0) {}
                        Dim ScriptVisible As SysScript = New SysScript(True)
                        ScriptVisible.SourceCode = strBody

                        Try
                            ' The button is hidden only when the script runs and returns False. A
                            ' script that fails or throws leaves the button shown.
                            If ScriptVisible.Running(G_oSvc, m_ArrPara, strReturn) Then                 'LS20160420TTTrue end
                                If strReturn(0) = False Then
                                    bShow = False
                                End If
                            End If

                        Catch ex As Exception
                            G_oSvc.Sys_WriteDebug("InitSysFormListBtn-ScritpVisible", "BtnID=" & G_oSvc.SB_MyVal(oTable.Rows(I).Item("FormListBtnID")) & "--" & ex.Message)
                        End Try
                    End If

                    '检查是否允许所有者可以查看
                    If G_oSvc.SB_MyVal(oTable.Rows(I).Item("PrvBtnValIdx")) + G_oSvc.SB_MyVal(oTable.Rows(I).Item("PrvBtnBitIdx")) > 0 Then
                        ' Privilege check: the bit at PrvBtnBitIdx must be set in the privilege
                        ' value. For example, bit 3 gives mask 8: a value of 12 shows the button,
                        ' a value of 4 hides it.
                        If (G_oSvc.PV_GetPreviligeValue(G_oSvc.SB_MyVal(oTable.Rows(I).Item("PrvBtnValIdx"))) And CLng(2 ^ G_oSvc.SB_MyVal(oTable.Rows(I).Item("PrvBtnBitIdx")))) = 0 Then
                            bShow = False
                        End If
                    End If
                    '运行状态无效 新增状态不显示
                    If m_bRunning <> True Then       'LS20160420TTTrue end
                        If G_oSvc.SB_MyVal(oTable.Rows(I).Item("NewShowFlag")) = 1 Then            '新增单据也有效
                            bEnable = False
                        End If
                        If G_oSvc.SB_MyVal(oTable.Rows(I).Item("NewShowFlag")) = 2 Then             '只在新增单据时有效
                            bShow = False
                        End If
                    End If

                    If G_oSvc.SB_MyVal(oTable.Rows(I).Item("DisableType")) = 0 Then
                        bEnable = False
                    End If

                    'LS20130306按钮名:类型/行号/id
                    Select Case G_oSvc.SB_MyVal(oTable.Rows(I).Item("ListBtnType"))
                        Case 0  '普通按钮
                            If bShow Then
                                If G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnCaptionIdx")) > 1 Then
                                    strCaption = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnCaptionIdx")))
                                Else
                                    strCaption = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnCaption"))
                                End If
                                If G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnTitleIdx")) > 1 Then
                                    strTitle = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnTitleIdx")))
                                Else
                                    strTitle = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnTitle"))
                                End If
                                Dim btntype As String = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnMenuType"))

                                ' Caption and title travel as "caption,title", which GetOneAddBtn
                                ' splits again. A positive PrvLockType keeps the button clickable
                                ' even when the grid is locked.
                                SBAddBtn.Append(ProcessDisableBtn(GetOneAddBtn(0, _
                                               G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnName")), _
                                               strCaption + "," + strTitle, G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnImg")), "", _
                                               G_oSvc.SB_MyTrim(oTable.Rows(I).Item("FunctionName")), _
                                               bEnable, _
                                               m_bLocked, _
                                               0, _
                                               IIf(G_oSvc.SB_MyVal(oTable.Rows(I).Item("PrvLockType")) > 0, True, False))))
                            End If

                        Case 50
                            ' Type 50 entries only count when OrderIdx is a valid column. lCount
                            ' makes sure the row-lookup helper is emitted once.
                            If G_oSvc.SB_MyVal(oTable.Rows(I).Item("OrderIdx")) >= 0 And G_oSvc.SB_MyVal(oTable.Rows(I).Item("OrderIdx")) < oForm.FieldCount Then
                                '创建自定义按钮  
                                If G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnCaptionIdx")) > 1 Then
                                    strCaption = G_oSvc.DB_GetFieldCaption(G_oSvc.SB_MyVal(oTable.Rows(I).Item("BtnCaptionIdx")))
                                Else
                                    strCaption = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnCaption"))
                                End If
                                Dim strTemplate = "oTemp" & G_oSvc.SB_MyTrim(oTable.Rows(I).Item("OrderIdx"))
                                Dim strButton = "oBtn" & G_oSvc.SB_MyTrim(oTable.Rows(I).Item("OrderIdx"))

                                SBAddDetail.Append("var " & strTemplate & "=new AW.System.Template;")
                                SBAddDetail.Append(strTemplate & ".setClass('item', 'template');")
                                SBAddDetail.Append(strTemplate & ".setClass('templates', 'cell');")
                                SBAddDetail.Append("var " & strButton & "=new AW.UI.Button;")
                                SBAddDetail.Append(strButton & ".setId('" & strButton & "');")
                                SBAddDetail.Append(strButton & ".setControlText('" & strCaption & "');")
                                SBAddDetail.Append(strButton & ".setSize(" & G_oSvc.SB_MyTrim(oTable.Rows(I).Item("BtnWidth")) & ",25);")
                                SBAddDetail.Append(strTemplate & ".setContent('button', " & strButton & ");")
                                SBAddDetail.Append("obj.setCellTemplate(" & strTemplate & "," & G_oSvc.SB_MyTrim(oTable.Rows(I).Item("OrderIdx")) & "); ")
                                SBAddDetail.Append(strButton & ".onControlClicked = function(e) {var lRow = MyGetClickRow(e);" & G_oSvc.SB_MyTrim(oTable.Rows(I).Item("FunctionName")) & "};")
                                If lCount = 0 Then
                                    SBAddDetail.Append("function MyGetClickRow(e){return obj.getCurrentRow();}")
                                End If
                            End If
                            lCount = lCount + 1
                        Case Else

                    End Select


                    Dim strBodyFun As String = G_oSvc.SB_MyTrim(oTable.Rows(I).Item("FunctionBody"))

                    ' Hidden buttons contribute no script. @PrtIdx@ gets the template index and
                    ' @PrtSQL@ gets AttSQL plus the list's privilege condition.
                    If bShow And strBodyFun.Length > 0 Then
                        '将函数的参数替换为需求的
                        Dim strTempBody = SubCvtBtnJSPara(G_oSvc, strBodyFun, oTable.Rows(I).Item("FormListBtnID"))
                        strTempBody = Replace(strTempBody, "@PrtIdx@", oForm.TempletIndex)
                        strTempBody = Replace(strTempBody, "@PrtSQL@", m_strAttSQL & " " & oForm.ListPrvAttSQL)
                        strTempBody = ConvertListViewPara(G_oSvc, strTempBody, m_ArrPara, Me.Page)          'LS20160331ADD
                        SBAddBody.Append(strTempBody + vbCrLf)              '放在More里,多了head\
                    End If


                Next
            End If

        Catch ex As Exception
            G_oSvc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" & ex.Message)
        End Try

        ' These are assigned outside the Try, so a failed lookup still clears the strings from any
        ' earlier Render.
        strSettingAddBtn = SBAddBtn.ToString
        strSettingAddBody = SBAddBody.ToString
         
    End Sub

    '单据状态在运行得时候不进行重新加载
    Private Function ProcessDisableBtn(strBtn As String) As String
        ' Turns every "disabled:false" into "disabled:true". Together with GetOneAddBtn, a button
        ' stays enabled only if it is not locked and its enable flag was True, because only then
        ' is no disabled option written at all.
        If strBtn.Length = 0 Then
            Return ""
        End If
        Dim strOri As String = strBtn
        strOri = Replace(strOri, "disabled:false", "disabled:true")
        Return strOri
    End Function

    ''' <summary>
    ''' Builds one anchor button. Its data-options carry the icon class and, when needed, a disabled
    ''' flag; its onclick runs strClickFun.
    ''' </summary>
    Private Function GetOneAddBtn(lBtnType As Integer, strBtnName As String, strBtnCap As String, strIconCss As String, strDataOption As String, strClickFun As String, bNoDataEnable As Boolean, bPrvLocked As Boolean, lWidth As Integer, Optional bNeverLock As Boolean = False) As String
        Dim strBtn As String = ""
        Dim strName As String

        Dim strButtonStyle As String = ""
        Dim strDisabled As String = ""          '单据状态在运行得时候不进行重新加载
        Dim strCmdHead As String = ""
        Dim strButtonClass As String = ""
        Dim strTemp As String = ""
        Dim bIsLock As Boolean

        ' The onclick attribute is wrapped in single quotes, so single quotes in the function text
        ' become double quotes.
        strClickFun = strClickFun.Replace("'", """")
        strName = G_oSvc.SB_SeperateGetItem(strBtnCap, 1, ",")
        Dim strTitle As String = G_oSvc.SB_SeperateGetItem(strBtnCap, 2, ",")
        If Len(strTitle) > 0 Then
            strTitle = " Title='" & strTitle & "'"
        End If

        ' Lock order: the privilege lock applies first, Locked forces a lock, and bNeverLock
        ' cancels both.
        bIsLock = bPrvLocked
        If m_bLocked Then
            bIsLock = True
        End If
        If bNeverLock Then          '抹除权限所制
            bIsLock = False
        End If
        'LS20130802 按钮控件加载iconCls

        If strIconCss.Length > 0 Then
            strIconCss = "iconCls:'" & strIconCss & "'"
        End If

        ' Locked buttons get disabled:true. Unlocked ones get disabled:false only when
        ' bNoDataEnable is False; otherwise no disabled option is written.
        If bIsLock Then
            If strIconCss.Length > 0 Then
                strIconCss = strIconCss & ","
            End If
            strIconCss = strIconCss & "disabled:true"
        Else
            If Not bNoDataEnable Then
                If strIconCss.Length > 0 Then
                    strIconCss = strIconCss & ","
                End If
                strIconCss = strIconCss & "disabled:false"
            End If
        End If

        strIconCss = strIconCss + strDataOption

        strTemp = ""

        If lWidth > 0 Then
            strTemp = "style='width:" & lWidth & "px'"
        End If

        strButtonClass = "easyui-linkbutton"
        ' Type 1 uses the split-button class. Every other type is a plain link button.
        If lBtnType = 1 Then
            strButtonClass = "easyui-splitbutton"
        End If

        strBtn = strBtn & "<a href='#' class='" + strButtonClass + "'" + strTitle + " data-options=""" + strIconCss + """ id='" + strBtnName + "' " + strTemp + " onclick='" + strClickFun + "' name='" & strBtnName & "'>" + strName + "</a>" + vbCrLf

        Return strBtn
    End Function
    ''' <summary>
    ''' Compares each comma-separated item with the row number as text. For example, LockRows "0,3"
    ''' matches rows 0 and 3, and an empty list matches none.
    ''' </summary>
    Private Function IsRowLock(ByVal lRow As Integer) As Boolean
        If m_strLockRow.Length = 0 Then
            Return False
        End If
        Dim astrItem() As String = m_strLockRow.Split(",")
        For I = 0 To astrItem.Length - 1
            If astrItem(I) = lRow.ToString Then
                Return True
            End If
        Next

        Return False

    End Function

End Class
End Namespace
