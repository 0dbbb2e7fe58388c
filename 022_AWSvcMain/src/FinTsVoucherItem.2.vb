' Holds one row of the FinTsVoucherItem table in memory and moves it to and from the database
' through the service object G_objService, which SetService must first set to a connected service.
' Setters for stored columns call ChangeObjStatus, which turns a loaded object into a modified
' one. SaveToDB reads that status to choose between an INSERT from GetInsertSQL, an UPDATE from
' GetUpdateSQL, or no work at all. LoadFromDB fills the fields through LoadDataFromDB and marks
' the object loaded, and CopyFromDB reuses that path but detaches the object from its row so the
' next save inserts. Failures return False and append text to the error message instead of
' raising.
Option Strict Off
Option Explicit On

Imports ADODB

Public Class FinTsVoucherItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Save state that picks SaveToDB's action: New inserts, Modify updates, Loaded does nothing,
    ''' and any other value fails.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Dim strErrorMsg As String
    ''' <summary>
    ''' Key of the row this object stands for; -1 means no row yet, as set by ClearData and
    ''' CopyFromDB, and SaveToDB replaces it with the key returned by the insert.
    ''' </summary>
    Dim lVoucherItemID As Integer ' 单据明细ID
    Dim lVoucherMainID As Integer ' 单据头ID
    Dim lVoucherItemType As Integer ' 明细类型
    Dim lItemCacuType As Integer ' 计费类型
    Dim lItemTaxRate As Integer ' 税率
    Dim lItemCurrency As Integer ' 币种
    Dim lItemPrepayFlag As Integer ' 是否先付
    Dim lItemAccType As Integer ' 结算方式
    Dim lItemCdtDbtType As Integer ' 借贷类型
    Dim cItemDisRate As Decimal ' 折扣率
    Dim lItemOrderIdx As Integer ' 排列顺序
    Dim strItemFeeTypeScript As String ' 收费项目脚本
    Dim strItemFeeTypeNo As String ' 收费项目编号
    Dim strItemFeeNote As String ' 收费说明脚本
    ''' <summary>
    ''' This field, lTotalCount and lArrIdx are never read from or written to the table, and their
    ''' setters leave the save state alone.
    ''' </summary>
    Dim dTotalFeeAmount As Single ' 费用金额
    Dim lTotalCount As Integer ' 总个数
    Dim lArrIdx As Integer ' 编号

    ' 构造函数
    Public Sub New()
        ' A new object starts in New state with both IDs at -1, so a save without a load inserts a
        ' row.
        SetDefaultNew()
    End Sub

    ' 设置服务
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only if it reports a connection; on False, whatever service was set
        ' before stays in place.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets callers force a state directly, for example Modify to make SaveToDB issue an UPDATE
    ''' without changing any column.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property VoucherItemID() As Integer
        Get
            VoucherItemID = lVoucherItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the column setters, this one does not call ChangeObjStatus, and in New state
            ' SaveToDB overwrites this value with the key returned by the insert.
            lVoucherItemID = Value
        End Set
    End Property

    Public Property VoucherMainID() As Integer
        Get
            VoucherMainID = lVoucherMainID
        End Get
        Set(ByVal Value As Integer)
            ' The value is compared first, so writing the value the field already holds keeps a
            ' Loaded object Loaded and SaveToDB then skips the database.
            If lVoucherMainID <> Value Then
                lVoucherMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoucherItemType() As Integer
        Get
            VoucherItemType = lVoucherItemType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherItemType <> Value Then
                lVoucherItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCacuType() As Integer
        Get
            ItemCacuType = lItemCacuType
        End Get
        Set(ByVal Value As Integer)
            If lItemCacuType <> Value Then
                lItemCacuType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemTaxRate() As Integer
        Get
            ItemTaxRate = lItemTaxRate
        End Get
        Set(ByVal Value As Integer)
            If lItemTaxRate <> Value Then
                lItemTaxRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCurrency() As Integer
        Get
            ItemCurrency = lItemCurrency
        End Get
        Set(ByVal Value As Integer)
            If lItemCurrency <> Value Then
                lItemCurrency = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemPrepayFlag() As Integer
        Get
            ItemPrepayFlag = lItemPrepayFlag
        End Get
        Set(ByVal Value As Integer)
            If lItemPrepayFlag <> Value Then
                lItemPrepayFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemAccType() As Integer
        Get
            ItemAccType = lItemAccType
        End Get
        Set(ByVal Value As Integer)
            If lItemAccType <> Value Then
                lItemAccType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCdtDbtType() As Integer
        Get
            ItemCdtDbtType = lItemCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lItemCdtDbtType <> Value Then
                lItemCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemDisRate() As Decimal
        Get
            ItemDisRate = cItemDisRate
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison, so 0.10 and 0.1 count as equal and do not mark the object
            ' modified.
            If cItemDisRate <> Value Then
                cItemDisRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemOrderIdx() As Integer
        Get
            ItemOrderIdx = lItemOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lItemOrderIdx <> Value Then
                lItemOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeTypeScript() As String
        Get
            ItemFeeTypeScript = strItemFeeTypeScript
        End Get
        Set(ByVal Value As String)
            If strItemFeeTypeScript <> Value Then
                strItemFeeTypeScript = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeTypeNo() As String
        Get
            ItemFeeTypeNo = strItemFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strItemFeeTypeNo <> Value Then
                strItemFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemFeeNote() As String
        Get
            ItemFeeNote = strItemFeeNote
        End Get
        Set(ByVal Value As String)
            If strItemFeeNote <> Value Then
                strItemFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalFeeAmount() As Single
        Get
            TotalFeeAmount = dTotalFeeAmount
        End Get
        Set(ByVal Value As Single)
            ' Setting this value never calls ChangeObjStatus, because it is not saved.
            If dTotalFeeAmount <> Value Then
                dTotalFeeAmount = Value
            End If
        End Set
    End Property

    Public Property TotalCount() As Integer
        Get
            TotalCount = lTotalCount
        End Get
        Set(ByVal Value As Integer)
            If lTotalCount <> Value Then
                lTotalCount = Value
            End If
        End Set
    End Property

    Public Property ArrIdx() As Integer
        Get
            ArrIdx = lArrIdx
        End Get
        Set(ByVal Value As Integer)
            If lArrIdx <> Value Then
                lArrIdx = Value
            End If
        End Set
    End Property

    ' 从数据库取数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 从数据库读参数对象 
        On Error GoTo ErrHandle

        Dim bLoadFromDB As Boolean
        Dim bResult As Boolean

        ' 设置关键字
        If lKey < 0 Then
            ' With no argument, the object's own key is used; on a fresh object that is still -1,
            ' so the check below returns False without a message and without clearing anything.
            lKey = lVoucherItemID
        End If

        ' 检查编号
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False
        ' 取数据
        If G_objService.DB_IsConnect() Then
            ' A missing row makes LoadDataFromDB return False with no message of its own, and the
            ' jump below then clears the object.
            bLoadFromDB = LoadDataFromDB(lKey)
            If bLoadFromDB Then
                ' Set again from the requested key so the object points at the row just read.
                lVoucherItemID = lKey
                bResult = True
            Else
                GoTo ErrHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' 设定新状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded
        ' The status is set to Loaded after every field is filled, so the field writes in
        ' LoadDataFromDB, which skip the setters, do not leave it Modify.
        LoadFromDB = bResult
        Exit Function

ErrHandle:
        ' 发生错误, 清空所有数据
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ' 复制数据库内容, 不改变自己编号
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        ' 设置关键字
        If lKey < 0 Then
            lKey = lVoucherItemID
        End If

        ' 检查编号
        If lKey < 0 Then
            bResult = False
        ElseIf lKey = lVoucherItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded Then
            lVoucherItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
            bResult = True
        Else
            ' Any other key is read from the database first; on failure LoadFromDB has already
            ' cleared the object and bResult stays False.
            bResult = LoadFromDB(lKey)
            If bResult Then
                lVoucherItemID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
                bResult = True
            End If
        End If

        CopyFromDB = bResult
    End Function

    ' 存盘
    Public Function SaveToDB() As Boolean
        ' 将对象存入数据库
        On Error GoTo ErrHandle

        Dim bExecResult As Boolean
        Dim strSql As String
        Dim bResult As Boolean

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
                    strSql = GetInsertSQL()
                    ' DB_GetInsertID returns the new row's key; only a value above 0 counts as
                    ' success, and otherwise the field keeps whatever was returned.
                    lVoucherItemID = G_objService.DB_GetInsertID(strSql, False)
                    If lVoucherItemID > 0 Then
                        ' 插入成功
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModify
                    ' The UPDATE targets lVoucherItemID, so this branch relies on the object
                    ' having been loaded or inserted before.
                    strSql = GetUpdateSQL()
                    bExecResult = G_objService.DB_ExecUpdateSQL(strSql, False)
                    If bExecResult Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle
                    End If
                ' Nothing has changed since the last load or save, so no SQL is sent and the call
                ' still succeeds.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded
                    bResult = True
                ' Deleted and any other status cannot be saved and end in the error path.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        SaveToDB = bResult
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    ' 删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' 删除数据库中数据
        On Error GoTo ErrHandle
        Dim strSql As String
        Dim bExecResult As Boolean
        Dim bResult As Boolean

        If lKey < 0 Then
            ' Same fallback as LoadFromDB: no argument means the object's own row.
            lKey = lVoucherItemID
        End If

        ' 检查编号
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If


        bResult = False

        ' 删除数据
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer concatenated into the text, so only digits and a minus sign
            ' can reach the statement.
            strSql = "Delete From FinTsVoucherItem Where VoucherItemID= " & CStr(lKey)
            bExecResult = G_objService.DB_ExecUpdateSQL(strSql, False)
            If bExecResult Then
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' The object is emptied only when its own row was deleted.
        If lKey = lVoucherItemID Then ClearData()
        ' Deleting some other row's key leaves this object's fields and state untouched; only
        ' deleting its own row empties it.
        Delete = bResult
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ' 从数据库取数据到临时对象
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' 从数据库中取数据
        On Error GoTo ErrHandle

        Dim strSql As String
        Dim objRs As Recordset
        Dim bResult As Boolean

        ' Every column is selected, and the fields below are read by name, so column order in the
        ' table does not matter.
        strSql = "Select * From FinTsVoucherItem " & _
            "Where VoucherItemID = " & CStr(lKey)
        objRs = G_objService.DB_ExecSelectSQL(strSql, False)

        ' No matching row: the recordset is closed and the function exits with its default False
        ' result.
        If objRs.EOF Then
            bResult = False
            objRs.Close()
            Exit Function
        End If

        bResult = True
        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim before being
        ' stored in the fields; these are direct field writes, so the save state is not touched
        ' here.
        lVoucherItemID = G_objService.SB_MyVal(objRs.Fields("VoucherItemID").Value)
        lVoucherMainID = G_objService.SB_MyVal(objRs.Fields("VoucherMainID").Value)
        lVoucherItemType = G_objService.SB_MyVal(objRs.Fields("VoucherItemType").Value)
        lItemCacuType = G_objService.SB_MyVal(objRs.Fields("ItemCacuType").Value)
        lItemTaxRate = G_objService.SB_MyVal(objRs.Fields("ItemTaxRate").Value)
        lItemCurrency = G_objService.SB_MyVal(objRs.Fields("ItemCurrency").Value)
        lItemPrepayFlag = G_objService.SB_MyVal(objRs.Fields("ItemPrepayFlag").Value)
        lItemAccType = G_objService.SB_MyVal(objRs.Fields("ItemAccType").Value)
        lItemCdtDbtType = G_objService.SB_MyVal(objRs.Fields("ItemCdtDbtType").Value)
        ' With Option Strict Off, the result of SB_MyVal is converted implicitly to Decimal for
        ' the discount rate.
        cItemDisRate = G_objService.SB_MyVal(objRs.Fields("ItemDisRate").Value)
        lItemOrderIdx = G_objService.SB_MyVal(objRs.Fields("ItemOrderIdx").Value)
        strItemFeeTypeScript = G_objService.SB_MyTrim(objRs.Fields("ItemFeeTypeScript").Value)
        strItemFeeTypeNo = G_objService.SB_MyTrim(objRs.Fields("ItemFeeTypeNo").Value)
        strItemFeeNote = G_objService.SB_MyTrim(objRs.Fields("ItemFeeNote").Value)

        objRs.Close()
        LoadDataFromDB = bResult
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was opened and is still open, so an error raised before
        ' or after the select both end here cleanly.
        If Not objRs Is Nothing Then
            If objRs.State <> ObjectStateEnum.adStateClosed Then objRs.Close()
        End If
        LoadDataFromDB = False
        Exit Function
    End Function

    ' 取数据更新
    Private Function GetUpdateSQL() As String
        Dim strSql As String


        ' Numeric columns are written with CStr and text columns are wrapped in single quotes
        ' after SB_FormatSQLString, so text values are sent as SQL string literals.
        strSql = "Update FinTsVoucherItem Set "
        strSql = strSql & "VoucherMainID=" & CStr(lVoucherMainID) & ","
        strSql = strSql & "VoucherItemType=" & CStr(lVoucherItemType) & ","
        strSql = strSql & "ItemCacuType=" & CStr(lItemCacuType) & ","
        strSql = strSql & "ItemTaxRate=" & CStr(lItemTaxRate) & ","
        strSql = strSql & "ItemCurrency=" & CStr(lItemCurrency) & ","
        strSql = strSql & "ItemPrepayFlag=" & CStr(lItemPrepayFlag) & ","
        strSql = strSql & "ItemAccType=" & CStr(lItemAccType) & ","
        strSql = strSql & "ItemCdtDbtType=" & CStr(lItemCdtDbtType) & ","
        strSql = strSql & "ItemDisRate=" & CStr(cItemDisRate) & ","
        strSql = strSql & "ItemOrderIdx=" & CStr(lItemOrderIdx) & ","
        strSql = strSql & "ItemFeeTypeScript='" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        strSql = strSql & "ItemFeeTypeNo='" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        strSql = strSql & "ItemFeeNote='" & G_objService.SB_FormatSQLString(strItemFeeNote) & "'"
        ' Only the row whose key matches this object is updated; with an ID of -1 no row would
        ' match.
        strSql = strSql & " Where VoucherItemID=" & CStr(lVoucherItemID)

        GetUpdateSQL = strSql

    End Function

    ' 取数据插入
    Private Function GetInsertSQL() As String
        Dim strSql As String

        ' VoucherItemID is left out because the database assigns it and DB_GetInsertID returns it;
        ' the column list and the value list must stay in the same order.
        strSql = "Insert Into FinTsVoucherItem ("
        strSql = strSql & "VoucherMainID,"
        strSql = strSql & "VoucherItemType,"
        strSql = strSql & "ItemCacuType,"
        strSql = strSql & "ItemTaxRate,"
        strSql = strSql & "ItemCurrency,"
        strSql = strSql & "ItemPrepayFlag,"
        strSql = strSql & "ItemAccType,"
        strSql = strSql & "ItemCdtDbtType,"
        strSql = strSql & "ItemDisRate,"
        strSql = strSql & "ItemOrderIdx,"
        strSql = strSql & "ItemFeeTypeScript,"
        strSql = strSql & "ItemFeeTypeNo,"
        strSql = strSql & "ItemFeeNote"
        strSql = strSql & ") Values("
        ' Values follow the column list above one for one, from VoucherMainID through ItemFeeNote.
        strSql = strSql & CStr(lVoucherMainID) & ","
        strSql = strSql & CStr(lVoucherItemType) & ","
        strSql = strSql & CStr(lItemCacuType) & ","
        strSql = strSql & CStr(lItemTaxRate) & ","
        strSql = strSql & CStr(lItemCurrency) & ","
        strSql = strSql & CStr(lItemPrepayFlag) & ","
        strSql = strSql & CStr(lItemAccType) & ","
        strSql = strSql & CStr(lItemCdtDbtType) & ","
        strSql = strSql & CStr(cItemDisRate) & ","
        strSql = strSql & CStr(lItemOrderIdx) & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strItemFeeTypeScript) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strItemFeeTypeNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strItemFeeNote) & "'"
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ' 清空数据内存, 变成新建状态
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status New and both IDs at -1 mean the next SaveToDB inserts a new row; the totals and
        ' index are reset as well, even though they are never saved.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
        lVoucherItemID = -1
        lVoucherMainID = -1
        lVoucherItemType = 0
        lItemCacuType = 0
        lItemTaxRate = 0
        lItemCurrency = 0
        lItemPrepayFlag = 0
        lItemAccType = 0
        lItemCdtDbtType = 0
        cItemDisRate = 0
        lItemOrderIdx = 0
        strItemFeeTypeScript = ""
        strItemFeeTypeNo = ""
        strItemFeeNote = ""
        dTotalFeeAmount = 0
        lTotalCount = 0
        lArrIdx = 0
    End Sub

    Private Sub SetDefaultNew()
        ' Shares ClearData's defaults, so a new object and a cleared object start in the same
        ' state.
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' 改变对象数据状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDeleted
        End Select
    End Sub

End Class
