' Maps one row of the MyStoreInMain table, keyed by MyInMainID, onto an object whose fields mirror
' its columns, and reads, inserts, updates and deletes that row through the shared G_objService.
' lObjStatus decides what SaveToDB does: new or cleared objects are Created and get an INSERT,
' loaded rows are Saved and get no write, and a change made through a property setter moves Saved
' to Saving so the next save issues an UPDATE. SetService, or some other assignment of
' G_objService, must give a connected service before any load, save or delete, since each of them
' calls it directly. Failures return False and append text to strErrorMsg, which callers read
' through ErrorMessage. Delete checks first that no stock from the receipt has gone out, and
' CaculateTotalFee recomputes VendorFee in the database from the receipt's item rows.
Imports CalvoBex
Imports ADODB

Public Class MyStoreInMain
    ''' <summary>
    ''' Drives SaveToDB: Created inserts, Saving updates, Saved writes nothing. It is set to Created
    ''' by ClearData, to Saved by a successful load or save, and moved from Saved to Saving by
    ''' ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The error handlers append to this text and ClearData does not reset it, so after several
    ''' failures it can hold messages from more than one call.
    ''' </summary>
    Private strErrorMsg As String              '保存最后的错误信息
    '主信息类的属性
    Private lMyInMainID As Integer
    Private strStoreCode As String    '入库编号
    Private dtMakingDate As Date    '制单日期
    Private strMakingPersonNo As String     '制单人员编号
    Private dtStoreDate As Date    '入库日期
    Private strStoreTime As String     '入库时间
    Private strStorePersonNo As String    '入库人员编号
    Private strDepartmentNo As String    '部门编号
    Private lStoreQuantity As Integer     '入库数量
    Private strStorePackage As String     '入库包装
    Private strStorePackageNo As String     '入库包装编号
    Private lStoreStatus As Integer     '入库状态
    Private strStoreDescrption As String     '入库描述
    Private strStoreCargoNo As String     '入库货位编号
    Private strStoreCargoName As String     '入库货位名称
    Private strStoreNote As String     '入库备注
    Private strStoreBadNote As String     '入库损坏说明
    Private lStoreRestQty As Integer     '入库剩余数量
    Private lCommitFlag As Integer     '提交标志
    Private dtCommitDate As Date    '提交日期
    Private strCommitPersonNo As String     '提交人员编号
    Private lConfirmFlag As Integer     '确认标志
    Private dtConfirmDate As Date    '确认日期
    Private strConfirmPersonNo As String     '确认人员编号
    Private strVendorNo As String     '供货商编号
    ''' <summary>
    ''' CaculateTotalFee writes the VendorFee column directly in the database and does not change
    ''' this field, so a later UPDATE from this object writes this field's older value back over the
    ''' computed total.
    ''' </summary>
    Private cVendorFee As Decimal     '供货商费用
    Private strWareHouseNo As String     '仓库编号

    ''' <summary>
    ''' A new object starts in the Created state with the defaults from ClearData, so a save without
    ''' a load inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Sets G_objService only when the given service reports a connection; otherwise the service
    ''' already in use stays and False is returned. Every database call in this class goes through
    ''' G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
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
            ' Lets the caller force the state directly; for example, setting Created on a loaded
            ' object makes the next SaveToDB insert a new row instead of updating.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing the ID of a
    ''' Saved object does not make SaveToDB write. On a Saving object, the UPDATE then targets the
    ''' new ID.
    ''' </summary>
    Public Property MyInMainID() As Integer
        Get
            Return lMyInMainID
        End Get
        Set(ByVal Value As Integer)
            lMyInMainID = Value
        End Set
    End Property
    Public Property StoreCode() As String
        Get
            Return strStoreCode
        End Get
        Set(ByVal Value As String)
            ' Each setter below follows this pattern: the state changes only on a real change in
            ' value. Assigning the value already held leaves a Saved object Saved. For strings, VB
            ' treats Nothing and "" as equal here.
            If strStoreCode <> Value Then
                strStoreCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date setters compare the full Date value, time part included, but saves keep only
            ' the yyyy-MM-dd part, so a change in the time alone still marks the object Saving.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property StoreDate() As Date
        Get
            Return dtStoreDate
        End Get
        Set(ByVal Value As Date)
            If dtStoreDate <> Value Then
                dtStoreDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreTime() As String
        Get
            Return strStoreTime
        End Get
        Set(ByVal Value As String)
            If strStoreTime <> Value Then
                strStoreTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StorePersonNo() As String
        Get
            Return strStorePersonNo
        End Get
        Set(ByVal Value As String)
            If strStorePersonNo <> Value Then
                strStorePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreQuantity() As Integer
        Get
            Return lStoreQuantity
        End Get
        Set(ByVal Value As Integer)
            If lStoreQuantity <> Value Then
                lStoreQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StorePackage() As String
        Get
            Return strStorePackage
        End Get
        Set(ByVal Value As String)
            If strStorePackage <> Value Then
                strStorePackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StorePackageNo() As String
        Get
            Return strStorePackageNo
        End Get
        Set(ByVal Value As String)
            If strStorePackageNo <> Value Then
                strStorePackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreStatus() As Integer
        Get
            Return lStoreStatus
        End Get
        Set(ByVal Value As Integer)
            If lStoreStatus <> Value Then
                lStoreStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreDescrption() As String
        Get
            Return strStoreDescrption
        End Get
        Set(ByVal Value As String)
            If strStoreDescrption <> Value Then
                strStoreDescrption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreCargoNo() As String
        Get
            Return strStoreCargoNo
        End Get
        Set(ByVal Value As String)
            If strStoreCargoNo <> Value Then
                strStoreCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreCargoName() As String
        Get
            Return strStoreCargoName
        End Get
        Set(ByVal Value As String)
            If strStoreCargoName <> Value Then
                strStoreCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreNote() As String
        Get
            Return strStoreNote
        End Get
        Set(ByVal Value As String)
            If strStoreNote <> Value Then
                strStoreNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreBadNote() As String
        Get
            Return strStoreBadNote
        End Get
        Set(ByVal Value As String)
            If strStoreBadNote <> Value Then
                strStoreBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StoreRestQty() As Integer
        Get
            Return lStoreRestQty
        End Get
        Set(ByVal Value As Integer)
            If lStoreRestQty <> Value Then
                lStoreRestQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VendorNo() As String
        Get
            Return strVendorNo
        End Get
        Set(ByVal Value As String)
            If strVendorNo <> Value Then
                strVendorNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VendorFee() As Decimal
        Get
            Return cVendorFee
        End Get
        Set(ByVal Value As Decimal)
            If cVendorFee <> Value Then
                cVendorFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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

    '装载操作:上层程序调用时,主要传装载的关键值ID,同时返回成功失败表示
    '从数据实体及相关实体中取得信息存入主信息类和相关的对象集合.成功返回true,失败返回false
    '并将错误信息记录在strErrorMsg中
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        Dim bResult As Boolean

        On Error GoTo lErrorHandle

        If lKey < 0 Then lKey = lMyInMainID
        If lKey < 0 Then
            Return False
        End If

        bResult = False
        ' A missing connection and a missing row both go to the handler, so any failure leaves the
        ' object cleared.
        If G_objService.DB_IsConnect() Then
            '从数据库载入主信息
            If LoadDataFromDB(lKey) Then
                lMyInMainID = lKey
                bResult = True
            Else
                ' No text is added on this path for a missing row. The handler appends only the
                ' text of any pending runtime error.
                GoTo lErrorHandle
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If
        ' Marks the fresh copy as matching the database, so a later setter change moves it to
        ' Saving and a save without changes writes nothing.
        lObjStatus = SysConst.SysObjStatusConstants.Saved
        Return bResult

lErrorHandle:
        ' ClearData resets the ID to -1 and the state to Created, so a failed load leaves a blank
        ' new object rather than a mix of old and partly read fields.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ' 拷贝操作:上层程序调用的主要形式.传入要拷贝的ID,成功返回TRUE.
    '取回结果后,上层程序可以更新和保存,而后产生新的ID,执行保存操作后就形成一个新的数据实体.
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        ' Uses the same key rule as LoadFromDB: -1 means the current ID, and a negative result
        ' returns False.
        If lKey < 0 Then lKey = lMyInMainID
        If lKey < 0 Then
            Return False
        Else
            ' An unchanged loaded record is reused without rereading it. Its ID is cleared so
            ' that SaveToDB inserts it as a new receipt. A record with unsaved edits is
            ' in the Saving state, does not match here, and is reloaded, so those edits are
            ' lost.
            If lKey = lMyInMainID And lObjStatus = SysConst.SysObjStatusConstants.Saved Then
                lMyInMainID = -1
                strStoreCode = ""
                lObjStatus = SysConst.SysObjStatusConstants.Created
                Return True
            Else
                ' On failure, LoadFromDB has already cleared the object, so the previous contents
                ' are gone even though False is returned.
                If LoadFromDB(lKey) Then
                    lMyInMainID = -1
                    strStoreCode = ""
                    lObjStatus = SysConst.SysObjStatusConstants.Created
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    '保存操作.这是一个磁盘写操作,它将影响到
    '数据库记录.成功返回True,失败返回False
    Public Function SaveToDB() As Boolean
        Dim strSQL As String    '装载SQL命令
        Dim bResult As Boolean

        On Error GoTo lErrorHandle

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Created     '新增状态
                    '获取流水号
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. Only a value above
                    ' zero counts as success. On failure, lMyInMainID keeps whatever was returned
                    ' and the state stays Created, so a retry inserts again.
                    lMyInMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMyInMainID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Saved
                        bResult = True
                        '日志FOR ADD
                        ExecProcedure(80, 0, lMyInMainID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo lErrorHandle
                    End If
                Case SysConst.SysObjStatusConstants.Saving      '修改状态
                    ' The UPDATE rewrites every column from the current fields and selects the row
                    ' by lMyInMainID, so the ID must be the key of the loaded row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Saved
                        bResult = True
                        '日志FOR UPDATE
                        ExecProcedure(80, 1, lMyInMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo lErrorHandle
                    End If
                ' A Saved object needs no write, so calling SaveToDB again after a success returns
                ' True without touching the database.
                Case SysConst.SysObjStatusConstants.Saved        '已经保存过的对象,不再保存
                    bResult = True
                ' Covers EOF and any other value, which cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo lErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If

        Return bResult

lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '删除操作.删除当前对象的数据实体(数据库中的一条记录及相关信息)
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        Dim strSQL As String    '装载SQL命令
        Dim bResult As Boolean

        On Error GoTo lErrorHandle

        ' Uses the same key rule as the load functions, but a negative key also sets a message
        ' before returning False.
        If lKey < 0 Then lKey = lMyInMainID
        If lKey < 0 Then
            bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If

        bResult = False
        If G_objService.DB_IsConnect() Then
            '保存数据对象前先检查是否可以删除
            If Not DataCheckDelete(lKey) Then
                Return False
            End If
            ' Only the main row is deleted here; no statement in this method touches the item
            ' rows.
            strSQL = "Delete From MyStoreInMain Where MyInMainID= " & lKey
            '日志FOR DELETE
            ExecProcedure(80, 2, lMyInMainID, 0, "", "")
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below resets the state and all fields anyway, so after a successful
                ' delete the object is a blank new record with ID -1.
                lObjStatus = SysConst.SysObjStatusConstants.Created
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo lErrorHandle
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo lErrorHandle
        End If

        ClearData(False)
        Return bResult

lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '从数据库中取数据
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo lErrorHandle

        Dim rsTmp As Recordset

        ' The key is concatenated into the SELECT as a number. At most the first matching row is
        ' read.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MyStoreInMain Where MyInMainID = " & lKey, False)

        With rsTmp
            ' No row means the function returns its default False without a message; the caller
            ' treats that as a load failure.
            If .EOF Then
                .Close()
                Exit Function
            End If

            ' The result is set to True before the fields are read. If a read raises an error, the
            ' handler returns False instead, and LoadFromDB then clears the partly filled fields.
            LoadDataFromDB = True

            ' Text columns go through SB_MyTrim, dates through DB_MyDate and numbers through
            ' SB_MyVal before assignment, so column values are converted by the service rather
            ' than assigned raw.
            strStoreCode = G_objService.SB_MyTrim(.Fields("StoreCode").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            dtStoreDate = G_objService.DB_MyDate(.Fields("StoreDate").Value)
            strStoreTime = G_objService.SB_MyTrim(.Fields("StoreTime").Value)
            strStorePersonNo = G_objService.SB_MyTrim(.Fields("StorePersonNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
            lStoreQuantity = G_objService.SB_MyVal(.Fields("StoreQuantity").Value)
            strStorePackage = G_objService.SB_MyTrim(.Fields("StorePackage").Value)
            strStorePackageNo = G_objService.SB_MyTrim(.Fields("StorePackageNo").Value)
            lStoreStatus = G_objService.SB_MyVal(.Fields("StoreStatus").Value)
            strStoreDescrption = G_objService.SB_MyTrim(.Fields("StoreDescrption").Value)
            strStoreCargoNo = G_objService.SB_MyTrim(.Fields("StoreCargoNo").Value)
            strStoreCargoName = G_objService.SB_MyTrim(.Fields("StoreCargoName").Value)
            strStoreNote = G_objService.SB_MyTrim(.Fields("StoreNote").Value)
            strStoreBadNote = G_objService.SB_MyTrim(.Fields("StoreBadNote").Value)
            lStoreRestQty = G_objService.SB_MyVal(.Fields("StoreRestQty").Value)
            lCommitFlag = G_objService.SB_MyVal(.Fields("CommitFlag").Value)
            dtCommitDate = G_objService.DB_MyDate(.Fields("CommitDate").Value)
            strCommitPersonNo = G_objService.SB_MyTrim(.Fields("CommitPersonNo").Value)
            lConfirmFlag = G_objService.SB_MyVal(.Fields("ConfirmFlag").Value)
            dtConfirmDate = G_objService.DB_MyDate(.Fields("ConfirmDate").Value)
            strConfirmPersonNo = G_objService.SB_MyTrim(.Fields("ConfirmPersonNo").Value)
            strVendorNo = G_objService.SB_MyTrim(.Fields("VendorNo").Value)
            cVendorFee = G_objService.SB_MyVal(.Fields("VendorFee").Value)
            strWareHouseNo = G_objService.SB_MyTrim(.Fields("WareHouseNo").Value)
            .Close()
        End With

        Exit Function

lErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was created and is still open, since an error can occur
        ' before the SELECT returns or after Close.
        If rsTmp IsNot Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function
    '获取更新命令SQL
    Private Function GetUpdateSQL() As String
        Dim strSQL As String    '装载SQL命令

        ' Builds one UPDATE that sets every column except MyInMainID from the fields. It must stay
        ' in step with GetInsertSQL, LoadDataFromDB and ClearData when a column is added.
        strSQL = "Update MyStoreInMain Set "
        ' Text values pass through SB_FormatSQLString and are then wrapped in single quotes.
        strSQL = strSQL & "StoreCode='" & G_objService.SB_FormatSQLString(strStoreCode) & "',"
        ' Dates are written as quoted yyyy-MM-dd text, so any time of day is dropped. The
        ' ClearData default becomes '1900-01-01'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "StoreDate='" & Format(dtStoreDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "StoreTime='" & G_objService.SB_FormatSQLString(strStoreTime) & "',"
        strSQL = strSQL & "StorePersonNo='" & G_objService.SB_FormatSQLString(strStorePersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' Integer and Decimal values are concatenated without quotes.
        strSQL = strSQL & "StoreQuantity=" & lStoreQuantity & ","
        strSQL = strSQL & "StorePackage='" & G_objService.SB_FormatSQLString(strStorePackage) & "',"
        strSQL = strSQL & "StorePackageNo='" & G_objService.SB_FormatSQLString(strStorePackageNo) & "',"
        strSQL = strSQL & "StoreStatus=" & lStoreStatus & ","
        strSQL = strSQL & "StoreDescrption='" & G_objService.SB_FormatSQLString(strStoreDescrption) & "',"
        strSQL = strSQL & "StoreCargoNo='" & G_objService.SB_FormatSQLString(strStoreCargoNo) & "',"
        strSQL = strSQL & "StoreCargoName='" & G_objService.SB_FormatSQLString(strStoreCargoName) & "',"
        strSQL = strSQL & "StoreNote='" & G_objService.SB_FormatSQLString(strStoreNote) & "',"
        strSQL = strSQL & "StoreBadNote='" & G_objService.SB_FormatSQLString(strStoreBadNote) & "',"
        strSQL = strSQL & "StoreRestQty=" & lStoreRestQty & ","
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "VendorNo='" & G_objService.SB_FormatSQLString(strVendorNo) & "',"
        strSQL = strSQL & "VendorFee=" & cVendorFee & ","
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        ' Selects the row by the object's own ID. With ID -1 the statement matches no row.
        strSQL = strSQL & " Where MyInMainID=" & lMyInMainID

        Return strSQL
    End Function
    '获取新增命令SQL
    Private Function GetInsertSQL() As String
        Dim strSQL As String    '装载SQL命令

        ' The column list and the VALUES list below are built in the same order and must stay
        ' aligned one to one. Adding a column means adding it to both lists.
        strSQL = "Insert Into MyStoreInMain ("
        strSQL = strSQL & "StoreCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "StoreDate,"
        strSQL = strSQL & "StoreTime,"
        strSQL = strSQL & "StorePersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "StoreQuantity,"
        strSQL = strSQL & "StorePackage,"
        strSQL = strSQL & "StorePackageNo,"
        strSQL = strSQL & "StoreStatus,"
        strSQL = strSQL & "StoreDescrption,"
        strSQL = strSQL & "StoreCargoNo,"
        strSQL = strSQL & "StoreCargoName,"
        strSQL = strSQL & "StoreNote,"
        strSQL = strSQL & "StoreBadNote,"
        strSQL = strSQL & "StoreRestQty,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "VendorNo,"
        strSQL = strSQL & "VendorFee,"
        strSQL = strSQL & "WareHouseNo"
        strSQL = strSQL & ") Values("
        ' Values follow the same quoting rules as GetUpdateSQL: quoted formatted text, yyyy-MM-dd
        ' dates and bare numbers.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtStoreDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStorePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lStoreQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStorePackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStorePackageNo) & "',"
        strSQL = strSQL & lStoreStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreDescrption) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStoreBadNote) & "',"
        strSQL = strSQL & lStoreRestQty & ","
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVendorNo) & "',"
        strSQL = strSQL & cVendorFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function
    '取默认值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting to Created and ID -1 makes the next SaveToDB insert a new row.
        lObjStatus = SysConst.SysObjStatusConstants.Created
        lMyInMainID = -1

        strStoreCode = ""
        ' The string is converted to a Date when assigned. 1900-01-01 serves as the empty date and
        ' is what a save writes for dates that were never set.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtStoreDate = "1900-01-01"
        strStoreTime = ""
        strStorePersonNo = ""
        strDepartmentNo = ""
        lStoreQuantity = 0
        strStorePackage = ""
        strStorePackageNo = ""
        lStoreStatus = 0
        strStoreDescrption = ""
        strStoreCargoNo = ""
        strStoreCargoName = ""
        strStoreNote = ""
        strStoreBadNote = ""
        lStoreRestQty = 0
        lCommitFlag = 0
        dtCommitDate = "1900-01-01"
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = "1900-01-01"
        strConfirmPersonNo = ""
        strVendorNo = ""
        cVendorFee = 0
        strWareHouseNo = ""
    End Sub
    '缺省的新生成一个对象时的参数
    Private Sub SetDefaultNew()
        ' A new object's defaults are exactly those of ClearData.
        ClearData()
    End Sub
    '修改对象状态
    Private Sub ChangeObjStatus()
        ' Only Saved becomes Saving. A Created object stays Created, so edits before the first
        ' save still end in an INSERT. For example, a load followed by StoreNote = "x" gives
        ' Saving, and SaveToDB then updates.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Created
                '新增状态,不用改
            Case SysConst.SysObjStatusConstants.Saving
                '修改状态,不用改
            Case SysConst.SysObjStatusConstants.Saved
                lObjStatus = SysConst.SysObjStatusConstants.Saving
            ' EOF is left as it is, so SaveToDB rejects the object through its Case Else branch.
            Case SysConst.SysObjStatusConstants.EOF
        End Select
    End Sub

    Public Sub CacuInTotal()
        Exit Sub

    End Sub
    '设入库编号
    Private Sub SetFlowNo()
        Dim strFlowNo As String

        ' Only an empty StoreCode is numbered; CopyFromDB clears it, so a copied receipt gets
        ' a new one. If the generator returns an empty
        ' string, the insert still goes ahead with an empty code.
        If strStoreCode = "" Then
            ' The generator receives 1250 and an empty string, and its result is used only when it
            ' is non-empty.
            strFlowNo = G_objService.FL_GenerateFlowNo(1250, "")
            If strFlowNo <> "" Then strStoreCode = strFlowNo
        End If
    End Sub
    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean
        Dim lChkValue As Integer        '检查时用的长整数

        ' Zero and negative keys are rejected before any load is tried.
        If lKey <= 0 Then
            strErrorMsg = "lInMainID错误!"
            Return False
        End If

        ' A row that is already loaded and unchanged for this key is not reloaded. Otherwise it is
        ' loaded, and any unsaved edits in the object are discarded.
        If Not (lObjStatus = SysConst.SysObjStatusConstants.Saved And lKey = lMyInMainID) Then        '检查是否已经装载
            If Not LoadFromDB(lKey) Then
                ' This assignment replaces any text that LoadFromDB added to strErrorMsg.
                strErrorMsg = "lInMainID装载数据错误!"
                Return False
            End If
        End If

        ' MyStoreQtyOut receives an extra condition that starts with And, limiting it to this
        ' receipt. A result above zero blocks the delete; for example, 5 gives a message saying 5
        ' have already gone out.
        lChkValue = MyStoreQtyOut("And MyInMainID=" & lKey.ToString)
        If lChkValue > 0 Then
            strErrorMsg = "此入库信息已经有" & lChkValue.ToString & "已出库,不能删除!"
            Return False
        End If

        Return True
    End Function
    Public Function CaculateTotalFee(Optional ByVal lMainID As Integer = -1) As Boolean
        '统计一个主入库单的总金额
        Dim strUpdateSQL As String

        ' A missing or non-positive argument falls back to the current ID. If that is also not
        ' positive, as on a new object, nothing is run and False is returned.
        If lMainID <= 0 Then lMainID = lMyInMainID
        If lMainID <= 0 Then
            Return False
        End If

        ' A correlated subquery sums ItAmountPrice over the item rows that carry this receipt's
        ' MyInMainID. Under standard SQL, a receipt with no item rows gets a NULL VendorFee rather
        ' than 0.
        strUpdateSQL = "Update MyStoreInMain Set VendorFee=(Select Sum(ItAmountPrice) From MyStoreInItem Where MyStoreInItem.MyInMainID=MyStoreInMain.MyInMainID) Where MyStoreInMain.MyInMainID=" & lMainID.ToString
        ' Only the database row changes; cVendorFee and lObjStatus stay as they were, so the
        ' object must be reloaded to see the new total.
        Return G_objService.DB_ExecUpdateSQL(strUpdateSQL, False)

    End Function
End Class
