Imports System.Data.SqlClient
Imports ADODB
Imports CalvoBex.SysConst
Imports LanleTec.FMSMainBaseModule
Imports CalvoBex.SysBaseModule
Imports AWTruckBase.TruckBaseModule
Imports AWWMSMain.modInOut
Imports SysPrtTemplet.modSysPrt
Imports CalvoBex.SysBaseClass


Public Class MMSOutPreMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB reads to choose insert, update or no write; ChangeObjStatus,
    ''' LoadFromDB, SaveToDB, Delete and ClearData move it, and the ObjStatus setter can overwrite
    ''' it directly.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Last failure text, exposed by ErrorMessage. LoadFromDB, SaveToDB, Delete and LoadDataFromDB
    ''' append ErrorToString() to whatever is already here, so text from an earlier failure can stay
    ''' in front; MakeAllocateAuto empties it before its item loop.
    ''' </summary>
    Dim strErrorMsg As String
    
    ''' <summary>
    ''' Primary key of the held row; -1, set by ClearData, means no row yet. LoadFromDB and a
    ''' successful insert in SaveToDB set it, CopyFromDB returns it to -1, and GetUpdateSQL uses it
    ''' in its Where clause.
    ''' </summary>
    Dim lOutPreMainID As Integer
    ''' <summary>
    ''' Goes through SetDefaultNew to ClearData, so a fresh object is New with ID -1 and the empty
    ''' values, and its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Keeps the server only when it reports an open connection; on False any reference held before
    ''' stays in place and later database calls go through it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so a caller can force New,
            ' making the next save insert, or Changed, making it update the row at the current ID.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 出库计划ID
    ''' </summary>
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the field setters below, this does not call ChangeObjStatus: moving a Loaded
            ' object to another ID leaves it Loaded, and a later update in SaveToDB targets
            ' whatever ID is set here.
            lOutPreMainID = Value
        End Set
    End Property
    ''' <summary>
    ''' 出库计划编号
    ''' </summary>
    Dim strOutPreMainCode As String
    ''' <summary>
    ''' Every setter below follows this shape: only a value that differs from the stored one calls
    ''' ChangeObjStatus, so assigning the same value leaves a Loaded object Loaded and SaveToDB then
    ''' writes nothing.
    ''' </summary>
    Public Property OutPreMainCode() As String
        Get
            Return strOutPreMainCode
        End Get
        Set(ByVal Value As String)
            If strOutPreMainCode <> Value Then
                strOutPreMainCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出库计划日期
    ''' </summary>
    Dim dtOutPreMainDate As Date
    ''' <summary>
    ''' ClearData stores 1900-01-01 here as the empty date, and GetInsertSQL and GetUpdateSQL write
    ''' it as '1900-01-01 00:00:00' in the same way as a real date.
    ''' </summary>
    Public Property OutPreMainDate() As Date
        Get
            Return dtOutPreMainDate
        End Get
        Set(ByVal Value As Date)
            If dtOutPreMainDate <> Value Then
                dtOutPreMainDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 件数
    ''' </summary>
    Dim lOutPreMainQuantity As Integer
    ''' <summary>
    ''' CheckTotal recomputes this column in the database as the sum of OutPreItemQty over the
    ''' plan's items; that call does not refresh the value held here.
    ''' </summary>
    Public Property OutPreMainQuantity() As Integer
        Get
            Return lOutPreMainQuantity
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainQuantity <> Value Then
                lOutPreMainQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 总金额
    ''' </summary>
    Dim cOutPreMainAmount As Decimal
    ''' <summary>
    ''' CheckTotal recomputes it in the database as the sum of OutPreItemAmount over the plan's
    ''' items, 0 when there are none.
    ''' </summary>
    Public Property OutPreMainAmount() As Decimal
        Get
            Return cOutPreMainAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreMainAmount <> Value Then
                cOutPreMainAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 备注
    ''' </summary>
    Dim strOutPreMainNote As String
    Public Property OutPreMainNote() As String
        Get
            Return strOutPreMainNote
        End Get
        Set(ByVal Value As String)
            If strOutPreMainNote <> Value Then
                strOutPreMainNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 操作人员
    ''' </summary>
    Dim strOutPrePersonNo As String
    Public Property OutPrePersonNo() As String
        Get
            Return strOutPrePersonNo
        End Get
        Set(ByVal Value As String)
            If strOutPrePersonNo <> Value Then
                strOutPrePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 部门
    ''' </summary>
    Dim strDeparmentNo As String
    Public Property DeparmentNo() As String
        Get
            Return strDeparmentNo
        End Get
        Set(ByVal Value As String)
            If strDeparmentNo <> Value Then
                strDeparmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 仓库
    ''' </summary>
    Dim strWareHouseNo As String
    ''' <summary>
    ''' MakeAllocateAuto and MakeOutCommit refuse to run when this is empty, and SaveToDB passes it
    ''' to SubMakeOrderBill when it creates an order bill.
    ''' </summary>
    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 采购员
    ''' </summary>
    Dim strPreBuyerNo As String
    Public Property PreBuyerNo() As String
        Get
            Return strPreBuyerNo
        End Get
        Set(ByVal Value As String)
            If strPreBuyerNo <> Value Then
                strPreBuyerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出库记录ID(出库后信息)
    ''' </summary>
    Dim lOutMainID As Integer
    ''' <summary>
    ''' Link to the outbound record; -1 after ClearData. MakeToOutMain writes the new MMSOutMain ID
    ''' into the database, and its rollback writes -1 back; any positive stored value makes the
    ''' workflow methods and Delete refuse.
    ''' </summary>
    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出库计划流水号
    ''' </summary>
    Dim strOutPreMainFlowNo As String
    ''' <summary>
    ''' On insert SaveToDB fills this from FL_GenerateFlowNo(1256, "") when it is empty, before the
    ''' insert SQL is built, and passes it to SubMakeOrderBill.
    ''' </summary>
    Public Property OutPreMainFlowNo() As String
        Get
            Return strOutPreMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strOutPreMainFlowNo <> Value Then
                strOutPreMainFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 件数
    ''' </summary>
    Dim lOutPreMainPkgQty As Integer
    ''' <summary>
    ''' CheckTotal recomputes it in the database as the sum of OutPrePackageQty over the plan's
    ''' items.
    ''' </summary>
    Public Property OutPreMainPkgQty() As Integer
        Get
            Return lOutPreMainPkgQty
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainPkgQty <> Value Then
                lOutPreMainPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制单时间
    ''' </summary>
    Dim dtMakingDate As Date
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制单人员
    ''' </summary>
    Dim strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 回单ID
    ''' </summary>
    Dim lHBillID As Integer
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 订单ID，HBIZOrders Only
    ''' </summary>
    Dim lOrderBillID As Integer
    ''' <summary>
    ''' -1 after ClearData. When SaveToDB inserts with a value below 1, it asks SubMakeOrderBill for
    ''' one and stores it with a second UPDATE; the commit and commit-cancel log entries carry this
    ''' ID.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 审核标志
    ''' </summary>
    Dim lPreCommitFlag As Integer
    ''' <summary>
    ''' Holds 0 or 1 as written by MakeOutCommit and MakeOutCommitCancel; above 0 it blocks Delete
    ''' and a second commit, and the commit cancel requires it to be non-zero.
    ''' </summary>
    Public Property PreCommitFlag() As Integer
        Get
            Return lPreCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreCommitFlag <> Value Then
                lPreCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 待出库确认日期
    ''' </summary>
    Dim dtPreCommitDate As Date
    Public Property PreCommitDate() As Date
        Get
            Return dtPreCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtPreCommitDate <> Value Then
                dtPreCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 待出库确认人员
    ''' </summary>
    Dim strPreCommitPersonNo As String
    Public Property PreCommitPersonNo() As String
        Get
            Return strPreCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreCommitPersonNo <> Value Then
                strPreCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 确定出库标志
    ''' </summary>
    Dim lPreConfirmFlag As Integer
    ''' <summary>
    ''' Only the setter, LoadDataFromDB and ClearData change this field; the class loads and writes
    ''' it but no method here branches on it.
    ''' </summary>
    Public Property PreConfirmFlag() As Integer
        Get
            Return lPreConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreConfirmFlag <> Value Then
                lPreConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 确定出库时间
    ''' </summary>
    Dim dtPreConfirmDate As Date
    Public Property PreConfirmDate() As Date
        Get
            Return dtPreConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtPreConfirmDate <> Value Then
                dtPreConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 确定出库人员
    ''' </summary>
    Dim strPreConfirmPersonNo As String
    Public Property PreConfirmPersonNo() As String
        Get
            Return strPreConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreConfirmPersonNo <> Value Then
                strPreConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 预计出库客户
    ''' </summary>
    Dim strPreOutCustomerNo As String
    ''' <summary>
    ''' When empty at insert time SaveToDB replaces it with DB_GetSystemValue(21500);
    ''' MakeAllocateAuto and MakeOutCommit refuse an empty value, and MakeToOutMain copies it to the
    ''' outbound record's OutCustomerNo.
    ''' </summary>
    Public Property PreOutCustomerNo() As String
        Get
            Return strPreOutCustomerNo
        End Get
        Set(ByVal Value As String)
            If strPreOutCustomerNo <> Value Then
                strPreOutCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 预计出库客户联系人
    ''' </summary>
    Dim strCustomerContactor As String
    Public Property CustomerContactor() As String
        Get
            Return strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户联系人电话
    ''' </summary>
    Dim strCustomerTel As String
    Public Property CustomerTel() As String
        Get
            Return strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户Fax
    ''' </summary>
    Dim strCustomerFax As String
    Public Property CustomerFax() As String
        Get
            Return strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户联系人Email
    ''' </summary>
    Dim strCustomerEmail As String
    Public Property CustomerEmail() As String
        Get
            Return strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 客户代码，包括用于计算费用用的参考号
    ''' </summary>
    Dim strCustomerCode As String
    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 计划出库类型
    ''' </summary>
    Dim lOut1ID As Integer
    ''' <summary>
    ''' Out1ID, Out2ID and Out3ID are -1 after ClearData and are only loaded, held and written back
    ''' by this class; MakeToOutMain does not copy them.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Return lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 计划出库方向
    ''' </summary>
    Dim lOut2ID As Integer
    Public Property Out2ID() As Integer
        Get
            Return lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 计划出库区域
    ''' </summary>
    Dim lOut3ID As Integer
    Public Property Out3ID() As Integer
        Get
            Return lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 出库类型
    ''' </summary>
    Dim lOutMainType As Integer
    ''' <summary>
    ''' Backed by lOutMainType but stored in the OutPreMainType column; MakeToOutMain copies it to
    ''' the new record's OutMainType.
    ''' </summary>
    Public Property OutPreMainType() As Integer
        Get
            Return lOutMainType
        End Get
        Set(ByVal Value As Integer)
            If lOutMainType <> Value Then
                lOutMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fills the fields from the row with the given key and marks the object Load; a failure after
    ''' the key check clears every field through ClearData, so the object ends New with ID -1 rather
    ''' than half-loaded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle
        Dim bResult As Boolean
        ' With no key given, the ID already held is used; a key of 0 passes this check and goes on
        ' to the query.
        If lKey < 0 Then lKey = Me.lOutPreMainID
        ' With both keys negative it returns False with no message and leaves the fields as they
        ' were.
        If lKey < 0 Then Exit Function
        bResult = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOutPreMainID = lKey
                bResult = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Status becomes Load only after the fields are filled, so ChangeObjStatus can turn later
        ' edits into Changed.
        lObjStatus = SysObjStatusConstants.ObjStatusLoad
        LoadFromDB = bResult
        Exit Function

ErrorHandle:
        ' Clearing also resets the status to New, so a SaveToDB right after a failed load inserts
        ' rather than updates.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = Me.lOutPreMainID
        ' Without a usable key nothing is changed and False is returned.
        If lKey < 0 Then
            Return False
        End If
        ' Reloading is skipped when this exact row is already loaded and unedited. The fields stay
        ' as they are, the ID drops to -1 and the status flips to New, so the next SaveToDB inserts
        ' a new row. A Changed object with the same key is reloaded instead, which drops its
        ' unsaved edits.
        If lKey = lOutPreMainID And lObjStatus = SysConst.SysObjStatusConstants.ObjStatusLoad Then
            lOutPreMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjStatusNew
            Return True
        End If
        ' Loads the source row, then detaches it: ID -1 and status New so the next SaveToDB
        ' inserts a copy. The copy keeps the source's OrderBillID, OutMainID and commit flags;
        ' with an OrderBillID of 1 or more, SaveToDB creates no new order bill. A failed load
        ' leaves the object cleared.
        If Me.LoadFromDB(lKey) Then
            lOutPreMainID = -1
            lObjStatus = SysObjStatusConstants.ObjStatusNew
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Chooses the write by status: New inserts and sets the ID, Changed runs a full UPDATE, Load
    ''' writes nothing and succeeds, and any other status fails. Each successful branch leaves the
    ''' object Load.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String, bResult As Boolean
        On Error GoTo ErrorHandle
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatusNew
                    '20080622处理Null数据
                    If Me.strPreOutCustomerNo.Length = 0 Then
                        strPreOutCustomerNo = G_objService.DB_GetSystemValue(21500)
                    End If
                    ' The flow number has to exist before GetInsertSQL runs, since the insert
                    ' writes it and SubMakeOrderBill receives it.
                    If strOutPreMainFlowNo.Length = 0 Then strOutPreMainFlowNo = G_objService.FL_GenerateFlowNo(1256, "")
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key; only a value above 0
                    ' counts as success.
                    lOutPreMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOutPreMainID > 0 Then
                        ' The insert has already written the old OrderBillID (-1 after ClearData),
                        ' so a newly made order bill is stored by a separate UPDATE. If
                        ' SubMakeOrderBill returns 0 or less, the row keeps the old value and the
                        ' save still reports True.
                        If lOrderBillID < 1 Then
                            lOrderBillID = SubMakeOrderBill(G_objService, 0, SysConst.SysOBLInnerType.OrderBillMMSOut, strWareHouseNo, strPreOutCustomerNo, strOutPreMainFlowNo, strCustomerCode)
                            If lOrderBillID > 0 Then G_objService.DB_ExecUpdateSQL("Update MMSOutPreMain Set OrderBillID=" & CStr(lOrderBillID) & " Where OutPreMainID=" & CStr(lOutPreMainID), False)
                        End If
                        lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                ' GetUpdateSQL targets the current lOutPreMainID and rewrites every column, not
                ' only the ones that changed.
                Case SysObjStatusConstants.ObjStatusChanged
                    strSQL = GetUpdateSQL
                    bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bResult Then
                        lObjStatus = SysObjStatusConstants.ObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.ObjStatusLoad
                    SaveToDB = True
                ' Covers Saved and any unknown status; no method here assigns Saved, though the
                ' ObjStatus setter can.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
ErrorHandle:
        ' The status is left as it was, so a failed update can be retried with the same call.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the plan with the given key, or the held one, after its items. The row is reloaded
    ''' into a separate instance, so the shipped and committed checks use the stored values, not
    ''' this object's fields.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String, bResult As Boolean
        On Error GoTo ErrorHandle
        If lKey < 0 Then lKey = Me.lOutPreMainID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim objOutPreMain As New MMSOutPreMain, objOutPreItem As MMSOutPreItem
            objOutPreMain.SetService(G_objService)
            If Not objOutPreMain.LoadFromDB(lKey) Then
                strErrorMsg = "删除数据错误!" & objOutPreMain.ErrorMessage
                Return False
            End If
            If objOutPreMain.OutMainID > 0 Then
                strErrorMsg = "已出库，不可删除!"
                Return False
            End If
            If objOutPreMain.PreCommitFlag > 0 Then
                strErrorMsg = "已库管审核，不可删除!"
                Return False
            End If
            ' Items are removed one at a time through MMSOutPreItem.Delete before the plan row. A
            ' failing item stops the loop: items deleted before it stay deleted, the plan row
            ' stays, and the failure goes to the debug log.
            objOutPreItem = New MMSOutPreItem
            objOutPreItem.SetService(G_objService)

            Dim rs As Recordset
            rs = G_objService.DB_ExecSelectSQL("Select OutPreItemID from MMSOutPreItem Where OutPreMainID=" & CStr(lKey), False)
            While Not rs.EOF
                If Not objOutPreItem.Delete(CInt(rs.Fields("OutPreItemID").Value)) Then
                    strErrorMsg = objOutPreItem.ErrorMessage
                    G_objService.Sys_WriteDebug("Delete_MMSOutPreMain_DeleteSubItems", "OutItemID=" & rs.Fields("OutPreItemID").Value & "  " & objOutPreItem.ErrorMessage)
                    Return False
                End If
                rs.MoveNext()
            End While

            ' The plan row goes last, only after every item delete succeeded.
            strSQL = "Delete From MMSOutPreMain Where OutPreMainID= " & CStr(lKey)
            bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
            If bResult Then
                lObjStatus = SysObjStatusConstants.ObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' ClearData resets this object even when lKey named a different row than the one it holds,
        ' so its fields and ID are lost either way.
        ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads one row into the fields through the SB_MyTrim, SB_MyVal and DB_MyDate helpers. It sets
    ''' neither the ID nor the status: LoadFromDB sets both, MakeAllocateAuto and MakeAllocateCancel
    ''' set only the ID, and MakeOutCommit sets neither.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTmp As ADODB.Recordset

        On Error GoTo ErrorHandle
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MMSOutPreMain Where OutPreMainID = " & CStr(lKey), False)
        ' A missing row returns False with no message; LoadFromDB then clears the object.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strOutPreMainCode = G_objService.SB_MyTrim(rsTmp.Fields("OutPreMainCode").Value)
        dtOutPreMainDate = G_objService.DB_MyDate(rsTmp.Fields("OutPreMainDate").Value)
        lOutPreMainQuantity = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainQuantity").Value)
        cOutPreMainAmount = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainAmount").Value)
        strOutPreMainNote = G_objService.SB_MyTrim(rsTmp.Fields("OutPreMainNote").Value)
        strOutPrePersonNo = G_objService.SB_MyTrim(rsTmp.Fields("OutPrePersonNo").Value)
        strDeparmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DeparmentNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsTmp.Fields("WareHouseNo").Value)
        strPreBuyerNo = G_objService.SB_MyTrim(rsTmp.Fields("PreBuyerNo").Value)
        lOutMainID = G_objService.SB_MyVal(rsTmp.Fields("OutMainID").Value)
        strOutPreMainFlowNo = G_objService.SB_MyTrim(rsTmp.Fields("OutPreMainFlowNo").Value)
        lOutPreMainPkgQty = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainPkgQty").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        lHBillID = G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        lPreCommitFlag = G_objService.SB_MyVal(rsTmp.Fields("PreCommitFlag").Value)
        dtPreCommitDate = G_objService.DB_MyDate(rsTmp.Fields("PreCommitDate").Value)
        strPreCommitPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("PreCommitPersonNo").Value)
        lPreConfirmFlag = G_objService.SB_MyVal(rsTmp.Fields("PreConfirmFlag").Value)
        dtPreConfirmDate = G_objService.DB_MyDate(rsTmp.Fields("PreConfirmDate").Value)
        strPreConfirmPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("PreConfirmPersonNo").Value)
        strPreOutCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("PreOutCustomerNo").Value)
        strCustomerContactor = G_objService.SB_MyTrim(rsTmp.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(rsTmp.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(rsTmp.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(rsTmp.Fields("CustomerEmail").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomerCode").Value)
        lOut1ID = G_objService.SB_MyVal(rsTmp.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rsTmp.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rsTmp.Fields("Out3ID").Value)
        ' The OutPreMainType column feeds lOutMainType, the field behind the OutPreMainType
        ' property.
        lOutMainType = G_objService.SB_MyVal(rsTmp.Fields("OutPreMainType").Value)
        rsTmp.Close()
        Exit Function
    ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' On error the recordset is closed only if it exists and is open, since the select itself
        ' may be what failed.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds an UPDATE of every column except the key. It uses the same column set that
    ''' GetInsertSQL writes and LoadDataFromDB reads, so a new column needs all three plus
    ''' ClearData. Strings go through SB_FormatSQLString inside single quotes, dates use the
    ''' yyyy-MM-dd HH:mm:ss pattern, and numbers are bare. For ID 42, quantity 5 and a cleared
    ''' commit date, the text holds "OutPreMainQuantity=5,", "PreCommitDate='1900-01-01 00:00:00',"
    ''' and ends with " Where OutPreMainID=42".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MMSOutPreMain Set "
        strSQL = strSQL & "OutPreMainCode='" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        strSQL = strSQL & "OutPreMainDate='" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutPreMainQuantity=" & CStr(lOutPreMainQuantity) & ","
        ' The Decimal is joined with & rather than CStr; both produce its string form.
        strSQL = strSQL & "OutPreMainAmount=" & cOutPreMainAmount & ","
        strSQL = strSQL & "OutPreMainNote='" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strSQL = strSQL & "OutPrePersonNo='" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strSQL = strSQL & "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "PreBuyerNo='" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strSQL = strSQL & "OutMainID=" & CStr(lOutMainID) & ","
        strSQL = strSQL & "OutPreMainFlowNo='" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strSQL = strSQL & "OutPreMainPkgQty=" & CStr(lOutPreMainPkgQty) & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "PreCommitFlag=" & CStr(lPreCommitFlag) & ","
        strSQL = strSQL & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "PreConfirmFlag=" & CStr(lPreConfirmFlag) & ","
        strSQL = strSQL & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "PreOutCustomerNo='" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "Out1ID=" & CStr(lOut1ID) & ","
        strSQL = strSQL & "Out2ID=" & CStr(lOut2ID) & ","
        strSQL = strSQL & "Out3ID=" & CStr(lOut3ID) & ","
        ' The last column has no trailing comma, so the Where clause can follow directly.
        strSQL = strSQL & "OutPreMainType=" & CStr(lOutMainType) & ""
        strSQL = strSQL & " Where OutPreMainID=" & CStr(lOutPreMainID)
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order. The key is left out because
    ''' the database assigns it and DB_GetInsertID reads it back. Numbers are joined straight onto
    ''' the text, so OutMainID -1 and HBillID -1 from ClearData go in as -1.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MMSOutPreMain ("
        strSQL = strSQL & "OutPreMainCode,"
        strSQL = strSQL & "OutPreMainDate,"
        strSQL = strSQL & "OutPreMainQuantity,"
        strSQL = strSQL & "OutPreMainAmount,"
        strSQL = strSQL & "OutPreMainNote,"
        strSQL = strSQL & "OutPrePersonNo,"
        strSQL = strSQL & "DeparmentNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "PreBuyerNo,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreMainFlowNo,"
        strSQL = strSQL & "OutPreMainPkgQty,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "PreCommitFlag,"
        strSQL = strSQL & "PreCommitDate,"
        strSQL = strSQL & "PreCommitPersonNo,"
        strSQL = strSQL & "PreConfirmFlag,"
        strSQL = strSQL & "PreConfirmDate,"
        strSQL = strSQL & "PreConfirmPersonNo,"
        strSQL = strSQL & "PreOutCustomerNo,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "OutPreMainType"
        ' The value list below mirrors the column list above one for one.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOutPreMainQuantity & ","
        strSQL = strSQL & cOutPreMainAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strSQL = strSQL & lOutPreMainPkgQty & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lPreCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & lPreConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & ","
        strSQL = strSQL & lOutMainType & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its empty value: IDs -1, counts, amount, type and flags 0, strings "",
    ''' dates 1900-01-01, and status New so the next SaveToDB inserts. LoadFromDB calls it on
    ''' failure and Delete after success.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjStatusNew
        lOutPreMainID = -1
        strOutPreMainCode = ""
        ' The string literal converts to a Date at run time.
        dtOutPreMainDate = "1900-01-01"
        lOutPreMainQuantity = 0
        cOutPreMainAmount = 0
        strOutPreMainNote = ""
        strOutPrePersonNo = ""
        strDeparmentNo = ""
        strWareHouseNo = ""
        strPreBuyerNo = ""
        lOutMainID = -1
        strOutPreMainFlowNo = ""
        lOutPreMainPkgQty = 0
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        lHBillID = -1
        lOrderBillID = -1
        lPreCommitFlag = 0
        dtPreCommitDate = "1900-01-01"
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = "1900-01-01"
        strPreConfirmPersonNo = ""
        strPreOutCustomerNo = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strCustomerCode = ""
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOutMainType = 0
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Load moves, to Changed; New stays New so edits before the first save are still
    ''' inserted, and Changed and Saved stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStatusNew
            Case SysObjStatusConstants.ObjStatusLoad
                lObjStatus = SysObjStatusConstants.ObjStatusChanged
            Case SysObjStatusConstants.ObjStatusChanged
            Case SysObjStatusConstants.ObjStatusSaved
            Case Else
        End Select
    End Sub

#Region "      定单正式出库生成"
    ''' <summary>
    ''' 根据出库计划生成出库单
    ''' </summary>
    Public Function MakeToOutMain(ByVal lMyOutPreMainID As Integer) As Boolean
        ' Turns plan lMyOutPreMainID into an outbound record. In order: reload it, refuse if
        ' already shipped, recompute each item's ReadyItemQty, refuse unless every item is fully
        ' allocated, refresh the stock counters of the inbound items it uses, refuse if any
        ' allocation exceeds remaining stock, then save an MMSOutMain and one MMSOutItem per
        ' allocation row. The checks run before anything is created, so a refused plan gets no
        ' outbound record, though the recomputed counters stay.
        Dim objOutMain As MMSOutMain, rsTmp As ADODB.Recordset, strSQL As String, strItems As String
        Dim objOutItem As MMSOutItem, rsItem As ADODB.Recordset
        If Not LoadFromDB(lMyOutPreMainID) Then Return False
        If lOutMainID > 0 Then
            strErrorMsg = "此定单已出库，不可进行出库处理!"
            Return False
        End If
        ' ReadyItemQty becomes the sum of the item's MMSOutPreItemDtl quantities, 0 when it has
        ' none, so the next check sees current allocations rather than a stored total.
        strSQL = "Update MMSOutPreItem Set ReadyItemQty=(Select ISNULL(SUM(PreItemDtlQty),0) From MMSOutPreItemDtl Where OutPreItemID=MMSOutPreItem.OutPreItemID) Where MMSOutPreItem.OutPreMainID=" & CStr(lMyOutPreMainID)
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        '检查待出库数量是否已全部安排完成
        strSQL = "Select OutPreItemID,OutPreItemQty,ReadyItemQty from MMSOutPreItem Where OutPreItemQty!=ReadyItemQty And (OutPreMainID=" & CStr(lMyOutPreMainID) & ")"
        ' Any item whose planned quantity differs from its allocated quantity stops the run.
        ' Example: OutPreItemQty 10 with detail rows of 6 and 4 gives ReadyItemQty 10 and passes;
        ' with only the 6 it gives 6 and is refused.
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "未配货完成，不可操作!"
            Return False
        End If

        '更新库存出库数量
        strSQL = "Update MMSInItem Set InItemOutQty=(Select ISNULL(SUM(OutItemQty),0) From MMSOutItem Where InItemID=MMSInItem.InItemID),"
        strSQL = strSQL & "InItemAllocQty=(Select ISNULL(SUM(PreItemDtlQty),0) From MMSOutPreItem,MMSOutPreItemDtl Where MMSOutPreItem.OutPreItemID=MMSOutPreItemDtl.OutPreItemID And MMSOutPreItemDtl.InItemID=MMSInItem.InItemID)"
        strSQL = strSQL & " Where InItemID IN (Select InItemID From MMSOutPreItem,MMSOutPreItemDtl Where MMSOutPreItem.OutPreItemID=MMSOutPreItemDtl.OutPreItemID And (MMSOutPreItem.OutPreMainID=" & CStr(lMyOutPreMainID) & "))"
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        '检测库存
        strSQL = "Select OutPreItemDtlID,InItemQty,MMSInItem.InItemID,InItemQty,InItemOutQty,InItemAllocQty,PreItemDtlQty  From MMSOutPreItem,MMSOutPreItemDtl,MMSInItem "
        strSQL = strSQL & " Where MMSOutPreItem.OutPreItemID = MMSOutPreItemDtl.OutPreItemID"
        strSQL = strSQL & " And MMSOutPreItemDtl.InItemID=MMSInItem.InItemID"
        strSQL = strSQL & " And (MMSOutPreItem.OutPreMainID=" & CStr(lMyOutPreMainID) & ")"
        strSQL = strSQL & " And (InItemQty-InItemOutQty)<PreItemDtlQty"
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTmp.EOF Then
            strErrorMsg = "库存错误，不可操作!"
            strItems = "OutPreMainID=" & CStr(lMyOutPreMainID) & "  "
            While Not rsTmp.EOF
                ' The value labelled AllocQty in the log is the row's PreItemDtlQty, not
                ' InItemAllocQty.
                strItems = strItems & "InItemID=" & G_objService.SB_MyTrim(rsTmp.Fields("InItemID").Value) & " InQty=" & G_objService.SB_MyTrim(rsTmp.Fields("InItemQty").Value) _
                    & " OutQty=" & G_objService.SB_MyTrim(rsTmp.Fields("InItemOutQty").Value) & " AllocQty=" & G_objService.SB_MyTrim(rsTmp.Fields("PreItemDtlQty").Value) & vbCrLf
                rsTmp.MoveNext()
            End While
            G_objService.Sys_WriteDebug("进销存严重错误", strItems)
            Return False
        End If

        ' The header copies the plan's code, department, buyer, customer, warehouse, contact
        ' fields, order bill, HBillID and type; both dates are Now, and both person numbers come
        ' from LG_GetParaStr(101).
        objOutMain = New MMSOutMain
        objOutMain.SetService(G_objService)
        objOutMain.OutMainDate = Now
        objOutMain.OutMainCode = strOutPreMainCode
        objOutMain.OutPersonNo = G_objService.LG_GetParaStr(101)
        objOutMain.DepartmentNo = strDeparmentNo
        objOutMain.BuyerNo = strPreBuyerNo
        objOutMain.OutCustomerNo = strPreOutCustomerNo
        objOutMain.WareHouseNo = strWareHouseNo
        objOutMain.MakingDate = Now
        objOutMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOutMain.CustomerTel = strCustomerTel
        objOutMain.CustomerFax = strCustomerFax
        objOutMain.CustomerEmail = strCustomerEmail
        objOutMain.CustomerContactor = strCustomerContactor
        objOutMain.CustomerCode = strCustomerCode
        objOutMain.OrderBillID = Me.lOrderBillID
        objOutMain.HBillID = Me.lHBillID
        objOutMain.OutMainType = Me.lOutMainType

        If objOutMain.SaveToDB() Then
            ' The link is stored in the database before any item is made; this object's lOutMainID
            ' is set only after every item has saved.
            strSQL = "Update MMSOutPreMain Set OutMainID=" & CStr(objOutMain.OutMainID) & " Where OutPreMainID=" & lMyOutPreMainID.ToString
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            '生成OutItem
            objOutItem = New MMSOutItem
            objOutItem.SetService(G_objService)
            ' The join yields one row per allocation detail, so an item allocated from two inbound
            ' items produces two MMSOutItem rows. Quantity comes from the detail row, price and
            ' the other attributes from the item.
            rsItem = G_objService.DB_ExecSelectSQL("Select * From MMSOutPreItem,MMSOutPreItemDtl Where MMSOutPreItem.OutPreItemID=MMSOutPreItemDtl.OutPreItemID And MMSOutPreItem.OutPreMainID=" & lMyOutPreMainID.ToString, False)
            While Not rsItem.EOF
                ' One MMSOutItem object is reused and cleared before each row.
                objOutItem.ClearData(False)
                objOutItem.OutMainID = objOutMain.OutMainID
                objOutItem.OutPreItemID = G_objService.SB_MyVal(rsItem.Fields("OutPreItemID").Value)
                objOutItem.InItemID = G_objService.SB_MyVal(rsItem.Fields("InItemID").Value)
                objOutItem.OutItemType = G_objService.SB_MyVal(rsItem.Fields("OutPreItemTye").Value)
                objOutItem.OutItemCargoNo = G_objService.SB_MyTrim(rsItem.Fields("OutPreItemCargoNo").Value)
                objOutItem.OutItemColor = G_objService.SB_MyTrim(rsItem.Fields("OutPreItemColor").Value)
                objOutItem.OutItemQty = G_objService.SB_MyVal(rsItem.Fields("PreItemDtlQty").Value)
                objOutItem.OutItemPri = G_objService.SB_MyVal(rsItem.Fields("OutPreItemPri").Value)
                ' Amount is price times quantity, for example 2.5 × 4 = 10.
                objOutItem.OutItemAmount = objOutItem.OutItemPri * objOutItem.OutItemQty
                objOutItem.OutItemPackge = G_objService.SB_MyTrim(rsItem.Fields("OutPreItemPackge").Value)
                ' On a failed item the header is deleted through MMSOutMain.Delete and the plan's
                ' link is reset to -1, so the plan reads as unshipped again.
                If Not objOutItem.SaveToDB(-1) Then
                    strErrorMsg = "生成OutItem错误!"
                    objOutMain.Delete(objOutMain.OutMainID)
                    G_objService.DB_ExecUpdateSQL("Update MMSOutPreMain Set OutMainID=-1 Where OutPreMainID=" & lMyOutPreMainID.ToString, False)
                    Return False
                End If
                rsItem.MoveNext()
            End While
            Me.lOutMainID = objOutMain.OutMainID
            Return True
        Else
            ' No items exist yet at this point, and the plan's link has not been written.
            strErrorMsg = "生成OutMain错误!" & objOutMain.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' 检查Total
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' A separate instance is loaded only to confirm the row exists. One UPDATE then sets
        ' quantity, package count and amount from sums over the plan's items, 0 each when there
        ' are none. Example: items with quantities 3 and 7 and amounts 30 and 70 give 10 and 100.
        ' This object's fields are not refreshed, and nothing is reported back.
        Dim objOutPReMain As New MMSOutPreMain, strSQL As String
        objOutPReMain.SetService(G_objService)
        If objOutPReMain.LoadFromDB(lKeyID) Then
            strSQL = "Update MMSOutPreMain Set OutPreMainQuantity=(Select ISNULL(SUM(OutPreItemQty), 0) From MMSOutPreItem Where MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID),"
            strSQL = strSQL & "OutPreMainPkgQty=(Select ISNULL(SUM(OutPrePackageQty), 0) From MMSOutPreItem Where MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID),"
            strSQL = strSQL & "OutPreMainAmount=(Select ISNULL(SUM(OutPreItemAmount), 0) From MMSOutPreItem Where  MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID)"
            strSQL = strSQL & " Where MMSOutPreMain.OutPreMainID=" & CStr(lKeyID)
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    ''' <summary>
    ''' 批量配货
    ''' </summary>
    ''' <param name="lType">1:重新配货，2:初始
    ''' 初次配货，自动分配所有出库货物，生成OUTPRTINITEMDTL数据
    ''' 追加配货，给尚未分配足的货物追加分配OUTPRTINITEMDTL数据</param>
    Public Function MakeAllocateAuto(ByVal lType As Integer, ByVal lKeyID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean
        ' Loads the plan into this object and refuses when the warehouse or customer is empty, the
        ' plan is shipped, or it has no items. It then calls MakeItemAllocateAuto for each item
        ' still short of its quantity, passing lType, strAttSQL and strOrderBy through unchanged.
        Dim bFlag As Boolean, objOutPreItem As MMSOutPreItem, rsItems As ADODB.Recordset, strSQL As String
        bFlag = LoadDataFromDB(lKeyID)
        If Not bFlag Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' LoadDataFromDB does not set the key, so it is set here; the status is left as it was.
        lOutPreMainID = lKeyID
        If Me.strWareHouseNo.Length = 0 Or Me.strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划仓库和委托客户不能为空，请检查！"
            Return False
        End If

        ' The result starts True and any item failure flips it to False without stopping the loop;
        ' messages are joined with "<BR>" so every failed item is reported.
        MakeAllocateAuto = True
        strErrorMsg = ""
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可自动配货！"
            Return False
        End If

        '若该订单下没有货物，则弹出提示
        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        rsItems = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsItems.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可自动配货！"
            Return False
        End If

        objOutPreItem = New MMSOutPreItem
        objOutPreItem.SetService(G_objService)
        ' Only items with an outstanding quantity, judged by the stored ReadyItemQty, are sent.
        ' Example: 10 planned and 6 ready gives 4 > 0 and is included; 10 and 10 is skipped.
        rsItems = G_objService.DB_ExecSelectSQL("Select OutPreItemID From MMSOutPreItem Where (MMSOutPreItem.OutPreMainID=" & lKeyID & ") And (OutPreItemQty-ReadyItemQty)>0", False)
        While Not rsItems.EOF
            objOutPreItem.ClearData(False)
            If Not objOutPreItem.MakeItemAllocateAuto(lType, CInt(rsItems.Fields("OutPreItemID").Value), strAttSQL, strOrderBy) Then
                strErrorMsg = strErrorMsg & objOutPreItem.ErrorMessage & "<BR>"
                MakeAllocateAuto = False
            End If
            rsItems.MoveNext()
        End While
        Return MakeAllocateAuto
    End Function

    ''' <summary>
    ''' 批量取消配货
    ''' </summary>
    Public Function MakeAllocateCancel(ByVal lKeyID As Integer) As Boolean
        ' Loads the plan, refuses if it is shipped, then cancels allocation on every item of the
        ' plan, without the outstanding-quantity filter used by MakeAllocateAuto; cancels done on
        ' earlier items remain when a later one fails.
        Dim bFlag As Boolean, objOutPreItem As MMSOutPreItem, rsItems As ADODB.Recordset, strSQL As String
        bFlag = LoadDataFromDB(lKeyID)
        If Not bFlag Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID

        If Me.lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可取消配货！"
            Return False
        End If

        objOutPreItem = New MMSOutPreItem
        objOutPreItem.SetService(G_objService)

        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        rsItems = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not rsItems.EOF
            objOutPreItem.ClearData(False)
            ' A failed item cancel stops here and reports the item's message.
            If Not objOutPreItem.MakeItemAllocateCancel(CInt(rsItems.Fields("OutPreItemID").Value)) Then
                strErrorMsg = objOutPreItem.ErrorMessage
                Return False
            End If
            rsItems.MoveNext()
        End While

        Return True
    End Function

    ''' <summary>
    ''' Removes the outbound record a plan points to through MMSOutMain.Delete, using a separate
    ''' instance so this object's fields stay unchanged. A plan with OutMainID below 1 is refused.
    ''' This method itself writes nothing to the plan row.
    ''' </summary>
    Public Function MakeToOutMainCancel(ByVal lMyOutPreMainID As Integer) As Boolean
        Dim objOutMain As MMSOutMain, objOutPreMain As New MMSOutPreMain
        objOutPreMain.SetService(G_objService)
        If objOutPreMain.LoadFromDB(lMyOutPreMainID) Then
            If objOutPreMain.OutMainID < 1 Then
                strErrorMsg = "未出库，不可操作!"
                Return False
            End If
            objOutMain = New MMSOutMain
            objOutMain.SetService(G_objService)
            If Not objOutMain.Delete(objOutPreMain.OutMainID) Then
                strErrorMsg = "删除OutMain错误!" & objOutMain.ErrorMessage
                Return False
            End If
            Return True
        Else
            strErrorMsg = "装载OutPreMain错误!" & objOutPreMain.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' 定单确认出库
    ''' 检查：
    ''' 1、出库货物是否与出库信息相符
    ''' 2、出库日期、时间，操作人员
    ''' 3、客户信息
    ''' 处理：
    ''' 1、对应的出库计划信息更新为已确认出库
    ''' 2、库存中实际出库数量增加
    ''' 3、待出库数量更新
    ''' 第二步处理替代
    ''' </summary>
    Public Function MakeOutCommit(ByVal lKeyID As Integer) As Boolean
        ' Loads into this object with LoadDataFromDB, which sets neither key nor status. The
        ' checks run in order: warehouse and customer present, not yet committed, not shipped, at
        ' least one item; only then is the flag set.
        Dim rsTmp As ADODB.Recordset, strSQL As String
        If Not LoadDataFromDB(lKeyID) Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If

        If Me.strWareHouseNo.Length = 0 Or Me.strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库客户和仓库信息不能为空，请检查！"
            Return False
        End If

        If lPreCommitFlag > 0 Then
            strErrorMsg = "该订单已库管确认，不可重复进行操作！"
            Return False
        End If
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可操作！"
            Return False
        End If

        '若该入库信息下没有货物，则弹出提示
        strSQL = "SELECT OutPreItemID FROM MMSOutPreItem WHERE OutPreMainID=" & lKeyID
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsTmp.EOF Then
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            Return False
        End If
        ' Sets the flag to 1 with the database server's GETDATE() and the person number from
        ' LG_GetParaStr(101), passed through SB_FormatSQLString; the lPreCommitFlag held here is
        ' not updated.
        strSQL = "Update MMSOutPreMain Set PreCommitFlag=1,PreCommitDate=GETDATE()," & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where OutPreMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' The log entry records the N->Y change with this plan's OrderBillID and key. If the
            ' UPDATE fails, the function reaches its end and returns Boolean's default False with
            ' no message set here.
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_OutPreMain, "出库库管确认(CommitFlag) N->Y", lOrderBillID, -1, -1, lKeyID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If
    End Function

    ''' <summary>
    ''' 定单取消确认出库
    ''' 检查：
    ''' 1、是否已正式出库
    ''' 处理：
    ''' 2、对应的出库计划信息更新为未确认出库
    ''' </summary>
    Public Function MakeOutCommitCancel(ByVal lKeyID As Integer) As Boolean
        ' Reloads the plan into a separate instance and refuses when the flag is already 0 or the
        ' plan is shipped. It then resets flag, date and person to the ClearData values 0,
        ' 1900-01-01 and "".
        Dim objOutPreMain As New MMSOutPreMain, strSQL As String
        objOutPreMain.SetService(G_objService)
        If Not objOutPreMain.LoadFromDB(lKeyID) Then
            strErrorMsg = "OutPreMainID装载数据错误!"
            Return False
        End If
        If objOutPreMain.PreCommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            Return False
        End If
        If objOutPreMain.OutMainID > 0 Then
            strErrorMsg = "已经出库完成，不可操作！"
            Return False
        End If
        strSQL = "Update MMSOutPreMain Set PreCommitFlag=0,PreCommitDate='1900-01-01',PreCommitPersonNo=''" & " Where OutPreMainID=" & CStr(lKeyID)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' Logs the Y->N change with the loaded OrderBillID; on failure the service's own error
            ' message replaces this object's.
            G_MakeLogWMS(G_objService, SysLogType.Log_MMS_OutPreMain, "出库库管确认(CommitFlag) Y->N", objOutPreMain.OrderBillID, -1, -1, lKeyID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If
    End Function

#End Region

End Class
