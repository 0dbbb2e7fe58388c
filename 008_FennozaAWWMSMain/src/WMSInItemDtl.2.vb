' Maps one row of the WMSInItemDtl table to an object, and keeps its pallet, outbound
' pre-allocation and check data in step with its inbound quantities. Every load, save and delete
' goes through the service object G_objService, which SetService must set first. lObjStatus tracks
' what the next SaveToDB must do: ClearData sets Append, LoadFromDB sets Normal, and any property
' setter that changes a value moves Normal to Update. After each successful insert, update or
' delete, the parent inbound item's totals are refreshed through WMSInItem.CheckTotal. CheckTotal
' and MakeAllocate work on separately loaded instances and rebuild the allocated and shipped
' quantities of a detail row.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class WMSInItemDtl
    Inherits SysBaseCargo

    ''' <summary>
    ''' Selects the branch in SaveToDB: Append inserts, Update updates, Normal writes nothing, and
    ''' any other value fails.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and never reset it, so one message can hold text from
    ''' several failed calls.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Holds -1 until a row is loaded or inserted; it is also the WHERE key in GetUpdateSQL, and
    ''' the insert never writes it.
    ''' </summary>
    Private lItemDtlID As Integer
    Private lInPreItemID As Integer
    Private lInMainID As Integer
    Private lInItemID As Integer
    Private lPalletID As Integer
    Private lPalletDtlID As Integer
    Private lOutPreMainID As Integer
    Private lOutPreItemID As Integer
    Private lOutPreItemDtlID As Integer
    Private lOutItemID As Integer
    Private lConBillID As Integer
    Private strDtlBarCode As String
    ''' <summary>
    ''' ClearData starts this at 1 rather than 0. CheckTotal and MakeAllocate treat it as the upper
    ''' bound for the shipped and allocated quantities below.
    ''' </summary>
    Private cDtlQty As Decimal
    Private cDtlOutQty As Decimal
    ''' <summary>
    ''' MakeAllocate raises this value, and CheckTotal recomputes it from the outbound barcode rows.
    ''' </summary>
    Private cDtlAllocateQty As Decimal
    Private dtMakingDate As Date
    Private dtDtlMKDate As Date
    Private dtDtlOutPreDate As Date
    Private dtDtlOutDate As Date
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private dtProductionDate As Date
    Private cItemWeight As Decimal
    Private lOrderBillID As Integer
    Private dtDtlInDate As Date
    Private lDtlInStatus As Integer
    Private strDtlInPersonNo As String
    Private lDtlOutStatus As Integer
    Private strDtlOutPersonNo As String
    ''' <summary>
    ''' ClearData runs through SetDefaultNew, so a new object starts in Append state with every key
    ''' at -1.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise the previous service
    ''' stays and the caller gets False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Unlike the data properties, this setter assigns the state directly and does not go
            ' through ChangeObjStatus.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the text that has built up from failed calls on this instance.
            Return strErrorMsg
        End Get
    End Property
    Public Property ItemDtlID() As Integer
        Get
            Return lItemDtlID
        End Get
        Set(ByVal value As Integer)
            ' Changing the key does not mark the object as modified, so assigning only this
            ' property leaves SaveToDB's branch unchanged.
            lItemDtlID = value
        End Set
    End Property

    '***************************************************************
    '主信息部分
    '***************************************************************

    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal value As Integer)
            ' Each data setter follows this pattern: assigning the same value leaves the state
            ' alone, and a real change calls ChangeObjStatus, which turns a loaded (Normal) object
            ' into Update.
            If lInMainID <> value Then
                lInMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal value As Integer)
            If lInItemID <> value Then
                lInItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemID() As Integer
        Get
            Return lOutItemID
        End Get
        Set(ByVal value As Integer)
            If lOutItemID <> value Then
                lOutItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlBarCode() As String
        Get
            Return strDtlBarCode
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' does not mark the object as changed.
            If strDtlBarCode <> value Then
                strDtlBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlMKDate() As Date
        Get
            Return dtDtlMKDate
        End Get
        Set(ByVal value As Date)
            If dtDtlMKDate <> value Then
                dtDtlMKDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlOutDate() As Date
        Get
            Return dtDtlOutDate
        End Get
        Set(ByVal value As Date)
            If dtDtlOutDate <> value Then
                dtDtlOutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get
        Set(ByVal value As Integer)
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlID() As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlID <> value Then
                lPalletDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            Return lConBillID
        End Get
        Set(ByVal value As Integer)
            If lConBillID <> value Then
                lConBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal value As Integer)
            If lOutPreMainID <> value Then
                lOutPreMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemID <> value Then
                lOutPreItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlOutPreDate() As Date
        Get
            Return dtDtlOutPreDate
        End Get
        Set(ByVal value As Date)
            If dtDtlOutPreDate <> value Then
                dtDtlOutPreDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal value As Integer)
            If lCheckFlag <> value Then
                lCheckFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal value As String)
            If strCheckPersonNo <> value Then
                strCheckPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal value As Date)
            If dtCheckDate <> value Then
                dtCheckDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemWeight() As Decimal
        Get
            Return cItemWeight
        End Get
        Set(ByVal value As Decimal)
            If cItemWeight <> value Then
                cItemWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProductionDate() As Date
        Get
            Return dtProductionDate
        End Get
        Set(ByVal value As Date)
            If dtProductionDate <> value Then
                dtProductionDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '***************************************************************
    '明细信息部分
    '***************************************************************
    Public Property InPreItemID() As Integer
        Get
            Return lInPreItemID
        End Get
        Set(ByVal value As Integer)
            If lInPreItemID <> value Then
                lInPreItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' DtlQty, DtlOutQty and DtlAllocateQty are plain setters. Any range check between them happens
    ''' only in MakeAllocate and CheckTotal.
    ''' </summary>
    Public Property DtlQty() As Decimal
        Get
            Return cDtlQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlQty <> value Then
                cDtlQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlOutQty() As Decimal
        Get
            Return cDtlOutQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlOutQty <> value Then
                cDtlOutQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlAllocateQty() As Decimal
        Get
            Return cDtlAllocateQty
        End Get
        Set(ByVal value As Decimal)
            If cDtlAllocateQty <> value Then
                cDtlAllocateQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlInDate() As Date
        Get
            Return dtDtlInDate
        End Get
        Set(ByVal value As Date)
            If dtDtlInDate <> value Then
                dtDtlInDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlInStatus() As Integer
        Get
            Return lDtlInStatus
        End Get
        Set(ByVal value As Integer)
            If lDtlInStatus <> value Then
                lDtlInStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlInPersonNo() As String
        Get
            Return strDtlInPersonNo
        End Get
        Set(ByVal value As String)
            If strDtlInPersonNo <> value Then
                strDtlInPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlOutStatus() As Integer
        Get
            Return lDtlOutStatus
        End Get
        Set(ByVal value As Integer)
            If lDtlOutStatus <> value Then
                lDtlOutStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DtlOutPersonNo() As String
        Get
            Return strDtlOutPersonNo
        End Get
        Set(ByVal value As String)
            If strDtlOutPersonNo <> value Then
                strDtlOutPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemDtlID() As Integer
        Get
            Return lOutPreItemDtlID
        End Get
        Set(ByVal value As Integer)
            If lOutPreItemDtlID <> value Then
                lOutPreItemDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '------------------------------------------
    '读取数据的函数
    '------------------------------------------

    ''' <summary>
    ''' 读取指定的主键值的内容。注意：UDT中使用的主键可能是复合字段，将使用其他的函数。
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error below jumps to L1, which wipes the object and returns False.
        On Error GoTo L1
        ' With the default argument the current key is reused. On a fresh object that key is -1,
        ' so the call returns False (Nothing) without touching the data.
        If lKey < 0 Then
            lKey = Me.lItemDtlID
        End If
        ' Only negative keys are rejected here; key 0 still goes on to a database query.
        If lKey < 0 Then
            Return Nothing
        End If

        LoadFromDB = False
        ' LoadDataFromDB fills the fields but not the key, so the key is set here only after the
        ' read succeeds.
        If G_objService.DB_IsConnect() = True Then
            If Me.LoadDataFromDB(lKey) = True Then
                Me.lItemDtlID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            'No DB connected
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' A successful load always leaves the object in Normal state, so the next setter change
        ' turns it into an update.
        Me.lObjStatus = SysObjStatusConstants.Obj_Normal
        Exit Function
L1:
        ' A failed load resets every field, including the key and any unsaved edits, and puts the
        ' object in Append state.
        Me.ClearData(False)
        ' When LoadDataFromDB simply found no row, no runtime error exists, so the appended text
        ' may add nothing.
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return Nothing

    End Function

    ''' <summary>
    '''仅将指定的记录拷贝到对象中的，并设置状态为待新增的状态，而不写入数据库。
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Uses the same key rules as LoadFromDB: the current key by default, and any negative key
        ' fails.
        If lKey < 0 Then
            lKey = Me.lItemDtlID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' The same key is already loaded and unchanged, so the row is not read again. As on the
        ' reload path, the key is cleared and the status changes.
        If lKey = Me.lItemDtlID And Me.lObjStatus = SysObjStatusConstants.Obj_Normal Then
            Me.lItemDtlID = -1
            Me.lObjStatus = SysObjStatusConstants.Obj_Append
            CopyFromDB = True
            Exit Function
        End If

        ' Otherwise the row is read fresh. Setting the key to -1 and the state to Append
        ' afterwards makes the next SaveToDB insert a duplicate row under a new key.
        If LoadFromDB(lKey) = True Then
            Me.lItemDtlID = -1
            Me.lObjStatus = SysObjStatusConstants.Obj_Append
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        ' A failed insert, a failed update, an unknown state and a missing connection all end at
        ' L2 and return False (Nothing).
        On Error GoTo L2
        Dim strSQL As String

        If G_objService.DB_IsConnect() = True Then

            ' Normal means there is nothing to write. Deleted or any other state is an error.
            Select Case lObjStatus
                Case SysObjStatusConstants.Obj_Append
                    ' The insert leaves out ItemDtlID; the database supplies it and DB_GetInsertID
                    ' returns it.
                    strSQL = Me.GetInsertSQL()

                    ' The returned value goes into the key before it is checked; only a positive
                    ' value counts as success.
                    lItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lItemDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.Obj_Normal
                        Me.SaveToDB = True
                        ' After a write, the parent inbound item recomputes its totals. This is
                        ' skipped when InItemID is still -1 from ClearData.
                        If Me.lInItemID > 0 Then
                            Dim objWMSInItem As New WMSInItem
                            objWMSInItem.SetService(G_objService)
                            objWMSInItem.CheckTotal(Me.lInItemID)
                        End If
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' The update writes every column, not only the changed ones, and keys on the
                ' current ItemDtlID.
                Case SysObjStatusConstants.Obj_Update
                    strSQL = Me.GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.Obj_Normal
                        Me.SaveToDB = True
                        If Me.lInItemID > 0 Then
                            Dim objWMSInItem As New WMSInItem
                            objWMSInItem.SetService(G_objService)
                            objWMSInItem.CheckTotal(Me.lInItemID)
                        End If
                        Exit Function

                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Saving an unchanged loaded object succeeds without touching the database and
                ' does not trigger the parent total check.
                Case SysObjStatusConstants.Obj_Normal
                    SaveToDB = True
                    Exit Function
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select

        End If
        ' Only reached when the connection check above fails, because every Select branch ends in
        ' Exit Function or GoTo L2.
        strErrorMsg = "没有数据库联结!"
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return Nothing

    End Function

    ''' <summary>
    ''' 删除指定主键的对象。注意：UDT中使用的主键可能是复合字段，将使用其他的函数。
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative argument falls back to the loaded key, so a fresh object with key -1 ends
        ' with the "enter a number" message.
        If lKey < 0 Then lKey = Me.lItemDtlID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        ' The row is loaded first so that InMainID, PalletID, DtlBarCode and InItemID hold
        ' database values for the log and the total refresh. This also replaces any unsaved edits
        ' on the object. If the load fails, nothing is deleted.
        If LoadFromDB(lKey) = True Then
            '将该行数据先从数据库读取，然后将该条数据从数据库中删除。

            If G_objService.DB_IsConnect() = True Then

                Dim strSQL As String

                ' The key is concatenated as an integer; no other condition limits the delete.
                strSQL = "Delete From WMSInItemDtl Where ItemDtlID= " & lKey

                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

                    ' The object now stands for a row that no longer exists, so it goes back to
                    ' Append; ClearData below resets its fields too.
                    Me.lObjStatus = SysObjStatusConstants.Obj_Append
                    Delete = True
                    '这里需要记录Log日志信息

                    Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "删除序列号条码!" & "(" & strDtlBarCode & ")", -1, -1, Me.lInMainID, -1, -1, Me.lPalletID, -1, -1, -1, -1, -1, Me.strDtlBarCode, "", "")

                    ' The parent total is recomputed only after the row is gone, so the deleted
                    ' quantity no longer counts toward it.
                    If lInItemID > 0 Then
                        Dim objWMSInItem As New WMSInItem
                        objWMSInItem.SetService(G_objService)
                        objWMSInItem.CheckTotal(lInItemID)
                    End If
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If

                Delete = True
            Else
                'No DB connected
                Me.strErrorMsg = "没有数据库联结!"
                GoTo L1
            End If
            ' Reached only after a successful delete; the error paths jump past it.
            ClearData()
        End If
        Exit Function
L1:

        ' The message from the failing step is kept and any runtime error text is added after it.
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return Nothing
    End Function

    '------------------------------------------
    '读取数据的函数
    '------------------------------------------

    ''' <summary>
    ''' 读取指定主键的内容。注意：对象继承后，可用其他参数重载并区别于本函数的参数。
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Any runtime error during the read or the field copy jumps to L0, which closes the
        ' recordset and returns False (Nothing).
        On Error GoTo L0

        Dim recData As ADODB.Recordset

        ' ItemDtlID is the key, so at most one row is expected. Only the first row is copied.
        recData = G_objService.DB_ExecSelectSQL("Select * From WMSInItemDtl Where ItemDtlID = " & lKey, False)

        ' A missing row closes the recordset and returns False without writing an error message.
        If recData.EOF Then
            recData.Close()
            Return Nothing
        End If

        '复制数值到对象属性中

        '主信息内容
        Me.lInMainID = G_objService.SB_MyVal(recData.Fields("InMainID").Value)
        ' Fields are copied directly into the backing variables, not through the properties, so
        ' loading does not trigger ChangeObjStatus. LoadFromDB then sets the state to Normal.
        Me.lInItemID = G_objService.SB_MyVal(recData.Fields("InItemID").Value)
        Me.lOutPreItemDtlID = G_objService.SB_MyVal(recData.Fields("OutPreItemDtlID").Value)
        Me.lOutItemID = G_objService.SB_MyVal(recData.Fields("OutItemID").Value)
        Me.strDtlBarCode = G_objService.SB_MyTrim(recData.Fields("DtlBarCode").Value)
        Me.dtDtlMKDate = G_objService.DB_MyDate(recData.Fields("DtlMKDate").Value)
        Me.dtDtlOutDate = G_objService.DB_MyDate(recData.Fields("DtlOutDate").Value)
        Me.lPalletID = G_objService.SB_MyVal(recData.Fields("PalletID").Value)
        Me.lPalletDtlID = G_objService.SB_MyVal(recData.Fields("PalletDtlID").Value)
        Me.lConBillID = G_objService.SB_MyVal(recData.Fields("ConBillID").Value)

        Me.lOutPreMainID = G_objService.SB_MyVal(recData.Fields("OutPreMainID").Value)
        Me.lOutPreItemID = G_objService.SB_MyVal(recData.Fields("OutPreItemID").Value)
        Me.dtDtlOutPreDate = G_objService.DB_MyDate(recData.Fields("DtlOutPreDate").Value)

        Me.lCheckFlag = G_objService.SB_MyVal(recData.Fields("CheckFlag").Value)
        Me.strCheckPersonNo = G_objService.SB_MyTrim(recData.Fields("CheckPersonNo").Value)
        Me.dtCheckDate = G_objService.DB_MyDate(recData.Fields("CheckDate").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(recData.Fields("MakingDate").Value)
        Me.cItemWeight = G_objService.SB_MyVal(recData.Fields("ItemWeight").Value)
        Me.dtProductionDate = G_objService.DB_MyDate(recData.Fields("ProductionDate").Value)

        '明细信息内容

        Me.lInPreItemID = G_objService.SB_MyVal(recData.Fields("InPreItemID").Value)
        ' Quantities go through the same SB_MyVal conversion as the integer keys before they are
        ' stored as Decimal.
        Me.cDtlQty = G_objService.SB_MyVal(recData.Fields("DtlQty").Value)
        Me.cDtlOutQty = G_objService.SB_MyVal(recData.Fields("DtlOutQty").Value)
        Me.cDtlAllocateQty = G_objService.SB_MyVal(recData.Fields("DtlAllocateQty").Value)
        Me.lOrderBillID = G_objService.SB_MyVal(recData.Fields("OrderBillID").Value)
        Me.dtDtlInDate = G_objService.DB_MyDate(recData.Fields("DtlInDate").Value)
        Me.lDtlInStatus = G_objService.SB_MyVal(recData.Fields("DtlInStatus").Value)
        Me.strDtlInPersonNo = G_objService.SB_MyTrim(recData.Fields("DtlInPersonNo").Value)
        Me.lDtlOutStatus = G_objService.SB_MyVal(recData.Fields("DtlOutStatus").Value)
        Me.strDtlOutPersonNo = G_objService.SB_MyTrim(recData.Fields("DtlOutPersonNo").Value)

        ' The recordset is closed on every exit: after success, on an empty result and in the
        ' error handler.
        recData.Close()
        Return True
L0:
        ' The State check avoids closing a recordset that was never opened or is already closed.
        If Not recData Is Nothing AndAlso recData.State = ADODB.ObjectStateEnum.adStateOpen Then recData.Close()

        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return Nothing
    End Function

    ''' <summary>
    ''' 获取修改当前对象的SQL语句
    ''' </summary>
    Private Function GetUpdateSQL() As String
        ' Covers the same 29 columns as GetInsertSQL and LoadDataFromDB. A new column has to be
        ' added in all three places and in ClearData.
        Dim strRet As String

        strRet = "Update WMSInItemDtl Set "

        ' Integer and Decimal values are concatenated without quotes. Strings and dates are
        ' quoted.
        strRet = strRet & "InMainID=" & lInMainID & ","
        strRet = strRet & "InItemID=" & lInItemID & ","
        strRet = strRet & "OutPreItemDtlID=" & lOutPreItemDtlID & ","
        strRet = strRet & "OutItemID=" & lOutItemID & ","
        ' Text columns go through SB_FormatSQLString before they are placed inside single quotes.
        strRet = strRet & "DtlBarCode='" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        ' Dates are written as text. The ClearData default, for example, becomes '1900-01-01
        ' 00:00:00'.
        strRet = strRet & "DtlMKDate='" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "DtlOutDate='" & Format(dtDtlOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "PalletID=" & lPalletID & ","
        strRet = strRet & "PalletDtlID=" & lPalletDtlID & ","
        strRet = strRet & "ConBillID=" & lConBillID & ","
        '主信息内容

        strRet = strRet & "OutPreMainID=" & lOutPreMainID & ","
        strRet = strRet & "OutPreItemID=" & lOutPreItemID & ","
        strRet = strRet & "DtlOutPreDate='" & Format(dtDtlOutPreDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strRet = strRet & "CheckFlag=" & lCheckFlag & ","
        strRet = strRet & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strRet = strRet & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "ItemWeight=" & cItemWeight & ","
        strRet = strRet & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '明细信息内容
        strRet = strRet & "InPreItemID=" & lInPreItemID & ","
        strRet = strRet & "DtlQty=" & cDtlQty & ","
        strRet = strRet & "DtlOutQty=" & cDtlOutQty & ","
        strRet = strRet & "DtlAllocateQty=" & cDtlAllocateQty & ","
        strRet = strRet & "OrderBillID=" & lOrderBillID & ","
        strRet = strRet & "DtlInDate='" & Format(dtDtlInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "DtlInStatus=" & lDtlInStatus & ","
        strRet = strRet & "DtlInPersonNo='" & G_objService.SB_FormatSQLString(strDtlInPersonNo) & "',"
        strRet = strRet & "DtlOutStatus=" & lDtlOutStatus & ","
        ' The last column has no trailing comma, so the WHERE clause follows directly.
        strRet = strRet & "DtlOutPersonNo='" & G_objService.SB_FormatSQLString(strDtlOutPersonNo) & "'"


        ' Relies on lItemDtlID holding the loaded key. With -1 the statement matches no row.
        strRet = strRet & " Where ItemDtlID=" & lItemDtlID

        GetUpdateSQL = strRet

    End Function

    ''' <summary>
    ''' 获取新增当前对象的SQL语句
    ''' </summary>
    Private Function GetInsertSQL() As String
        ' The column list and the value list must keep the same order, since values are matched to
        ' columns by position.
        Dim strRet As String

        strRet = "Insert Into WMSInItemDtl ("
        '主信息内容


        strRet = strRet & "InMainID,"
        strRet = strRet & "InItemID,"
        strRet = strRet & "OutPreItemDtlID,"
        strRet = strRet & "OutItemID,"
        strRet = strRet & "DtlBarCode,"
        strRet = strRet & "DtlMKDate,"
        strRet = strRet & "DtlOutDate,"
        strRet = strRet & "PalletID,"
        strRet = strRet & "PalletDtlID,"
        strRet = strRet & "ConBillID,"

        '主信息内容

        strRet = strRet & "OutPreMainID,"
        strRet = strRet & "OutPreItemID,"
        strRet = strRet & "DtlOutPreDate,"

        strRet = strRet & "CheckFlag,"
        strRet = strRet & "CheckPersonNo,"
        strRet = strRet & "CheckDate,"
        strRet = strRet & "MakingDate,"
        strRet = strRet & "ItemWeight,"
        strRet = strRet & "ProductionDate,"

        '明细信息内容
        strRet = strRet & "InPreItemID,"
        strRet = strRet & "DtlQty,"
        strRet = strRet & "DtlOutQty,"
        strRet = strRet & "DtlAllocateQty,"
        strRet = strRet & "OrderBillID,"
        strRet = strRet & "DtlInDate,"
        strRet = strRet & "DtlInStatus,"
        strRet = strRet & "DtlInPersonNo,"
        strRet = strRet & "DtlOutStatus,"
        strRet = strRet & "DtlOutPersonNo"

        ' The 29 values below follow the 29 columns above one for one, using the same quoting
        ' rules as GetUpdateSQL.
        strRet = strRet & ") Values("

        '主信息内容
        strRet = strRet & lInMainID & ","
        strRet = strRet & lInItemID & ","
        strRet = strRet & lOutPreItemDtlID & ","
        strRet = strRet & lOutItemID & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strDtlBarCode) & "',"
        strRet = strRet & "'" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "'" & Format(dtDtlOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & lPalletID & ","
        strRet = strRet & lPalletDtlID & ","
        strRet = strRet & lConBillID & ","

        strRet = strRet & lOutPreMainID & ","
        strRet = strRet & lOutPreItemID & ","
        strRet = strRet & "'" & Format(dtDtlOutPreDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strRet = strRet & lCheckFlag & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"


        strRet = strRet & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & cItemWeight & ","
        strRet = strRet & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"


        '明细信息内容
        strRet = strRet & lInPreItemID & ","
        strRet = strRet & cDtlQty & ","
        strRet = strRet & cDtlOutQty & ","
        strRet = strRet & cDtlAllocateQty & ","
        strRet = strRet & lOrderBillID & ","
        strRet = strRet & "'" & Format(dtDtlInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strRet = strRet & lDtlInStatus & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strDtlInPersonNo) & "',"
        strRet = strRet & lDtlOutStatus & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strDtlOutPersonNo) & "'"


        ' Closes the value list. The caller sends the statement through DB_GetInsertID to get the
        ' new key.
        strRet = strRet & ")"

        GetInsertSQL = strRet

    End Function

    '-------------------------------------------
    '私有函数


    ''' <summary>
    '''清除数据
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        '将类中的所有属性都设置为初始状态
        Me.lObjStatus = SysObjStatusConstants.Obj_Append

        '设置自动增加的序列属性值
        Me.lItemDtlID = -1

        ' Keys default to -1, which the total refreshes and lookups treat as "not set" because
        ' they test for values greater than zero.
        Me.lInMainID = -1
        Me.lInItemID = -1
        Me.lOutPreItemDtlID = -1
        Me.lOutItemID = -1
        Me.strDtlBarCode = ""
        ' Dates default to 1900-01-01 rather than Date's own minimum, and that value is written to
        ' the database on save.
        Me.dtDtlMKDate = CDate("1900-01-01")
        Me.dtDtlOutDate = CDate("1900-01-01")
        Me.lPalletID = -1
        Me.lPalletDtlID = -1
        Me.lConBillID = -1

        Me.lOutPreMainID = -1
        Me.lOutPreItemID = -1
        Me.dtDtlOutPreDate = CDate("1900-01-01")
        Me.lCheckFlag = 0
        Me.strCheckPersonNo = ""
        Me.dtCheckDate = CDate("1900-01-01")
        Me.dtMakingDate = CDate("1900-01-01")
        Me.cItemWeight = 0
        Me.dtProductionDate = CDate("1900-01-01")

        '明细信息内容
        Me.lInPreItemID = -1
        ' A new detail defaults to a quantity of one, with nothing shipped or allocated.
        Me.cDtlQty = 1
        Me.cDtlOutQty = 0
        Me.cDtlAllocateQty = 0
        Me.lOrderBillID = -1
        Me.dtDtlInDate = CDate("1900-01-01")
        Me.lDtlInStatus = 0
        Me.strDtlInPersonNo = ""
        Me.lDtlOutStatus = 0
        Me.strDtlOutPersonNo = ""
    End Sub

    ''' <summary>
    '''设置对象的缺省值（和清除数据一致）
    ''' </summary>
    Private Sub SetDefaultNew()
        '将类中的所有属性都设置为初始状态
        Call Me.ClearData(False)
    End Sub

    ''' <summary>
    ''' The only transition is Normal to Update. Append stays Append, so edits before the first save
    ''' still insert; Update and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Obj_Append

            Case SysObjStatusConstants.Obj_Update

            Case SysObjStatusConstants.Obj_Normal
                lObjStatus = SysObjStatusConstants.Obj_Update
            Case SysObjStatusConstants.Obj_Deleted

        End Select
    End Sub

    ''' <summary>
    ''' 检查入库明细，并更新其出库数量和配货数量
    ''' </summary>
    ''' <param name="lKeyID">必须的输入参数，需要检查的入库单序列号</param>
    ''' <remarks></remarks>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' Recomputes the shipped and allocated quantities of detail row lKeyID from the outbound
        ' barcode rows that point to it.
        Dim strSQL As String
        Dim objRec As ADODB.Recordset
        Dim objInItemDtl As New WMSInItemDtl
        objInItemDtl.SetService(G_objService)
        ' The row is loaded only for its DtlQty, which the sanity checks at the end use; if it
        ' cannot be loaded, nothing changes.
        If objInItemDtl.LoadFromDB(lKeyID) = True Then
            Dim bolIsOutComplete As Boolean
            Dim cPreOutQty As Decimal
            Dim cPreAllocateQty As Decimal
            cPreOutQty = 0
            cPreAllocateQty = 0
            ' Joins the barcode rows to their outbound pre-item, pre-item detail and pre-main
            ' rows, keeping only those whose InItemDtlID is this detail.
            strSQL = "Select DtlOutQty,WMSOutPreMain.OutMainID From WMSOutPreItemDtlBC,WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtlBC.OutPreItemDtlID=WMSOutPreItemDtl.OutPreItemDtlID "
            strSQL = strSQL & " And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreItemDtlBC.InItemDtlID=" & lKeyID
            objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
            bolIsOutComplete = False
            ' Every matching barcode row adds to the allocated total, whether or not its pre-main
            ' has an OutMainID.
            Do While objRec.EOF = False
                If G_objService.SB_MyVal(objRec.Fields("OutMainID").Value) > 0 Then    '已经发生了出库，说明发生了预配货结果产生或者全部直接出库！
                    bolIsOutComplete = True
                End If
                ' Example: rows (DtlOutQty 2, OutMainID 0) and (DtlOutQty 3, OutMainID 15) give an
                ' allocated total of 5 and set the shipped flag, because 15 is greater than 0.
                cPreAllocateQty = cPreAllocateQty + G_objService.SB_MyVal(objRec.Fields("DtlOutQty").Value)
                objRec.MoveNext()
            Loop
            ' The shipped quantity is all or nothing: one linked pre-main with an OutMainID copies
            ' the whole allocated total; with none, it stays 0. With no matching rows, both totals
            ' are 0.
            If bolIsOutComplete = True Then        '已经发生了出库，说明发生了预配货结果产生或者全部直接出库！原来的PreOutQty可能存在全部转换到RealOutQty中。
                cPreOutQty = cPreAllocateQty
            End If
            ' The write goes straight to SQL rather than through SaveToDB, so the object's state
            ' is not used and the parent WMSInItem total is not refreshed here.
            strSQL = "Update WMSInItemDtl Set DtlOutQty=" & cPreOutQty & ",DtlAllocateQty=" & cPreAllocateQty & " Where ItemDtlID=" & lKeyID

            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Compares against the DtlQty read before the update. Exceeding it only writes a debug
            ' entry; the update has already been made and nothing is rolled back.
            If objInItemDtl.cDtlQty < cPreOutQty Then
                G_objService.Sys_WriteDebug("严重错误", "InItemDtl.CheckTotal方法 InItemDtlID=" & lKeyID & " 出库数量出现负数！")
            End If
            If objInItemDtl.cDtlQty < cPreAllocateQty Then
                G_objService.Sys_WriteDebug("严重错误", "InItemDtl.CheckTotal方法 InItemDtlID=" & lKeyID & " 出库配货数量出现负数！")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Allocates lQty of detail lMyInItemDtlID to outbound pre-item lOutPreItemID. Inside this
    ''' function, lOutPreItemID is the parameter, not the field of the same name.
    ''' </summary>
    Friend Function MakeAllocate(ByVal lMyInItemDtlID As Integer, ByVal lOutPreItemID As Integer, ByVal lQty As Decimal) As Boolean
        ' The work happens on a fresh instance loaded from the database; this instance only
        ' receives error messages.
        Dim objMyInItemDtl As New WMSInItemDtl
        objMyInItemDtl.SetService(G_objService)
        Dim lMyOutPreItemDtlID As Integer
        If objMyInItemDtl.LoadFromDB(lMyInItemDtlID) = True Then
            ' The available quantity is DtlQty minus DtlAllocateQty. With DtlQty 10 and 7
            ' allocated, a request of 4 is rejected and 3 is allowed.
            If lQty > objMyInItemDtl.cDtlQty - objMyInItemDtl.cDtlAllocateQty Then
                strErrorMsg = "序列号配货数量" & lQty & "不能大于可配货数量" & (objMyInItemDtl.cDtlQty - objMyInItemDtl.cDtlAllocateQty)
                Return False
            End If

            Dim objMyWMSPalletDtl As New WMSPalletDtl
            objMyWMSPalletDtl.SetService(G_objService)
            '这里需要确保先执行WMSOutPreItemDtl.MakePickCheck
            lMyOutPreItemDtlID = SubGetOutPreItemDtl(lOutPreItemID, objMyInItemDtl.PalletDtlID)
            ' No pre-item detail links this pallet detail to the pre-item yet, so
            ' WMSPalletDtl.MakeAllocate creates one. Any value below 1 counts as failure.
            If lMyOutPreItemDtlID < 1 Then     '还没有配货的
                lMyOutPreItemDtlID = objMyWMSPalletDtl.MakeAllocate(objMyInItemDtl.PalletDtlID, lOutPreItemID, lQty, -1, False)
                If lMyOutPreItemDtlID < 1 Then
                    Me.strErrorMsg = objMyWMSPalletDtl.ErrorMessage
                    Return False
                End If
            Else     '已经配货的
                ' A link already exists, so the quantity is added to that pre-item detail instead
                ' of creating a second one.
                Dim objWMSOutPreItemDtl As New WMSOutPreItemDtl
                objWMSOutPreItemDtl.SetService(G_objService)
                If objWMSOutPreItemDtl.MakeAllocateAdd(True, lMyOutPreItemDtlID, lQty) = False Then
                    Me.strErrorMsg = objWMSOutPreItemDtl.ErrorMessage
                    Return False
                End If
            End If

            ' Both assignments go through the property setters, which move the loaded instance
            ' from Normal to Update, so SaveToDB below issues an UPDATE and refreshes the parent
            ' WMSInItem totals.
            objMyInItemDtl.OutPreItemID = lOutPreItemID
            objMyInItemDtl.DtlAllocateQty = objMyInItemDtl.DtlAllocateQty + lQty
            ' The pre-item detail has already been changed at this point. If this save fails, its
            ' message stays on the loaded instance, not on ErrorMessage here.
            Return objMyInItemDtl.SaveToDB()
        Else
            strErrorMsg = "装载InItemDtl错误！InItemDtlID=" & lMyInItemDtlID
            Return False
        End If
    End Function

    ''' <summary>
    ''' Finds the pre-item detail that already ties an outbound pre-item to a pallet detail, matched
    ''' through PrePalletDtlID.
    ''' </summary>
    Private Function SubGetOutPreItemDtl(ByVal lMyOutPreItemID As Integer, ByVal lMyPalletDtlID As Integer) As Integer
        Dim objRec As ADODB.Recordset

        Dim strSQL As String
        strSQL = "Select OutPreItemDtlID From WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID & " And PrePalletDtlID=" & lMyPalletDtlID
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' If several rows match, only the first one returned is used.
        If objRec.EOF = False Then
            Return G_objService.SB_MyVal(objRec.Fields("OutPreItemDtlID").Value)
        Else
            ' -1 means no allocation exists yet. MakeAllocate treats any value below 1 this way
            ' and creates a new one.
            Return -1
        End If
    End Function
End Class
