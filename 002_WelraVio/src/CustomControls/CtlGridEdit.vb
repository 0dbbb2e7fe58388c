' Provides an ASP.NET editable grid whose columns come from a field list loaded by SysFormList for
' GridIdx, and whose rows live in a DataTable with a leading RowStatus column followed by one
' column per field. Each cell is a child control, chosen by the field's data type, stored
' row-major in Controls at index row*columns+col. On postback, OnInit rebuilds as many rows and
' controls as the hidden GD_RowCount field reports, so posted values land in them, and
' CheckReadData then copies those control values into the table once. OnPreRender optionally
' reloads rows from the database, appends NewRowCount blank rows, resizes the control list, writes
' table values back into the controls and applies locks. Render then emits the header, the cells,
' the delete icons and an arrow-key navigation script.
Imports System
Imports System.Web
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports CalvoBex
Imports Fennoza.AWSysScript
Imports StackExchange.Redis

Namespace CustomControls

    ''' <summary>
    ''' As a naming container, each child ID is prefixed with the grid's ID, so cell Ctl_2_3 of grid
    ''' Grid1 is named Grid1_Ctl_2_3 on the client; the navigation script builds these names.
    ''' </summary>
    Public Class CtlGridEdit
        Inherits WebControl
        Implements INamingContainer

        ''' <summary>
        ''' Filled in OnInit; logging, value conversion and every SQL call go through it, so none of
        ''' those members work before OnInit has run.
        ''' </summary>
        Private G_oSvc As SysServer = Nothing

        ''' <summary>
        ''' Column 0 is RowStatus: 0 for rows rebuilt on postback, loaded from the database or added
        ''' as blank rows, and 1 for rows added by AddRow, which survive a database reload. Columns
        ''' 1 onward hold the fields in field order, hence ConvertCol.
        ''' </summary>
        Private oData As New DataTable
        ''' <summary>
        ''' Field definitions (type, default, width, caption, tag script, AttSQL), indexed by the
        ''' same 0-based column number that positions cells in Controls.
        ''' </summary>
        Private oForm As New SysFormList

        ''' <summary>
        ''' Query list index loaded into oForm; InitTableCol reloads the columns only while this is
        ''' positive and differs from oForm.FormIndex, so for postback rows to be rebuilt in OnInit
        ''' it has to be set by then.
        ''' </summary>
        Private m_lGridIdx As Integer = 0
        ''' <summary>
        ''' Count of blank rows OnPreRender appends on each request after reading or loading data.
        ''' </summary>
        Private m_lNewRow As Integer = 0                                'New row set by usr
        ''' <summary>
        ''' Extra condition appended to the form's list SQL through SB_AddSQLString; when non-empty,
        ''' OnPreRender reloads rows from the database on every request.
        ''' </summary>
        Private m_strAttSQL As String = ""
        ''' <summary>
        ''' Comma-separated column indices to lock, parsed in CheckLock; entries outside 0..Cols-1
        ''' are ignored.
        ''' </summary>
        Private m_strLockCol As String = ""
        ''' <summary>
        ''' Comma-separated row indices to lock, parsed in CheckLock; entries outside 0..Rows-1 are
        ''' ignored.
        ''' </summary>
        Private m_strLockRow As String = ""
        Private m_bLockAll As Boolean = False

        ''' <summary>
        ''' Set after GridDataRead has run, so posted values are copied into oData only once per
        ''' request and later in-memory changes, such as those made through CellData, are not
        ''' overwritten by a second read.
        ''' </summary>
        Private m_bReadData As Boolean = False                          '是否已读数据 20080110
        ''' <summary>
        ''' When set, hidden SysImage cells are created with -1 instead of the row's value.
        ''' </summary>
        Private m_bAllNew As Boolean = False                            'New 取数据 20100428
        ''' <summary>
        ''' Name of the client navigation function (ID &amp; "_MV"), set in OnInit; each cell's
        ''' EditGridMove calls it with that cell's row and column.
        ''' </summary>
        Private m_strGDMoveScript As String = ""                        'date 20140217
        ''' <summary>
        ''' Controls whether the DEL header and the per-row delete icon are rendered.
        ''' </summary>
        Private m_bDelete As Boolean = True                             'del 20180903

        Public Property GridIdx() As Integer
            Get
                Return m_lGridIdx
            End Get
            Set(ByVal Value As Integer)
                m_lGridIdx = Value
            End Set
        End Property
        Public Property NewRowCount() As Integer
            Get
                Return m_lNewRow
            End Get
            Set(ByVal Value As Integer)
                If m_lNewRow <> Value Then m_lNewRow = Value
            End Set
        End Property
        Public Property Rows() As Integer
            Get
                ' Reading the count first pulls posted values, so it reflects the rows rebuilt in
                ' OnInit; the setter discards its value.
                CheckReadData()
                Return oData.Rows.Count
            End Get
            Set(ByVal Value As Integer)
            End Set
        End Property
        Public Property Cols() As Integer
            Get
                ' Number of field columns, which is 1 even when none are loaded; the setter
                ' discards its value.
                Return GetDataColCount()
            End Get
            Set(ByVal Value As Integer)
            End Set
        End Property
        Public Property AttSQL() As String
            Get
                Return m_strAttSQL
            End Get
            Set(ByVal Value As String)
                m_strAttSQL = Value
            End Set
        End Property
        Public Property IsAllNew() As Boolean
            Get
                Return m_bAllNew
            End Get
            Set(ByVal Value As Boolean)
                m_bAllNew = Value
            End Set
        End Property
        Public Property IsDelete() As Boolean
            Get
                Return m_bDelete
            End Get
            Set(ByVal Value As Boolean)
                m_bDelete = Value
            End Set
        End Property
        '<获取字段默认值>
        Default Public Property ColDefault(ByVal lCol As Integer) As String
            Get
                ' As the default property, grid(i) reads the default of field i; out-of-range
                ' indices read as "" and writes to them are ignored. The default only affects rows
                ' created afterwards by AddDataRowInit and CreateRowCtl.
                If IsColValid(lCol) Then
                    Return oForm.Fields(lCol).DefaultVal
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If IsColValid(lCol) Then
                    oForm.Fields(lCol).DefaultVal = Value
                End If
            End Set
        End Property
        '<获取字段脚本>
        Public Property ColAttScript(ByVal lCol As Integer) As String
            Get
                ' Tag holds an event script template; RowDataWrite replaces %ROW% and %COL% and
                ' attaches the result to every cell of the column.
                If IsColValid(lCol) Then
                    Return oForm.Fields(lCol).Tag
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If IsColValid(lCol) Then
                    oForm.Fields(lCol).Tag = Value
                End If
            End Set
        End Property
        '<获取字段属性SQL>
        Public Property ColAttSQL(ByVal lCol As Integer) As String
            Get
                If IsColValid(lCol) Then
                    Return oForm.Fields(lCol).AttSQL
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As String)
                If IsColValid(lCol) Then
                    oForm.Fields(lCol).AttSQL = Value
                    ' The setter also pushes the value to the existing cell of this column in each
                    ' row, at row-major index i*FieldCount+lCol. For a column that is not SysId
                    ' the cast to CtlMT fails, the exception is logged, and the remaining rows are
                    ' skipped.
                    Try
                        If Me.Controls.Count > 0 Then
                            Dim ctlMtItem As CtlMT
                            For i As Integer = 0 To oData.Rows.Count - 1
                                ctlMtItem = Me.Controls(i * oForm.FieldCount + lCol)
                                ctlMtItem.AttSQL = Value
                            Next
                        End If
                    Catch ex As Exception
                        G_oSvc.Sys_WriteDebug("ColAttSQL", ex.Message)

                    End Try
                End If
            End Set
        End Property
        Public Property CellData(ByVal lRow As Integer, ByVal lCol As Integer) As Object
            Get
                ' Posted values are pulled first; ConvertCol skips RowStatus, and an out-of-range
                ' cell reads as "".
                CheckReadData()
                If IsRowValid(lRow) And IsColValid(lCol) Then
                    Return oData.Rows(lRow)(ConvertCol(lCol))
                Else
                    Return ""
                End If
            End Get
            Set(ByVal Value As Object)
                CheckReadData()
                If IsRowValid(lRow) And IsColValid(lCol) Then
                    ' Only the table is changed, normalised by field type: Char and Id through
                    ' SB_MyTrim, Image, Int and Money through SB_MyVal, and dates through
                    ' DB_MyDate. Types outside these six leave the cell unchanged; the controls
                    ' receive the value in GridDataWrite during OnPreRender.
                    Select Case oForm.Fields(lCol).DataType
                        Case SysConst.SysFieldTypeConstants.SysChar
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.SB_MyTrim(Value)
                        Case SysConst.SysFieldTypeConstants.SysId
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.SB_MyTrim(Value)
                        Case SysConst.SysFieldTypeConstants.SysImage
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.SB_MyVal(Value)
                        Case SysConst.SysFieldTypeConstants.SysInt
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.SB_MyVal(Value)
                        Case SysConst.SysFieldTypeConstants.SysDateTime
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.DB_MyDate(Value)
                        Case SysConst.SysFieldTypeConstants.SysMoney
                            oData.Rows(lRow)(ConvertCol(lCol)) = G_oSvc.SB_MyVal(Value)
                    End Select
                End If
            End Set
        End Property
        '<获取和设置行属性>
        Public Property RowType(ByVal lRow As Integer) As Integer
            Get
                ' Reads the RowStatus column; for an out-of-range row the getter returns nothing,
                ' so the caller gets 0.
                If IsRowValid(lRow) Then
                    Return oData.Rows(lRow)(0)
                Else
                End If
            End Get
            Set(ByVal Value As Integer)
                If IsRowValid(lRow) Then
                    oData.Rows(lRow)(0) = Value
                Else
                End If
            End Set
        End Property
        '锁定行或列 
        Public Function LockRowCol(ByVal lLockType As Integer, ByVal strIdx As String) As Boolean
            ' Type 0 replaces the row list and 1 replaces the column list, for example "0,2"; 10
            ' locks every cell, and other values do nothing. CheckLock applies all of these in
            ' OnPreRender, so calls made after that have no effect on the current response.
            Select Case lLockType
                Case 0  '锁定行
                    m_strLockRow = strIdx
                Case 1  '锁定列
                    m_strLockCol = strIdx
                Case 10 '锁定全部部分
                    m_bLockAll = True
            End Select
        End Function
        Public Property Locked() As Boolean
            Get
                Return m_bLockAll
            End Get
            Set(ByVal Value As Boolean)
                m_bLockAll = Value
            End Set
        End Property
        Public Function CvtColNameToIdx(ByVal strField As String) As Integer
            ' The BaseField comparison ignores case; the first match wins, and -1 means no field
            ' has that name.
            For i As Integer = 0 To oForm.FieldCount - 1
                If LCase(oForm.Fields(i).BaseField) = LCase(strField) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        '<属性定义 > 
        Public Function AddRow() As Integer
            ' RowStatus 1 keeps the row through ShowDBData's ClearNoAddRowData; its cell controls
            ' are created at the next CreateGridCtl.
            Return AddDataRowInit(1)
        End Function
        Public Sub ClearGridCtl(ByVal lType As Integer)
            ' 0 clears both controls and rows, 1 clears rows only, and 2 clears controls only;
            ' CreateGridCtl later adds or removes controls to match the remaining rows.
            Select Case lType
                Case 0
                    Me.Controls.Clear()
                    oData.Rows.Clear()
                Case 1 '清除行
                    oData.Rows.Clear()
                Case 2  '清除内容
                    Me.Controls.Clear()
            End Select
        End Sub

        '<Page_Init system will call OnInit>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)

            Dim pageTemp As System.Web.UI.Page = Me.Page
            ' G_GetPageSvc fills G_oSvc from the page, and the page reference it was given is
            ' assigned back.
            G_GetPageSvc(pageTemp, G_oSvc)
            Me.Page = pageTemp
            ' oForm needs the service before InitTableCol can load the field list.
            oForm.SetService(G_oSvc)
            InitTableCol()

            m_strGDMoveScript = Me.ID & "_MV"

            ' On postback, rows and controls must already exist during Init so ASP.NET can restore
            ' posted values into the controls. The rebuilt rows carry only defaults until
            ' GridDataRead copies the posted values in.
            If Me.Page.IsPostBack Then
                ' Example: GD_RowCount_Grid1 posted as 3 alongside 20 form fields gives 3 rows.
                Dim lrow As Integer = Math.Min(G_oSvc.SB_MyVal(Me.Page.Request("GD_RowCount_" & Me.ID)), Me.Page.Request.Form.Count)     'a posted row carries its cells: no more rows than posted fields
                For i As Integer = 0 To lrow - 1
                    AddDataRowInit(0)
                Next
                CreateGridCtl()
            End If
        End Sub
        '<Page_Load  system will call OnPreRender>
        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            MyBase.OnPreRender(e)
            ' With AttSQL set, database rows replace every row except those from AddRow, and
            ' posted values are not pulled here; otherwise the posted values are read once.
            If Len(m_strAttSQL) > 0 Then
                ShowDBData(m_strAttSQL)
            Else
                CheckReadData()
            End If

            ' Blank rows get their values from the field defaults and are appended after any
            ' loaded rows.
            For i As Integer = 0 To m_lNewRow - 1
                AddDataRowInit(0)
            Next

            ' This must come before GridDataWrite, because RowDataWrite casts Controls by index
            ' and needs one control for every cell; CheckLock runs last, once the control list is
            ' final.
            CreateGridCtl()

            GridDataWrite()
            CheckLock()
        End Sub
        '<Html>
        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            ' Reloads the columns if GridIdx changed after OnInit.
            InitTableCol() '装载表

            Dim bgrColor As String = ""

            ' OnInit reads this hidden field on the next postback to rebuild the same number of
            ' rows, so its value matches the rows rendered below.
            writer.Write("<INPUT type='hidden' id='GD_RowCount_" & Me.ID & "' name='GD_RowCount_" & Me.ID & "' value='" & oData.Rows.Count & "'>" & "<!--GridIdx=" & m_lGridIdx & " -->")
            writer.Write("<div class='tableWrap' id='containerTable' style='width:" & Me.Width.Value & "px; height:" & Me.Height.Value & "px; margin: 0 auto; overflow:auto; position:relative;'>")

            '<输出标题>
            writer.Write("<div id='tableHeader'>")
            writer.Write("<table class='tableHeaderTitle' align='center' height='28' border=0 cellpadding=0 cellspacing=0 >")
            writer.Write("<Tr>")     '标题
            ' GetDataColCount is at least 1, so the narrow status-icon header cell is always
            ' written.
            If GetDataColCount() > 0 Then writer.Write("<TD><div style='width:16px;'></div></TD>")   '是否有编辑
            ' For a GridIdx above 1, the query list is reloaded before captions and widths are
            ' read.
            If m_lGridIdx > 1 Then oForm.LoadQueryList(m_lGridIdx, True)
            Dim lWidth As Integer
            For i As Integer = 0 To GetDataColCount() - 1
                lWidth = oForm.Fields(i).Width
                writer.Write("<TD><div class='GridHeader'  align='center' title='" & oForm.Fields(i).CurrentCaption & "' style='width:" & lWidth & "px'>" & oForm.Fields(i).CurrentCaption & "</div></TD>" & vbCrLf)
            Next
            If m_bDelete Then writer.Write("<TD><div class='GridHeader'  align='center' title='Delete Row'>DEL</div></TD>")      '是否有编辑
            writer.Write("</Tr>")
            writer.Write("</table>")
            writer.Write("</div>")

            '<输出数据>
            writer.Write("<table align='center' width='" & Me.Width.Value & "' border=0 cellpadding=1 cellspacing=1 >")
            For i As Integer = 0 To oData.Rows.Count - 1
                writer.Write("<Tr" & bgrColor & ">")
                ' The first field column (table column 1) is treated as the stored record key: a
                ' positive value shows the edit icon, otherwise the new-row icon.
                If G_oSvc.SB_MyVal(oData.Rows(i)(1)) > 0 Then
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/GDEdit.gif'></TD>")   '是否有编辑
                Else
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/GDNew.gif'></TD>")   '是否有编辑
                End If
                For j As Integer = 0 To GetDataColCount() - 1
                    writer.Write("<TD>")
                    ' Each cell control is written directly into its table cell, at row-major
                    ' index i*columns+j.
                    Me.Controls(i * GetDataColCount() + j).RenderControl(writer)
                    writer.Write("</TD>")
                Next
                ' Only rows with a positive key get a delete icon, which passes that key to
                ' DoGridDel; other rows get an empty cell to keep the columns aligned.
                If m_bDelete And G_oSvc.SB_MyVal(oData.Rows(i)(1)) > 0 Then             ' 20180820  已存入的可删除
                    writer.Write("<TD><IMG src='../SysBase/Images/CtlGrid/Del.gif'  onclick='DoGridDel(" & oData.Rows(i)(1) & ")'></TD>")   '是否有编辑
                Else
                    writer.Write("<TD></TD>")   '是否有编辑
                End If
                writer.Write("</Tr>")
            Next
            writer.Write("</table>")

            writer.Write("</div>")

            '<脚本>
            writer.Write(GetGridMoveScript())

        End Sub
        ''' <summary>
        ''' Each field gets its default converted to the column type; an empty default becomes ""
        ''' for Char, Id and other types, -1 for Image, 0 for Int and Money, and a 1900-01-01 date.
        ''' A default that Convert cannot parse throws. Returns the new index, e.g. 2 when two rows
        ''' already existed; no controls are created here.
        ''' </summary>
        Public Function AddDataRowInit(ByVal lRowType As Integer) As Integer
            Dim newRow As DataRow = oData.NewRow
            '新增行类型
            newRow(0) = lRowType
            For i As Integer = 0 To GetDataColCount() - 1
                Select Case oForm.Fields(i).DataType
                    Case SysConst.SysFieldTypeConstants.SysChar
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = oForm.Fields(i).DefaultVal
                        Else
                            newRow(ConvertCol(i)) = "" '为避免类型冲突
                        End If
                    Case SysConst.SysFieldTypeConstants.SysId
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = oForm.Fields(i).DefaultVal
                        Else
                            newRow(ConvertCol(i)) = "" '为避免类型冲突
                        End If
                    Case SysConst.SysFieldTypeConstants.SysImage
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = Convert.ToInt32(oForm.Fields(i).DefaultVal)
                        Else
                            newRow(ConvertCol(i)) = -1
                        End If
                    Case SysConst.SysFieldTypeConstants.SysInt
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = Convert.ToInt32(oForm.Fields(i).DefaultVal)
                        Else
                            newRow(ConvertCol(i)) = 0
                        End If
                    Case SysConst.SysFieldTypeConstants.SysDateTime
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = Convert.ToDateTime(oForm.Fields(i).DefaultVal)
                        Else
                            newRow(ConvertCol(i)) = "1900-01-01"
                        End If
                    Case SysConst.SysFieldTypeConstants.SysMoney
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            newRow(ConvertCol(i)) = Convert.ToDecimal(oForm.Fields(i).DefaultVal)
                        Else
                            newRow(ConvertCol(i)) = 0
                        End If
                    Case Else
                        newRow(ConvertCol(i)) = ""
                End Select
            Next
            oData.Rows.Add(newRow)
            Return oData.Rows.Count - 1
        End Function
        Private Sub ShowDBData(ByVal strAttSQL As String)
            ' If no form is loaded, nothing happens and the table keeps its rows.
            If oForm.FormIndex <= 0 Then Exit Sub
            Dim lNewRow As Integer

            ' AddRow rows are kept and stay first; the loaded rows are appended after them.
            ClearNoAddRowData() '先删除非新增行

            Dim strSQL As String = oForm.GetSQLList(True)
            strSQL = G_oSvc.SB_AddSQLString(strSQL, strAttSQL)
            Dim oDRData As DataTable = G_oSvc.DB_ExecSelectSQLTable(strSQL, False)


            ' Source column j goes to table column j+1, so the query must return the fields in
            ' form order; fields beyond its columns keep their defaults.
            For i As Integer = 0 To oDRData.Rows.Count - 1
                lNewRow = AddDataRowInit(0)                             '增加行
                For j As Integer = 0 To oDRData.Columns.Count - 1
                    oData.Rows(lNewRow)(j + 1) = oDRData.Rows(i)(j)     '从第二列开始赋值
                Next
            Next
        End Sub
        '创建ctl控件
        Private Sub CreateGridCtl()
            Dim lRow, lCtlCount, lCtlTotal As Integer
            ' With no columns or no rows this returns early, so controls left from earlier rows
            ' are kept when the row count drops to zero.
            If oData.Columns.Count = 0 Or oData.Rows.Count = 0 Then Exit Sub
            Try
                ' Example with 4 field columns: 3 rows and 8 controls gives (12-8)/4 = 1, so row 2
                ' gets controls; 2 rows and 12 controls gives -1, so the last 4 controls are
                ' removed.
                lCtlCount = (oData.Rows.Count * GetDataColCount() - Me.Controls.Count) / GetDataColCount() '要加的行数
                If lCtlCount > 0 Then
                    For lRow = oData.Rows.Count - lCtlCount To oData.Rows.Count - 1
                        CreateRowCtl(lRow)
                    Next
                End If
                If lCtlCount < 0 Then
                    lCtlTotal = Me.Controls.Count
                    ' Removes from the end, at indices lCtlTotal-1 down to lCtlTotal-n, so the
                    ' controls of the remaining rows keep their indices.
                    For lRow = 1 To Math.Abs(lCtlCount) * GetDataColCount()
                        Me.Controls.RemoveAt(lCtlTotal - lRow)
                    Next
                End If
            Catch ex As Exception
                ' Failures are logged with the row being processed, and the control list may be
                ' left partly built.
                G_oSvc.Sys_WriteDebug("EditGrid", "Row=" & lRow & "  " & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Appends one control per field for lRow; callers add rows in order so that each control
        ''' ends up at index lRow*columns+i.
        ''' </summary>
        Private Sub CreateRowCtl(ByVal lRow As Integer)
            Dim objCtl As Object = Nothing
            For i As Integer = 0 To GetDataColCount() - 1
                Select Case oForm.Fields(i).DataType
                    Case SysConst.SysFieldTypeConstants.SysChar
                        Dim ctlTxt As New CtlText
                        ctlTxt.CaptionIndex = -2
                        ctlTxt.IsEditGrid = True
                        ' E.g. "Grid1_MV(2,3)" for row 2, column 3 of grid Grid1.
                        ctlTxt.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & i & ")"
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            ctlTxt.Value = oForm.Fields(i).DefaultVal
                        End If
                        ' A field with SQLOperator above 0 is always locked; the default assigned
                        ' above is replaced by the row value on the next line, and the row was
                        ' already seeded with that default.
                        If oForm.Fields(i).SQLOperator > 0 Then ctlTxt.Locked = True
                        ctlTxt.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlTxt
                    Case SysConst.SysFieldTypeConstants.SysId
                        Dim ctlMut As New CtlMT
                        ctlMut.CaptionIndex = -2
                        ctlMut.IsEditGrid = True
                        ctlMut.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & i & ")"

                        ctlMut.MTType = oForm.Fields(i).MstTypeIndex
                        ctlMut.AttSQL = oForm.Fields(i).AttSQL
                        ctlMut.EditGridRow = lRow
                        ctlMut.ShowType = oForm.Fields(i).BracketLeft

                        If oForm.Fields(i).SubTypeIndex = 100 Then ctlMut.ControlType = 1

                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            ctlMut.Value = oForm.Fields(i).DefaultVal
                        End If
                        If oForm.Fields(i).SQLOperator > 0 Then ctlMut.Locked = True
                        ctlMut.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlMut
                    Case SysConst.SysFieldTypeConstants.SysImage
                        Dim ctlHidden As New HtmlControls.HtmlInputHidden
                        '20100429 部分字段需要传入 
                        If Not m_bAllNew Then
                            ctlHidden.Value = oData.Rows(lRow)(ConvertCol(i))
                        Else
                            ctlHidden.Value = "-1"
                        End If
                        objCtl = ctlHidden
                    Case SysConst.SysFieldTypeConstants.SysInt
                        Dim ctlCst As New CtlConst
                        ctlCst.CaptionIndex = -2
                        ctlCst.IsEditGrid = True
                        ctlCst.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & i & ")"

                        ctlCst.ConstType = oForm.Fields(i).MstTypeIndex

                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            ctlCst.Value = Convert.ToInt32(oForm.Fields(i).DefaultVal)
                        End If
                        If oForm.Fields(i).SQLOperator > 0 Then ctlCst.Locked = True
                        ctlCst.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlCst
                    Case SysConst.SysFieldTypeConstants.SysDateTime
                        Dim ctlDt As New CtlDate
                        ctlDt.CaptionIndex = -2
                        ctlDt.IsEditGrid = True
                        ctlDt.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & i & ")"

                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            ctlDt.Value = Convert.ToDateTime(oForm.Fields(i).DefaultVal)
                        End If
                        If oForm.Fields(i).SQLOperator > 0 Then ctlDt.Locked = True
                        ctlDt.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlDt
                    Case SysConst.SysFieldTypeConstants.SysMoney
                        Dim ctlNum As New CtlNumber
                        ctlNum.CaptionIndex = -2
                        ctlNum.IsEditGrid = True
                        ctlNum.EditGridMove = m_strGDMoveScript & "(" & lRow & "," & i & ")"

                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            ctlNum.Value = Convert.ToDecimal(oForm.Fields(i).DefaultVal)
                        End If
                        If oForm.Fields(i).SQLOperator > 0 Then ctlNum.Locked = True
                        ctlNum.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlNum
                    Case Else
                        Dim ctlOther As New CtlText
                        ctlOther.CaptionIndex = -2
                        ctlOther.IsEditGrid = True
                        ctlOther.Value = oData.Rows(lRow)(ConvertCol(i))
                        objCtl = ctlOther
                End Select
                ' With the naming container this becomes GridID_Ctl_row_col on the client, the
                ' name the move script targets with a _ctlMain suffix.
                objCtl.ID = GetCtlName(lRow, i)
                ' Hidden inputs get no width.
                If oForm.Fields(i).DataType <> SysConst.SysFieldTypeConstants.SysImage Then
                    objCtl.Width = Unit.Pixel(oForm.Fields(i).Width)
                End If
                Me.Controls.Add(objCtl)
            Next
        End Sub
        Private Function GetCtlName(ByVal lRow As Integer, ByVal lCol As Integer) As String
            Return "Ctl_" & Convert.ToString(lRow) & "_" & Convert.ToString(lCol)
        End Function
        ''' <summary>
        ''' Example: "calc(%ROW%,%COL%)" for row 2, column 3 becomes "calc(2,3)"; an empty template
        ''' gives "".
        ''' </summary>
        Private Function ConvertAddScript(ByVal lRow As Integer, ByVal lCol As Integer, ByVal strScript As String) As String
            If Len(strScript) = 0 Then Return ""
            Dim strTemp As String = Replace(strScript, "%ROW%", lRow.ToString)
            Return Replace(strTemp, "%COL%", lCol.ToString)
        End Function

        '装载表
        Private Sub InitTableCol(Optional ByVal bForceLoad As Boolean = False)
            ' If the load fails, the existing columns are left as they were. On success RowStatus
            ' is rebuilt first, followed by one column named by BaseField per field, typed String,
            ' Int32, DateTime or Decimal according to the field type.
            If bForceLoad Or (m_lGridIdx > 0 And oForm.FormIndex <> m_lGridIdx) Then
                If oForm.LoadQueryList(m_lGridIdx, True) Then
                    oData.Columns.Clear()
                    oData.Columns.Add("RowStatus", Type.GetType("System.Int32"))
                    For i As Integer = 0 To oForm.FieldCount - 1
                        Select Case oForm.Fields(i).DataType
                            Case SysConst.SysFieldTypeConstants.SysChar
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.String"))
                            Case SysConst.SysFieldTypeConstants.SysId
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.String"))
                            Case SysConst.SysFieldTypeConstants.SysImage
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.Int32"))
                            Case SysConst.SysFieldTypeConstants.SysInt
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.Int32"))
                            Case SysConst.SysFieldTypeConstants.SysDateTime
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.DateTime"))
                            Case SysConst.SysFieldTypeConstants.SysMoney
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.Decimal"))
                            Case Else
                                oData.Columns.Add(oForm.Fields(i).BaseField, Type.GetType("System.String"))
                        End Select
                    Next
                End If
            End If

        End Sub
        Private Sub CheckLock()
            Dim lRow, lCount As Integer
            lCount = 0

            ' For lock-all, the field of control i is i Mod columns; e.g. with 4 columns, control
            ' 6 belongs to field 2.
            If m_bLockAll Then
                For i As Integer = 0 To Me.Controls.Count - 1
                    LockCtl(i, oForm.Fields(i Mod (GetDataColCount())).DataType, True)
                Next
            Else
                ' Items are read with SB_SeperateGetCount and SB_SeperateGetItem and converted
                ' with SB_MyVal.
                lRow = G_oSvc.SB_SeperateGetCount(m_strLockRow, ",")
                If lRow > 0 Then
                    For i As Integer = 0 To lRow - 1
                        lCount = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(m_strLockRow, i, ","))
                        ' Checking against Rows also triggers the one-time read of posted values.
                        If lCount >= 0 And lCount < Rows Then
                            LockRow(lCount)             '行锁定
                        End If
                    Next
                End If
                lRow = G_oSvc.SB_SeperateGetCount(m_strLockCol, ",")
                If lRow > 0 Then
                    For i As Integer = 0 To lRow - 1
                        lCount = G_oSvc.SB_MyVal(G_oSvc.SB_SeperateGetItem(m_strLockCol, i, ","))
                        If lCount >= 0 And lCount < Cols Then
                            LockCol(lCount)             '列锁定
                        End If
                    Next
                End If
            End If
        End Sub
        Private Sub LockRow(ByVal lIdx As Integer)
            For i As Integer = 0 To GetDataColCount() - 1
                ' Cell index of field i in row lIdx, using the same row-major layout.
                LockCtl(oForm.FieldCount * lIdx + i, oForm.Fields(i).DataType, True)
            Next
        End Sub
        Private Sub LockCol(ByVal lIdx As Integer)
            For i As Integer = 0 To oData.Rows.Count - 1
                LockCtl(GetDataColCount() * i + lIdx, oForm.Fields(lIdx).DataType, True)
            Next
        End Sub
        ''' <summary>
        ''' Sets Locked and puts the control back at the same index. SysImage hidden inputs and
        ''' types outside the listed ones are left untouched, and bLock False does nothing.
        ''' </summary>
        Private Sub LockCtl(ByVal lIdx As Integer, ByVal lFieldType As Integer, ByVal bLock As Boolean)
            If bLock Then
                Select Case lFieldType
                    Case SysConst.SysFieldTypeConstants.SysChar
                        Dim ctlTxt As CtlText = Me.Controls(lIdx)
                        ctlTxt.Locked = bLock
                        Me.Controls.RemoveAt(lIdx)
                        Me.Controls.AddAt(lIdx, ctlTxt)
                    Case SysConst.SysFieldTypeConstants.SysId
                        Dim ctlMut As CtlMT = Me.Controls(lIdx)
                        ctlMut.Locked = bLock
                        Me.Controls.RemoveAt(lIdx)
                        Me.Controls.AddAt(lIdx, ctlMut)
                    Case SysConst.SysFieldTypeConstants.SysImage
                    Case SysConst.SysFieldTypeConstants.SysInt
                        Dim ctlCst As CtlConst = Me.Controls(lIdx)
                        ctlCst.Locked = bLock
                        Me.Controls.RemoveAt(lIdx)
                        Me.Controls.AddAt(lIdx, ctlCst)
                    Case SysConst.SysFieldTypeConstants.SysDateTime
                        Dim ctlDt As CtlDate = Me.Controls(lIdx)
                        ctlDt.Locked = bLock
                        Me.Controls.RemoveAt(lIdx)
                        Me.Controls.AddAt(lIdx, ctlDt)
                    Case SysConst.SysFieldTypeConstants.SysMoney
                        Dim ctlNum As CtlNumber = Me.Controls(lIdx)
                        ctlNum.Locked = bLock
                        Me.Controls.RemoveAt(lIdx)
                        Me.Controls.AddAt(lIdx, ctlNum)
                End Select
            End If
        End Sub
        Private Sub CheckReadData()
            If Not m_bReadData Then
                GridDataRead()
                m_bReadData = True
            End If
        End Sub
        Private Sub GridDataRead()
            ' On a first request there are no posted values, and the table stays as built.
            If Me.Page.IsPostBack Then
                CreateGridCtl()
                For i As Integer = 0 To oData.Rows.Count - 1
                    ' Only rows that have a full set of controls are read; Controls.Count is
                    ' divided as a fraction by the column count.
                    If i < Me.Controls.Count / GetDataColCount() Then RowDataRead(i)
                Next
            End If
        End Sub
        Private Sub RowDataRead(ByVal lRow As Integer)
            For i As Integer = 0 To GetDataColCount() - 1
                ' Values are read by casting each cell to its type's control; fields of other
                ' types are not read back.
                Select Case oForm.Fields(i).DataType
                    Case SysConst.SysFieldTypeConstants.SysChar
                        Dim ctlTxt As CtlText = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlTxt.Value
                    Case SysConst.SysFieldTypeConstants.SysId
                        Dim ctlMut As CtlMT = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlMut.Value
                    Case SysConst.SysFieldTypeConstants.SysImage
                        Dim ctlHidden As HtmlControls.HtmlInputHidden = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlHidden.Value
                    Case SysConst.SysFieldTypeConstants.SysInt
                        Dim ctlCst As New CtlConst
                        ctlCst = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlCst.Value
                    Case SysConst.SysFieldTypeConstants.SysDateTime
                        Dim ctlDt As CtlDate = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlDt.Value
                    Case SysConst.SysFieldTypeConstants.SysMoney
                        Dim ctlNum As CtlNumber = Me.Controls(lRow * GetDataColCount() + i)
                        oData.Rows(lRow)(ConvertCol(i)) = ctlNum.Value
                End Select
            Next
        End Sub
        Private Sub GridDataWrite()
            CreateGridCtl()
            For i As Integer = 0 To oData.Rows.Count - 1
                RowDataWrite(i)
            Next
        End Sub
        ''' <summary>
        ''' The stride uses FieldCount, and for each cell the Tag template is expanded with that
        ''' cell's row and column.
        ''' </summary>
        Private Sub RowDataWrite(ByVal lRow As Integer)
            For i As Integer = 0 To oForm.FieldCount - 1
                Select Case oForm.Fields(i).DataType
                    Case SysConst.SysFieldTypeConstants.SysChar
                        Dim ctlTxt As CtlText = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlTxt.Value = oData.Rows(lRow)(ConvertCol(i))
                        ctlTxt.AttEvents = ConvertAddScript(lRow, i, oForm.Fields(i).Tag)
                    Case SysConst.SysFieldTypeConstants.SysId
                        Dim ctlMut As CtlMT = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlMut.Value = oData.Rows(lRow)(ConvertCol(i))
                        ' For CtlMT cells the expanded tag goes to SelPara instead of AttEvents.
                        ctlMut.SelPara = ConvertAddScript(lRow, i, oForm.Fields(i).Tag)

                    Case SysConst.SysFieldTypeConstants.SysImage
                        Dim ctlHidden As HtmlControls.HtmlInputHidden = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlHidden.Value = oData.Rows(lRow)(ConvertCol(i))
                    Case SysConst.SysFieldTypeConstants.SysInt
                        Dim ctlCst As CtlConst = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlCst.Value = oData.Rows(lRow)(ConvertCol(i))
                        ctlCst.AttEvents = ConvertAddScript(lRow, i, oForm.Fields(i).Tag)
                    Case SysConst.SysFieldTypeConstants.SysDateTime
                        Dim ctlDt As CtlDate = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlDt.Value = oData.Rows(lRow)(ConvertCol(i))
                        ctlDt.AttEvents = ConvertAddScript(lRow, i, oForm.Fields(i).Tag)
                    Case SysConst.SysFieldTypeConstants.SysMoney
                        Dim ctlNum As CtlNumber = Me.Controls(lRow * oForm.FieldCount + i)
                        ctlNum.Value = oData.Rows(lRow)(ConvertCol(i))
                        ctlNum.AttEvents = ConvertAddScript(lRow, i, oForm.Fields(i).Tag)
                End Select
            Next
        End Sub
        Private Function IsRowValid(ByVal lIdx As Integer) As Boolean
            If lIdx >= 0 And lIdx < oData.Rows.Count Then Return True Else Return False
        End Function
        Private Function IsColValid(ByVal lIdx As Integer) As Boolean
            If lIdx >= 0 And lIdx < GetDataColCount() Then Return True Else Return False
        End Function
        ''' <summary>
        ''' Builds a client function that moves focus on arrow keys using the global event.keyCode
        ''' and document.all: 37 left, 38 up, 39 right, 40 down. Keys with no target leave focus
        ''' unchanged.
        ''' </summary>
        Private Function GetGridMoveScript() As String
            Dim strTemp As String
            strTemp = "<SCRIPT>"
            strTemp = strTemp & "function " & m_strGDMoveScript & "(lRow,lCol)"
            strTemp = strTemp & "{"
            strTemp = strTemp & "var strGridName='" & Me.ID & "';"
            strTemp = strTemp & "var lRows=" & oData.Rows.Count & ";"
            strTemp = strTemp & "var lCols=" & GetDataColCount() & ";"
            strTemp = strTemp & "var ctlName='';"
            ' Left stops at column 1 and jumps to the last column of the previous row; in row 0
            ' nothing happens.
            strTemp = strTemp & "if(event.keyCode==37){" _
            & "if (lCol>1){ctlName=strGridName+'_Ctl_'+lRow+'_'+(lCol-1)+'_ctlMain';}else{if (lRow>0){ctlName=strGridName+'_Ctl_'+(lRow-1)+'_'+(lCols-1)+'_ctlMain';}}" _
            & "if (ctlName.length>0){document.all(ctlName).focus();return;}}"
            ' Right wraps to column 1 of the next row; e.g. with 3 rows and 4 columns, (0,3) goes
            ' to (1,1), and (2,3) stays.
            strTemp = strTemp & "if(event.keyCode==39){" _
            & "if (lCol<lCols-1){ctlName=strGridName+'_Ctl_'+lRow+'_'+(lCol+1)+'_ctlMain';}else{if (lRow<lRows-1){ctlName=strGridName+'_Ctl_'+(lRow+1)+'_1'+'_ctlMain';}}" _
            & "if (ctlName.length>0){document.all(ctlName).focus();return;}}"
            ' Up wraps from row 0 to the last row.
            strTemp = strTemp & "if(event.keyCode==38){" _
            & "if (lRow>0){ctlName=strGridName+'_Ctl_'+(lRow-1)+'_'+lCol+'_ctlMain';}else{if (lRows>0){ctlName=strGridName+'_Ctl_'+(lRows-1)+'_'+lCol+'_ctlMain';}}" _
            & "if (ctlName.length>0){document.all(ctlName).focus();return;}}"
            ' Down wraps from the last row to row 0.
            strTemp = strTemp & "if(event.keyCode==40){" _
            & "if (lRow<lRows-1){ctlName=strGridName+'_Ctl_'+(lRow+1)+'_'+lCol+'_ctlMain';}else{if (lRow>=lRows-1){ctlName=strGridName+'_Ctl_0'+'_'+lCol+'_ctlMain';}}" _
            & "if (ctlName.length>0){document.all(ctlName).focus();return;}}"
            strTemp = strTemp & "}"      '函数定义结束
            strTemp = strTemp & "</SCRIPT>"
            Return strTemp
        End Function
        '转换列，以适应备注行类型
        Private Function ConvertCol(ByVal lCol As Integer) As Integer
            ' Skips RowStatus in column 0.
            Return lCol + 1
        End Function
        '获取数据列数
        Private Function GetDataColCount() As Integer
            ' Example: 5 table columns give 4; a table with only RowStatus or no columns gives 1,
            ' which keeps the divisions in CreateGridCtl and GridDataRead away from zero.
            Dim lCount As Integer = oData.Columns.Count - 1
            If lCount > 0 Then Return lCount Else Return 1
        End Function
        Private Sub ClearNoAddRowData()
            ' Iterates backwards so RemoveAt does not shift rows not yet visited; only RowStatus 1
            ' rows remain.
            For i As Integer = oData.Rows.Count - 1 To 0 Step -1
                If oData.Rows(i)(0) <> 1 Then oData.Rows.RemoveAt(i)
            Next
        End Sub
    End Class
End Namespace
