' Renders a list-form definition and its data as an easyui datagrid: the server writes a table
' holding only header cells, then registers a script that feeds the rows to the grid as JSON. On
' render, buttons are first read from SysFormListBtn. WriteTable then loads the form definition
' and data through LoadData, builds the Columns list in InitColumns and turns it into header
' markup in GetGridHTMLHead and GetTHOptions. The public helpers such as LockRowCol, ColAttSQL,
' ColDefault and FrozeRowCol only queue settings in index lists. Those settings are applied while
' the header is built, so they must be set before rendering.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text
Imports CalvoBex.SysConst
Imports CalvoBex.SysServer
Imports ADODB
Imports System.Web

Namespace CustomControls
    ''' <summary>
    ''' Positions in the queued lists are positions in Columns. Columns holds the form fields whose
    ''' scaled width is above 10, plus any inserted button columns. Field 0 of the form is skipped
    ''' by every column-building loop.
    ''' </summary>
    Public Class CtlListHTML
        Inherits CtlBaseGrid
        Public Enum EFrozeType
            Row
            Col
        End Enum
        ''' <summary>
        ''' 行列锁定类型
        ''' </summary>
        Enum ELockType
            ''' <summary> 
            ''' 行锁定
            ''' </summary>
            Row
            ''' <summary>
            ''' 列锁定
            ''' </summary>
            Col
            ''' <summary>
            ''' 锁定整个表单
            ''' </summary>
            All
        End Enum

        ''' <summary>
        ''' 按钮列对应FormListBtn ID
        ''' </summary>
        Private m_lstButtonColumns As New List(Of ClsButtonColumn)
        ''' <summary>
        ''' 操作按钮定义
        ''' </summary>
        Private m_lstButtonOperator As New List(Of CtlButton)
        ''' <summary>
        ''' 列锁定索引数组
        ''' </summary>
        Private m_lstLockedColumns As New List(Of Integer)
        ''' <summary>
        ''' 行锁定索引数组
        ''' </summary>
        Private m_lstLockedRows As New List(Of Integer)
        ''' <summary>
        ''' 行锁定索引数组(按ID锁定)
        ''' </summary>
        Private m_lstLockedRowIDs As New List(Of Integer)
        ''' <summary>
        ''' 冻结栏索引数组
        ''' </summary>
        Private m_lstFrozeColumns As New List(Of Integer)
        ''' <summary>
        ''' 冻结行索引数组
        ''' </summary>
        Private m_lstFrozeRows As New List(Of Integer)

        ''' <summary>
        ''' Pairs a Columns position with a condition. GetGridHTMLHead appends that condition to the
        ''' AttSQL of the CtlMT editor at that position, and ColAttSQL fills the list.
        ''' </summary>
        Public Structure StructAttSql
            Public AttSql As String
            Public ColIndex As Integer
        End Structure
        ''' <summary>
        ''' 列AttSql定义
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstColAttSql As New List(Of StructAttSql)

        ''' <summary>
        ''' Column default, queued by ColDefault or taken from a field's DefaultVal in InitColumns.
        ''' GetGridHTMLHead copies DefValue into the column, and GetTHOptions emits it as def with
        ''' single quotes removed.
        ''' </summary>
        Public Structure StructColDef
            Public ColIndex As Integer
            Public DefValue As String
        End Structure

        ''' <summary>
        ''' 列默认值定义
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstColDef As New List(Of StructColDef)
        ''' <summary>
        ''' 字段脚本定义
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure StructAttScript
            ''' <summary>
            ''' Position in Columns whose AttScript receives this script through AddAttScript.
            ''' </summary>
            Public ColIndex As Integer
            Public AttScript As ClsAttScript
        End Structure
        ''' <summary>
        ''' 列附加脚本定义
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstColAttScript As New List(Of StructAttScript)

        ''' <summary>
        ''' Name of the key column. GetJsonData sets it to MAINID when it renames the first data
        ''' column.
        ''' </summary>
        Private m_strKeyFieldName As String = ""

        ''' <summary>
        ''' 多结构隐藏的字段结构定义
        ''' </summary>
        ''' <remarks></remarks>
        Public Structure StructHiddenMTColumn
            ''' <summary>
            ''' FieldName is matched without regard to case against a grid field name, after any
            ''' table prefix has been cut off. SubFieldName names a column of that field's CtlMT
            ''' editor to remove.
            ''' </summary>
            Public FieldName As String
            Public SubFieldName As String
        End Structure

        ''' <summary>
        ''' 多结构隐藏的字段结定定义数据
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lstHiddenMTColumn As New List(Of StructHiddenMTColumn)
        ''' <summary>
        ''' 行高
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lHeightRow As Integer = 28

        ''' <summary>
        ''' 表头高
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lHeightHeader As Integer = 28

        ''' <summary>
        ''' Button filter. A value of 0 or more limits the SysFormListBtn rows read to that MatchIdx
        ''' or to -1; the default -1 applies no filter.
        ''' </summary>
        Private m_lMatchIdx As Integer = -1

        Protected m_lNewUpdate As Integer = -32769
        ''' <summary>
        ''' Client delete handler expression, exposed through DelEvent.
        ''' </summary>
        Protected m_strDelEvent As String = "G_EditGrid.delData(rowData,callback)"
        Private strSettingFunNew As String = ""
        Private strSettingFunUpdate As String = ""
        Private strSettingFunDelete As String = ""
        Private strSettingFunPrint As String = ""
        ''' <summary>
        ''' Ten-slot parameter array. It is handed to VisibleBody scripts and to ConvertListViewPara
        ''' when button scripts are filled in. BtnPara returns this same array, so callers can fill
        ''' it before Render.
        ''' </summary>
        Private m_ArrPara(9) As Object
        ''' <summary>
        ''' Number of image columns registered by ImageColAdd, which is also the next free slot in
        ''' the two arrays below.
        ''' </summary>
        Private lArrImageCount As Integer = 0
        ''' <summary>
        ''' Slot i pairs a data-table column index with the HTML template in ArrImageColScritp(i),
        ''' and each array has five slots (0 to 4). Unused slots hold 0, which never matches because
        ''' WritToHTML asks only from column 1 on.
        ''' </summary>
        Private ArrImageColIdx(4) As Integer
        Private ArrImageColScritp(4) As String


#Region "Property"
        ''' <summary>
        ''' Form definition and data access shared by every method. OnInit must bind the service to
        ''' it before any load call.
        ''' </summary>
        Protected oForm As New CalvoBex.SysFormList
        ''' <summary>
        ''' 错误发生的地方，用于Debug方便，一般不用公开属性
        ''' </summary>
        Private iErrFlag As Integer = -1
        ''' <summary>
        ''' 列表定义是否已经读取
        ''' </summary>
        Private m_bLoaded As Boolean = False
        ''' <summary>
        ''' Counter that makes each button formatter function name unique within the control, for
        ''' example ClientID_fmt0, then ClientID_fmt1.
        ''' </summary>
        Private m_lFmtIndex As Integer = 0
        ''' <summary>
        ''' 标题
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strTitle As String = ""
        ''' <summary>
        ''' 绑定AttSQL
        ''' </summary>
        ''' <remarks></remarks>
        Private m_strAttSQL As String

        ''' <summary>
        ''' Binds the page service to oForm after base initialization. The lazy loaders
        ''' CvtFieldNameToIdx and CvtFDNameToIdx depend on this having run first.
        ''' </summary>
        Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
            MyBase.OnInit(e)
            oForm.SetService(Svc)
        End Sub

        ''' <summary>
        ''' Button columns placed among the data columns by ColIndex. InitSysFormListBtn adds to
        ''' whatever list is set here during Render.
        ''' </summary>
        Public Property ButtonColumns() As List(Of ClsButtonColumn)
            Get
                Return m_lstButtonColumns
            End Get
            Set(ByVal value As List(Of ClsButtonColumn))
                m_lstButtonColumns = value
            End Set
        End Property

        ''' <summary>
        ''' Toolbar buttons written below the table by GetOperatorButton. Render appends the
        ''' SysFormListBtn type 0 buttons to this list.
        ''' </summary>
        Public Property ButtonOperator() As List(Of CtlButton)
            Get
                Return m_lstButtonOperator
            End Get
            Set(ByVal value As List(Of CtlButton))
                m_lstButtonOperator = value
            End Set
        End Property

        Public Property DelEvent() As String
            Get
                Return m_strDelEvent
            End Get
            Set(ByVal value As String)
                m_strDelEvent = value
            End Set
        End Property

        ''' <summary>
        ''' 绑定AttSQL
        ''' </summary>
        ''' <remarks></remarks>
        Public Property AttSQL() As String
            Get
                ' AttSQL is used for the row fetch in LoadData and appended again in GetRecordSet.
                ' It is sent Base64-encoded to the client for reloadData and substituted for
                ' @PrtSQL@ in button scripts.
                Return m_strAttSQL
            End Get
            Set(ByVal value As String)
                m_strAttSQL = value
            End Set
        End Property
        ''' <summary>
        ''' 绑定的匹配索引
        ''' </summary>
        ''' <remarks></remarks>
        Public Property MatchIdx() As Integer
            Get
                Return m_lMatchIdx
            End Get
            Set(ByVal value As Integer)
                m_lMatchIdx = value
            End Set
        End Property
        ''' <summary>
        ''' 用于控制listFormList中按钮的前提条件，特殊情况可用于在表单中直接加入前提条件，
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ListPrvAttSQL() As String
            Get
                Return oForm.ListPrvAttSQL
            End Get
        End Property

        ''' <summary>
        ''' Read only by WritToHTML. When true, each row gets an ondblclick that calls DblClickRow
        ''' with the row's first column value.
        ''' </summary>
        Private m_bDblClickEvent As Boolean = False
        ''' <summary>
        ''' 缺省时是否点中记录时，通知打开编辑框
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property IsDblClickEvent() As Boolean
            Get
                Return m_bDblClickEvent
            End Get
            Set(ByVal value As Boolean)
                m_bDblClickEvent = value
            End Set
        End Property

        ''' <summary>
        ''' 标题
        ''' </summary>
        Public Property Title() As String
            Get
                Return m_strTitle
            End Get
            Set(ByVal value As String)
                m_strTitle = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the live array, not a copy, so writes through it change what the button scripts
        ''' receive.
        ''' </summary>
        Public ReadOnly Property BtnPara() As Object
            Get
                Return m_ArrPara
            End Get
        End Property

        ''' <summary>
        ''' Running登入时的权限值，按钮的PrvShowIdx,PrvControlIdx都将以此为依据判断显示及是否可用
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Private m_bRunning As Boolean = True
        ''' <summary>
        ''' Running登入时的权限值，按钮的PrvShowIdx,PrvControlIdx都将以此为依据判断显示及是否可用
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public Property Running() As Boolean
            Get
                Return m_bRunning
            End Get
            Set(ByVal value As Boolean)
                m_bRunning = value
            End Set
        End Property

        ''' <summary>
        ''' 查询表单时是否加入表头一行是条件行，默认值：true
        ''' </summary>
        Private m_bAddBlank As Boolean = True

        ''' <summary>
        ''' Bind表单的格式号
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lFormIndex As Integer

        ''' <summary>
        ''' Bind表单的格式号
        ''' </summary>
        ''' <remarks></remarks>
        Public Property FormIndex() As Integer
            Get
                Return m_lFormIndex
            End Get
            Set(ByVal value As Integer)
                m_lFormIndex = value
            End Set
        End Property


        ''' <summary>
        ''' Setting a table before render makes LoadData skip the database fetch and the form
        ''' script. LoadData then only adds and fills the RowLock column.
        ''' </summary>
        Private m_oDatatable As DataTable = Nothing
        ''' <summary>
        ''' 数据
        ''' </summary>
        ''' <remarks></remarks>
        Public Property DataTable() As DataTable
            Get
                Return m_oDatatable
            End Get
            Set(ByVal value As DataTable)
                m_oDatatable = value
            End Set
        End Property
        ''' <summary>
        ''' 主键值
        ''' </summary>
        ''' <remarks></remarks>
        Public Property KeyFieldName() As String
            Get
                Return m_strKeyFieldName
            End Get
            Set(ByVal value As String)
                m_strKeyFieldName = value
            End Set
        End Property
        Private m_bFormDataGrid As Boolean = False
        ''' <summary>
        ''' Passed as the last argument to GetDataTableList when LoadData fetches rows.
        ''' </summary>
        Public Property FormDataGrid() As Boolean
            Get
                Return m_bFormDataGrid
            End Get
            Set(ByVal value As Boolean)
                m_bFormDataGrid = value
            End Set
        End Property

        ''' <summary>
        ''' Total Query Row， Row
        ''' </summary>
        ''' <remarks></remarks>
        Private m_lTotalRow As Integer = 0

        ''' <summary>
        ''' When true, GetGridHTMLHead adds a checkbox header named C0, and Render turns
        ''' singleSelect off so several rows can be checked.
        ''' </summary>
        Private m_bShowCheckBox As Boolean = False
        ''' <summary>
        ''' 决定是否加入CheckBox作为第一colum
        ''' </summary>
        Public Property IsCheckBox() As Boolean
            Get
                Return m_bShowCheckBox
            End Get
            Set(ByVal value As Boolean)
                m_bShowCheckBox = value
            End Set
        End Property

        ''' <summary>
        ''' 行高
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HeightRow() As Integer
            Get
                Return m_lHeightRow
            End Get
            Set(ByVal value As Integer)
                m_lHeightRow = value
            End Set
        End Property

        ''' <summary>
        ''' Header高
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property HeightHeader() As Integer
            Get
                Return m_lHeightHeader
            End Get
            Set(ByVal value As Integer)
                m_lHeightHeader = value
            End Set
        End Property

        ''' <summary>
        ''' Positions in Columns. GetGridHTMLHead sets Locked on each, and GetTHOptions then drops
        ''' every option except field and sortable.
        ''' </summary>
        Public Property LockedColumns() As List(Of Integer)
            Get
                Return m_lstLockedColumns
            End Get
            Set(ByVal value As List(Of Integer))
                m_lstLockedColumns = value
            End Set
        End Property

        ''' <summary>
        ''' Zero-based data row positions, which SetRowLock marks with RowLock=1.
        ''' </summary>
        Public Property LockedRows() As List(Of Integer)
            Get
                Return m_lstLockedRows
            End Get
            Set(ByVal value As List(Of Integer))
                m_lstLockedRows = value
            End Set
        End Property

        ''' <summary>
        ''' Key values compared with the first column of each data row in SetRowLock.
        ''' </summary>
        Public Property LockedRowIDs() As List(Of Integer)
            Get
                Return m_lstLockedRowIDs
            End Get
            Set(ByVal value As List(Of Integer))
                m_lstLockedRowIDs = value
            End Set
        End Property

        ''' <summary>
        ''' Positions in Columns whose header cells go into the frozen thead.
        ''' </summary>
        Public Property FrozeColumns() As List(Of Integer)
            Get
                Return m_lstFrozeColumns
            End Get
            Set(ByVal value As List(Of Integer))
                m_lstFrozeColumns = value
            End Set
        End Property

        ''' <summary>
        ''' Row indexes passed to the client freezeRow call after load.
        ''' </summary>
        Public Property FrozeRows() As List(Of Integer)
            Get
                Return m_lstFrozeRows
            End Get
            Set(ByVal value As List(Of Integer))
                m_lstFrozeRows = value
            End Set
        End Property

        ''' <summary>
        ''' Adds a column or row position to a lock list, ignoring one already present. All locks
        ''' the whole control instead, which makes GetTHOptions pass False as the lock argument to
        ''' CtlMT.InitOptions.
        ''' </summary>
        Sub LockRowCol(ByVal eLockKind As ELockType, ByVal lIdx As Integer)
            Select Case eLockKind
                Case ELockType.Col
                    If Not m_lstLockedColumns.Contains(lIdx) Then
                        m_lstLockedColumns.Add(lIdx)
                    End If
                Case ELockType.Row
                    If Not m_lstLockedRows.Contains(lIdx) Then
                        m_lstLockedRows.Add(lIdx)
                    End If
                Case ELockType.All
                    Me.Locked = True
                    '锁定当前表单
            End Select
        End Sub


        ''' <summary>
        ''' Queues a condition for the CtlMT editor at a Columns position, and negative positions
        ''' are logged and dropped. Several calls for one position are all applied, each appended
        ''' with SB_AddSQLString.
        ''' </summary>
        Sub ColAttSQL(ByVal lColIndex As Integer, ByVal strAttSql As String)
            If lColIndex < 0 Then
                Svc.Sys_WriteDebug("负索引列不参与处理", strAttSql)
                Return
            End If
            Dim oFlds As StructAttSql
            oFlds.AttSql = strAttSql
            oFlds.ColIndex = lColIndex
            m_lstColAttSql.Add(oFlds)
        End Sub
        ''' <summary>
        ''' 为字段附加attSQL，优先于SysFormList2中的设置，此设置必须为表单设置 LockField属性后才能用
        ''' </summary>
        ''' <param name="strFieldName"></param>
        ''' <param name="strAttSql"></param>
        ''' <remarks></remarks>
        Sub ColAttSQL(ByVal strFieldName As String, ByVal strAttSql As String)
            ' Resolves the front-end field name to a Columns position. A name that is not found
            ' (-1), or a position not below the field count, is ignored without logging.
            Dim lIndex As Integer
            lIndex = CvtFieldNameToIdx(strFieldName)
            If lIndex >= 0 And lIndex < oForm.FieldCount Then
                ColAttSQL(lIndex, strAttSql)
            End If
        End Sub

        ''' <summary>
        ''' 将字段名转化为字段符号，保证列名可以多次更改还能对上(已实现)
        ''' </summary>
        ''' <param name="strFieldName">注意不是SQL字段名，要将形如A.CustNo的前台字段转化为数据库字段</param>
        ''' <returns></returns>
        ''' <remarks>FindFormIndex的时候请小心,</remarks>
        Function CvtFieldNameToIdx(ByVal strFieldName As String) As Integer
            Dim lRet As Integer = -1
            ' Loads the list definition on first use. Nothing is loaded when FormIndex is 0 or
            ' less, and with no fields the loop finds nothing and -1 is returned.
            If (m_lFormIndex > 0) And (oForm.FieldCount = 0) Then
                oForm.LoadFormList(m_lFormIndex)
            End If
            Dim iCount, lAdjust As Integer
            lAdjust = 0
            For iCount = 1 To oForm.FieldCount - 1 '第0列是主键,不用管
                ' Uses the same threshold InitColumns applies, so fields it skips do not count
                ' toward the position. The widths are read as they stand at call time.
                If oForm.Fields(iCount).Width <= 10 Then
                    lAdjust += 1
                End If
                If oForm.Fields(iCount).BaseField.ToLower = strFieldName.ToLower Then
                    Return iCount - lAdjust - 1 'CalvoBex.SysFormList比CalvoBex.SysForm少一根字段
                End If
            Next
            Return lRet
        End Function

        ''' <summary>
        ''' FieldName To FieldIndex 将字段名转化为字段符号，但在SysFormList2是原始顺序，不会调整过顺序
        ''' </summary>
        ''' <param name="strFieldName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CvtFDNameToIdx(ByVal strFieldName As String) As Integer
            If (oForm.FieldCount = 0) Then
                ' Loads the query list, not the list form, and only when no fields are loaded yet.
                ' The empty If body means a failed load is not reported.
                If (m_lFormIndex > 0) And (oForm.LoadQueryList(m_lFormIndex, True)) Then
                End If
            End If
            strFieldName = strFieldName.ToLower
            Dim i As Integer
            For i = 0 To oForm.FieldCount - 1
                If oForm.Fields(i).BaseField.ToLower = strFieldName Then
                    Return i
                End If
            Next
            '此部分用于当列名不是数据库名时取用(已实现)
            For i = 0 To oForm.FieldCount - 1
                If oForm.Fields(i).DBFieldIndex.ToString = strFieldName Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Queues a default for a Columns position without a range check. GetGridHTMLHead skips
        ''' positions at or past the column count.
        ''' </summary>
        Sub ColDefault(ByVal lColIndex As Integer, ByVal strValue As String)
            Dim oFlds As StructColDef
            oFlds.ColIndex = lColIndex
            oFlds.DefValue = strValue
            m_lstColDef.Add(oFlds)
        End Sub
        ''' <summary>
        ''' 为字段设置默认值
        ''' </summary>
        ''' <param name="strFieldName"></param>
        ''' <param name="strValue"></param>
        ''' <remarks></remarks>
        Sub ColDefault(ByVal strFieldName As String, ByVal strValue As String)
            Dim lIndex As Integer
            lIndex = CvtFieldNameToIdx(strFieldName)
            If lIndex >= 0 And lIndex < oForm.FieldCount Then
                ColDefault(lIndex, strValue)
            End If
        End Sub
        ''' <summary>
        ''' Queues a client script for a Columns position. Several scripts for one position are
        ''' joined by AddAttScript.
        ''' </summary>
        Sub ColAttScript(ByVal lColIndex As Integer, ByVal clsScript As ClsAttScript)
            Dim oFlds As StructAttScript
            oFlds.ColIndex = lColIndex
            oFlds.AttScript = clsScript
            m_lstColAttScript.Add(oFlds)
        End Sub
        ''' <summary>
        ''' 为字段附加脚本
        ''' </summary>
        ''' <param name="strFieldName"></param>
        ''' <param name="clsScript"></param>
        ''' <remarks></remarks>
        Sub ColAttScript(ByVal strFieldName As String, ByVal clsScript As ClsAttScript)
            Dim lIndex As Integer
            lIndex = CvtFieldNameToIdx(strFieldName)
            If lIndex >= 0 And lIndex < oForm.FieldCount Then
                ColAttScript(lIndex, clsScript)
            End If
        End Sub

        ''' <summary>
        ''' 冻结行列
        ''' </summary>
        ''' <param name="eFrozeKind">冻结方向</param>
        ''' <param name="lIdx">行列索引</param>
        ''' <remarks></remarks>
        Sub FrozeRowCol(ByVal eFrozeKind As ELockType, ByVal lIdx As Integer)
            ' Only Col and Row are handled, so ELockType.All does nothing here. An index already
            ' present is not added again.
            Select Case eFrozeKind
                Case ELockType.Col
                    If Not m_lstFrozeColumns.Contains(lIdx) Then
                        m_lstFrozeColumns.Add(lIdx)
                    End If
                Case ELockType.Row
                    If Not m_lstFrozeRows.Contains(lIdx) Then
                        m_lstFrozeRows.Add(lIdx)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Records a sub-column to drop from a CtlMT editor, and a pair already present is not
        ''' added twice. It takes effect only in InitColumns, which runs while Columns is still
        ''' empty.
        ''' </summary>
        Sub HiddenMTColumn(ByVal strFieldName As String, ByVal strSubFieldName As String)
            Dim oFlds As StructHiddenMTColumn
            For Each oFlds In m_lstHiddenMTColumn
                ' Field names compare culture-invariant and sub-field names current-culture, both
                ' ignoring case.
                If oFlds.FieldName.Equals(strFieldName, StringComparison.InvariantCultureIgnoreCase) And oFlds.SubFieldName.Equals(strSubFieldName, StringComparison.CurrentCultureIgnoreCase) Then
                    Return
                End If
            Next
            ' The loop variable is reused as the new entry. After a full loop it still holds the
            ' last item, so both members are overwritten here.
            oFlds.FieldName = strFieldName
            oFlds.SubFieldName = strSubFieldName
            m_lstHiddenMTColumn.Add(oFlds)
        End Sub

        ''' <summary>
        ''' 保证按钮列字段名称可以任意定义
        ''' </summary>
        ''' <param name="e"></param>
        ''' <remarks></remarks>
        Protected Overrides Sub OnPreRender(ByVal e As System.EventArgs)
            ' After the base pre-render, sets the edit grid script ID and renames every button
            ' column already registered to _Field0, _Field1 and so on by list position. Button
            ' columns added later by InitSysFormListBtn during Render keep their CLH names.
            MyBase.OnPreRender(e)

            m_strEditGridJSID = Me.ClientID + "_eg"

            Dim i As Integer
            For i = 0 To m_lstButtonColumns.Count - 1
                m_lstButtonColumns(i).FieldName = "_Field" & i.ToString
            Next

        End Sub


        ''' <summary>
        ''' Client ID plus _eg, set in OnPreRender and empty until then.
        ''' </summary>
        Protected m_strEditGridJSID As String = ""

#End Region

#Region "处理JavaScript用函数"

        ''' <summary>
        ''' 获取行锁定的Attributes
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetLockRowAttr() As String
            ' Joins the locked row positions with commas. For example, a list of 2 and 5 gives
            ' "2,5", and an empty list gives an empty string.
            Dim lIdx As Integer
            Dim strTmp As String = ""
            lIdx = 0
            For lIdx = 0 To m_lstLockedRows.Count - 1
                '在客户端锁定行
                strTmp = strTmp & CType(m_lstLockedRows(lIdx), String)
                If lIdx < (m_lstLockedRows.Count - 1) Then
                    strTmp = strTmp & ","
                End If
            Next
            Return strTmp
        End Function

#End Region

#Region " Render Control Header "

        ''' <summary>
        ''' 从 PV 定义初始表单
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub InitFormColumns(ByVal bIncludeEditor As Boolean)
            ' Columns are built only once: InitColumns divides field widths in place, so a second
            ' pass would shrink them again.
            LoadData(bIncludeEditor)
            If Me.Columns.Count = 0 Then InitColumns()
        End Sub

        ''' <summary>
        ''' Loads the definition at most once per instance. Unless a table was supplied, it fetches
        ''' rows for FormIndex with AttSQL, sets row locks and runs the form script over the table.
        ''' The editor variant loads the query list instead of the list form. It then renames data
        ''' columns to upper-case BaseField names, which InitColumns later reads as grid field
        ''' names.
        ''' </summary>
        Public Sub LoadData(ByVal bIncludeEditor As Boolean)
            iErrFlag = 11
            If Not bIncludeEditor Then
                If (Not m_bLoaded) And (m_lFormIndex > 0) Then
                    If Not oForm.LoadFormList(m_lFormIndex) Then
                        Svc.Sys_WriteDebug("CtlListHtml Render", "LoadFormList(" & m_lFormIndex & ")=False")
                    End If
                End If
            Else
                If (Not m_bLoaded) And (m_lFormIndex > 0) Then
                    If Not oForm.LoadQueryList(m_lFormIndex, True) Then
                        Svc.Sys_WriteDebug("CtlListHtml Render", "LoadQueryList(" & m_lFormIndex & ")=False")
                    End If
                End If
            End If

            iErrFlag = 12

            ' Set even when loading failed or FormIndex is 0, so this instance does not retry a
            ' failed load.
            m_bLoaded = True

            If m_oDatatable Is Nothing Then
                m_oDatatable = New DataTable
                oForm.GetDataTableList(m_lFormIndex, Me.m_strAttSQL, m_oDatatable, 0, m_bFormDataGrid)
                SetRowLock()

                ' The form script receives the table and the form index, after RowLock is filled.
                ' A script exception is logged, and rendering continues with the table as it
                ' stands.
                If oForm.FormScript.Length > 0 Then
                    Dim oObjs(1) As Object
                    Dim oRet(0) As Object
                    Dim oScript As New Fennoza.SysScript.SysScript(True)
                    oScript.SourceCode = oForm.FormScript
                    Try
                        oObjs(0) = m_oDatatable
                        oObjs(1) = m_lFormIndex
                        oScript.Running(Svc, oObjs, oRet)
                    Catch ex As Exception
                        Svc.Sys_WriteDebug("Script FormScript", "FormIndex=" & m_lFormIndex & "--" & ex.Message)
                    End Try
                End If

                If bIncludeEditor Then
                    Dim iCount As Integer = 0
                    Dim lRow As Integer = 0
                    Dim strFieldName As String
                    ' Columns are renamed by position, on the rule that field i maps to table
                    ' column i. A missing column or a duplicate name raises, and that field is
                    ' skipped silently.
                    For iCount = 0 To oForm.FieldCount - 1
                        Try
                            strFieldName = oForm.Fields(iCount).BaseField
                            m_oDatatable.Columns(iCount).ColumnName = strFieldName.ToUpper
                        Catch ex As Exception

                        End Try
                    Next
                End If
            Else
                SetRowLock()
            End If
        End Sub

        ''' <summary>
        ''' Adds an Int32 RowLock column if missing. It sets RowLock to 1 for rows whose position is
        ''' in LockedRows or whose first column equals a value in LockedRowIDs, and to 0 otherwise.
        ''' Example: LockedRows {0} and LockedRowIDs {57} mark row 0 and any row whose key is 57.
        ''' Each call recomputes every row, so lists changed since the last call are reflected.
        ''' </summary>
        Private Sub SetRowLock()
            If Not m_oDatatable Is Nothing Then
                If Not m_oDatatable.Columns.Contains("RowLock") Then
                    m_oDatatable.Columns.Add("RowLock", System.Type.GetType("System.Int32"))
                End If

                Dim lRow As Integer
                Dim bLocked As Boolean
                Dim i As Integer
                Dim j As Integer
                For lRow = 0 To m_oDatatable.Rows.Count - 1
                    bLocked = False
                    For i = 0 To Me.m_lstLockedRows.Count - 1
                        If lRow = Me.m_lstLockedRows(i) Then
                            bLocked = True
                        End If
                    Next

                    For j = 0 To Me.m_lstLockedRowIDs.Count - 1
                        If (m_lstLockedRowIDs(j) = m_oDatatable.Rows(lRow).Item(0)) Then
                            bLocked = True
                        End If
                    Next

                    If bLocked Then
                        m_oDatatable.Rows(lRow).Item("RowLock") = 1
                    Else
                        m_oDatatable.Rows(lRow).Item("RowLock") = 0
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' 按obtnDestr设定内容获取按钮过滤器html
        ''' </summary>
        ''' <returns>Btn 的 HTML</returns>
        ''' <remarks></remarks>
        Protected Function GetOperatorButton()
            ' Wraps the HTML of each toolbar button in one left-aligned div, separated by
            ' non-breaking spaces. With no buttons it returns an empty string, so no div is
            ' written. Buttons go through GetFilterBtn without quote escaping, because this HTML
            ' is written directly rather than inside a script string.
            If m_lstButtonOperator.Count = 0 Then Return ""
            Dim lIdx As Integer
            Dim strHtml As New StringBuilder
            strHtml.Append("<div style='width:100%;text-align:left;padding:5px 0px;'>")
            For lIdx = 0 To m_lstButtonOperator.Count - 1
                strHtml.Append(GetFilterBtn(m_lstButtonOperator(lIdx), False))
                strHtml.Append("&nbsp;")
            Next
            strHtml.Append("</div>")
            Return strHtml.ToString
        End Function

        ''' <summary>
        ''' 把表头加到HTML中
        ''' </summary>
        ''' <param name="writer">输入的控件</param>
        ''' <remarks></remarks>
        Protected Sub WriteTable(ByVal writer As HtmlTextWriter, ByVal bIncludeEditor As Boolean)
            ' <remarks>输出所有内容，在H里添加控件名字</remarks>
            Dim strHTML As String = ""
            ' Any error jumps to the handler. The handler logs iErrFlag, the last step reached,
            ' and leaves whatever was already written.
            On Error GoTo ErrorHandler
            Dim lWidth As Integer
            Dim strHed As String

            '装入表头
            InitFormColumns(bIncludeEditor)
            iErrFlag = 1
            ' Builds the thead markup. This is also where all queued per-column settings are
            ' applied to Columns.
            strHed = GetGridHTMLHead(Me.Page, lWidth, bIncludeEditor)
            iErrFlag = 2

            ' 28 is the default for both heights. Any other value adds a style block that, being a
            ' class rule, applies to every grid on the page.
            If m_lHeightRow <> 28 Then
                writer.Write("<style>.datagrid-row{height:" + m_lHeightRow.ToString() + "px!important;}</style>")
            End If

            If m_lHeightHeader <> 28 Then
                writer.Write("<style>.datagrid-header-row{height:" + m_lHeightHeader.ToString() + "px!important;}</style>")
            End If


            iErrFlag = 3
            Dim oUnit As Unit = Nothing
            ' With toolbar buttons and a pixel height set, the height is reduced by 8, so 300px
            ' becomes 292px. The property itself changes, so each render of the same instance
            ' reduces it again.
            If ((m_lstButtonOperator.Count > 0) And (Me.Height <> oUnit)) Then
                If Me.Height.Type = UnitType.Pixel Then
                    Me.Height = CType(Me.Height.Value - 8, Unit)
                End If
            End If
            ' The table carries the form index as data-formindex and the easyui-datagrid class
            ' that the client script targets.
            writer.Write( _
             "<table id='" & Me.ClientID & "' " + Me.GetBgColorAttr + " data-formindex='" & m_lFormIndex.ToString & "' class='easyui-datagrid' title='" + m_strTitle + "' style='" & WHStr & "'>")
            iErrFlag = 4
            writer.Write(strHed)
            iErrFlag = 5
            writer.Write("</table>" & vbCrLf)
            ' Toolbar buttons are written after the closing table tag.
            writer.Write(GetOperatorButton())
            Exit Sub
ErrorHandler:
            Svc.Sys_WriteDebug("CtlListHtml[" & iErrFlag & "] WriteTable", ErrorToString)
        End Sub
        ''' <summary>
        ''' 把此控件加到HTML中
        ''' </summary>
        ''' <param name="writer">输入的控件</param>
        ''' <remarks></remarks>
        Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
            ' A Unit set to Nothing is the empty Unit, used below to test whether Height was set.
            Dim oUnit As Unit = Nothing
            On Error GoTo ErrorHandler
            '将表头加入
            InitSysFormListBtn(Page)
            ' Button loading has to come first. WriteTable builds columns from ButtonColumns and
            ' writes the toolbar from ButtonOperator, and InitSysFormListBtn fills both.
            WriteTable(writer, False)
            ' singleSelect takes the opposite of IsCheckBox, so without checkboxes only one row
            ' can be selected.
            Dim strCheckBox As String = "true"
            If IsCheckBox() Then
                strCheckBox = "false"
            End If
            Dim widthStyle As String = ""
            ' Percentage sizes become client expressions on the size of the enclosing panel's
            ' parent. For example, Width 50% yields parent width * 50/100.00, evaluated when the
            ' options object is built.
            If Me.Width.Type = UnitType.Percentage Then
                widthStyle = "width: ($('#" + Me.ClientID + "').closest('.panel').parent().width()) * " + Me.Width.Value.ToString + "/100.00,"
            End If

            Dim heightStyle As String = ""
            If Me.Height.Type = UnitType.Percentage Then
                heightStyle = "height: ($('#" + Me.ClientID + "').closest('.panel').parent().height()) * " + Me.Height.Value.ToString + "/100.00,"
            End If

            Dim showFooterStyle As String = "false"
            If ShowFooter Then showFooterStyle = "true"

            Dim sRet As New StringBuilder
            '将Footer数据放到一个 StringBuilder中，用于拼接Json的Footer字符串
            If FooterRows.Count > 0 Then
                Dim lkRowIndex As Integer = 0
                Dim lkColIndex As Integer = 0
                '声明变量
                Dim oFooterRowData As ClsFooterRowData

                ' Builds a JSON fragment ,"footer":[{...},{...}] from the footer fields that have
                ' a name. The trailing comma after each pair and after each row object is removed
                ' by deleting the last character. Example: one row with TOTAL=10 gives
                ' ,"footer":[{"TOTAL":"10"}], and every value is quoted as a string.
                sRet.Append(",""footer"":[")
                For lkRowIndex = 0 To FooterRows.Count - 1
                    sRet.Append("{")
                    For lkColIndex = 0 To FooterRows(lkRowIndex).m_lstFooterRowData.Count - 1
                        oFooterRowData = FooterRows(lkRowIndex).m_lstFooterRowData(lkColIndex)

                        If Not String.IsNullOrEmpty(oFooterRowData.FieldName) Then
                            sRet.Append("""" + oFooterRowData.FieldName + """" & ":" & """" + oFooterRowData.Value + """" & ",")
                        End If
                    Next

                    sRet.Remove(sRet.Length - 1, 1)
                    sRet.Append("},")
                Next
                sRet.Remove(sRet.Length - 1, 1)
                sRet.Append("]")
            End If

            ' The options hold the rows from GetJsonData, plus the encoded AttSQL and the form
            ' index used by reloadData. They also hold an onLoadSuccess handler that freezes rows,
            ' calls initListHtml and colours the footer table.
            Dim strScript As String = "var opt_" + Me.ClientID + " = {" & _
            "showFooter:" & showFooterStyle & "," & widthStyle & heightStyle & "formindex:" & m_lFormIndex & "," & "attsql:'" & Svc.SB_Base64Encode(m_strAttSQL) & "'," & _
            "data:{rows:" & _
            GetJsonData(False) & sRet.ToString() & "}," & _
            "scrollbarSize:30,autoRowHeight:true,fitColumns:true,singleSelect:" & strCheckBox & ",selectOnCheck:true,checkOnSelect:true," & _
            "onLoadSuccess:function(data){" & GetFrozeRow() & "initListHtml(""" & Me.ClientID & """);$('#" & Me.ClientID + "').closest('.panel').find('.datagrid-ftable').css('background', '" + System.Drawing.ColorTranslator.ToHtml(FooterBGColor) + "');},"

            ' data.total is set on the client to the row count, because every row is embedded in
            ' the page.
            strScript = strScript + GetOptions(Me.TextClientID, "", False) & "};" & _
            "opt_" + Me.ClientID + ".data.total = opt_" + Me.ClientID + ".data.rows.length;" & _
            "$('#" & Me.ClientID & "').datagrid(opt_" & Me.ClientID & ");"
            ' With no height set, a timer checks every 500 ms for the grid view. Once found, it
            ' stops and sizes the view to its content: body table height + 28 + 2 per row. For
            ' example, 200px and 10 rows give 248px, leaving 220px for the body area.
            If Me.Height = oUnit Then
                strScript += "var " + Me.ClientID + "_ht=setInterval(function(){if ($('#" + Me.ClientID + "').closest('.datagrid-view').length > 0) {clearInterval(" + Me.ClientID + "_ht);$('#" + Me.ClientID + "').closest('.datagrid-view').each(function(){var h = $('.datagrid-btable', $(this)).height() + 28 + $('.datagrid-btable tr', $(this)).length * 2;$(this).css('height', h);$(this).parent().css('height', h);$('.datagrid-body',$(this)).css('height', h - 28);});}},500);"
            End If

            RunScript(strScript)

            ' Shared helper functions are registered under fixed keys. GetMulSelIDs is the only
            ' one that embeds this control's ClientID.
            RunScript("CvtFDScript", GetHTMLCvtFDScript(oForm))
            RunScript("ChkAllScript", GetHTMLChkAllScript)
            RunScript("ReloadScript", GetHTMLReloadScript)
            RunScript("MulSelScript", GetHTMLMulSelIDsScript)
            Exit Sub
ErrorHandler:
            Svc.Sys_WriteDebug("CtlListHtml Render", ErrorToString)
        End Sub

        ''' <summary>
        ''' 初始化DataGrid表头
        ''' </summary>
        ''' <remarks></remarks>
        Protected Sub InitColumns()
            iErrFlag = 21
            Dim i As Integer
            '初始化各栏
            Dim lColIndex As Integer = 0
            ' Walks the fields from 1. Each width is divided by 15 and rounded by CInt, and only
            ' results above 10 become columns: 1500 becomes 100 and is shown, while 120 becomes 8
            ' and is skipped. lColIndex counts the shown data columns only.
            For i = 1 To oForm.FieldCount - 1
                Try
                    iErrFlag = 210
                    oForm.Fields(i).Width = CInt(oForm.Fields(i).Width / 15)
                    iErrFlag = 211
                    If oForm.Fields(i).Width > 10 Then
                        Dim oFlds As ClsColumn
                        '取对齐模式
                        Dim eAlign As Align
                        ' Alignment follows the field type: constants and dates are centred,
                        ' integers right-aligned and everything else left-aligned.
                        Select Case oForm.Fields(i).DataType
                            Case SysFieldTypeConstants.xlConst, _
                                    SysFieldTypeConstants.xlDate
                                eAlign = Align.Center
                            Case SysFieldTypeConstants.xlInt
                                eAlign = Align.Right
                            Case Else
                                eAlign = Align.Left
                        End Select

                        iErrFlag = 212
                        Dim j As Integer
                        ' A button column whose ColIndex equals the number of data columns already
                        ' added is inserted before this data column, so ColIndex 0 puts a button
                        ' first. Each inserted button column, added as not sortable, moves every
                        ' later position in Columns by one.
                        For j = 0 To m_lstButtonColumns.Count - 1
                            Select Case lColIndex
                                Case m_lstButtonColumns(j).ColIndex
                                    '插入特定按钮
                                    Columns.Add(New ClsColumn(m_lstButtonColumns(j).FieldName, m_lstButtonColumns(j).Button, _
                                                              m_lstButtonColumns(j).Caption, m_lstButtonColumns(j).Width, _
                                                              False, Align.Center))

                            End Select
                        Next
                        iErrFlag = 213
                        ' The grid field name comes from the data table column, with any table
                        ' prefix before the last dot removed, so A.CUSTNO becomes CUSTNO.
                        Dim strFieldName As String = m_oDatatable.Columns(i).ColumnName
                        If strFieldName.IndexOf(".") > 0 Then strFieldName = strFieldName.Substring(strFieldName.LastIndexOf(".") + 1)
                        iErrFlag = 214

                        ' Defaults from the definition are queued with the data column count as
                        ' their position and applied later in GetGridHTMLHead.
                        If Len(oForm.Fields(i).DefaultVal) > 0 Then
                            '设置默认值
                            Dim oDef As StructColDef
                            oDef.ColIndex = lColIndex
                            oDef.DefValue = oForm.Fields(i).DefaultVal
                            m_lstColDef.Add(oDef)
                        End If
                        iErrFlag = 215
                        Dim oColEditControl As Object
                        oColEditControl = Nothing

                        Dim oTextBox As CtlText
                        Dim oCtlMT As CtlMT
                        ' Each field type gets its own editor control. A positive SQLOperator
                        ' locks the editor, and ConditionType 1 makes it required.
                        Select Case oForm.Fields(i).DataType
                            Case SysFieldTypeConstants.xlString
                                oTextBox = New CtlText
                                oTextBox.CaptionIndex = -2
                                If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                                    oTextBox.Locked = True
                                End If
                                If oForm.Fields(i).ConditionType = 1 Then
                                    oTextBox.NotNull = True
                                End If
                                oColEditControl = oTextBox
                            Case SysFieldTypeConstants.xlMaster
                                oCtlMT = New CtlMT
                                oCtlMT.CaptionIndex = -2
                                oCtlMT.MTType = oForm.Fields(i).MstTypeIndex
                                oCtlMT.AttSQL = oForm.Fields(i).AttSQL
                                ' SubTypeIndex 100 switches the master editor to a tree.
                                If oForm.Fields(i).SubTypeIndex = 100 Then
                                    oCtlMT.ControlType = ListViewUserMTType.TreeView
                                End If
                                If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                                    oCtlMT.Locked = True
                                End If
                                If oForm.Fields(i).ConditionType = 1 Then
                                    oCtlMT.NotNull = True
                                End If
                                ' The editor's own columns must exist before the hidden
                                ' sub-columns can be removed from them.
                                oCtlMT.InitColumns()
                                Dim oHiddenCol As StructHiddenMTColumn
                                Dim lSubIdx As Integer
                                For Each oHiddenCol In m_lstHiddenMTColumn
                                    If oHiddenCol.FieldName.Equals(strFieldName, StringComparison.CurrentCultureIgnoreCase) Then
                                        ' Walks backwards so that removing a column does not shift
                                        ' the ones still to be checked.
                                        For lSubIdx = oCtlMT.Columns.Count - 1 To 0 Step -1
                                            If oCtlMT.Columns(lSubIdx).FieldName.Equals(oHiddenCol.SubFieldName, StringComparison.CurrentCultureIgnoreCase) Then
                                                oCtlMT.Columns.Remove(oCtlMT.Columns(lSubIdx))
                                            End If
                                        Next
                                    End If
                                Next
                                oColEditControl = oCtlMT
                            ' Image fields get width 0 and no editor. That keeps the ClsColumn in
                            ' Columns but stops GetGridHTMLHead from writing its header cell.
                            Case SysFieldTypeConstants.xlImage

                                '仅在Column中做处理
                                oForm.Fields(i).Width = 0
                            Case SysFieldTypeConstants.xlConst
                                Dim oConst As New CtlConst
                                oConst.CaptionIndex = -2
                                oConst.ConstType = oForm.Fields(i).MstTypeIndex
                                If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                                    oConst.Locked = True
                                End If
                                If oForm.Fields(i).ConditionType = 1 Then
                                    oConst.NotNull = True
                                End If
                                oColEditControl = oConst
                            Case SysFieldTypeConstants.xlDate
                                Dim oDate As New CtlDate
                                oDate.CaptionIndex = -2
                                ' SubTypeIndex 120 turns the date editor into a date-time editor.
                                If oForm.Fields(i).SubTypeIndex = 120 Then
                                    oDate.IsTime = True
                                End If
                                If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                                    oDate.Locked = True
                                End If
                                If oForm.Fields(i).ConditionType = 1 Then
                                    oDate.NotNull = True
                                End If
                                oColEditControl = oDate
                            Case SysFieldTypeConstants.xlInt
                                Dim oNumber As New CtlNumber
                                oNumber.CaptionIndex = -2
                                oNumber.PointLength = -1
                                If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                                    oNumber.Locked = True
                                End If
                                If oForm.Fields(i).ConditionType = 1 Then
                                    oNumber.NotNull = True
                                End If
                                oColEditControl = oNumber
                        End Select
                        iErrFlag = 216
                        ' Types without a case above get a column with no control, for which
                        ' GetTHOptions emits an empty editor type.
                        oFlds = New ClsColumn(strFieldName, oColEditControl, oForm.Fields(i).CurrentCaption, oForm.Fields(i).Width, Sortable, eAlign)
                        ' The column is locked as well as its editor, and GetTHOptions turns a
                        ' locked column into a header with only field and sortable.
                        If CInt(oForm.Fields(i).SQLOperator) > 0 Then
                            oFlds.Locked = True
                        End If
                        Columns.Add(oFlds)
                        iErrFlag = 217
                        lColIndex = lColIndex + 1
                    End If
                Catch ex As Exception
                    ' A failing field is logged with the step held in iErrFlag and then skipped,
                    ' so later fields still become columns. lColIndex is not advanced for it.
                    Debug.WriteLine("CtlListHTML>InitColumns[" & iErrFlag.ToString & "]", ex.Message)
                    Svc.Sys_WriteDebug("CtlListHTML>InitColumns[" & iErrFlag.ToString & "]", ex.Message)
                End Try

            Next
            iErrFlag = 22
            ' Button columns with ColIndex -1 go after all data columns, in list order.
            For i = 0 To m_lstButtonColumns.Count - 1
                If m_lstButtonColumns(i).ColIndex = -1 Then
                    Columns.Add(New ClsColumn(m_lstButtonColumns(i).FieldName, m_lstButtonColumns(i).Button, _
                                             m_lstButtonColumns(i).Caption, m_lstButtonColumns(i).Width, False, Align.Center))
                End If
            Next
            iErrFlag = 23
        End Sub
#End Region

#Region "HTML 转换函数"
        Private Function AddAttScript(ByVal strSourceScript As String, ByVal clsScript As ClsAttScript) As String
            Dim strRet As String = strSourceScript
            If clsScript.ClientEvent <> ClsAttScript.EClientEvent.None And clsScript.Script <> "" Then
                If strRet <> "" Then
                    strRet += "@@@"
                End If
                strRet += clsScript.ClientEvent.ToString.ToLower + "@@" + clsScript.Script
            End If
            strRet = strRet.Replace("'", "^")
            strRet = strRet.Replace("""", "##")
            Return strRet
        End Function

        ''' <summary>
        ''' 生成表头HTML
        ''' </summary>
        ''' <param name="oPage"></param>
        ''' <param name="lWidth"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetGridHTMLHead(ByVal oPage As System.Web.UI.Page, ByRef lWidth As Integer, ByVal bIncludeEditor As Boolean) As String
            ' Applies the queued per-column lists to Columns, then writes one th for each column
            ' whose width is above 0. For AttSql, defaults and scripts, positions at or past the
            ' column count are skipped.
            Dim strRet As String
            Dim i, j As Integer
            Dim sbHead As New StringBuilder()
            Dim sbHeadLockedCol As New StringBuilder

            lWidth = 0 '记录HTML中的长度
            iErrFlag = 31
            '将数据中的attsql更新到实体中 
            Dim oMT As CtlMT
            If m_lstColAttSql.Count > 0 Then
                For i = 0 To m_lstColAttSql.Count - 1
                    If Me.Columns.Count > m_lstColAttSql(i).ColIndex Then
                        ' Only columns whose editor type name ends in CtlMT take an AttSql, and
                        ' the new condition is appended to any existing one.
                        If Me.Columns(m_lstColAttSql(i).ColIndex).Control.GetType.ToString.EndsWith("CtlMT") Then
                            '设置主表查询AttSql
                            oMT = CType(Me.Columns(m_lstColAttSql(i).ColIndex).Control, CtlMT)

                            oMT.AttSQL = Svc.SB_AddSQLString(oMT.AttSQL, m_lstColAttSql(i).AttSql)
                            Me.Columns(m_lstColAttSql(i).ColIndex).Control = oMT
                        End If
                    End If
                Next
            End If
            iErrFlag = 32
            ' Frozen and locked flags are only set here, never cleared, so they stay on the
            ' columns across later renders of the same instance.
            If m_lstFrozeColumns.Count > 0 Then
                For i = 0 To Me.Columns.Count - 1
                    For j = 0 To m_lstFrozeColumns.Count - 1
                        If m_lstFrozeColumns(j) = i Then
                            Me.Columns(i).Froze = True
                        End If
                    Next
                Next
            End If
            iErrFlag = 33
            If m_lstLockedColumns.Count > 0 Then
                For i = 0 To Me.Columns.Count - 1
                    For j = 0 To m_lstLockedColumns.Count - 1
                        If m_lstLockedColumns(j) = i Then
                            Me.Columns(i).Locked = True
                        End If
                    Next
                Next
            End If
            iErrFlag = 34
            If m_lstColDef.Count > 0 Then
                For i = 0 To m_lstColDef.Count - 1
                    If Me.Columns.Count > m_lstColDef(i).ColIndex Then
                        Me.Columns(m_lstColDef(i).ColIndex).DefaultValue = m_lstColDef(i).DefValue
                    End If
                Next
            End If
            iErrFlag = 35
            If m_lstColAttScript.Count > 0 Then
                For i = 0 To m_lstColAttScript.Count - 1
                    If Me.Columns.Count > m_lstColAttScript(i).ColIndex Then
                        Me.Columns(m_lstColAttScript(i).ColIndex).AttScript = AddAttScript(Me.Columns(m_lstColAttScript(i).ColIndex).AttScript, m_lstColAttScript(i).AttScript)
                    End If
                Next
            End If
            iErrFlag = 36
            ' Field names are upper-cased in place. Frozen columns go to sbHead, and every other
            ' column goes to sbHeadLockedCol.
            For i = 0 To Me.Columns.Count - 1

                If Me.Columns(i).Width > 0 Then
                    Me.Columns(i).FieldName = Me.Columns(i).FieldName.ToUpper()
                    ' data-options is double-quoted, so option values must use single quotes. This
                    ' is why AddAttScript replaces quotes and the def value has them stripped.
                    strRet = "<th data-options=" & _
                        """" & GetTHOptions(oPage, Me.Columns(i), bIncludeEditor) & """ width='" & Me.Columns(i).Width & _
                        "'>" & Me.Columns(i).Title & "</th>" + vbCrLf
                    If Me.Columns(i).Froze = True Then
                        sbHead.Append(strRet)
                    Else
                        sbHeadLockedCol.Append(strRet)
                    End If
                    lWidth += Me.Columns(i).Width
                End If
            Next
            sbHeadLockedCol.Append("</tr></thead>")
            iErrFlag = 37
            Dim strCheckBox As String = ""
            ' The checkbox header C0 joins the frozen header when any column is frozen; otherwise
            ' it leads the normal header.
            If Me.IsCheckBox Then
                strCheckBox = "<th data-options=""field:'C0',check: true, checkbox:true""></th>"
            End If
            '处理控件框
            If Not sbHead.ToString.Length = 0 Then
                sbHead.Insert(0, "<thead data-options='frozen:true'><tr>" & strCheckBox)
                sbHead.Append("</tr></thead>")
            Else
                sbHeadLockedCol.Insert(0, strCheckBox)
            End If
            ' Result: an optional frozen thead, followed by the normal thead, whose closing tags
            ' were appended earlier.
            strRet = sbHead.ToString + "<thead><tr>" + vbCrLf + sbHeadLockedCol.ToString
            Return strRet
        End Function
        ''' <summary>
        ''' 取被冻结上部的行html
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetFrozeRow() As String
            ' Chains one freezeRow call per index onto $(this). For example, rows 0 and 2 give
            ' $(this).datagrid('freezeRow',0).datagrid('freezeRow',2); and no rows give an empty
            ' string.
            Dim i As Integer
            Dim strResult As String = ""
            If m_lstFrozeRows.Count = 0 Then Return ""
            For i = 0 To m_lstFrozeRows.Count - 1
                strResult = strResult + ".datagrid('freezeRow'," + CType(m_lstFrozeRows(i), String) + ")"
            Next
            If strResult <> "" Then
                strResult = "$(this)" + strResult + ";"
            End If
            Return strResult
        End Function

#End Region



#Region "需要转换的代码部分"
        ''' <summary>
        ''' Emits a client function cvtFDNameToIdx. A name without a dot is looked up in ArrFD and a
        ''' name with a dot in ArrFDTab, both ignoring case, and the array position or -1 is
        ''' returned. The arrays are filled from oForm.GetParaString with 2 and 4.
        ''' </summary>
        Function GetHTMLCvtFDScript(ByRef oForm As CalvoBex.SysFormList) As String
            Dim strResult As String
            Dim strScript As New StringBuilder("function cvtFDNameToIdx(strFDName)")
            strScript.Append("{")
            strScript.Append("var ArrFD=new Array(" & oForm.GetParaString(2, "") & ");")
            strScript.Append("var ArrFDTab=new Array(" & oForm.GetParaString(4, "") & ");")
            strScript.Append("var i = 0;")
            strScript.Append("var lRet=-1;")
            strScript.Append("strFDName=new String(strFDName);")
            strScript.Append("strFDName=strFDName.toUpperCase();")
            strScript.Append("var Item=/\./;")
            strScript.Append("var lIndex=strFDName.search(Item);")
            strScript.Append("if (lIndex<0){")
            strScript.Append(" for(i=0;i<ArrFD.length;i++)")
            strScript.Append(" if (strFDName==ArrFD[i].toUpperCase())")
            strScript.Append(" return i;")
            strScript.Append("}else{")
            strScript.Append("for(i=0;i<ArrFDTab.length;i++)")
            strScript.Append("if (strFDName==ArrFDTab[i].toUpperCase())")
            strScript.Append("return i;")
            strScript.Append("}")
            strScript.Append(" return lRet;")
            strScript.Append(" }" & vbCrLf)
            strResult = strScript.ToString()
            Return strResult
        End Function

        ''' <summary>
        ''' Emits getChkList(id), which returns the grid's checked rows with duplicates removed. Two
        ''' rows count as equal when their first property, taken from the first checked row, has the
        ''' same value.
        ''' </summary>
        Function GetHTMLChkAllScript() As String
            Dim strScript As New StringBuilder("function getChkList(id)")
            strScript.Append("{")
            strScript.Append("var checkedItems = jQuery('#' + id).datagrid('getChecked');")
            strScript.Append("var result = [], fn = '';")
            strScript.Append("jQuery.each(checkedItems, function(index, item){")
            strScript.Append("if(fn==''){for(var p in item){fn=p;break;}}")
            strScript.Append("var bInc=false;for(var i=0;i<result.length;i++){if(result[i][fn]==item[fn]){bInc=true;break;}} if (!bInc) {result.push(item);}")
            strScript.Append("});")
            strScript.Append("return result;")
            strScript.Append("}" & vbCrLf)
            Return strScript.ToString()
        End Function

        ''' <summary>
        ''' Emits reloadData(id). It requests rows for the grid's formindex and Base64 attsql from
        ''' GetDataFormIndex.aspx, passes the response text to eval and loads the result into the
        ''' grid.
        ''' </summary>
        Function GetHTMLReloadScript() As String
            Dim strScript As New StringBuilder("function reloadData(id){")
            strScript.Append("var opt = $('#' + id).datagrid('options');")
            strScript.Append("$.get('../SysBase/SysData/GetDataFormIndex.aspx?AttSql=' + opt.attsql + '&FormIndex=' + opt.formindex, function(json){")
            strScript.Append("$('#' + id).datagrid({data: eval(json)});")
            strScript.Append("});")
            strScript.Append("}" & vbCrLf)
            Return strScript.ToString()
        End Function

        ''' <summary>
        ''' Emits GetMulSelIDs(name). For each checked row it reads the upper-cased column from this
        ''' grid's options data, using the row index, and joins the values with commas: IDs 3 and 8
        ''' give "3,8".
        ''' </summary>
        Function GetHTMLMulSelIDsScript() As String
            Dim strScript As New StringBuilder("function GetMulSelIDs(strColName)")
            strScript.Append("{strColName=strColName.toUpperCase();")
            strScript.Append("var strRet=new String('');")
            strScript.Append("$('.datagrid-row-checked input').each(function(){var idx=$(this).closest('tr').attr('datagrid-row-index');")
            strScript.Append("var strValue=$('#" + Me.ClientID + "').datagrid('options').data.rows[idx][strColName];")
            strScript.Append("strRet = strRet + strValue + ',';});")
            strScript.Append(" if (strRet.length>0) strRet=strRet.substr(0,strRet.length-1);") '将行末逗号去掉
            strScript.Append(vbTab & "return strRet;")
            strScript.Append(vbTab & "}" & vbCrLf)
            Return strScript.ToString()
        End Function

        ''' <summary>
        ''' Builds the data-options text for one header cell from the column's control type. A
        ''' locked column gets only field and sortable, with no editor, formatter, alignment or
        ''' width. Example, an unlocked text column of width 100 in editor mode:
        ''' field:'NAME',sortable:true,align:'left',editor:{type:'text',options:{width:100,...}},width:100.
        ''' </summary>
        Protected Function GetTHOptions(ByVal oPage As System.Web.UI.Page, ByVal column As ClsColumn, ByVal bIncludeEditor As Boolean)
            Dim strResult As String = "field:'" & column.FieldName.ToUpper() & "',sortable:" & column.Sortable.ToString().ToLower()
            Dim strType As String = ""
            Dim strEditor As String = ""
            Dim strOptions As String = ""
            Dim strFmtFun As String = ""
            Dim strAlign As String = "left"

            ' The type is matched by its simple class name, which is compared with the case names
            ' below.
            If column.Control IsNot Nothing Then
                strType = column.Control.GetType.ToString()
                strType = strType.Substring(strType.LastIndexOf(".") + 1)
            End If

            If Not column.Locked Then
                Select Case strType
                    Case GetType(CtlText).Name
                        strEditor = "text"
                        Dim oText As CtlText = CType(column.Control, CtlText)
                        oText.Locked = column.Locked
                        oText.InitOptions()
                        strOptions = oText.DataOptions
                        If oText.Tag = "Number" Then strAlign = "right"
                    Case GetType(CtlDate).Name
                        Dim oDate As CtlDate = CType(column.Control, CtlDate)
                        oDate.Locked = column.Locked
                        oDate.InitOptions()
                        strOptions = oDate.DataOptions
                        If oDate.IsTime Then
                            strEditor = "datetimebox"
                            strFmtFun = "datetimeFmt"
                        Else
                            strEditor = "datebox"
                            strFmtFun = "dateFmt"
                        End If
                        strAlign = "center"
                    Case GetType(CtlTimer).Name
                        strEditor = "timespinner"
                        Dim oTimer As CtlTimer = CType(column.Control, CtlTimer)
                        oTimer.Locked = column.Locked
                        oTimer.InitOptions()
                        strOptions = oTimer.DataOptions
                        strAlign = "center"
                    Case GetType(CtlConst).Name
                        strEditor = "combobox"
                        Dim oConst As CtlConst = CType(column.Control, CtlConst)
                        oConst.IsSelectOnly = True
                        oConst.Locked = column.Locked
                        oConst.InitOptions(oPage, column.FieldName, strFmtFun)
                        strOptions = oConst.DataOptions
                        strAlign = "center"
                    Case GetType(CtlNumber).Name
                        strEditor = "numberbox"
                        Dim oNumber As CtlNumber = CType(column.Control, CtlNumber)
                        oNumber.Locked = column.Locked
                        oNumber.InitOptions()
                        strOptions = oNumber.DataOptions
                        strAlign = "right"
                        strFmtFun = "numberFmt"
                    Case GetType(CtlMT).Name
                        strEditor = "combogrid"
                        Dim oMT As CtlMT = CType(column.Control, CtlMT)
                        oMT.Locked = column.Locked
                        oMT.PageSize = 10
                        ' The master editor receives the lock flag only in editor mode and only
                        ' when the whole control is not locked.
                        Dim bWithLock As Boolean = Not (Me.Locked)
                        If Not bIncludeEditor Then bWithLock = False
                        ' The master editor is given the id fieldname_ctlMain.
                        oMT.InitOptions(oPage, column.FieldName & "_ctlMain", bWithLock, "{C2}", strFmtFun)
                        strOptions = oMT.DataOptions
                        If oMT.ControlType = ListViewUserMTType.TreeView Then
                            strEditor = "combotree"
                        End If
                        strAlign = "left"
                    Case GetType(CtlButton).Name
                        strEditor = ""
                        Dim oButton = CType(column.Control, CtlButton)
                        ' Each button column gets its own formatter function, which returns the
                        ' button HTML for a row. The GUID key keeps each registration distinct,
                        ' and m_lFmtIndex keeps the function names distinct.
                        strFmtFun = Me.ClientID + "_fmt" & m_lFmtIndex
                        Dim oGuid As Guid = Guid.NewGuid()
                        Dim uniqueID = oGuid.ToString
                        RunScript(uniqueID, "function " & strFmtFun & "(val,row,idx){return """ & GetFilterBtn(oButton, True) & """;}")
                        m_lFmtIndex += 1
                        strOptions = "height:15"
                        strAlign = "center"
                    Case Else
                        strEditor = ""
                End Select


                ' Non-empty options are wrapped as ,options:{width:W,...}, with the column width
                ' first when it is positive.
                If strOptions <> "" Then
                    If column.Width > 0 Then strOptions = "width:" & column.Width & "," & strOptions
                    strOptions = ",options:{" & strOptions & "}"
                End If

                If strFmtFun <> "" Then
                    strFmtFun = ",formatter: " & strFmtFun
                End If

                ' Only a left default from the control type is replaced by the column's own
                ' alignment. Type-based alignments such as centre for dates or right for numbers
                ' therefore take precedence.
                If strAlign = "left" Then
                    If column.Align.ToString.ToLower() <> strAlign Then
                        strAlign = column.Align.ToString()
                    End If
                End If

                strResult = strResult + ",align:'" & strAlign & "'" & strFmtFun
                If bIncludeEditor Then
                    strResult = strResult + ",editor:{type:'" & strEditor & "'" & strOptions & "}"
                End If

                If column.Width > 0 Then
                    strResult = strResult + ",width:" & column.Width
                End If
                ' Single quotes are removed from the default, not escaped, so O'Neil becomes
                ' ONeil.
                If column.DefaultValue IsNot Nothing Then
                    strResult = strResult + ",def:'" & column.DefaultValue.Replace("'", "") & "'"
                End If
                If column.AttScript.Length > 0 Then
                    strResult = strResult + ",script:'" & column.AttScript & "'"
                End If
            End If
            Return strResult
        End Function

        ''' <summary>
        ''' Fills placeholders in a button's HTML. {index} becomes "+idx+", closing and reopening a
        ''' script string around the row index. {id} becomes the grid's client ID, and {data} an
        ''' expression for that row's data. With bReplaceQuote the HTML's double quotes are escaped
        ''' first, so it can sit in the formatter's double-quoted string.
        ''' </summary>
        Function GetFilterBtn(ByVal oBtn As CtlButton, ByVal bReplaceQuote As Boolean) As String
            Dim strBtn As String = oBtn.GetHtml("")
            If bReplaceQuote Then strBtn = strBtn.Replace("""", "\""")
            strBtn = strBtn.Replace("{index}", """+idx+""").Replace("{id}", Me.ClientID).Replace("{data}", "$('#" + Me.ClientID + "').datagrid('options').data.rows[" & """ + idx + """ & "]")
            Return strBtn
        End Function

        Function GetFilterScript(ByVal strScript As String, ByVal lBtnID As Integer) As String
            strScript = Replace(strScript, "@BtnID@", lBtnID)
            strScript = Replace(strScript, "@PrtIdx@", oForm.TempletIndex)
            strScript = Replace(strScript, "@PrtSQL@", m_strAttSQL & " " & Me.oForm.ListPrvAttSQL)
            strScript = ConvertListViewPara(Svc, strScript, m_ArrPara)
            Return strScript.Replace("{id}", Me.ClientID)
        End Function

#End Region

#Region "取rs值"
        ''' <summary>
        ''' 取得数据RecordSet
        ''' </summary>
        ''' <returns>RecordSet</returns>
        ''' <remarks></remarks>
        Protected Function GetRecordSet(ByVal lListIndex As Integer, ByVal strAttSQL As String) As Recordset
            ' Builds the list SQL, appends the control's AttSQL and then the argument, and
            ' resolves variables with PV_ConvertSQLVar. It opens a static client-side recordset,
            ' so RecordCount gives the row count, which is stored in m_lTotalRow. On error it logs
            ' the SQL and returns Nothing.
            On Error GoTo ErrorHandler
            Dim rs As New Recordset
            Dim strSQL As String = oForm.GetSQLList(False)
            strSQL = Svc.SB_AddSQLString(strSQL, m_strAttSQL)
            strSQL = Svc.SB_AddSQLString(strSQL, strAttSQL)
            strSQL = Svc.PV_ConvertSQLVar(strSQL)
            rs.CursorLocation = CursorLocationEnum.adUseClient
            rs.CursorType = CursorTypeEnum.adOpenStatic
            rs.Open(strSQL, Svc.DBConnection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic)
            m_lTotalRow = rs.RecordCount
            Return rs
ErrorHandler:
            Svc.Sys_WriteDebug("GetRecordSet:" & strSQL, Err.Description)
        End Function
#End Region

#Region "取html值"
        ''' <summary>
        ''' 取得html值
        ''' </summary>
        ''' <param name="lListIndex"></param>
        ''' <param name="strAttSQL"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetHtmlList(ByVal lListIndex As Integer, ByVal strAttSQL As String, Optional ByVal lMaxRow As Integer = 0) As String
            ' Renders the loaded m_oDatatable through WritToHTML. On error it logs and returns
            ' Nothing.
            On Error GoTo ErrorHandler
            Return WritToHTML(True, m_oDatatable)
ErrorHandler:
            Svc.Sys_WriteDebug("GetHtmlList", Err.Description)
        End Function

        ''' <summary>
        ''' Same effect as setting DataTable: LoadData will then skip the fetch.
        ''' </summary>
        Public Sub SetData(ByRef oData As DataTable)
            m_oDatatable = oData
        End Sub

        ''' <summary>
        ''' rs to html
        ''' </summary>
        ''' <param name="bConvert"></param>
        ''' <param name="rs"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function WritToHTML(ByVal bConvert As Boolean, ByRef rs As DataTable) As String
            ' Writes one tr per data row, with ids Mytr1, Mytr2 and so on, plus an optional
            ' double-click handler that takes the row's first column value. The concatenated rows
            ' are returned, or Nothing after a logged error.
            Dim i, j, k, lRow As Integer
            Dim strRet As String = ""
            Dim strTR As String = ""
            On Error GoTo ErrorHandler
            lRow = 0
            For i = 0 To rs.Rows.Count - 1
                If rs.Rows.Count = -1 Then
                    Exit For
                End If
                lRow = lRow + 1
                ' lRow is the 1-based row number used in the tr id.
                strTR = "<tr id='Mytr" & lRow & "'" & IIf(m_bDblClickEvent = True, "ondblclick='DblClickRow(" & rs.Rows(i).Item(0).ToString() & ")'", "") & ">"
                Dim lBtnColumn As Integer = 0
                Dim lImgCol As Integer
                For j = 1 To rs.Columns.Count - 1
                    ' Keeps only fields wider than 10, reading the widths as they stand, which
                    ' InitColumns has divided by 15 once it has run.
                    If oForm.Fields(j).Width > 10 Then
                        lImgCol = CvtToImageCol(j)
                        '判断按钮是否插在本列
                        For k = 0 To m_lstButtonColumns.Count - 1
                            ' lBtnColumn counts the data cells written so far in this row. A
                            ' button column whose ColIndex equals it is written just before the
                            ' cell, with {row} and {id} filled into its client event.
                            Select Case lBtnColumn
                                Case m_lstButtonColumns(k).ColIndex
                                    strTR = strTR & "<td align='center'>" & m_lstButtonColumns(k).Button.GetHtml(FormatRowData(m_lstButtonColumns(k).Button.ClientEvent, i)) & "</td>"
                            End Select
                        Next
                        strTR = strTR + "<td>"
                        ' An image column replaces the value with its template, where @COL(n)@
                        ' tokens take values from this row.
                        If lImgCol < 0 Then
                            strTR += Svc.SB_MyTrim(rs.Rows(i).Item(j).ToString)
                        Else
                            strTR += ConvertPara(ArrImageColScritp(lImgCol), rs.Rows(i))
                        End If
                        strTR += "</td>"
                        lBtnColumn = lBtnColumn + 1
                    End If
                Next
                ' Button columns with ColIndex -1 end the row.
                For j = 0 To m_lstButtonColumns.Count - 1
                    If (m_lstButtonColumns(j).ColIndex = -1) Then
                        strTR = strTR & ("<td data-options=""field:'" & m_lstButtonColumns(j).FieldName & "',width:" & m_lstButtonColumns(j).Width & """>") & m_lstButtonColumns(j).Button.GetHtml(FormatRowData(m_lstButtonColumns(j).Button.ClientEvent, i)) & "</td>"
                    End If
                Next

                strTR = strTR & "</tr>"
                strRet = strRet & strTR
            Next
            Return strRet
ErrorHandler:
            Svc.Sys_WriteDebug("Error", ErrorToString() & "**WritToHTML " & Convert.ToString(i) & "**" & Convert.ToString(j))
        End Function

        ''' <summary>
        ''' 将Row等参数换掉
        ''' </summary>
        ''' <param name="strSource"></param>
        ''' <param name="lRowIndex"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function FormatRowData(ByVal strSource As String, ByVal lRowIndex As Integer)
            ' {row} becomes the 1-based row number, so index 0 gives 1, and {id} becomes the
            ' client ID.
            Dim strRet As String = strSource
            strRet = Replace(strRet, "{row}", lRowIndex + 1)
            strRet = Replace(strRet, "{id}", Me.ClientID)
            Return strRet
        End Function

        ''' <summary>
        ''' 取GridView的Json数据
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Function GetJsonData(ByVal bSetMainID As Boolean)
            ' Serializes the loaded table with DtToJson, or returns [] when none is loaded. With
            ' bSetMainID the first column is renamed MAINID in the table itself and recorded as
            ' KeyFieldName; Render passes False, so the names are kept.
            Dim oTable As DataTable = Nothing
            If Not m_oDatatable Is Nothing Then
                oTable = m_oDatatable
            Else
                Return "[]"
            End If
            If Not oTable Is Nothing Then
                If bSetMainID And oTable.Columns.Count > 0 Then
                    oTable.Columns(0).ColumnName = "MAINID"
                    m_strKeyFieldName = oTable.Columns(0).ColumnName
                End If
                Return DtToJson(oTable)
            End If
            Return "[]"
        End Function

        Private Function IsMTField(ByVal strFieldName As String) As Boolean
            strFieldName = strFieldName.ToLower
            Dim oColumn As ClsColumn
            For Each oColumn In Me.Columns
                Dim sTypeName As String = oColumn.Control.GetType.ToString()
                sTypeName = sTypeName.Substring(sTypeName.LastIndexOf(".") + 1)
                If strFieldName = oColumn.FieldName.ToLower And Not oColumn.Control Is Nothing And sTypeName = GetType(CtlMT).Name Then
                End If
            Next
        End Function

        ''' <summary>
        ''' 添加权限列表中的按钮
        ''' </summary>
        ''' <remarks></remarks>
        Public Function InitSysFormListBtn(ByVal oPage As Page) As Boolean
            ' Reads the form's valid buttons of types 0 and 50 in OrderIdx order and decides
            ' visibility for each. Shown type 0 buttons go to the toolbar list and shown type 50
            ' buttons become button columns, and each shown button's FunctionBody is registered as
            ' a script. Forms with index 1 or less are skipped, and any failure is logged and ends
            ' the loop.
            Dim iRowCount As Integer = 0
            Dim DoShowBtn As Boolean
            Dim strifShow, strCap, strPara As String

            strCap = ""
            strPara = ""
            strifShow = ""

            InitSysFormListBtn = False

            Try
                If m_lFormIndex > 1 Then
                    '绑定form 的权限列表  
                    Dim strSql As String = "Select * from SysFormListBtn Where FormListIndex=" & m_lFormIndex & " And ValidFlag=1 And ListBtnType in (0,50) Order By OrderIdx"

                    '添加按钮匹配
                    If m_lMatchIdx >= 0 Then
                        ' With MatchIdx 2, for example, only buttons whose MatchIdx is 2 or -1 are
                        ' read.
                        strSql = Svc.SB_AddSQLString(strSql, " And (MatchIdx=" & m_lMatchIdx & " OR MatchIdx=-1)")
                    End If

                    Dim iColumn As Integer = 0
                    Dim rs As Recordset = Svc.DB_ExecSelectSQL(strSql, False)
                    While Not rs.EOF
                        DoShowBtn = True

                        '处理VisibleBody表达式  
                        strPara = Svc.SB_MyTrim(rs.Fields("VisibleBody").Value)
                        strPara = ConvertListViewPara(Svc, strPara, m_ArrPara)

                        If strPara.Length > 0 Then
                            Dim oRet(0) As Object
                            Dim oScript As New Fennoza.SysScript.SysScript(True)
                            oScript.SourceCode = strPara
                            Try
                                If oScript.Running(Svc, m_ArrPara, oRet) Then
                                    If oRet(0) = False Then
                                        '表达式结果为false,不秀出按钮
                                        DoShowBtn = False
                                    End If
                                End If
                            Catch ex As Exception
                                Svc.Sys_WriteDebug("InitSysFormListBtn", "BtnID=" & Svc.SB_MyVal(rs.Fields("FormListBtnID").Value) & "--" & ex.Message)
                            End Try
                        End If

                        '处理权限BitIdx  根据权限编号决定按钮是否秀出
                        If Svc.SB_MyVal(rs.Fields("PrvBtnValIdx").Value) + Svc.SB_MyVal(rs.Fields("PrvBtnBitIdx").Value) > 0 Then
                            ' Bit test on a privilege value. With PrvBtnValIdx 3 and PrvBtnBitIdx
                            ' 2, the button needs bit 2^2=4 set in privilege value 3. When both
                            ' fields are 0, no check is made.
                            If (Svc.PV_GetPreviligeValue(Svc.SB_MyVal(rs.Fields("PrvBtnValIdx").Value)) And (2 ^ Svc.SB_MyVal(rs.Fields("PrvBtnBitIdx").Value))) = 0 Then
                                DoShowBtn = False
                            End If
                        End If

                        strCap = Svc.SB_MyTrim(rs.Fields("BtnCaption").Value)

                        '当BtnCatptionIdx大于1时，文字取SysDBField中对应的单据名称
                        If Svc.SB_MyVal(rs.Fields("BtnCaptionIdx").Value) > 1 Then
                            ' A caption index above 1 replaces the literal caption with the field
                            ' caption from the database.
                            strCap = Svc.DB_GetFieldCaption(Svc.SB_MyVal(rs.Fields("BtnCaptionIdx").Value))
                        End If

                        Dim oBtn As New CtlButton
                        oBtn.ID = Svc.SB_MyTrim(rs.Fields("BtnName").Value)
                        ' A button without a name gets btn plus the count of type 50 buttons shown
                        ' so far.
                        If oBtn.ID = "" Then
                            oBtn.ID = "btn" & iRowCount.ToString
                        End If
                        oBtn.ClientEvent = Svc.SB_MyTrim(rs.Fields("FunctionName").Value)
                        oBtn.Caption = strCap
                        oBtn.Width = Svc.SB_MyVal(rs.Fields("BtnWidth").Value)
                        Select Case Svc.SB_MyVal(rs.Fields("ListBtnType").Value) '当按钮位置是0或50时，都加到按钮列表中，
                            Case 0 '普通按钮
                                If DoShowBtn Then
                                    oBtn.UseByToolbar = True '用于工具栏
                                    m_lstButtonOperator.Add(oBtn)
                                    If Not String.IsNullOrEmpty(Svc.SB_MyTrim(rs.Fields("FunctionBody").Value)) Then
                                        RunScript(oPage, "script_" + oBtn.ID, GetFilterScript(Svc.SB_MyTrim(rs.Fields("FunctionBody").Value), rs.Fields("FormListBtnID").Value))
                                    End If
                                End If
                            Case 50 '自定义按钮 
                                '当Dobtn为真的时候，秀出按钮
                                If DoShowBtn Then
                                    If Svc.SB_MyVal(rs.Fields("BtnTitleIdx").Value) > 1 Then
                                        strifShow = Svc.DB_GetFieldCaption((Svc.SB_MyVal(rs.Fields("BtnTitleIdx").Value)))
                                    Else
                                        strifShow = Svc.SB_MyTrim(rs.Fields("BtnTitle").Value)
                                    End If

                                    ' Button columns get a fixed light background. Their field
                                    ' names run CLH1, CLH2 and so on, and each column is 8 wider
                                    ' than its button.
                                    oBtn.BackColor = ColorTranslator.FromHtml("#70f3ff")
                                    Dim oBtnCol As New ClsButtonColumn(strCap, oBtn)
                                    iColumn = iColumn + 1
                                    oBtnCol.FieldName = "CLH" + iColumn.ToString
                                    oBtnCol.Width = Svc.SB_MyVal(rs.Fields("BtnWidth").Value) + 8
                                    ' A non-negative OrderIdx becomes the data column position the
                                    ' button is inserted before. A position beyond the data column
                                    ' count is placed neither by InitColumns nor by the trailing
                                    ' -1 loop.
                                    If Svc.SB_MyVal(rs.Fields("OrderIdx").Value) >= 0 Then
                                        oBtnCol.ColIndex = Svc.SB_MyVal(rs.Fields("OrderIdx").Value) '设置 OrderIdx 调整顺序
                                    End If
                                    Me.ButtonColumns.Add(oBtnCol)
                                    '处理FunctionBody 添加按钮时的附加函数
                                    If Not String.IsNullOrEmpty(Svc.SB_MyTrim(rs.Fields("FunctionBody").Value)) Then
                                        RunScript(oPage, "script_" + oBtn.ID, GetFilterScript(Svc.SB_MyTrim(rs.Fields("FunctionBody").Value), rs.Fields("FormListBtnID").Value))
                                    End If
                                    iRowCount = iRowCount + 1
                                End If
                        End Select
                        rs.MoveNext()
                    End While
                    rs.Close()
                End If
            Catch ex As Exception
                Svc.Sys_WriteDebug("SvrCtrol-InitSysFormListBtn", "未找到SysFormListBtn表！" & ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' -1 Xor lExcept is the bitwise complement of lExcept, so the result clears those bits: 7
        ''' and 2 give 5.
        ''' </summary>
        Private Function ListviewButtonExcept(ByVal lBtnShowValue As Integer, ByVal lExcept As Integer) As Integer
            Return lBtnShowValue And (-1 Xor lExcept)
        End Function

        ''' <summary>
        ''' 添加图标
        ''' </summary>
        ''' <param name="lCol"></param>
        ''' <param name="strImage"></param>
        ''' <param name="strFun"></param>
        ''' <param name="strImgTips"></param>
        ''' <param name="strBefScript"></param>
        ''' <param name="strOpenMode"></param>
        ''' <remarks></remarks>
        Public Sub ImageColAdd(ByVal lCol As Integer, ByVal strImage As String, ByVal strFun As String, ByVal strImgTips As String, Optional ByVal strBefScript As String = "", Optional ByVal strOpenMode As String = "_blank")
            ' Stores the column and an anchor-and-image template in the next of five slots, and a
            ' sixth call indexes past the arrays and raises. The link, target, image, tip and
            ' optional preceding script are inserted as given. The template may hold @COL(n)@
            ' tokens, which ConvertPara fills per row.
            ArrImageColIdx(lArrImageCount) = lCol
            Dim strImageCode As String = ""
            If strBefScript.Length > 0 Then
                strImageCode = "<SCRIPT>" + strBefScript + "</SCRIPT>"
            End If
            strImageCode = strImageCode + "<A href='" + strFun + "' target='" + strOpenMode + "'><img src='" + strImage + "' alt='" + strImgTips + "' border='0' /></A>"
            ArrImageColScritp(lArrImageCount) = strImageCode
            lArrImageCount = lArrImageCount + 1
        End Sub

        Private Function ConvertPara(ByVal strPara As String, ByVal rs As Recordset) As String
            Dim ArrPara() As String
            Dim i As Integer
            Dim strColIdx As String
            Dim lColIdx As Integer

            ArrPara = strPara.Split(Convert.ToChar("@"))
            For i = 0 To ArrPara.Length - 1
                If Left(ArrPara(i).ToUpper, 4) = "COL(" Then
                    strColIdx = Replace(ArrPara(i).ToUpper, "COL(", "")
                    strColIdx = Replace(strColIdx, ")", "")
                    lColIdx = Svc.SB_MyVal(strColIdx)
                    strPara = strPara.Replace("@COL(" & lColIdx.ToString & ")@", Svc.SB_MyTrim(rs.Fields(lColIdx).Value))
                End If
            Next
            Return strPara
        End Function

        ''' <summary>
        ''' Same substitution for a DataRow, reading each value by column position; WritToHTML uses
        ''' this overload.
        ''' </summary>
        Private Function ConvertPara(ByVal strPara As String, ByVal rs As DataRow) As String
            Dim ArrPara() As String
            Dim i As Integer
            Dim strColIdx As String
            Dim lColIdx As Integer

            ArrPara = strPara.Split(Convert.ToChar("@"))
            For i = 0 To ArrPara.Length - 1
                If Left(ArrPara(i).ToUpper, 4) = "COL(" Then
                    strColIdx = Replace(ArrPara(i).ToUpper, "COL(", "")
                    strColIdx = Replace(strColIdx, ")", "")
                    lColIdx = Svc.SB_MyVal(strColIdx)
                    strPara = strPara.Replace("@COL(" & lColIdx.ToString & ")@", Svc.SB_MyTrim(rs(lColIdx).ToString))
                End If
            Next
            Return strPara
        End Function


        ''' <summary>
        ''' Returns the first image slot registered for the column, or -1 if none. For example,
        ''' after ImageColAdd(3, ...) as the first call, column 3 gives 0.
        ''' </summary>
        Private Function CvtToImageCol(ByVal lCol As Integer) As Integer
            Dim i As Integer
            For i = 0 To 4
                If lCol = ArrImageColIdx(i) Then Return i
            Next
            Return -1
        End Function
#End Region

    End Class

End Namespace
