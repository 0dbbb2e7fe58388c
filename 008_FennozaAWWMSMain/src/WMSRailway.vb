''' <summary>
''' Keeps one WMSRailway table row in memory. It loads the row by RailwayID and writes it back as an
''' insert or an update, chosen by the object status, or deletes it. Every property setter except
''' RailwayID calls ChangeObjStatus when the value really changes; that turns a loaded object into a
''' changed one, so SaveToDB knows to run an UPDATE. The database methods all go through
''' G_objService, which SetService assigns only when the given server reports a connection.
''' MakeRailwayToWMSOrderOutSale builds a WMSOPOutSale header with one WMSOutPreItem per selected
''' row, and CheckTotal then recomputes each row's cumulative columns from the inbound and outbound
''' item tables.
''' </summary>
Public Class WMSRailway
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle of the record. ClearData sets OBJ_NEW, a successful load or save sets OBJ_LOAD,
    ''' and ChangeObjStatus moves OBJ_LOAD to OBJ_CHANGE. SaveToDB picks insert, update or nothing
    ''' from this value.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text. Some paths assign a fresh message and then append ErrorToString; others only
    ''' append, so earlier text can stay until the next assignment.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means the object is not tied to a database row. It is set by LoadFromDB on success and by
    ''' the identity returned from an insert.
    ''' </summary>
    Private lRailwayID As Integer
    Private lOMSLsOrderID As Integer
    Private dtInPutDate As Date
    Private dtSendDate As Date
    Private strContracCode As String
    Private strCarCode As String
    Private cQuantityCount As Decimal
    Private cTonageCount As Decimal
    Private strDepNo As String
    Private strArriveNo As String
    Private strStockCustomerNo As String
    Private strWarehouseNo As String
    Private strConsigneeNo As String
    Private strStockCode As String
    Private strCargoName As String
    Private strModelCode As String
    Private strFactory As String
    Private lOrderStatus As Integer
    Private strWaybillCode As String
    Private lTransType As Integer
    ''' <summary>
    ''' The Cum weight fields share TonageCount's scale, because CheckTotal divides the summed item
    ''' quantities by 1000 when it fills them.
    ''' </summary>
    Private cCumInMainCount As Decimal
    Private cCumInMainWeight As Decimal
    Private cCumTransCount As Decimal
    Private cCumTransWeight As Decimal
    Private cCumCarBillCount As Decimal
    Private cCumCarBillWeight As Decimal
    Private lAuditStatus As Integer
    Private strReMark As String
    Private cNTWeightCount As Decimal
    Private cDMGWeightCount As Decimal
    Private strFeeObjectNo As String

    Public Sub New()
        ' The object starts as a blank new record, through ClearData: status OBJ_NEW, RailwayID
        ' -1.
        Me.SetDefaultNew()
    End Sub
    ''' <summary>
    ''' On False the service is not stored and any earlier G_objService stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning this bypasses ChangeObjStatus. For example, setting OBJ_CHANGE makes the
            ' next SaveToDB run an UPDATE even if no field changed, and setting OBJ_NEW makes it
            ' insert.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property RailwayID() As Integer
        Get
            RailwayID = lRailwayID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this does not mark the object changed. Pointing a loaded
            ' object at another ID and saving writes nothing unless a data field also changes, yet
            ' GetUpdateSQL uses this ID in its WHERE clause.
            lRailwayID = value
        End Set
    End Property

    Public Property OMSLsOrderID() As Integer
        Get
            OMSLsOrderID = lOMSLsOrderID
        End Get
        Set(ByVal value As Integer)
            ' The equality guard means assigning the current value leaves a loaded object in
            ' OBJ_LOAD, so SaveToDB does not touch the database. The same pattern repeats in each
            ' setter below.
            If lOMSLsOrderID <> value Then
                lOMSLsOrderID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPutDate() As Date
        Get
            InPutDate = dtInPutDate
        End Get
        Set(ByVal value As Date)
            If dtInPutDate <> value Then
                dtInPutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SendDate() As Date
        Get
            SendDate = dtSendDate
        End Get
        Set(ByVal value As Date)
            If dtSendDate <> value Then
                dtSendDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContracCode() As String
        Get
            ContracCode = strContracCode
        End Get
        Set(ByVal value As String)
            ' VB string <> treats Nothing and "" as equal, so assigning Nothing to an empty string
            ' field does not mark the object changed.
            If strContracCode <> value Then
                strContracCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarCode() As String
        Get
            CarCode = strCarCode
        End Get
        Set(ByVal value As String)
            If strCarCode <> value Then
                strCarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuantityCount() As Decimal
        Get
            QuantityCount = cQuantityCount
        End Get
        Set(ByVal value As Decimal)
            If cQuantityCount <> value Then
                cQuantityCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TonageCount() As Decimal
        Get
            TonageCount = cTonageCount
        End Get
        Set(ByVal value As Decimal)
            If cTonageCount <> value Then
                cTonageCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepNo() As String
        Get
            DepNo = strDepNo
        End Get
        Set(ByVal value As String)
            If strDepNo <> value Then
                strDepNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArriveNo() As String
        Get
            ArriveNo = strArriveNo
        End Get
        Set(ByVal value As String)
            If strArriveNo <> value Then
                strArriveNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCustomerNo() As String
        Get
            StockCustomerNo = strStockCustomerNo
        End Get
        Set(ByVal value As String)
            If strStockCustomerNo <> value Then
                strStockCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WarehouseNo() As String
        Get
            WarehouseNo = strWarehouseNo
        End Get
        Set(ByVal value As String)
            If strWarehouseNo <> value Then
                strWarehouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal value As String)
            If strConsigneeNo <> value Then
                strConsigneeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StockCode() As String
        Get
            StockCode = strStockCode
        End Get
        Set(ByVal value As String)
            If strStockCode <> value Then
                strStockCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal value As String)
            If strCargoName <> value Then
                strCargoName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ModelCode() As String
        Get
            ModelCode = strModelCode
        End Get
        Set(ByVal value As String)
            If strModelCode <> value Then
                strModelCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Factory() As String
        Get
            Factory = strFactory
        End Get
        Set(ByVal value As String)
            If strFactory <> value Then
                strFactory = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderStatus() As Integer
        Get
            OrderStatus = lOrderStatus
        End Get
        Set(ByVal value As Integer)
            If lOrderStatus <> value Then
                lOrderStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WaybillCode() As String
        Get
            WaybillCode = strWaybillCode
        End Get
        Set(ByVal value As String)
            If strWaybillCode <> value Then
                strWaybillCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransType() As Integer
        Get
            TransType = lTransType
        End Get
        Set(ByVal value As Integer)
            If lTransType <> value Then
                lTransType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumInMainCount() As Decimal
        Get
            CumInMainCount = cCumInMainCount
        End Get
        Set(ByVal value As Decimal)
            If cCumInMainCount <> value Then
                cCumInMainCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumInMainWeight() As Decimal
        Get
            CumInMainWeight = cCumInMainWeight
        End Get
        Set(ByVal value As Decimal)
            If cCumInMainWeight <> value Then
                cCumInMainWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumTransCount() As Decimal
        Get
            CumTransCount = cCumTransCount
        End Get
        Set(ByVal value As Decimal)
            If cCumTransCount <> value Then
                cCumTransCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumTransWeight() As Decimal
        Get
            CumTransWeight = cCumTransWeight
        End Get
        Set(ByVal value As Decimal)
            If cCumTransWeight <> value Then
                cCumTransWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumCarBillCount() As Decimal
        Get
            CumCarBillCount = cCumCarBillCount
        End Get
        Set(ByVal value As Decimal)
            If cCumCarBillCount <> value Then
                cCumCarBillCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CumCarBillWeight() As Decimal
        Get
            CumCarBillWeight = cCumCarBillWeight
        End Get
        Set(ByVal value As Decimal)
            If cCumCarBillWeight <> value Then
                cCumCarBillWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AuditStatus() As Integer
        Get
            AuditStatus = lAuditStatus
        End Get
        Set(ByVal value As Integer)
            If lAuditStatus <> value Then
                lAuditStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReMark() As String
        Get
            ReMark = strReMark
        End Get
        Set(ByVal value As String)
            If strReMark <> value Then
                strReMark = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NTWeightCount() As Decimal
        Get
            NTWeightCount = cNTWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cNTWeightCount <> value Then
                cNTWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DMGWeightCount() As Decimal
        Get
            DMGWeightCount = cDMGWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cDMGWeightCount <> value Then
                cDMGWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal value As String)
            If strFeeObjectNo <> value Then
                strFeeObjectNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads one row into the fields, with lKey defaulting to the current RailwayID. If both are
    ''' negative it returns False and leaves the state alone. Any later failure clears the object to
    ''' a blank new record.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' With the default of -1 the current ID is used; on a blank object that is also -1, so the
        ' next test returns False.
        If lKey < 0 Then lKey = lRailwayID
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False

        ' The connection is checked again on every call, not only in SetService.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the data fields but not RailwayID, so the key is stored only
            ' after the read succeeds.
            If Me.LoadDataFromDB(lKey) Then
                lRailwayID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only a full success gets here. OBJ_LOAD lets later setter changes switch the status to
        ' OBJ_CHANGE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD
        Exit Function
L1:
        ' Clearing on failure means no partial read remains. The object becomes OBJ_NEW with ID
        ' -1, so a SaveToDB that follows would insert.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Turns this object into an unsaved duplicate of row lKey (default: the current ID). After it
    ''' returns True, SaveToDB inserts a new row instead of touching the source. A negative key on
    ''' both counts returns False.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim BRet As Boolean

        BRet = lKey < 0
        If BRet Then lKey = lRailwayID

        ' lKey can still be negative after falling back to RailwayID, for example on a blank
        ' object.
        BRet = lKey < 0
        If BRet Then
            Return False

        Else
            BRet = (lKey = lRailwayID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD)
            ' When the same key is already loaded, the data is reused without a database read.
            ' RailwayID drops to -1, so the copy cannot update or delete the source row.
            If BRet Then
                lRailwayID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                Return True
            Else
                ' The shortcut above needs OBJ_LOAD, so an object with the same key but unsaved
                ' edits (OBJ_CHANGE) comes through here. Its edits are replaced by the stored
                ' values before the copy is made.
                BRet = LoadFromDB(lKey)
                If BRet Then
                    lRailwayID = -1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Persists by lObjStatus. OBJ_NEW inserts and takes the new identity, OBJ_CHANGE updates by
    ''' RailwayID, OBJ_LOAD returns True with no database work, and any other status fails. Unlike
    ''' LoadFromDB, a failure here keeps the fields.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim sSql As String

        SaveToDB = False

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

                    sSql = Me.GetInsertSQL()
                    ' The returned value becomes the ID even when it is 0 or less. That case
                    ' counts as failure and leaves the status at OBJ_NEW.
                    lRailwayID = G_objService.DB_GetInsertID(sSql, False)
                    If lRailwayID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGE
                    sSql = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                        ' After the update the object counts as freshly loaded, so saving again
                        ' with no further changes does nothing.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD
                    SaveToDB = True

                ' Also reached for OBJ_DELETE, which therefore cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes row lKey (default: the current ID) after checking that it exists. On success the
    ''' object is cleared to a blank new record.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim sSql As String

        If lKey < 0 Then lKey = lRailwayID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' This read also overwrites the in-memory data fields with the row being deleted, even
        ' when lKey differs from RailwayID. If no row matches, the call stops here.
        If Me.LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect() Then
            sSql = "Delete From WMSRailway Where RailwayID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSql, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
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
        ' Reached only on success. It resets every field, sets RailwayID to -1 and leaves the
        ' status at OBJ_NEW.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Copies each column of row lKey into the matching field through the service's conversion
    ''' helpers. RailwayID and lObjStatus are left for the caller to set. Returns False when no row
    ''' matches or a read fails.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim sSql As String
        Dim MyRec As ADODB.Recordset

        sSql = "Select * From WMSRailway Where RailwayID= " & lKey
        MyRec = G_objService.DB_ExecSelectSQL(sSql, False)
        ' EOF right after the select means no row matched. The recordset is closed and no field is
        ' overwritten.
        If MyRec.EOF Then
            MyRec.Close()
            Return False
        Else
            LoadDataFromDB = True
        End If

        lOMSLsOrderID = G_objService.SB_MyVal(MyRec.Fields("OMSLsOrderID").Value)
        dtInPutDate = G_objService.DB_MyDate(MyRec.Fields("InPutDate").Value)
        dtSendDate = G_objService.DB_MyDate(MyRec.Fields("SendDate").Value)
        strContracCode = G_objService.SB_MyTrim(MyRec.Fields("ContracCode").Value)
        strCarCode = G_objService.SB_MyTrim(MyRec.Fields("CarCode").Value)
        cQuantityCount = G_objService.SB_MyVal(MyRec.Fields("QuantityCount").Value)
        cTonageCount = G_objService.SB_MyVal(MyRec.Fields("TonageCount").Value)
        strDepNo = G_objService.SB_MyTrim(MyRec.Fields("DepNo").Value)
        strArriveNo = G_objService.SB_MyTrim(MyRec.Fields("ArriveNo").Value)
        strStockCustomerNo = G_objService.SB_MyTrim(MyRec.Fields("StockCustomerNo").Value)
        strWarehouseNo = G_objService.SB_MyTrim(MyRec.Fields("WarehouseNo").Value)
        strConsigneeNo = G_objService.SB_MyTrim(MyRec.Fields("ConsigneeNo").Value)
        strStockCode = G_objService.SB_MyTrim(MyRec.Fields("StockCode").Value)
        strCargoName = G_objService.SB_MyTrim(MyRec.Fields("CargoName").Value)
        strModelCode = G_objService.SB_MyTrim(MyRec.Fields("ModelCode").Value)
        strFactory = G_objService.SB_MyTrim(MyRec.Fields("Factory").Value)
        lOrderStatus = G_objService.SB_MyVal(MyRec.Fields("OrderStatus").Value)
        strWaybillCode = G_objService.SB_MyTrim(MyRec.Fields("WaybillCode").Value)
        lTransType = G_objService.SB_MyVal(MyRec.Fields("TransType").Value)
        cCumInMainCount = G_objService.SB_MyVal(MyRec.Fields("CumInMainCount").Value)
        cCumInMainWeight = G_objService.SB_MyVal(MyRec.Fields("CumInMainWeight").Value)
        cCumTransCount = G_objService.SB_MyVal(MyRec.Fields("CumTransCount").Value)
        cCumTransWeight = G_objService.SB_MyVal(MyRec.Fields("CumTransWeight").Value)
        cCumCarBillCount = G_objService.SB_MyVal(MyRec.Fields("CumCarBillCount").Value)
        cCumCarBillWeight = G_objService.SB_MyVal(MyRec.Fields("CumCarBillWeight").Value)
        lAuditStatus = G_objService.SB_MyVal(MyRec.Fields("AuditStatus").Value)
        strReMark = G_objService.SB_MyTrim(MyRec.Fields("ReMark").Value)
        cNTWeightCount = G_objService.SB_MyVal(MyRec.Fields("NTWeightCount").Value)
        cDMGWeightCount = G_objService.SB_MyVal(MyRec.Fields("DMGWeightCount").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(MyRec.Fields("FeeObjectNo").Value)
        MyRec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' MyRec is Nothing if the select itself failed, so it is checked before being closed.
        If Not MyRec Is Nothing AndAlso MyRec.State = ADODB.ObjectStateEnum.adStateOpen Then MyRec.Close()
        Return False
    End Function
    ''' <summary>
    ''' Builds an UPDATE that writes every column, not only the changed ones, keyed by the current
    ''' RailwayID. Strings go through SB_FormatSQLString inside single quotes, dates use a fixed
    ''' pattern, and numbers are joined as they are.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim sTmp As String

        sTmp = "Update WMSRailway Set "

        sTmp = sTmp & "OMSLsOrderID =" & lOMSLsOrderID & ","
        ' A cleared object holds 1900-01-01, which is written as '1900-01-01 00:00:00'.
        sTmp = sTmp & "InPutDate ='" & Format(dtInPutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sTmp = sTmp & "SendDate ='" & Format(dtSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sTmp = sTmp & "ContracCode ='" & G_objService.SB_FormatSQLString(strContracCode) & "',"
        sTmp = sTmp & "CarCode ='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        ' The & operator turns Decimal and Integer values into text using the current culture's
        ' number format.
        sTmp = sTmp & "QuantityCount =" & cQuantityCount & ","
        sTmp = sTmp & "TonageCount =" & cTonageCount & ","
        sTmp = sTmp & "DepNo ='" & G_objService.SB_FormatSQLString(strDepNo) & "',"
        sTmp = sTmp & "ArriveNo ='" & G_objService.SB_FormatSQLString(strArriveNo) & "',"
        sTmp = sTmp & "StockCustomerNo ='" & G_objService.SB_FormatSQLString(strStockCustomerNo) & "',"
        sTmp = sTmp & "WarehouseNo ='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        sTmp = sTmp & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        sTmp = sTmp & "StockCode ='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        sTmp = sTmp & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        sTmp = sTmp & "ModelCode ='" & G_objService.SB_FormatSQLString(strModelCode) & "',"
        sTmp = sTmp & "Factory ='" & G_objService.SB_FormatSQLString(strFactory) & "',"
        sTmp = sTmp & "OrderStatus =" & lOrderStatus & ","
        sTmp = sTmp & "WaybillCode ='" & G_objService.SB_FormatSQLString(strWaybillCode) & "',"
        sTmp = sTmp & "TransType =" & lTransType & ","
        sTmp = sTmp & "CumInMainCount =" & cCumInMainCount & ","
        sTmp = sTmp & "CumInMainWeight =" & cCumInMainWeight & ","
        sTmp = sTmp & "CumTransCount =" & cCumTransCount & ","
        sTmp = sTmp & "CumTransWeight =" & cCumTransWeight & ","
        sTmp = sTmp & "CumCarBillCount =" & cCumCarBillCount & ","
        sTmp = sTmp & "CumCarBillWeight =" & cCumCarBillWeight & ","
        sTmp = sTmp & "AuditStatus =" & lAuditStatus & ","
        sTmp = sTmp & "ReMark ='" & G_objService.SB_FormatSQLString(strReMark) & "',"
        sTmp = sTmp & "NTWeightCount =" & cNTWeightCount & ","
        sTmp = sTmp & "DMGWeightCount =" & cDMGWeightCount & ","
        sTmp = sTmp & "FeeObjectNo ='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "'"

        sTmp = sTmp & " Where RailwayID =" & lRailwayID
        GetUpdateSQL = sTmp
    End Function
    ''' <summary>
    ''' Lists the same columns as GetUpdateSQL, leaving out RailwayID so the database assigns it;
    ''' SaveToDB reads that value back through DB_GetInsertID. When a column is added, the value
    ''' list below must keep the same position as the name list.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim sTmp As String
        sTmp = "Insert Into WMSRailway ("
        sTmp = sTmp & "OMSLsOrderID,"
        sTmp = sTmp & "InPutDate,"
        sTmp = sTmp & "SendDate,"
        sTmp = sTmp & "ContracCode,"
        sTmp = sTmp & "CarCode,"
        sTmp = sTmp & "QuantityCount,"
        sTmp = sTmp & "TonageCount,"
        sTmp = sTmp & "DepNo,"
        sTmp = sTmp & "ArriveNo,"
        sTmp = sTmp & "StockCustomerNo,"
        sTmp = sTmp & "WarehouseNo,"
        sTmp = sTmp & "ConsigneeNo,"
        sTmp = sTmp & "StockCode,"
        sTmp = sTmp & "CargoName,"
        sTmp = sTmp & "ModelCode,"
        sTmp = sTmp & "Factory,"
        sTmp = sTmp & "OrderStatus,"
        sTmp = sTmp & "WaybillCode,"
        sTmp = sTmp & "TransType,"
        sTmp = sTmp & "CumInMainCount,"
        sTmp = sTmp & "CumInMainWeight,"
        sTmp = sTmp & "CumTransCount,"
        sTmp = sTmp & "CumTransWeight,"
        sTmp = sTmp & "CumCarBillCount,"
        sTmp = sTmp & "CumCarBillWeight,"
        sTmp = sTmp & "AuditStatus,"
        sTmp = sTmp & "ReMark,"
        sTmp = sTmp & "NTWeightCount,"
        sTmp = sTmp & "DMGWeightCount,"
        sTmp = sTmp & "FeeObjectNo"
        sTmp = sTmp & ") Values("
        ' Values follow the column list exactly, from OMSLsOrderID first to FeeObjectNo last, with
        ' the same quoting rules as GetUpdateSQL.
        sTmp = sTmp & "" & lOMSLsOrderID & ","
        sTmp = sTmp & "'" & Format(dtInPutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sTmp = sTmp & "'" & Format(dtSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strContracCode) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
        sTmp = sTmp & "" & cQuantityCount & ","
        sTmp = sTmp & "" & cTonageCount & ","
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strDepNo) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strArriveNo) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strStockCustomerNo) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strModelCode) & "',"
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strFactory) & "',"
        sTmp = sTmp & "" & lOrderStatus & ","
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strWaybillCode) & "',"
        sTmp = sTmp & "" & lTransType & ","
        sTmp = sTmp & "" & cCumInMainCount & ","
        sTmp = sTmp & "" & cCumInMainWeight & ","
        sTmp = sTmp & "" & cCumTransCount & ","
        sTmp = sTmp & "" & cCumTransWeight & ","
        sTmp = sTmp & "" & cCumCarBillCount & ","
        sTmp = sTmp & "" & cCumCarBillWeight & ","
        sTmp = sTmp & "" & lAuditStatus & ","
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strReMark) & "',"
        sTmp = sTmp & "" & cNTWeightCount & ","
        sTmp = sTmp & "" & cDMGWeightCount & ","
        sTmp = sTmp & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "'"
        sTmp = sTmp & ")"
        GetInsertSQL = sTmp
    End Function

    ''' <summary>
    ''' Resets to a blank new record: status OBJ_NEW, RailwayID and OMSLsOrderID -1, both dates 1
    ''' January 1900, strings empty and numbers 0. LoadFromDB and Delete use it to drop state, and
    ''' the constructor uses it to start one.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        lRailwayID = -1
        lOMSLsOrderID = -1
        dtInPutDate = CDate("1900-01-01")
        dtSendDate = CDate("1900-01-01")
        strContracCode = ""
        strCarCode = ""
        cQuantityCount = 0
        cTonageCount = 0
        strDepNo = ""
        strArriveNo = ""
        strStockCustomerNo = ""
        strWarehouseNo = ""
        strConsigneeNo = ""
        strStockCode = ""
        strCargoName = ""
        strModelCode = ""
        strFactory = ""
        lOrderStatus = 0
        strWaybillCode = ""
        lTransType = 0
        cCumInMainCount = 0
        cCumInMainWeight = 0
        cCumTransCount = 0
        cCumTransWeight = 0
        cCumCarBillCount = 0
        cCumCarBillWeight = 0
        lAuditStatus = 0
        strReMark = ""
        cNTWeightCount = 0
        cDMGWeightCount = 0
        strFeeObjectNo = ""
    End Sub
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Called by the data setters after a real change. Only OBJ_LOAD moves, to OBJ_CHANGE. A new
    ''' object stays OBJ_NEW so SaveToDB still inserts, and OBJ_CHANGE and OBJ_DELETE stay as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                '状态不变

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGE
                '状态不变

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOAD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CHANGE

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETE
                '状态不变
        End Select
    End Sub

    '生成销售单
    Public Function MakeRailwayToWMSOrderOutSale(ByVal lRailwayIDs As String, ByVal lQtys As String, Optional ByRef lOutSaleID As Integer = -1) As Boolean
        ' Takes a comma-separated list of RailwayIDs and a list of quantities paired with it by
        ' position. All selected rows must share OMSLsOrderID, InPutDate, ContracCode,
        ' StockCustomerNo, WarehouseNo and ConsigneeNo. The header is filled from that shared
        ' group and one line is built per row. The new OutSaleID is returned through lOutSaleID.
        Dim objWMSOPOutSale As New WMSOPOutSale
        Dim objRailway As WMSRailway
        Dim MyRec As ADODB.Recordset
        Dim sSql As String
        Dim x As Integer
        Dim lMyRailwayID As Integer
        Dim cMyQty As Decimal
        Dim sIDList As String = ""
        '生成销售单字头，选中铁路汇总件数 
        '生成销售单明细
        objWMSOPOutSale.SetService(G_objService)
        ' A separate WMSRailway instance is reused to load each selected row, so this object's own
        ' fields are never touched by the call.
        objRailway = New WMSRailway
        objRailway.SetService(G_objService)
        ' Each ID goes through Val and CLng before being joined into the IN list, so non-numeric
        ' text becomes 0. For example, "12, 7" gives "12,7".
        For x = 1 To G_objService.SB_SeperateGetCount(lRailwayIDs, ",")
            If sIDList <> "" Then sIDList = sIDList & ","
            sIDList = sIDList & CLng(Val(G_objService.SB_SeperateGetItem(lRailwayIDs, x, ",")))
        Next
        ' Grouping by the six header columns gives one result row per distinct combination among
        ' the selected records.
        sSql = "Select OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo From WMSRailway Where RailwayID In(" & sIDList & ") Group by OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo"
        MyRec = G_objService.DB_ExecSelectSQL(sSql, False)
        ' If none of the IDs exists, the recordset is empty. The method then falls through to
        ' return True with nothing created and lOutSaleID unchanged.
        If MyRec.EOF = False Then
            ' More than one group means the selection mixes header values. For example, two rows
            ' with different WarehouseNo give two groups and the call stops before anything is
            ' built.
            If MyRec.RecordCount > 1 Then
                strErrorMsg = "所选物料明细导入日期、客户合同号、存货方、仓库、收货人必须一致！"
                Return False
            End If
            Dim objColl As New ArrayList
            Dim objItem As WMSOutPreItem
            For x = 1 To G_objService.SB_SeperateGetCount(lRailwayIDs, ",")
                ' The item at position x in each list is paired with the other. The strings are
                ' converted implicitly to Integer and Decimal on assignment.
                lMyRailwayID = G_objService.SB_SeperateGetItem(lRailwayIDs, x, ",")
                cMyQty = G_objService.SB_SeperateGetItem(lQtys, x, ",")
                ' A row that fails to load is skipped without an error, so the order can end up
                ' with fewer lines than IDs given.
                If objRailway.LoadFromDB(lMyRailwayID) Then
                    ' The remaining balance is TonageCount minus CumInMainWeight minus
                    ' CumTransWeight. For example, 60 - 20 - 15 leaves 25, so a quantity of 25000
                    ' passes and 25500 stops the whole call. A failure here returns before
                    ' anything is saved, because the order and its lines are written only
                    ' after this loop ends.
                    If cMyQty / 1000 > objRailway.TonageCount - objRailway.CumInMainWeight - objRailway.CumTransWeight Then
                        strErrorMsg = "KeyID=" + CStr(lMyRailwayID) + ",输入数量" + CStr(cMyQty) + "不能大于结余数量！"
                        Return False
                    End If
                    objItem = New WMSOutPreItem
                    objItem.SetService(G_objService)
                    objItem.RailwayID = objRailway.RailwayID
                    objItem.OutPreItemQty = cMyQty
                    objItem.OutPreItemCargoNo = objRailway.StockCode
                    ' MakeDefFromMaterial runs after the cargo number is set. The style, model and
                    ' match values are assigned after it, so those three values are the ones left
                    ' on the item.
                    objItem.MakeDefFromMaterial()
                    objItem.OutPreItemStyleNo = objRailway.ModelCode
                    objItem.OutPreItemCargoModel = objRailway.CarCode
                    objItem.OutPreItemMatch3No = objRailway.Factory
                    objColl.Add(objItem)
                End If
            Next
            objWMSOPOutSale.OutPayType = 3
            objWMSOPOutSale.InPayType = 3
            ' Both the making date and the sale date take the group's InPutDate, and ContracCode
            ' fills both customer codes. StockCustomerNo goes to CustomerFromNo and ConsigneeNo to
            ' CustomerToNo.
            objWMSOPOutSale.MakingDate = MyRec.Fields("InPutDate").Value
            objWMSOPOutSale.OutSaleDate = MyRec.Fields("InPutDate").Value
            objWMSOPOutSale.CustomerFromCode = MyRec.Fields("ContracCode").Value
            objWMSOPOutSale.CustomerToCode = MyRec.Fields("ContracCode").Value
            objWMSOPOutSale.CustomerFromNo = MyRec.Fields("StockCustomerNo").Value
            objWMSOPOutSale.CustomerToNo = MyRec.Fields("ConsigneeNo").Value
            objWMSOPOutSale.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objWMSOPOutSale.DepartmentNo = G_objService.LG_GetParaStr(100)
            objWMSOPOutSale.WareHouseFromNo = MyRec.Fields("WarehouseNo").Value
            ' The header is saved before any line. If that save fails, nothing is written and the
            ' prepared items are dropped.
            If objWMSOPOutSale.SaveToDB() Then
                lOutSaleID = objWMSOPOutSale.OutSaleID
                ' OMSLsOrderID is written by a separate UPDATE, keyed by the new OutSaleID, after
                ' the header insert.
                G_objService.DB_ExecUpdateSQL("Update WMSOPOutSale Set OMSLsOrderID=" & G_objService.SB_MyVal(MyRec.Fields("OMSLsOrderID").Value) & " Where OutSaleID=" & objWMSOPOutSale.OutSaleID, False)
                Dim objItemI As New WMSOutPreItem
                For Each objItemI In objColl
                    ' Each item is linked to the header through OutPreMainID, the same link that
                    ' CheckTotal's outbound sum joins on.
                    objItemI.OutPreMainID = objWMSOPOutSale.OutPreMainID
                    If objItemI.SaveToDB() Then
                        ' Totals are recomputed only for items whose save succeeds. A failed item
                        ' save does not stop the loop or change the True result.
                        CheckTotal(objItemI.RailwayID)
                    End If
                Next
                Return True
            Else
                strErrorMsg = "新增数据错误!"
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Recomputes three cumulative columns of one WMSRailway row in a single UPDATE built from
    ''' correlated subqueries. CumInMainCount counts packages in WMSInPreItem, CumInMainWeight sums
    ''' inbound quantity, and CumTransWeight sums outbound quantity; both sums are divided by 1000.
    ''' Other cumulative columns are left as they are.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim sSql As String
        sSql = ""
        sSql = sSql + vbCrLf + "Update "
        sSql = sSql + vbCrLf + vbTab + "WMSRailway "
        sSql = sSql + vbCrLf + "Set"
        ' CEILING rounds up each line's quantity divided by its quantity per package before
        ' summing. ISNULL turns a row with no inbound items into 0.
        sSql = sSql + vbCrLf + vbTab + "CumInMainCount=(Select ISNULL(SUM(CEILING(InPreItemQty/InPreQtyPerPackage)),0) From  WMSInPreItem Where  WMSInPreItem.RailwayID =WMSRailway.RailwayID),"
        ' For example, inbound items of 12000 and 8000 give 20000 / 1000 = 20. That is the scale
        ' TonageCount is compared against in MakeRailwayToWMSOrderOutSale.
        sSql = sSql + vbCrLf + vbTab + "CumInMainWeight=(Select ISNULL(SUM(InPreItemQty),0) From  WMSInPreItem Where  WMSInPreItem.RailwayID =WMSRailway.RailwayID)/1000,"
        ' The join to WMSOPOutSale and the OutPreMainID > 0 test count only outbound items
        ' attached to a saved sale header.
        sSql = sSql + vbCrLf + vbTab + "CumTransWeight=(Select ISNULL(SUM(OutPreItemQty),0) From  WMSOutPreItem,WMSOPOutSale Where WMSOutPreItem.OutPreMainID=WMSOPOutSale.OutPreMainID And WMSOutPreItem.OutPreMainID>0 And WMSOutPreItem.RailwayID =WMSRailway.RailwayID)/1000 "
        sSql = sSql + vbCrLf + "Where "
        sSql = sSql + vbCrLf + vbTab + "WMSRailway.RailwayID=" & lKeyID
        ' Being a Sub, it reports no result to the caller. MakeRailwayToWMSOrderOutSale calls it
        ' once per saved item.
        G_objService.DB_ExecUpdateSQL(sSql, False)
    End Sub
End Class
