''' <summary>
''' Holds one WMSRailway table row in memory and moves it to and from the database through the
''' shared G_objService connection. Every field starts from ClearData, which marks the object
''' SYSOBJ_INSERT with RailwayID -1. LoadFromDB fills the fields through LoadDataFromDB and marks
''' the object SYSOBJ_LOW, and any setter that really changes a value calls ChangeObjStatus, which
''' turns SYSOBJ_LOW into SYSOBJ_UPDATE. SaveToDB picks GetInsertSQL or GetUpdateSQL from that
''' status and then returns the object to SYSOBJ_LOW. CopyFromDB and Delete reuse the same load step
''' and leave the object in SYSOBJ_INSERT. SetService must supply a connected service before any
''' database call.
''' </summary>
Public Class WMSRailway
    Inherits CalvoBex.SysBaseCargo

#Region "WMSRailway Member Variables"

    ''' <summary>
    ''' Persistence state that SaveToDB reads: SYSOBJ_INSERT after ClearData, SYSOBJ_LOW after a
    ''' successful load or save, SYSOBJ_UPDATE after a setter changes a loaded value; any other
    ''' value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The load, save and delete paths append to this text, and nothing in this class clears it, so
    ''' it can hold messages from several calls in a row.
    ''' </summary>
    Private strErrorMsg As String

	''' <summary>
	''' Row key; -1 marks an object with no row, as set by ClearData, CopyFromDB and Delete, and
	''' SaveToDB replaces it with the id returned for a newly inserted row.
	''' </summary>
	Private lRailwayID As Int32
	''' <summary>
	''' Starts at -1 after ClearData, unlike the other integer fields, which start at 0.
	''' </summary>
	Private lOMSLsOrderID As Int32
	''' <summary>
	''' Each DateTime field starts at 1900-01-01 after ClearData, and that value is written into the
	''' SQL as a quoted date, never as NULL.
	''' </summary>
	Private dtInPutDate As DateTime
	Private dtSendDate As DateTime
	''' <summary>
	''' String fields start as "" and always pass through SB_FormatSQLString before being placed
	''' between single quotes in the SQL.
	''' </summary>
	Private strContracCode As String
	Private strCarCode As String
	''' <summary>
	''' Decimal fields start at 0 and reach the SQL only through FormatSQLDecimal.
	''' </summary>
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
	Private lOrderStatus As Int32
	Private strWaybillCode As String
	Private lTransType As Int32
	Private cCumInMainCount As Decimal
	Private cCumInMainWeight As Decimal
	Private cCumTransCount As Decimal
	Private cCumTransWeight As Decimal
	Private cCumCarBillCount As Decimal
	Private cCumCarBillWeight As Decimal
	Private lAuditStatus As Int32
	Private strReMark As String
	Private cNTWeightCount As Decimal
	Private cDMGWeightCount As Decimal
	Private cGoodsTrafficRecordUnit As Decimal
	Private dtGoodsTrafficRecordDate As DateTime
	Private strGoodsTrafficRecordPersonNo As String
	Private strGoodsTrafficRecordCode As String
	Private strTraceNote As String
	Private strTracePersonNo As String
	Private dtTraceDate As DateTime
	Private cCompensateCount As Decimal
	Private dtCompensateDate As DateTime
	Private strCompensatePersonNo As String
	Private strFeeObjectNo As String
#End Region

#Region "WMSRailway Constructor Function"
    ''' <summary>
    ''' A new object is at once in the SYSOBJ_INSERT state with RailwayID -1, so its first SaveToDB
    ''' inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a service that reports DB_IsConnect is stored; on False, G_objService keeps whatever it
    ''' held before. LoadFromDB, SaveToDB and Delete also check DB_IsConnect when they are called.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "WMSRailway Property Functions"
    ''' <summary>
    ''' The setter writes the state directly without ChangeObjStatus, so a caller can force
    ''' SaveToDB's branch: SYSOBJ_UPDATE forces an UPDATE, SYSOBJ_LOW makes SaveToDB return True
    ''' without writing, and SYSOBJ_DELETE makes it fail with the state message.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

	''' <summary>
	''' Unlike the data setters, this one never calls ChangeObjStatus: changing the key alone leaves
	''' the state as it is and only changes which row GetUpdateSQL's Where clause and a keyless
	''' LoadFromDB, CopyFromDB or Delete address.
	''' </summary>
	Public Property RailwayID() As Int32
		Get
			RailwayID = lRailwayID
		End Get
		Set(ByVal Value As Int32)
			lRailwayID = Value
		End Set
	End Property

	''' <summary>
	''' Every data setter follows this pattern: only a real change stores the value and calls
	''' ChangeObjStatus. Example: after a load, changing 5 to 7 moves SYSOBJ_LOW to SYSOBJ_UPDATE;
	''' writing 7 again changes nothing, and writing 5 back leaves SYSOBJ_UPDATE in place.
	''' </summary>
	Public Property OMSLsOrderID() As Int32
		Get
			OMSLsOrderID = lOMSLsOrderID
		End Get
		Set(ByVal Value As Int32)
			If Me.lOMSLsOrderID <> Value Then
				Me.lOMSLsOrderID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' DateTime inequality compares ticks only, so two values that differ only in Kind count as
	''' equal and do not mark the object changed.
	''' </summary>
	Public Property InPutDate() As DateTime
		Get
			InPutDate = dtInPutDate
		End Get
		Set(ByVal Value As DateTime)
			If Me.dtInPutDate <> Value Then
				Me.dtInPutDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SendDate() As DateTime
		Get
			SendDate = dtSendDate
		End Get
		Set(ByVal Value As DateTime)
			If Me.dtSendDate <> Value Then
				Me.dtSendDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' VB string inequality treats Nothing as equal to an empty string, so writing Nothing over ""
	''' is no change: the field keeps "" and the state does not move.
	''' </summary>
	Public Property ContracCode() As String
		Get
			ContracCode = strContracCode
		End Get
		Set(ByVal Value As String)
			If Me.strContracCode <> Value Then
				Me.strContracCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CarCode() As String
		Get
			CarCode = strCarCode
		End Get
		Set(ByVal Value As String)
			If Me.strCarCode <> Value Then
				Me.strCarCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Decimal inequality compares value, not scale: writing 5.00 over 5.0 counts as no change, so
	''' the field keeps 5.0 and FormatSQLDecimal later writes 5.0.
	''' </summary>
	Public Property QuantityCount() As Decimal
		Get
			QuantityCount = cQuantityCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cQuantityCount <> Value Then
				Me.cQuantityCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TonageCount() As Decimal
		Get
			TonageCount = cTonageCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cTonageCount <> Value Then
				Me.cTonageCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DepNo() As String
		Get
			DepNo = strDepNo
		End Get
		Set(ByVal Value As String)
			If Me.strDepNo <> Value Then
				Me.strDepNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ArriveNo() As String
		Get
			ArriveNo = strArriveNo
		End Get
		Set(ByVal Value As String)
			If Me.strArriveNo <> Value Then
				Me.strArriveNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property StockCustomerNo() As String
		Get
			StockCustomerNo = strStockCustomerNo
		End Get
		Set(ByVal Value As String)
			If Me.strStockCustomerNo <> Value Then
				Me.strStockCustomerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WarehouseNo() As String
		Get
			WarehouseNo = strWarehouseNo
		End Get
		Set(ByVal Value As String)
			If Me.strWarehouseNo <> Value Then
				Me.strWarehouseNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConsigneeNo() As String
		Get
			ConsigneeNo = strConsigneeNo
		End Get
		Set(ByVal Value As String)
			If Me.strConsigneeNo <> Value Then
				Me.strConsigneeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property StockCode() As String
		Get
			StockCode = strStockCode
		End Get
		Set(ByVal Value As String)
			If Me.strStockCode <> Value Then
				Me.strStockCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoName() As String
		Get
			CargoName = strCargoName
		End Get
		Set(ByVal Value As String)
			If Me.strCargoName <> Value Then
				Me.strCargoName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ModelCode() As String
		Get
			ModelCode = strModelCode
		End Get
		Set(ByVal Value As String)
			If Me.strModelCode <> Value Then
				Me.strModelCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Factory() As String
		Get
			Factory = strFactory
		End Get
		Set(ByVal Value As String)
			If Me.strFactory <> Value Then
				Me.strFactory = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Stored as a plain Int32; this class gives its values no meaning and writes it unquoted
	''' through CStr.
	''' </summary>
	Public Property OrderStatus() As Int32
		Get
			OrderStatus = lOrderStatus
		End Get
		Set(ByVal Value As Int32)
			If Me.lOrderStatus <> Value Then
				Me.lOrderStatus = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WaybillCode() As String
		Get
			WaybillCode = strWaybillCode
		End Get
		Set(ByVal Value As String)
			If Me.strWaybillCode <> Value Then
				Me.strWaybillCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TransType() As Int32
		Get
			TransType = lTransType
		End Get
		Set(ByVal Value As Int32)
			If Me.lTransType <> Value Then
				Me.lTransType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' These six values are only stored, loaded and written back; no member of this class computes
	''' them or adds to them.
	''' </summary>
	Public Property CumInMainCount() As Decimal
		Get
			CumInMainCount = cCumInMainCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumInMainCount <> Value Then
				Me.cCumInMainCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CumInMainWeight() As Decimal
		Get
			CumInMainWeight = cCumInMainWeight
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumInMainWeight <> Value Then
				Me.cCumInMainWeight = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CumTransCount() As Decimal
		Get
			CumTransCount = cCumTransCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumTransCount <> Value Then
				Me.cCumTransCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CumTransWeight() As Decimal
		Get
			CumTransWeight = cCumTransWeight
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumTransWeight <> Value Then
				Me.cCumTransWeight = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CumCarBillCount() As Decimal
		Get
			CumCarBillCount = cCumCarBillCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumCarBillCount <> Value Then
				Me.cCumCarBillCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CumCarBillWeight() As Decimal
		Get
			CumCarBillWeight = cCumCarBillWeight
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCumCarBillWeight <> Value Then
				Me.cCumCarBillWeight = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AuditStatus() As Int32
		Get
			AuditStatus = lAuditStatus
		End Get
		Set(ByVal Value As Int32)
			If Me.lAuditStatus <> Value Then
				Me.lAuditStatus = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ReMark() As String
		Get
			ReMark = strReMark
		End Get
		Set(ByVal Value As String)
			If Me.strReMark <> Value Then
				Me.strReMark = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property NTWeightCount() As Decimal
		Get
			NTWeightCount = cNTWeightCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cNTWeightCount <> Value Then
				Me.cNTWeightCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DMGWeightCount() As Decimal
		Get
			DMGWeightCount = cDMGWeightCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cDMGWeightCount <> Value Then
				Me.cDMGWeightCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property GoodsTrafficRecordUnit() As Decimal
		Get
			GoodsTrafficRecordUnit = cGoodsTrafficRecordUnit
		End Get
		Set(ByVal Value As Decimal)
			If Me.cGoodsTrafficRecordUnit <> Value Then
				Me.cGoodsTrafficRecordUnit = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property GoodsTrafficRecordDate() As DateTime
		Get
			GoodsTrafficRecordDate = dtGoodsTrafficRecordDate
		End Get
		Set(ByVal Value As DateTime)
			If Me.dtGoodsTrafficRecordDate <> Value Then
				Me.dtGoodsTrafficRecordDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property GoodsTrafficRecordPersonNo() As String
		Get
			GoodsTrafficRecordPersonNo = strGoodsTrafficRecordPersonNo
		End Get
		Set(ByVal Value As String)
			If Me.strGoodsTrafficRecordPersonNo <> Value Then
				Me.strGoodsTrafficRecordPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property GoodsTrafficRecordCode() As String
		Get
			GoodsTrafficRecordCode = strGoodsTrafficRecordCode
		End Get
		Set(ByVal Value As String)
			If Me.strGoodsTrafficRecordCode <> Value Then
				Me.strGoodsTrafficRecordCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TraceNote() As String
		Get
			TraceNote = strTraceNote
		End Get
		Set(ByVal Value As String)
			If Me.strTraceNote <> Value Then
				Me.strTraceNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TracePersonNo() As String
		Get
			TracePersonNo = strTracePersonNo
		End Get
		Set(ByVal Value As String)
			If Me.strTracePersonNo <> Value Then
				Me.strTracePersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TraceDate() As DateTime
		Get
			TraceDate = dtTraceDate
		End Get
		Set(ByVal Value As DateTime)
			If Me.dtTraceDate <> Value Then
				Me.dtTraceDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CompensateCount() As Decimal
		Get
			CompensateCount = cCompensateCount
		End Get
		Set(ByVal Value As Decimal)
			If Me.cCompensateCount <> Value Then
				Me.cCompensateCount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CompensateDate() As DateTime
		Get
			CompensateDate = dtCompensateDate
		End Get
		Set(ByVal Value As DateTime)
			If Me.dtCompensateDate <> Value Then
				Me.dtCompensateDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CompensatePersonNo() As String
		Get
			CompensatePersonNo = strCompensatePersonNo
		End Get
		Set(ByVal Value As String)
			If Me.strCompensatePersonNo <> Value Then
				Me.strCompensatePersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FeeObjectNo() As String
		Get
			FeeObjectNo = strFeeObjectNo
		End Get
		Set(ByVal Value As String)
			If Me.strFeeObjectNo <> Value Then
				Me.strFeeObjectNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

#End Region

#Region "WMSRailway Load/Copy/Save Functions"

    ''' <summary>
    ''' Reads row lKey into this object, or the current RailwayID when lKey is omitted or negative.
    ''' On success the key is adopted and the state becomes SYSOBJ_LOW; on any failure ClearData
    ''' wipes every field back to the new-object state, so a half-read row is not kept. A negative
    ''' key with a negative RailwayID returns False before the error path, leaving fields and
    ''' ErrorMessage untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lRailwayID
        End If
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        ' Without a connection no query is run; the message is set and the L1 path clears the
        ' object.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lRailwayID = lKey
                LoadFromDB = True
            Else
                ' A missing row gives LoadDataFromDB no message of its own, so ErrorMessage then
                ' gains only the runtime error text, if any.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success, so the freshly loaded values count as unchanged until a setter
        ' alters one.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW
        Exit Function
' ClearData also sets RailwayID to -1 and SYSOBJ_INSERT, so after a failed load the object behaves
' exactly like a new one.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of row lKey: the fields come from the row, but
    ''' RailwayID is -1 and the state is SYSOBJ_INSERT, so the next SaveToDB inserts them as a new
    ''' row and leaves the source row as it was.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then
            lKey = lRailwayID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' When this key is already loaded and unchanged, nothing is reloaded. As on the reload
        ' path, RailwayID drops to -1 and the status flips to SYSOBJ_INSERT.
        If lKey = lRailwayID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW Then
            lRailwayID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT
            Return True
        End If

        ' Goes through LoadFromDB, so a failed copy leaves the object cleared and carries
        ' LoadFromDB's message.
        If LoadFromDB(lKey) = True Then
            lRailwayID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement from lObjStatus alone, without comparing against the database:
    ''' SYSOBJ_INSERT runs GetInsertSQL and takes the new key, SYSOBJ_UPDATE runs GetUpdateSQL for
    ''' the current RailwayID, and SYSOBJ_LOW returns True without touching the database. Any other
    ''' state fails with the state message. Success leaves SYSOBJ_LOW, so a second SaveToDB with no
    ''' edits in between writes nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        ' Without a connection nothing is written, and the fields and the state are kept.
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT
                    strSQL = Me.GetInsertSQL()
                    ' The returned id is stored before it is checked, so on a result of 0 or less
                    ' RailwayID holds that value instead of -1 while the state stays
                    ' SYSOBJ_INSERT.
                    lRailwayID = G_objService.DB_GetInsertID(strSQL, False)
                    If lRailwayID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_UPDATE
                    strSQL = Me.GetUpdateSQL()
                    ' Only the Boolean returned by DB_ExecUpdateSQL decides success here.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' The fields and the state stay as they were before the call, so the same SaveToDB can be run
' again once the cause is gone.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes row lKey, or the current RailwayID when lKey is omitted or negative. The row is
    ''' first loaded into this object, replacing any unsaved edits, so a key with no row fails
    ''' before any DELETE is sent. After the DELETE succeeds, ClearData resets every field, sets
    ''' RailwayID to -1 and sets the state to SYSOBJ_INSERT.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lRailwayID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        ' LoadDataFromDB runs before the connection check below, and this message replaces
        ' whatever text the load appended.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lRailwayID = lKey
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW

        ' The connection is checked only after the load above has already queried through
        ' G_objService.
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            strSQL = "Delete From WMSRailway Where RailwayID= " & CStr(lKey) & ""
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData below sets this same state again while it clears the fields.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT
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
        ClearData()
        Exit Function
' On this path the fields still hold the loaded row and the state is SYSOBJ_LOW, since ClearData
' is skipped.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Copies every column of the row with key lKey into the fields, leaving RailwayID and the
    ''' state to the caller. It returns False with the fields untouched when no row matches. On an
    ''' error partway through, fields already assigned keep their new values; LoadFromDB then clears
    ''' them with ClearData.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim objRec As ADODB.Recordset
        ' The key is turned into text with CStr, so it is always a plain integer, and the row is
        ' looked up by RailwayID alone.
        objRec = G_objService.DB_ExecSelectSQL("Select * From WMSRailway Where RailwayID= " & CStr(lKey) & "", False)
        ' EOF right after the select means no row has this key; the recordset is closed on this
        ' early exit.
        If objRec.EOF = True Then
            LoadDataFromDB = False
            objRec.Close()
            Exit Function
        End If
        LoadDataFromDB = True

		' Numeric columns pass through SB_MyVal and then CInt or CDec, strings through SB_MyTrim,
		' and dates through DB_MyDate; a value that CInt or CDec cannot convert raises an error
		' and lands at L0.
		lOMSLsOrderID = CInt(G_objService.SB_MyVal(objRec.Fields("OMSLsOrderID").Value))
		dtInPutDate = G_objService.DB_MyDate(objRec.Fields("InPutDate").Value)
		dtSendDate = G_objService.DB_MyDate(objRec.Fields("SendDate").Value)
		strContracCode = G_objService.SB_MyTrim(objRec.Fields("ContracCode").Value)
		strCarCode = G_objService.SB_MyTrim(objRec.Fields("CarCode").Value)
		cQuantityCount = CDec(G_objService.SB_MyVal(objRec.Fields("QuantityCount").Value))
		cTonageCount = CDec(G_objService.SB_MyVal(objRec.Fields("TonageCount").Value))
		strDepNo = G_objService.SB_MyTrim(objRec.Fields("DepNo").Value)
		strArriveNo = G_objService.SB_MyTrim(objRec.Fields("ArriveNo").Value)
		strStockCustomerNo = G_objService.SB_MyTrim(objRec.Fields("StockCustomerNo").Value)
		strWarehouseNo = G_objService.SB_MyTrim(objRec.Fields("WarehouseNo").Value)
		strConsigneeNo = G_objService.SB_MyTrim(objRec.Fields("ConsigneeNo").Value)
		strStockCode = G_objService.SB_MyTrim(objRec.Fields("StockCode").Value)
		strCargoName = G_objService.SB_MyTrim(objRec.Fields("CargoName").Value)
		strModelCode = G_objService.SB_MyTrim(objRec.Fields("ModelCode").Value)
		strFactory = G_objService.SB_MyTrim(objRec.Fields("Factory").Value)
		lOrderStatus = CInt(G_objService.SB_MyVal(objRec.Fields("OrderStatus").Value))
		strWaybillCode = G_objService.SB_MyTrim(objRec.Fields("WaybillCode").Value)
		lTransType = CInt(G_objService.SB_MyVal(objRec.Fields("TransType").Value))
		cCumInMainCount = CDec(G_objService.SB_MyVal(objRec.Fields("CumInMainCount").Value))
		cCumInMainWeight = CDec(G_objService.SB_MyVal(objRec.Fields("CumInMainWeight").Value))
		cCumTransCount = CDec(G_objService.SB_MyVal(objRec.Fields("CumTransCount").Value))
		cCumTransWeight = CDec(G_objService.SB_MyVal(objRec.Fields("CumTransWeight").Value))
		cCumCarBillCount = CDec(G_objService.SB_MyVal(objRec.Fields("CumCarBillCount").Value))
		cCumCarBillWeight = CDec(G_objService.SB_MyVal(objRec.Fields("CumCarBillWeight").Value))
		lAuditStatus = CInt(G_objService.SB_MyVal(objRec.Fields("AuditStatus").Value))
		strReMark = G_objService.SB_MyTrim(objRec.Fields("ReMark").Value)
		cNTWeightCount = CDec(G_objService.SB_MyVal(objRec.Fields("NTWeightCount").Value))
		cDMGWeightCount = CDec(G_objService.SB_MyVal(objRec.Fields("DMGWeightCount").Value))
		cGoodsTrafficRecordUnit = CDec(G_objService.SB_MyVal(objRec.Fields("GoodsTrafficRecordUnit").Value))
		dtGoodsTrafficRecordDate = G_objService.DB_MyDate(objRec.Fields("GoodsTrafficRecordDate").Value)
		strGoodsTrafficRecordPersonNo = G_objService.SB_MyTrim(objRec.Fields("GoodsTrafficRecordPersonNo").Value)
		strGoodsTrafficRecordCode = G_objService.SB_MyTrim(objRec.Fields("GoodsTrafficRecordCode").Value)
		strTraceNote = G_objService.SB_MyTrim(objRec.Fields("TraceNote").Value)
		strTracePersonNo = G_objService.SB_MyTrim(objRec.Fields("TracePersonNo").Value)
		dtTraceDate = G_objService.DB_MyDate(objRec.Fields("TraceDate").Value)
		cCompensateCount = CDec(G_objService.SB_MyVal(objRec.Fields("CompensateCount").Value))
		dtCompensateDate = G_objService.DB_MyDate(objRec.Fields("CompensateDate").Value)
		strCompensatePersonNo = G_objService.SB_MyTrim(objRec.Fields("CompensatePersonNo").Value)
		strFeeObjectNo = G_objService.SB_MyTrim(objRec.Fields("FeeObjectNo").Value)
        ' Only the current, first row is read; any further rows with the same key are not looked
        ' at.
        objRec.Close()
        Exit Function
' If the error came from the select call itself, objRec was never assigned and is Nothing, hence
' the check before its state is tested.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRec Is Nothing Then
            If objRec.State = ADODB.ObjectStateEnum.adStateOpen Then objRec.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column, whether edited or not, keyed on the current
    ''' RailwayID. Numbers are inserted unquoted, and decimals are written with a point whatever
    ''' the current culture, as the database needs: 12.5 must appear as 12.5, not
    ''' 12,5.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSRailway Set "

		' Integers go in unquoted through CStr; the -1 that ClearData gives OMSLsOrderID is
		' written as -1.
		strSQL = strSQL & "OMSLsOrderID =" & CStr(lOMSLsOrderID) & ","
		' Dates go in quoted with a 24-hour pattern; ClearData's default is written as '1900-01-01
		' 00:00:00'.
		strSQL = strSQL & "InPutDate ='" & Format(dtInPutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "SendDate ='" & Format(dtSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' Strings pass through SB_FormatSQLString before being wrapped in single quotes.
		strSQL = strSQL & "ContracCode ='" & G_objService.SB_FormatSQLString(strContracCode) & "',"
		strSQL = strSQL & "CarCode ='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
		strSQL = strSQL & "QuantityCount =" & FormatSQLDecimal(cQuantityCount) & ","
		strSQL = strSQL & "TonageCount =" & FormatSQLDecimal(cTonageCount) & ","
		strSQL = strSQL & "DepNo ='" & G_objService.SB_FormatSQLString(strDepNo) & "',"
		strSQL = strSQL & "ArriveNo ='" & G_objService.SB_FormatSQLString(strArriveNo) & "',"
		strSQL = strSQL & "StockCustomerNo ='" & G_objService.SB_FormatSQLString(strStockCustomerNo) & "',"
		strSQL = strSQL & "WarehouseNo ='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
		strSQL = strSQL & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
		strSQL = strSQL & "StockCode ='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
		strSQL = strSQL & "ModelCode ='" & G_objService.SB_FormatSQLString(strModelCode) & "',"
		strSQL = strSQL & "Factory ='" & G_objService.SB_FormatSQLString(strFactory) & "',"
		strSQL = strSQL & "OrderStatus =" & CStr(lOrderStatus) & ","
		strSQL = strSQL & "WaybillCode ='" & G_objService.SB_FormatSQLString(strWaybillCode) & "',"
		strSQL = strSQL & "TransType =" & CStr(lTransType) & ","
		strSQL = strSQL & "CumInMainCount =" & FormatSQLDecimal(cCumInMainCount) & ","
		strSQL = strSQL & "CumInMainWeight =" & FormatSQLDecimal(cCumInMainWeight) & ","
		strSQL = strSQL & "CumTransCount =" & FormatSQLDecimal(cCumTransCount) & ","
		strSQL = strSQL & "CumTransWeight =" & FormatSQLDecimal(cCumTransWeight) & ","
		strSQL = strSQL & "CumCarBillCount =" & FormatSQLDecimal(cCumCarBillCount) & ","
		strSQL = strSQL & "CumCarBillWeight =" & FormatSQLDecimal(cCumCarBillWeight) & ","
		strSQL = strSQL & "AuditStatus =" & CStr(lAuditStatus) & ","
		strSQL = strSQL & "ReMark ='" & G_objService.SB_FormatSQLString(strReMark) & "',"
		strSQL = strSQL & "NTWeightCount =" & FormatSQLDecimal(cNTWeightCount) & ","
		strSQL = strSQL & "DMGWeightCount =" & FormatSQLDecimal(cDMGWeightCount) & ","
		strSQL = strSQL & "GoodsTrafficRecordUnit =" & FormatSQLDecimal(cGoodsTrafficRecordUnit) & ","
		strSQL = strSQL & "GoodsTrafficRecordDate ='" & Format(dtGoodsTrafficRecordDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "GoodsTrafficRecordPersonNo ='" & G_objService.SB_FormatSQLString(strGoodsTrafficRecordPersonNo) & "',"
		strSQL = strSQL & "GoodsTrafficRecordCode ='" & G_objService.SB_FormatSQLString(strGoodsTrafficRecordCode) & "',"
		strSQL = strSQL & "TraceNote ='" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
		strSQL = strSQL & "TracePersonNo ='" & G_objService.SB_FormatSQLString(strTracePersonNo) & "',"
		strSQL = strSQL & "TraceDate ='" & Format(dtTraceDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CompensateCount =" & FormatSQLDecimal(cCompensateCount) & ","
		strSQL = strSQL & "CompensateDate ='" & Format(dtCompensateDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CompensatePersonNo ='" & G_objService.SB_FormatSQLString(strCompensatePersonNo) & "',"
		strSQL = strSQL & "FeeObjectNo ='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "'"
        ' The Where clause uses whatever RailwayID holds, including a key changed through the
        ' RailwayID setter without any state change.
        strSQL = strSQL & " Where RailwayID =" & CStr(lRailwayID) & ""
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT that lists 40 columns and then their values in the same order; RailwayID is
    ''' not in the list, and SaveToDB gets the new key from DB_GetInsertID. Adding a column means
    ''' adding it here twice, in matching positions, and also in GetUpdateSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSRailway ("

		strSQL = strSQL & "OMSLsOrderID,"
		strSQL = strSQL & "InPutDate,"
		strSQL = strSQL & "SendDate,"
		strSQL = strSQL & "ContracCode,"
		strSQL = strSQL & "CarCode,"
		strSQL = strSQL & "QuantityCount,"
		strSQL = strSQL & "TonageCount,"
		strSQL = strSQL & "DepNo,"
		strSQL = strSQL & "ArriveNo,"
		strSQL = strSQL & "StockCustomerNo,"
		strSQL = strSQL & "WarehouseNo,"
		strSQL = strSQL & "ConsigneeNo,"
		strSQL = strSQL & "StockCode,"
		strSQL = strSQL & "CargoName,"
		strSQL = strSQL & "ModelCode,"
		strSQL = strSQL & "Factory,"
		strSQL = strSQL & "OrderStatus,"
		strSQL = strSQL & "WaybillCode,"
		strSQL = strSQL & "TransType,"
		strSQL = strSQL & "CumInMainCount,"
		strSQL = strSQL & "CumInMainWeight,"
		strSQL = strSQL & "CumTransCount,"
		strSQL = strSQL & "CumTransWeight,"
		strSQL = strSQL & "CumCarBillCount,"
		strSQL = strSQL & "CumCarBillWeight,"
		strSQL = strSQL & "AuditStatus,"
		strSQL = strSQL & "ReMark,"
		strSQL = strSQL & "NTWeightCount,"
		strSQL = strSQL & "DMGWeightCount,"
		strSQL = strSQL & "GoodsTrafficRecordUnit,"
		strSQL = strSQL & "GoodsTrafficRecordDate,"
		strSQL = strSQL & "GoodsTrafficRecordPersonNo,"
		strSQL = strSQL & "GoodsTrafficRecordCode,"
		strSQL = strSQL & "TraceNote,"
		strSQL = strSQL & "TracePersonNo,"
		strSQL = strSQL & "TraceDate,"
		strSQL = strSQL & "CompensateCount,"
		strSQL = strSQL & "CompensateDate,"
		strSQL = strSQL & "CompensatePersonNo,"
		strSQL = strSQL & "FeeObjectNo"
        ' From here each value must line up with the column at the same position above; a shift
        ' puts values into the wrong columns or breaks the count.
        strSQL = strSQL & ") Values("

		' Numbers go in unquoted, while dates and strings are quoted and formatted exactly as in
		' GetUpdateSQL.
		strSQL = strSQL & "" & CStr(lOMSLsOrderID) & ","
		strSQL = strSQL & "'" & Format(dtInPutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContracCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
		strSQL = strSQL & "" & FormatSQLDecimal(cQuantityCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cTonageCount) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArriveNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strModelCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFactory) & "',"
		strSQL = strSQL & "" & CStr(lOrderStatus) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWaybillCode) & "',"
		strSQL = strSQL & "" & CStr(lTransType) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumInMainCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumInMainWeight) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumTransCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumTransWeight) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumCarBillCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cCumCarBillWeight) & ","
		strSQL = strSQL & "" & CStr(lAuditStatus) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReMark) & "',"
		strSQL = strSQL & "" & FormatSQLDecimal(cNTWeightCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cDMGWeightCount) & ","
		strSQL = strSQL & "" & FormatSQLDecimal(cGoodsTrafficRecordUnit) & ","
		strSQL = strSQL & "'" & Format(dtGoodsTrafficRecordDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsTrafficRecordPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGoodsTrafficRecordCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTraceNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTracePersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtTraceDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "" & FormatSQLDecimal(cCompensateCount) & ","
		strSQL = strSQL & "'" & Format(dtCompensateDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompensatePersonNo) & "',"
		' The last value has no trailing comma, matching FeeObjectNo closing the column list.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
#End Region

#Region "WMSRailway Methods Functions"

    ''' <summary>
    ''' Resets every field to its new-object default, the key to -1 and the state to SYSOBJ_INSERT;
    ''' it does not touch ErrorMessage or G_objService. The constructor, a failed LoadFromDB and a
    ''' successful Delete all end here, so a cleared object always saves as an INSERT.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT
        lRailwayID = -1

		lOMSLsOrderID = -1
		' CDate parses the literal 1900-01-01, giving midnight of that day.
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
		cGoodsTrafficRecordUnit = 0
		dtGoodsTrafficRecordDate = CDate("1900-01-01")
		strGoodsTrafficRecordPersonNo = ""
		strGoodsTrafficRecordCode = ""
		strTraceNote = ""
		strTracePersonNo = ""
		dtTraceDate = CDate("1900-01-01")
		cCompensateCount = 0
		dtCompensateDate = CDate("1900-01-01")
		strCompensatePersonNo = ""
		strFeeObjectNo = ""
    End Sub

    ''' <summary>
    ''' The constructor's only step, so an object built with New is in the same state as one just
    ''' cleared.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' InvariantCulture always uses a point and no group separators and keeps the Decimal's scale:
    ''' 1234.5 gives 1234.5 and 12.50 gives 12.50, even where the current culture would write
    ''' 1.234,5.
    ''' </summary>
    Private Function FormatSQLDecimal(ByVal cValue As Decimal) As String
        Return cValue.ToString(System.Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Moves only SYSOBJ_LOW to SYSOBJ_UPDATE. SYSOBJ_INSERT stays, so edits made before the first
    ''' save still insert; SYSOBJ_UPDATE stays, and only a save, a load or the ObjStatus setter
    ''' brings it back to SYSOBJ_LOW; SYSOBJ_DELETE and any unlisted value are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_INSERT

            Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_UPDATE

            Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_LOW
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_UPDATE
            Case CalvoBex.SysConst.SysObjStatusConstants.SYSOBJ_DELETE

        End Select
    End Sub

#End Region

End Class
