' Keeps one StkOutMain row in memory, with its linked StkFeeItem, and moves it to and from the
' database through G_objService, which SetService assigns only when it is connected. Each property
' setter that really changes a value calls ChangeObjStatus. That moves a loaded record from sosOLD
' to sosOLDModify, and SaveToDB reads the status to choose between insert, update and doing
' nothing. LoadFromDB fills the fields and marks the record sosOLD, and CopyFromDB turns a loaded
' record into an unsaved copy with ID -1. Delete removes the fee row and then the main row.
' Failing methods return False and add the error text to ErrorMessage.
Imports ADODB

Public Class StkOutMain
    ''' <summary>
    ''' Decides what SaveToDB does: sosNew inserts, sosOLDModify updates, sosOLD writes nothing, and
    ''' any other value, such as sosBAD, is reported as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing methods append ErrorToString() to this text instead of resetting it, so the text
    ''' grows across failed calls until a method assigns a fresh message.
    ''' </summary>
    Private strErrorMsg As String           '错误信息

    ''' <summary>
    ''' Owned by this object and replaced, not reused, by ClearData and by LoadDataFromDB when the
    ''' row has no fee item; on insert its FeeItemID is copied into StkFeeItemID.
    ''' </summary>
    Private objFeeItem As New StkFeeItem    '收费表

    '数据
    Private lStkOutMainID As Integer
    Private lStkOutType As Integer
    Private lOrderStockID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strStockCode As String
    Private strStkOutCode As String
    Private dtStkOutDate As Date
    Private strStkOutTime As String
    Private strStkOutPersonNo As String
    Private lStkOutQuantity As Integer
    Private cStkOutWeight As Decimal
    Private cStkOutVolumn As Decimal
    Private cStkOutNetWeight As Decimal
    Private strStkOutPackage As String
    Private strStkOutPackageNo As String
    Private lStkOutStatus As Integer
    Private strBadOutNote As String
    Private lPalletCount As Integer
    Private strTruckCode As String
    Private strCargoOutNote As String
    Private lTransFlag As Integer
    Private dtTransDate As Date
    Private lStkInMainID As Integer
    Private strStkPerShipperNo As String
    Private strStkPerDrvNo As String
    Private lConBillID As Integer
    ''' <summary>
    ''' Link to the fee row (StkFeeItem.FeeItemID); -1 or 0 means no fee row, since LoadDataFromDB
    ''' loads the fee item only when this is above 0.
    ''' </summary>
    Private lStkFeeItemID As Integer

    ''' <summary>
    ''' ClearData starts the object as sosNew with every ID at -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the service is not connected, G_objService is left as it was and False is returned;
    ''' every database method here goes through G_objService, so it must be set first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the status directly without calling ChangeObjStatus, so a caller can
    ''' force a state, for example sosOLD so that SaveToDB writes nothing.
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

    Public ReadOnly Property Obj_FeeItem() As StkFeeItem
        Get
            Obj_FeeItem = objFeeItem
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data setters, this one never calls ChangeObjStatus, so changing only the key does
    ''' not mark a loaded record as modified.
    ''' </summary>
    Public Property StkOutMainID() As Integer
        Get
            StkOutMainID = lStkOutMainID
        End Get
        Set(ByVal Value As Integer)
            lStkOutMainID = Value
        End Set
    End Property


    ''' <summary>
    ''' Every data setter follows this pattern: it assigns and calls ChangeObjStatus only when the
    ''' value differs. For example, on a loaded record with StkOutType 2, setting 2 keeps sosOLD and
    ''' setting 3 moves it to sosOLDModify.
    ''' </summary>
    Public Property StkOutType() As Integer
        Get
            StkOutType = lStkOutType
        End Get
        Set(ByVal Value As Integer)
            If lStkOutType <> Value Then
                lStkOutType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCode() As String
        Get
            StockCode = strStockCode
        End Get
        Set(ByVal Value As String)
            ' The VB string <> operator treats Nothing and "" as equal, so replacing one with the
            ' other does not mark the record modified.
            If strStockCode <> Value Then
                strStockCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutCode() As String
        Get
            StkOutCode = strStkOutCode
        End Get
        Set(ByVal Value As String)
            If strStkOutCode <> Value Then
                strStkOutCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutDate() As Date
        Get
            StkOutDate = dtStkOutDate
        End Get
        Set(ByVal Value As Date)
            If dtStkOutDate <> Value Then
                dtStkOutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutTime() As String
        Get
            StkOutTime = strStkOutTime
        End Get
        Set(ByVal Value As String)
            If strStkOutTime <> Value Then
                strStkOutTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutPersonNo() As String
        Get
            StkOutPersonNo = strStkOutPersonNo
        End Get
        Set(ByVal Value As String)
            If strStkOutPersonNo <> Value Then
                strStkOutPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutQuantity() As Integer
        Get
            StkOutQuantity = lStkOutQuantity
        End Get
        Set(ByVal Value As Integer)
            If lStkOutQuantity <> Value Then
                lStkOutQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutWeight() As Decimal
        Get
            StkOutWeight = cStkOutWeight
        End Get
        Set(ByVal Value As Decimal)
            If cStkOutWeight <> Value Then
                cStkOutWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutVolumn() As Decimal
        Get
            StkOutVolumn = cStkOutVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cStkOutVolumn <> Value Then
                cStkOutVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutNetWeight() As Decimal
        Get
            StkOutNetWeight = cStkOutNetWeight
        End Get
        Set(ByVal Value As Decimal)
            If cStkOutNetWeight <> Value Then
                cStkOutNetWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutPackage() As String
        Get
            StkOutPackage = strStkOutPackage
        End Get
        Set(ByVal Value As String)
            If strStkOutPackage <> Value Then
                strStkOutPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutPackageNo() As String
        Get
            StkOutPackageNo = strStkOutPackageNo
        End Get
        Set(ByVal Value As String)
            If strStkOutPackageNo <> Value Then
                strStkOutPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkOutStatus() As Integer
        Get
            StkOutStatus = lStkOutStatus
        End Get
        Set(ByVal Value As Integer)
            If lStkOutStatus <> Value Then
                lStkOutStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BadOutNote() As String
        Get
            BadOutNote = strBadOutNote
        End Get
        Set(ByVal Value As String)
            If strBadOutNote <> Value Then
                strBadOutNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletCount() As Integer
        Get
            PalletCount = lPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lPalletCount <> Value Then
                lPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCode() As String
        Get
            TruckCode = strTruckCode
        End Get
        Set(ByVal Value As String)
            If strTruckCode <> Value Then
                strTruckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoOutNote() As String
        Get
            CargoOutNote = strCargoOutNote
        End Get
        Set(ByVal Value As String)
            If strCargoOutNote <> Value Then
                strCargoOutNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransDate() As Date
        Get
            TransDate = dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkInMainID() As Integer
        Get
            StkInMainID = lStkInMainID
        End Get
        Set(ByVal Value As Integer)
            If lStkInMainID <> Value Then
                lStkInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkPerShipperNo() As String
        Get
            StkPerShipperNo = strStkPerShipperNo
        End Get
        Set(ByVal Value As String)
            If strStkPerShipperNo <> Value Then
                strStkPerShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkPerDrvNo() As String
        Get
            StkPerDrvNo = strStkPerDrvNo
        End Get
        Set(ByVal Value As String)
            If strStkPerDrvNo <> Value Then
                strStkPerDrvNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkFeeItemID() As Integer
        Get
            StkFeeItemID = lStkFeeItemID
        End Get
        Set(ByVal Value As Integer)
            If lStkFeeItemID <> Value Then
                lStkFeeItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 明        细：从数据库加载对象
    '
    ' 参数:
    '       ByVal lKey = -1 加载当前纪录,
    '       lKey is Long 加载指定的纪录,
    '
    ' 返回值:
    '       TRUE     加载成功
    '       False    加载不成功
    '
    ' 日        期：2003-02-18
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key falls back to the current ID; if that is -1 too, as on a new object, the
        ' function returns False at once without touching the data or ErrorMessage.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lStkOutMainID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both for a missing row and for a read error, and either
            ' case goes to L1.
            If LoadDataFromDB(lKey) Then
                lStkOutMainID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only a successful load reaches this point, so the record counts as unchanged until a
        ' setter alters a value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosOLD
        Exit Function
L1:
        ' ClearData on failure leaves a blank sosNew object, not the data held before the call,
        ' and it also replaces the fee item.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' 明        细：拷贝一个对像
    '
    ' 参数:
    '       lKey : Long
    '
    ' 返回值:
    '       Boolean
    '
    ' 日        期：2003-02-18
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Success leaves the source row's values in memory with ID -1 and status sosNew, so the
        ' next SaveToDB inserts a new row.
        If lKey < 0 Then
            lKey = lStkOutMainID
        End If

        ' The function exits with its default result, False, and sets no error message.
        If lKey < 0 Then
            Exit Function
        End If

        ' Shortcut for copying the record already loaded and unchanged. It keeps the in-memory
        ' values and turns the object into a new one with ID -1; SaveToDB sets the new insert ID.
        If lKey = lStkOutMainID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosOLD Then
            lStkOutMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
            CopyFromDB = True
            Exit Function
        End If

        ' If LoadFromDB fails, it has already cleared the object, so a failed copy also loses the
        ' data held before the call.
        If LoadFromDB(lKey) Then
            lStkOutMainID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ' 明        细：保存对像到数据库
    '
    ' 返回值:
    '       TRUE
    '       FALSE
    '
    ' 日        期：2003-02-18
    Public Function SaveToDB() As Boolean
        ' Status sosNew inserts the fee item and then the main row, sosOLDModify runs an update,
        ' and sosOLD writes no main row. In each of the three cases the fee item is saved
        ' afterwards when it has an ID.
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sosNew
                    ' The fee item is saved before the main row so that its new FeeItemID can go
                    ' into the insert. If the fee save fails, nothing is inserted and SaveToDB
                    ' returns False.
                    objFeeItem.FeeItemType = 3
                    If objFeeItem.SaveToDB Then
                        Me.StkFeeItemID = objFeeItem.FeeItemID
                    Else
                        strErrorMsg = "新增收费数据错误!"
                        GoTo L1
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key; a result of 0 or
                    ' less counts as a failed insert.
                    lStkOutMainID = G_objService.DB_GetInsertID(strSQL)
                    If lStkOutMainID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosOLD
                        SaveToDB = True
                        ' ExecProcedure runs only after the row exists, with flagAdd and the new
                        ' ID; its result is not checked, so SaveToDB stays True even if it fails.
                        Call ExecProcedure(ProcStatusConstants.spdStkOutMainModify, ProcFlagConstants.flagAdd, lStkOutMainID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.sosOLDModify
                    strSQL = GetUpdateSQL()
                    ' The WHERE clause uses the current lStkOutMainID, so if that value has
                    ' changed since the load, a different row is updated.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosOLD
                        SaveToDB = True
                        Call ExecProcedure(ProcStatusConstants.spdStkOutMainModify, ProcFlagConstants.flagModify, lStkOutMainID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' No main-row SQL runs, but the fee item block below still runs, so changes made
                ' only to Obj_FeeItem are saved through this path.
                Case CalvoBex.SysConst.SysObjStatusConstants.sosOLD
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

            '附属表
            If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.sosNew And objFeeItem.FeeItemID > 0 Then
                If Not objFeeItem.SaveToDB() Then
                    strErrorMsg = "更新收费数据错误!"
                    GoTo L1
                End If
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        ' If the main insert fails after the fee item was saved, the fee row stays in the database
        ' and StkFeeItemID keeps its new ID.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ' 明        细：删除记录
    '
    ' 参数： lKey  < 0 删除当前纪录，反之删除指定的纪录
    '
    ' 返回值：
    '       TRUE     删除成功
    '       False    删除失败
    '
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key means the current record, and any other key deletes that record even if
        ' it is not the loaded one.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lStkOutMainID
        End If

        ' With no usable key, Delete returns False with a prompt message and does not contact the
        ' database.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The fee row is found through a join on the main row, so it must be deleted first;
            ' once StkOutMain is gone, the join matches nothing. Both statements go in one batch,
            ' separated by vbCrLf.
            strSQL = "Delete StkFeeItem From StkFeeItem,StkOutMain Where StkOutMain.StkFeeItemID=StkFeeItem.FeeItemID And (StkOutMainID= " & lKey & ")" & vbCrLf
            strSQL = strSQL & "Delete StkOutMain Where StkOutMainID= " & lKey
            ' ExecProcedure with flagDelete runs before the delete, while the row still exists; it
            ' runs even if the delete then fails.
            Call ExecProcedure(ProcStatusConstants.spdStkOutMainModify, ProcFlagConstants.flagDelete, lKey, 0, "", "")
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the object is cleared, even when lKey named a record other
        ' than the loaded one.
        ClearData()

        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the single row for lKey into the fields, converting each value through the service
    ''' helpers. A missing row gives False without an error message, which leaves the message to
    ''' LoadFromDB's L1 path.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rstTemp As Recordset
        Dim strSQL As String
        strSQL = "Select * From StkOutMain" & _
                    " Where StkOutMainID = " & lKey
        ' The key is an Integer and is joined into the SQL as a number, so the WHERE clause is
        ' plain numeric text.
        rstTemp = G_objService.DB_ExecSelectSQL(strSQL)

        If rstTemp.EOF Then
            LoadDataFromDB = False
            rstTemp.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' Every column is read by name, so a renamed column raises an error and takes the L0 path.
        lStkOutType = G_objService.SB_MyVal(rstTemp("StkOutType").Value)
        lOrderStockID = G_objService.SB_MyVal(rstTemp("OrderStockID").Value)
        lOrderBillID = G_objService.SB_MyVal(rstTemp("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rstTemp("HBillID").Value)
        strStockCode = G_objService.SB_MyTrim(rstTemp("StockCode").Value)
        strStkOutCode = G_objService.SB_MyTrim(rstTemp("StkOutCode").Value)
        dtStkOutDate = G_objService.DB_MyDate(rstTemp("StkOutDate").Value)
        strStkOutTime = G_objService.SB_MyTrim(rstTemp("StkOutTime").Value)
        strStkOutPersonNo = G_objService.SB_MyTrim(rstTemp("StkOutPersonNo").Value)
        lStkOutQuantity = G_objService.SB_MyVal(rstTemp("StkOutQuantity").Value)
        cStkOutWeight = G_objService.SB_MyVal(rstTemp("StkOutWeight").Value)
        cStkOutVolumn = G_objService.SB_MyVal(rstTemp("StkOutVolumn").Value)
        cStkOutNetWeight = G_objService.SB_MyVal(rstTemp("StkOutNetWeight").Value)
        strStkOutPackage = G_objService.SB_MyTrim(rstTemp("StkOutPackage").Value)
        strStkOutPackageNo = G_objService.SB_MyTrim(rstTemp("StkOutPackageNo").Value)
        lStkOutStatus = G_objService.SB_MyVal(rstTemp("StkOutStatus").Value)
        strBadOutNote = G_objService.SB_MyTrim(rstTemp("BadOutNote").Value)
        lPalletCount = G_objService.SB_MyVal(rstTemp("PalletCount").Value)
        strTruckCode = G_objService.SB_MyTrim(rstTemp("TruckCode").Value)
        strCargoOutNote = G_objService.SB_MyTrim(rstTemp("CargoOutNote").Value)
        lTransFlag = G_objService.SB_MyVal(rstTemp("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rstTemp("TransDate").Value)
        lStkInMainID = G_objService.SB_MyVal(rstTemp("StkInMainID").Value)
        strStkPerShipperNo = G_objService.SB_MyTrim(rstTemp("StkPerShipperNo").Value)
        strStkPerDrvNo = G_objService.SB_MyTrim(rstTemp("StkPerDrvNo").Value)
        lConBillID = G_objService.SB_MyVal(rstTemp("ConBillID").Value)
        lStkFeeItemID = G_objService.SB_MyVal(rstTemp("StkFeeItemID").Value)
        ' The recordset is closed before the fee item loads, so L0 only needs to close it when an
        ' error happens during the reads above.
        rstTemp.Close()

        ' The fee item is loaded only when the row points at one. Otherwise objFeeItem is
        ' replaced by an empty one.
        If lStkFeeItemID > 0 Then
            ' The result of the fee item's LoadFromDB is not checked, so the main record still
            ' loads as a success even if the fee row cannot be read.
            objFeeItem.LoadFromDB(lStkFeeItemID)
        Else
            objFeeItem = New StkFeeItem
        End If

        Exit Function

L0:
        ' Closing only when the recordset is set and open avoids a second error inside the
        ' handler, for example when the select itself failed.
        If Not rstTemp Is Nothing AndAlso rstTemp.State = ObjectStateEnum.adStateOpen Then
            rstTemp.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds a literal UPDATE for all 27 data columns. Strings are quoted after
    ''' SB_FormatSQLString, dates are written as 'yyyy-MM-dd' with no time part, and numbers go in
    ''' through VB's default string conversion. For example, a StockCode of A1 becomes
    ''' StockCode='A1'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update StkOutMain Set "
        strSQL = strSQL & "StkOutType=" & lStkOutType & ","
        strSQL = strSQL & "OrderStockID=" & lOrderStockID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "StockCode='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "StkOutCode='" & G_objService.SB_FormatSQLString(strStkOutCode) & "',"
        ' Only the date part is written; any time of day in dtStkOutDate is dropped, and the time
        ' is kept separately in StkOutTime.
        strSQL = strSQL & "StkOutDate='" & Format(dtStkOutDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "StkOutTime='" & G_objService.SB_FormatSQLString(strStkOutTime) & "',"
        strSQL = strSQL & "StkOutPersonNo='" & G_objService.SB_FormatSQLString(strStkOutPersonNo) & "',"
        strSQL = strSQL & "StkOutQuantity=" & lStkOutQuantity & ","
        strSQL = strSQL & "StkOutWeight=" & cStkOutWeight & ","
        strSQL = strSQL & "StkOutVolumn=" & cStkOutVolumn & ","
        strSQL = strSQL & "StkOutNetWeight=" & cStkOutNetWeight & ","
        strSQL = strSQL & "StkOutPackage='" & G_objService.SB_FormatSQLString(strStkOutPackage) & "',"
        strSQL = strSQL & "StkOutPackageNo='" & G_objService.SB_FormatSQLString(strStkOutPackageNo) & "',"
        strSQL = strSQL & "StkOutStatus=" & lStkOutStatus & ","
        strSQL = strSQL & "BadOutNote='" & G_objService.SB_FormatSQLString(strBadOutNote) & "',"
        strSQL = strSQL & "PalletCount=" & lPalletCount & ","
        strSQL = strSQL & "TruckCode='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "CargoOutNote='" & G_objService.SB_FormatSQLString(strCargoOutNote) & "',"
        strSQL = strSQL & "TransFlag=" & lTransFlag & ","
        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "StkInMainID=" & lStkInMainID & ","
        strSQL = strSQL & "StkPerShipperNo='" & G_objService.SB_FormatSQLString(strStkPerShipperNo) & "',"
        strSQL = strSQL & "StkPerDrvNo='" & G_objService.SB_FormatSQLString(strStkPerDrvNo) & "',"
        strSQL = strSQL & "ConBillID=" & lConBillID & ","
        ' The last column has no trailing comma, so a new column must go before this line, or this
        ' line must gain a comma.
        strSQL = strSQL & "StkFeeItemID=" & lStkFeeItemID & ""
        strSQL = strSQL & " Where StkOutMainID=" & lStkOutMainID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds a literal INSERT whose column list and value list must stay in the same order, 27
    ''' each. StkOutMainID is left out because SaveToDB gets the new key back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into StkOutMain ("
        strSQL = strSQL & "StkOutType,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "StockCode,"
        strSQL = strSQL & "StkOutCode,"
        strSQL = strSQL & "StkOutDate,"
        strSQL = strSQL & "StkOutTime,"
        strSQL = strSQL & "StkOutPersonNo,"
        strSQL = strSQL & "StkOutQuantity,"
        strSQL = strSQL & "StkOutWeight,"
        strSQL = strSQL & "StkOutVolumn,"
        strSQL = strSQL & "StkOutNetWeight,"
        strSQL = strSQL & "StkOutPackage,"
        strSQL = strSQL & "StkOutPackageNo,"
        strSQL = strSQL & "StkOutStatus,"
        strSQL = strSQL & "BadOutNote,"
        strSQL = strSQL & "PalletCount,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "CargoOutNote,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "StkInMainID,"
        strSQL = strSQL & "StkPerShipperNo,"
        strSQL = strSQL & "StkPerDrvNo,"
        strSQL = strSQL & "ConBillID,"
        ' StkFeeItemID is inserted as it stands after SaveToDB copied the new FeeItemID into it,
        ' so the fee item has to be saved first.
        strSQL = strSQL & "StkFeeItemID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lStkOutType & ","
        strSQL = strSQL & lOrderStockID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutCode) & "',"
        strSQL = strSQL & "'" & Format(dtStkOutDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutPersonNo) & "',"
        strSQL = strSQL & lStkOutQuantity & ","
        strSQL = strSQL & cStkOutWeight & ","
        strSQL = strSQL & cStkOutVolumn & ","
        strSQL = strSQL & cStkOutNetWeight & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkOutPackageNo) & "',"
        strSQL = strSQL & lStkOutStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBadOutNote) & "',"
        strSQL = strSQL & lPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoOutNote) & "',"
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd") & "',"
        strSQL = strSQL & lStkInMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkPerShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStkPerDrvNo) & "',"
        strSQL = strSQL & lConBillID & ","
        ' As in GetUpdateSQL, the last value has no trailing comma; a new column needs a matching
        ' entry in both lists, in the same place.
        strSQL = strSQL & lStkFeeItemID & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value: ID fields to -1, StkOutType, counts and amounts to 0,
    ''' strings to "" and both dates to a fixed default. It also makes a new fee item and sets the
    ''' status to sosNew, so the next SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosNew
        ' -1 is the value that LoadFromDB, CopyFromDB and Delete treat as no current record.
        lStkOutMainID = -1
        lStkOutType = 0
        lOrderStockID = -1
        lOrderBillID = -1
        lHBillID = -1
        strStockCode = ""
        strStkOutCode = ""
        dtStkOutDate = "1900-01-01"
        strStkOutTime = ""
        strStkOutPersonNo = ""
        lStkOutQuantity = 0
        cStkOutWeight = 0D
        cStkOutVolumn = 0D
        cStkOutNetWeight = 0D
        strStkOutPackage = ""
        strStkOutPackageNo = ""
        lStkOutStatus = 0
        strBadOutNote = ""
        lPalletCount = 0
        strTruckCode = ""
        strCargoOutNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        lStkInMainID = -1
        strStkPerShipperNo = ""
        strStkPerDrvNo = ""
        lConBillID = -1
        lStkFeeItemID = -1
        ' A new StkFeeItem is created instead of clearing the old one, so a reference taken
        ' earlier from Obj_FeeItem no longer belongs to this record.
        objFeeItem = New StkFeeItem
    End Sub

    ''' <summary>
    ''' The constructor's only setup is a full ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only sosOLD moves to sosOLDModify. A new record stays sosNew so that it is still inserted, a
    ''' modified one stays modified, and sosBAD stays as it is, so SaveToDB keeps rejecting it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sosNew

            Case CalvoBex.SysConst.SysObjStatusConstants.sosOLDModify

            Case CalvoBex.SysConst.SysObjStatusConstants.sosOLD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sosOLDModify
            Case CalvoBex.SysConst.SysObjStatusConstants.sosBAD

        End Select
    End Sub

End Class
