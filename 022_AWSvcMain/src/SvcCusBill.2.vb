' Holds one SvcCusBill header row in private fields and keeps a status that says whether the row
' is new, loaded and unchanged, or edited. The constructor clears the object to a new state with
' key -1. SetService must then receive a connected server object, because every database method
' goes through G_objService. LoadFromDB or CopyFromDB fill the fields, and property setters move a
' loaded object to the edit state through ChangeObjStatus. SaveToDB then picks INSERT or UPDATE
' text from that status, while LoadDefault and SetTotal fill fields from order tables, system
' values and detail rows.
Option Strict Off
Option Explicit On
Public Class SvcCusBill
    Inherits CalvoBex.SysBaseCargo

    ' 属性定义

    '类状态
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '错误信息
    Dim strErrorMsg As String

    '内部标录
    Dim lCusBillID As Integer
    ''' <summary>
    ''' Parent keys start at -1 after ClearData, not 0, and are written into the SQL as bare
    ''' numbers.
    ''' </summary>
    Dim lOrderBillID As Integer
    Dim lHBillID As Integer
    Dim strPreEntryCode As String
    Dim strEntryCode As String
    Dim strExPortNo As String
    Dim strBackCode As String
    ''' <summary>
    ''' Both dates start at 1900-01-01 after ClearData and are written into the SQL as quoted
    ''' 'yyyy-MM-dd HH:mm:ss' text.
    ''' </summary>
    Dim dtExportDate As Date
    Dim dtOrderDate As Date
    Dim strOwnCorpNo As String
    Dim strOwnCorpName As String
    Dim strTradeCorpNo As String
    Dim strTradeCorpName As String
    Dim strTransNo As String
    Dim strVessleVoyage As String
    Dim strMBLCode As String
    Dim strTradeModeNo As String
    Dim strCutModeNo As String
    Dim strPayModeNo As String
    Dim strLicenseCode As String
    Dim strDestCountryNo As String
    Dim strDestPortNo As String
    Dim strCargoSource As String
    Dim strApproveCode As String
    Dim strPayWayNo As String
    ''' <summary>
    ''' Fee and weight amounts are Decimal and go into the SQL unquoted, through the default
    ''' number-to-text conversion.
    ''' </summary>
    Dim cFrtFee As Decimal
    Dim cInsurFee As Decimal
    Dim cOtherFee As Decimal
    ''' <summary>
    ''' Of these currency fields, only strFrtCurrNo gets a non-empty default in ClearData.
    ''' </summary>
    Dim strFrtCurrNo As String
    Dim strInsurCurrNo As String
    Dim strOtherCurrNo As String
    Dim strContractCode As String
    ''' <summary>
    ''' Header quantity is stored as typed but is overwritten by SetTotal with the sum of the detail
    ''' rows' Unit column.
    ''' </summary>
    Dim lQuantity As Integer
    Dim strPackageNo As String
    Dim cGrossWt As Decimal
    Dim cNetWt As Decimal
    Dim strContainerCode As String
    Dim strAttDocument As String
    Dim strFactory As String
    Dim strPayNote As String
    Dim strAgentNo As String
    Dim strAgentName As String
    Dim strCustomNote As String
    Dim cWorkFee As Decimal
    Dim cMaterialFee As Decimal


    ''' <summary>
    ''' These two values are not among the SvcCusBill columns read or written here. LoadDefault
    ''' fills them and AfterInsert copies them to the detail row. ClearData does not reset them, so
    ''' they keep their last loaded values.
    ''' </summary>
    Dim strCargoNameC As String
    Dim strMark As String

    ''' <summary>
    ''' The object starts as OBJ_NEW with CusBillID -1, so a SaveToDB call without a load takes the
    ''' INSERT path.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' Runs ClearData, so every field starts at the same defaults used after a failed load or a
        ' delete.
        SetDefaultNew() '设定初值
    End Sub

    '设定服务器
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The server is stored only while it reports a live connection. Otherwise the call returns
        ' False and leaves G_objService as it was, and the load, save and delete methods then
        ' still use whatever object was set before.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '类状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the data properties, this setter writes the status directly and skips
            ' ChangeObjStatus. A caller can force OBJ_EDIT to make SaveToDB run an UPDATE, or
            ' force OBJ_INITIALIZE so SaveToDB writes nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set

    End Property

    '错误消息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Failure paths either assign a fixed message or append ErrorToString text to the old
            ' one. Nothing in this class resets strErrorMsg on success, so after several calls it
            ' can still hold text from an earlier failure.
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing the key alone does not mark the
    ''' object as edited. The key picks the row that LoadFromDB, CopyFromDB and Delete use by
    ''' default and that GetUpdateSQL targets.
    ''' </summary>
    Public Property CusBillID() As Integer
        Get
            Return lCusBillID
        End Get
        Set(ByVal Value As Integer)
            lCusBillID = Value
        End Set

    End Property


    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every data property follows this pattern: compare, then assign and call
            ' ChangeObjStatus only on a real change. Writing back the value already held leaves a
            ' loaded object in OBJ_INITIALIZE, so SaveToDB has nothing to write.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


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


    Public Property PreEntryCode() As String
        Get
            Return strPreEntryCode
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and "" as equal. Assigning Nothing to a field that holds
            ' "" therefore counts as no change, stores nothing, and does not move the status.
            If strPreEntryCode <> Value Then
                strPreEntryCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property EntryCode() As String
        Get
            Return strEntryCode
        End Get
        Set(ByVal Value As String)
            If strEntryCode <> Value Then
                strEntryCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property ExPortNo() As String
        Get
            Return strExPortNo
        End Get
        Set(ByVal Value As String)
            If strExPortNo <> Value Then
                strExPortNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property BackCode() As String
        Get
            Return strBackCode
        End Get
        Set(ByVal Value As String)
            If strBackCode <> Value Then
                strBackCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property ExportDate() As Date
        Get
            Return dtExportDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by full value including time, so moving 2020-01-01 00:00 to 2020-01-01
            ' 08:00 counts as a change.
            If dtExportDate <> Value Then
                dtExportDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OrderDate() As Date
        Get
            Return dtOrderDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderDate <> Value Then
                dtOrderDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OwnCorpNo() As String
        Get
            Return strOwnCorpNo
        End Get
        Set(ByVal Value As String)
            If strOwnCorpNo <> Value Then
                strOwnCorpNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property OwnCorpName() As String
        Get
            Return strOwnCorpName
        End Get
        Set(ByVal Value As String)
            If strOwnCorpName <> Value Then
                strOwnCorpName = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property TradeCorpNo() As String
        Get
            Return strTradeCorpNo
        End Get
        Set(ByVal Value As String)
            If strTradeCorpNo <> Value Then
                strTradeCorpNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property TradeCorpName() As String
        Get
            Return strTradeCorpName
        End Get
        Set(ByVal Value As String)
            If strTradeCorpName <> Value Then
                strTradeCorpName = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property TransNo() As String
        Get
            Return strTransNo
        End Get
        Set(ByVal Value As String)
            If strTransNo <> Value Then
                strTransNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property VessleVoyage() As String
        Get
            Return strVessleVoyage
        End Get
        Set(ByVal Value As String)
            ' LoadDefault builds this value by joining two columns with a space, so any edit here
            ' replaces the whole combined text.
            If strVessleVoyage <> Value Then
                strVessleVoyage = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property MBLCode() As String
        Get
            Return strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode <> Value Then
                strMBLCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property TradeModeNo() As String
        Get
            Return strTradeModeNo
        End Get
        Set(ByVal Value As String)
            If strTradeModeNo <> Value Then
                strTradeModeNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property CutModeNo() As String
        Get
            Return strCutModeNo
        End Get
        Set(ByVal Value As String)
            If strCutModeNo <> Value Then
                strCutModeNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property PayModeNo() As String
        Get
            Return strPayModeNo
        End Get
        Set(ByVal Value As String)
            If strPayModeNo <> Value Then
                strPayModeNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property LicenseCode() As String
        Get
            Return strLicenseCode
        End Get
        Set(ByVal Value As String)
            If strLicenseCode <> Value Then
                strLicenseCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property DestCountryNo() As String
        Get
            Return strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo <> Value Then
                strDestCountryNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property DestPortNo() As String
        Get
            Return strDestPortNo
        End Get
        Set(ByVal Value As String)
            If strDestPortNo <> Value Then
                strDestPortNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property CargoSource() As String
        Get
            Return strCargoSource
        End Get
        Set(ByVal Value As String)
            If strCargoSource <> Value Then
                strCargoSource = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property ApproveCode() As String
        Get
            Return strApproveCode
        End Get
        Set(ByVal Value As String)
            If strApproveCode <> Value Then
                strApproveCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property PayWayNo() As String
        Get
            Return strPayWayNo
        End Get
        Set(ByVal Value As String)
            If strPayWayNo <> Value Then
                strPayWayNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property FrtFee() As Decimal
        Get
            Return cFrtFee
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros: 1.50 and 1.5 are equal, so setting 1.5
            ' over 1.50 does not mark the object as edited.
            If cFrtFee <> Value Then
                cFrtFee = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property InsurFee() As Decimal
        Get
            Return cInsurFee
        End Get
        Set(ByVal Value As Decimal)
            If cInsurFee <> Value Then
                cInsurFee = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property OtherFee() As Decimal
        Get
            Return cOtherFee
        End Get
        Set(ByVal Value As Decimal)
            If cOtherFee <> Value Then
                cOtherFee = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property FrtCurrNo() As String
        Get
            Return strFrtCurrNo
        End Get
        Set(ByVal Value As String)
            If strFrtCurrNo <> Value Then
                strFrtCurrNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property InsurCurrNo() As String
        Get
            Return strInsurCurrNo
        End Get
        Set(ByVal Value As String)
            If strInsurCurrNo <> Value Then
                strInsurCurrNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property OtherCurrNo() As String
        Get
            Return strOtherCurrNo
        End Get
        Set(ByVal Value As String)
            If strOtherCurrNo <> Value Then
                strOtherCurrNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property Quantity() As Integer
        Get
            Return lQuantity
        End Get
        Set(ByVal Value As Integer)
            ' SetTotal writes lQuantity directly and then calls ChangeObjStatus itself, so totals
            ' recomputed there also mark the object edited.
            If lQuantity <> Value Then
                lQuantity = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property GrossWt() As Decimal
        Get
            Return cGrossWt
        End Get
        Set(ByVal Value As Decimal)
            ' SetTotal replaces gross and net weight with detail-row sums, and LoadDefault seeds
            ' both from the same source column.
            If cGrossWt <> Value Then
                cGrossWt = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property NetWt() As Decimal
        Get
            Return cNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cNetWt <> Value Then
                cNetWt = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property ContainerCode() As String
        Get
            Return strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode <> Value Then
                strContainerCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property AttDocument() As String
        Get
            Return strAttDocument
        End Get
        Set(ByVal Value As String)
            If strAttDocument <> Value Then
                strAttDocument = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property Factory() As String
        Get
            Return strFactory
        End Get
        Set(ByVal Value As String)
            If strFactory <> Value Then
                strFactory = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property PayNote() As String
        Get
            Return strPayNote
        End Get
        Set(ByVal Value As String)
            If strPayNote <> Value Then
                strPayNote = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property AgentName() As String
        Get
            Return strAgentName
        End Get
        Set(ByVal Value As String)
            If strAgentName <> Value Then
                strAgentName = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property CustomNote() As String
        Get
            Return strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property WorkFee() As Decimal
        Get
            Return cWorkFee
        End Get
        Set(ByVal Value As Decimal)
            ' The last two fee columns are also the last entries of both generated statements,
            ' where they are written without a trailing comma.
            If cWorkFee <> Value Then
                cWorkFee = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    Public Property MaterialFee() As Decimal
        Get
            Return cMaterialFee
        End Get
        Set(ByVal Value As Decimal)
            If cMaterialFee <> Value Then
                cMaterialFee = Value
                ChangeObjStatus()
            End If
        End Set

    End Property


    '载入单头数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        ' Called with no argument, the current key is used. If that is still negative, as on a
        ' fresh object holding -1, the function leaves before any database work and returns the
        ' default False, with no message and no cleared data.
        If lKey < 0 Then lKey = lCusBillID
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        ' The connection is checked before reading so a dropped link is reported as a message
        ' rather than as a failed query.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB assigns the fields directly. A missing row returns False and is sent
            ' to the handler, so the object never keeps a partly loaded state.
            If LoadDataFromDB(lKey) Then
                ' The key is taken over only after the row was found and read.
                lCusBillID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' The status is set after the fields are filled. Because the load bypasses the properties,
        ' this marks the object unchanged and ready for edits to flip it to OBJ_EDIT.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE

        Exit Function


ErrorHandler:
        ' Any failure, including a missing row or no connection, resets the whole object through
        ' ClearData, leaving key -1 and OBJ_NEW.
        Me.ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '拷贝单头数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Same key default and negative-key rule as LoadFromDB. A negative key returns False
        ' without setting a message.
        If lKey < 0 Then lKey = lCusBillID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lCusBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE Then
            lCusBillID = -1
            '已存在的数据
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            '载入数据
            CopyFromDB = LoadFromDB(lKey)
            If CopyFromDB Then
                ' After the copy is loaded, the key is dropped and the status set to new, so
                ' saving creates a new row instead of updating the source row.
                lCusBillID = -1 '数据库中无此ID
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            End If

        End If
    End Function

    '保存单头数据
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The status alone decides the action: OBJ_NEW runs INSERT, OBJ_EDIT runs UPDATE,
            ' OBJ_INITIALIZE writes nothing, and any other status is an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    strSQL = GetInsertSQL()
                    ' The value from DB_GetInsertID is stored as the key before it is checked.
                    ' Only a positive value counts as a successful insert.
                    lCusBillID = G_objService.DB_GetInsertID(strSQL)
                    If lCusBillID > 0 Then
                        ' Returning to OBJ_INITIALIZE after the insert means a second SaveToDB
                        ' call writes nothing instead of inserting the row twice.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT
                    ' The UPDATE targets the row named by lCusBillID, so the key must still match
                    ' the loaded row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                    ' An unchanged object counts as saved, and no statement is sent.
                    SaveToDB = True
                ' OBJ_CREATETMP, OBJ_EDITTMP and any other status are refused here, because
                ' ChangeObjStatus never moves them to a savable state.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function
ErrorHandler:


        ' Unlike LoadFromDB, a failed save keeps all field values and the status, so the caller
        ' can correct the cause and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        ' Same rule as the load methods: -1 means the current key, and a still-negative key stops
        ' with a message before any SQL is run.
        If lKey < 0 Then lKey = lCusBillID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' For key 42 the text is "Delete SvcCusBill Where CusBillID= 42". Only the SvcCusBill
            ' header table is named.
            strSQL = "Delete SvcCusBill Where CusBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                ' This status is short-lived, because ClearData below sets OBJ_NEW and key -1 on
                ' the success path.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Runs even when the deleted key differs from the one held: Delete(7) on an object holding
        ' bill 42 still clears the object. A failed delete skips this line and keeps the data.
        Me.ClearData()
        Exit Function
ErrorHandler:


        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '根据lKey值，载入数据
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim rsTmp As ADODB.Recordset
        With Me
            ' The key is concatenated as text, for example "Select * From SvcCusBill Where
            ' CusBillID = 42". Only the first matching row is read.
            rsTmp = G_objService.DB_ExecSelectSQL("Select * From SvcCusBill Where CusBillID = " & CStr(lKey))
            ' No row is a plain False with no message, so LoadFromDB's handler only appends the
            ' ErrorToString text.
            If rsTmp.EOF = True Then
                LoadDataFromDB = False
                rsTmp.Close()
                Exit Function
            End If
            LoadDataFromDB = True
            ' Each column passes through the service conversion helpers before assignment. Storing
            ' their results in Integer and Decimal fields relies on the implicit conversions that
            ' Option Strict Off allows.
            lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
            lHBillID = G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
            strPreEntryCode = G_objService.SB_MyTrim(rsTmp.Fields("PreEntryCode").Value)
            strEntryCode = G_objService.SB_MyTrim(rsTmp.Fields("EntryCode").Value)
            strExPortNo = G_objService.SB_MyTrim(rsTmp.Fields("ExPortNo").Value)
            strBackCode = G_objService.SB_MyTrim(rsTmp.Fields("BackCode").Value)
            dtExportDate = G_objService.DB_MyDate(rsTmp.Fields("ExportDate").Value)
            dtOrderDate = G_objService.DB_MyDate(rsTmp.Fields("OrderDate").Value)
            strOwnCorpNo = G_objService.SB_MyTrim(rsTmp.Fields("OwnCorpNo").Value)
            strOwnCorpName = G_objService.SB_MyTrim(rsTmp.Fields("OwnCorpName").Value)
            strTradeCorpNo = G_objService.SB_MyTrim(rsTmp.Fields("TradeCorpNo").Value)
            strTradeCorpName = G_objService.SB_MyTrim(rsTmp.Fields("TradeCorpName").Value)
            strTransNo = G_objService.SB_MyTrim(rsTmp.Fields("TransNo").Value)
            strVessleVoyage = G_objService.SB_MyTrim(rsTmp.Fields("VessleVoyage").Value)
            strMBLCode = G_objService.SB_MyTrim(rsTmp.Fields("MBLCode").Value)
            strTradeModeNo = G_objService.SB_MyTrim(rsTmp.Fields("TradeModeNo").Value)
            strCutModeNo = G_objService.SB_MyTrim(rsTmp.Fields("CutModeNo").Value)
            strPayModeNo = G_objService.SB_MyTrim(rsTmp.Fields("PayModeNo").Value)
            strLicenseCode = G_objService.SB_MyTrim(rsTmp.Fields("LicenseCode").Value)
            strDestCountryNo = G_objService.SB_MyTrim(rsTmp.Fields("DestCountryNo").Value)
            strDestPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DestPortNo").Value)
            strCargoSource = G_objService.SB_MyTrim(rsTmp.Fields("CargoSource").Value)
            strApproveCode = G_objService.SB_MyTrim(rsTmp.Fields("ApproveCode").Value)
            strPayWayNo = G_objService.SB_MyTrim(rsTmp.Fields("PayWayNo").Value)
            cFrtFee = G_objService.SB_MyVal(rsTmp.Fields("FrtFee").Value)
            cInsurFee = G_objService.SB_MyVal(rsTmp.Fields("InsurFee").Value)
            cOtherFee = G_objService.SB_MyVal(rsTmp.Fields("OtherFee").Value)
            strFrtCurrNo = G_objService.SB_MyTrim(rsTmp.Fields("FrtCurrNo").Value)
            strInsurCurrNo = G_objService.SB_MyTrim(rsTmp.Fields("InsurCurrNo").Value)
            strOtherCurrNo = G_objService.SB_MyTrim(rsTmp.Fields("OtherCurrNo").Value)
            strContractCode = G_objService.SB_MyTrim(rsTmp.Fields("ContractCode").Value)
            lQuantity = G_objService.SB_MyVal(rsTmp.Fields("Quantity").Value)
            strPackageNo = G_objService.SB_MyTrim(rsTmp.Fields("PackageNo").Value)
            cGrossWt = G_objService.SB_MyVal(rsTmp.Fields("GrossWt").Value)
            cNetWt = G_objService.SB_MyVal(rsTmp.Fields("NetWt").Value)
            strContainerCode = G_objService.SB_MyTrim(rsTmp.Fields("ContainerCode").Value)
            strAttDocument = G_objService.SB_MyTrim(rsTmp.Fields("AttDocument").Value)
            strFactory = G_objService.SB_MyTrim(rsTmp.Fields("Factory").Value)
            strPayNote = G_objService.SB_MyTrim(rsTmp.Fields("PayNote").Value)
            strAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("AgentNo").Value)
            strAgentName = G_objService.SB_MyTrim(rsTmp.Fields("AgentName").Value)
            strCustomNote = G_objService.SB_MyTrim(rsTmp.Fields("CustomNote").Value)
            cWorkFee = G_objService.SB_MyVal(rsTmp.Fields("WorkFee").Value)
            cMaterialFee = G_objService.SB_MyVal(rsTmp.Fields("MaterialFee").Value)
            ' The recordset is closed here only after every field has been read. If a column name
            ' is missing, control jumps to the handler first.
            rsTmp.Close()
        End With
        Exit Function

ErrorHandler:
        ' A runtime error, such as a missing column, makes the load fail. LoadFromDB then clears
        ' the object.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '根据单头数据，生成完成的Update语句。
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Column-name pairs are appended in a fixed order. Text values are wrapped in single
        ' quotes after SB_FormatSQLString, while numbers go in bare, for example "Update
        ' SvcCusBill Set OrderBillID=5,HBillID=-1,PreEntryCode='A1',...".
        strSQL = "Update SvcCusBill Set "

        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "PreEntryCode='" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "EntryCode='" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "ExPortNo='" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "BackCode='" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        ' A cleared date gives '1900-01-01 00:00:00'. The custom format pins the text layout
        ' regardless of the machine's regional date settings.
        strSQL = strSQL & "ExportDate='" & Format(dtExportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderDate='" & Format(dtOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OwnCorpNo='" & G_objService.SB_FormatSQLString(strOwnCorpNo) & "',"
        strSQL = strSQL & "OwnCorpName='" & G_objService.SB_FormatSQLString(strOwnCorpName) & "',"
        strSQL = strSQL & "TradeCorpNo='" & G_objService.SB_FormatSQLString(strTradeCorpNo) & "',"
        strSQL = strSQL & "TradeCorpName='" & G_objService.SB_FormatSQLString(strTradeCorpName) & "',"
        strSQL = strSQL & "TransNo='" & G_objService.SB_FormatSQLString(strTransNo) & "',"
        strSQL = strSQL & "VessleVoyage='" & G_objService.SB_FormatSQLString(strVessleVoyage) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "TradeModeNo='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "CutModeNo='" & G_objService.SB_FormatSQLString(strCutModeNo) & "',"
        strSQL = strSQL & "PayModeNo='" & G_objService.SB_FormatSQLString(strPayModeNo) & "',"
        strSQL = strSQL & "LicenseCode='" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "DestCountryNo='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "DestPortNo='" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "CargoSource='" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "ApproveCode='" & G_objService.SB_FormatSQLString(strApproveCode) & "',"
        strSQL = strSQL & "PayWayNo='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & "FrtFee=" & cFrtFee & ","
        strSQL = strSQL & "InsurFee=" & cInsurFee & ","
        strSQL = strSQL & "OtherFee=" & cOtherFee & ","
        strSQL = strSQL & "FrtCurrNo='" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "InsurCurrNo='" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "OtherCurrNo='" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "Quantity=" & lQuantity & ","
        strSQL = strSQL & "PackageNo='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "GrossWt=" & cGrossWt & ","
        strSQL = strSQL & "NetWt=" & cNetWt & ","
        strSQL = strSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "AttDocument='" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "Factory='" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "PayNote='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "AgentName='" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "WorkFee=" & cWorkFee & ","
        ' The final pair has no trailing comma. A new column must go before this line with a
        ' comma, or be placed last with the comma moved.
        strSQL = strSQL & "MaterialFee=" & cMaterialFee & ""


        ' The row is chosen only by the in-memory key, so the UPDATE touches the row that was
        ' loaded or last inserted.
        strSQL = strSQL & " Where CusBillID=" & lCusBillID
        GetUpdateSQL = strSQL
    End Function

    '根据单头数据，生成完成的Insert语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' CusBillID is not in the column list. SaveToDB takes the new key from DB_GetInsertID
        ' instead.
        strSQL = "Insert Into SvcCusBill ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "PreEntryCode,"
        strSQL = strSQL & "EntryCode,"
        strSQL = strSQL & "ExPortNo,"
        strSQL = strSQL & "BackCode,"
        strSQL = strSQL & "ExportDate,"
        strSQL = strSQL & "OrderDate,"
        strSQL = strSQL & "OwnCorpNo,"
        strSQL = strSQL & "OwnCorpName,"
        strSQL = strSQL & "TradeCorpNo,"
        strSQL = strSQL & "TradeCorpName,"
        strSQL = strSQL & "TransNo,"
        strSQL = strSQL & "VessleVoyage,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "TradeModeNo,"
        strSQL = strSQL & "CutModeNo,"
        strSQL = strSQL & "PayModeNo,"
        strSQL = strSQL & "LicenseCode,"
        strSQL = strSQL & "DestCountryNo,"
        strSQL = strSQL & "DestPortNo,"
        strSQL = strSQL & "CargoSource,"
        strSQL = strSQL & "ApproveCode,"
        strSQL = strSQL & "PayWayNo,"
        strSQL = strSQL & "FrtFee,"
        strSQL = strSQL & "InsurFee,"
        strSQL = strSQL & "OtherFee,"
        strSQL = strSQL & "FrtCurrNo,"
        strSQL = strSQL & "InsurCurrNo,"
        strSQL = strSQL & "OtherCurrNo,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "Quantity,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "GrossWt,"
        strSQL = strSQL & "NetWt,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "AttDocument,"
        strSQL = strSQL & "Factory,"
        strSQL = strSQL & "PayNote,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "AgentName,"
        strSQL = strSQL & "CustomNote,"
        strSQL = strSQL & "WorkFee,"
        strSQL = strSQL & "MaterialFee"


        ' The value list must line up one-to-one with the 44 column names above. Adding or
        ' reordering a column means editing both lists at the same position.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lOrderBillID & ","
        strSQL = strSQL & "" & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEntryCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBackCode) & "',"
        ' Dates use the same quoted format as the UPDATE, so both paths store identical text for
        ' the same value.
        strSQL = strSQL & "'" & Format(dtExportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOwnCorpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCorpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleVoyage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCutModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoSource) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApproveCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & "" & cFrtFee & ","
        strSQL = strSQL & "" & cInsurFee & ","
        strSQL = strSQL & "" & cOtherFee & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFrtCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInsurCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherCurrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        strSQL = strSQL & "" & lQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "" & cGrossWt & ","
        strSQL = strSQL & "" & cNetWt & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFactory) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strSQL = strSQL & "" & cWorkFee & ","
        strSQL = strSQL & "" & cMaterialFee & ""


        ' The closing parenthesis ends the VALUES list, which is why the last value line carries
        ' no comma.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '清空数据
    Public Shadows Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Shadows hides any base ClearData of the same name, so a call through a base-class
        ' reference reaches the base version, not this reset. The status becomes OBJ_NEW, so the
        ' next SaveToDB inserts.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        ' Keys go to -1, which LoadFromDB, CopyFromDB and Delete treat as "no key" through their <
        ' 0 checks.
        lCusBillID = -1
        lOrderBillID = -1
        lHBillID = -1
        strPreEntryCode = ""
        strEntryCode = ""
        strExPortNo = ""
        strBackCode = ""
        ' The parsed date 1900-01-01 serves as the empty date and is written to the database as
        ' such if not replaced.
        dtExportDate = CDate("1900-01-01")
        dtOrderDate = CDate("1900-01-01")
        strOwnCorpNo = ""
        strOwnCorpName = ""
        strTradeCorpNo = ""
        strTradeCorpName = ""
        strTransNo = ""
        strVessleVoyage = ""
        strMBLCode = ""
        strTradeModeNo = ""
        strCutModeNo = ""
        strPayModeNo = ""
        strLicenseCode = ""
        strDestCountryNo = ""
        strDestPortNo = ""
        strCargoSource = ""
        strApproveCode = ""
        strPayWayNo = ""
        cFrtFee = CDec(0)
        cInsurFee = CDec(0)
        cOtherFee = CDec(0)
        ' This currency code is kept as the fixed default for freight. Insurance and other
        ' currencies stay empty.
        strFrtCurrNo = "502" '币种初始化为"美元"
        strInsurCurrNo = ""
        strOtherCurrNo = ""
        strContractCode = ""
        lQuantity = CInt(0)
        strPackageNo = ""
        cGrossWt = CDec(0)
        cNetWt = CDec(0)
        strContainerCode = ""
        strAttDocument = ""
        strFactory = ""
        strPayNote = ""
        strAgentNo = ""
        strAgentName = ""
        strCustomNote = ""
        cWorkFee = CDec(0)
        cMaterialFee = CDec(0)

    End Sub

    Private Sub SetDefaultNew()
        ' Construction and clearing share one list of defaults, so a new field only needs to be
        ' added to ClearData.
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only OBJ_INITIALIZE moves, going to OBJ_EDIT. For example, a loaded bill whose PayNote
        ' is changed becomes OBJ_EDIT, SaveToDB runs an UPDATE, and the status returns to
        ' OBJ_INITIALIZE. A new object stays OBJ_NEW through edits so it still inserts, and the
        ' temporary states are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INITIALIZE
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CREATETMP
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDITTMP
            Case Else
        End Select

    End Sub
    '载入默认数据
    '1)订单转制单
    '2)O/N或D/R载入制单
    Public Function LoadDefault(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer, ByVal lType As Integer) As Boolean
        ' Keys below 1 are refused here, including 0, which is stricter than the < 0 checks used
        ' by the load and delete methods.
        If lBillKey < 1 Then
            strErrorMsg = "Key值不对!"
            Return False
        End If
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String
        ' Only tsDownOrderBill reads the order tables. The two other listed types, and any other
        ' value, fill nothing from tables but still apply the lType defaults and return True.
        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.tsDownOrderBill
                ' Joins six order tables through their ID columns in the WHERE clause and filters
                ' on the given order key.
                strSQL = "Select VessleName,Voyage,ShippingDate,CargoSource,LoadingPortNo,DeliveryPortNo,"
                strSQL &= "SubCustomerNo,CustomerCode,CargoNameC,DRCode,"
                strSQL &= "QuantityCount,WeightCount,VolumnCount,AllContainerCode,Mark "
                strSQL &= " From SvcOrderBill,SvcOrderQuantity,SvcOrderPort,SvcOrderSea,SvcOrderCustomer,SvcOrderCargoName "
                strSQL &= " Where SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                strSQL &= " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL &= " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL &= " And SvcOrderBill.OrderCargoNameID=SvcOrderCargoName.OrderCargoNameID"
                strSQL &= " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL &= " And OrderBillID=" & lBillKey
                rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
                ' If the order is not found, the fields keep their current values and the method
                ' still returns True.
                If rsTmp.EOF = False Then
                    '载入数值
                    dtExportDate = G_objService.DB_MyDate(rsTmp.Fields("ShippingDate").Value)
                    strOwnCorpNo = G_objService.SB_MyTrim(rsTmp.Fields("SubCustomerNo").Value)
                    ' The name lookup runs only for a non-empty number, and the trading
                    ' corporation is copied from the owning one. An empty number leaves all four
                    ' fields as they were.
                    If strOwnCorpNo <> "" Then
                        strOwnCorpName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.acSubCustomer, strOwnCorpNo)
                        strTradeCorpNo = strOwnCorpNo
                        strTradeCorpName = strOwnCorpName
                    End If
                    ' Vessel and voyage are joined with one space: "SHIPA" and "V01" give "SHIPA
                    ' V01", and two empty values give a single space.
                    strVessleVoyage = G_objService.SB_MyTrim(rsTmp.Fields("VessleName").Value) & " " & G_objService.SB_MyTrim(rsTmp.Fields("Voyage").Value)
                    strMBLCode = G_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value)
                    strDestPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryPortNo").Value)
                    strCargoSource = G_objService.SB_MyTrim(rsTmp.Fields("CargoSource").Value)
                    lQuantity = G_objService.SB_MyVal(rsTmp.Fields("QuantityCount").Value)
                    cGrossWt = G_objService.SB_MyVal(rsTmp.Fields("WeightCount").Value)
                    ' Net weight is seeded from the same WeightCount column as gross weight, so
                    ' both start equal until SetTotal or the user changes them.
                    cNetWt = G_objService.SB_MyVal(rsTmp.Fields("WeightCount").Value)
                    strContainerCode = G_objService.SB_MyTrim(rsTmp.Fields("AllContainerCode").Value)
                    strContractCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomerCode").Value)
                    ' These two values are held only for AfterInsert, because neither generated
                    ' SQL statement writes them.
                    strCargoNameC = G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
                    strMark = G_objService.SB_MyTrim(rsTmp.Fields("Mark").Value)
                End If
                rsTmp.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.tsDownDRBill
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.tsDownONBill
        End Select
        ' The system defaults apply only when lType is 0, whatever the table type. Any other lType
        ' leaves these codes and the order date untouched.
        If lType = 0 Then
            strExPortNo = G_objService.DB_GetSystemValue(170)
            strTransNo = G_objService.DB_GetSystemValue(171)
            strTradeModeNo = G_objService.DB_GetSystemValue(172)
            strCutModeNo = G_objService.DB_GetSystemValue(173)
            strPayModeNo = G_objService.DB_GetSystemValue(174)
            strPayWayNo = G_objService.DB_GetSystemValue(175)
            strPackageNo = G_objService.DB_GetSystemValue(176)

            ' Today carries no time part, so it is stored as 'yyyy-MM-dd 00:00:00'.
            dtOrderDate = Today
        End If
        Return True
    End Function

    Private Sub AfterInsert()
        ' Builds one detail row with ItemCode "01" under this header, taking the cargo name, mark,
        ' destination, quantity and house bill from the header and the remaining codes from system
        ' values.
        Dim objSub As New SvcCusDetail
        objSub.SetService(G_objService)
        ' The detail row is linked by lCusBillID, so this must run after SaveToDB has replaced the
        ' -1 key with the inserted one.
        objSub.CusBillID = lCusBillID
        objSub.CargoNameC = strCargoNameC
        objSub.CurrencyTypeNo = strFrtCurrNo
        objSub.DestCountryNo = strDestCountryNo
        objSub.CargoNameNo = G_objService.DB_GetSystemValue(180)
        objSub.PackageNo = G_objService.DB_GetSystemValue(183)
        objSub.CurrencyTypeNo = G_objService.DB_GetSystemValue(181)
        objSub.DutyModeNo = G_objService.DB_GetSystemValue(182)
        objSub.Mark = strMark
        objSub.ItemCode = "01"
        objSub.Unit = lQuantity
        objSub.HBillID = lHBillID
        objSub.SaveToDB()

    End Sub

    '合计数量、重量
    Public Sub SetTotal()
        Dim rsTmp As ADODB.Recordset
        ' The totals start from zero, so a header with no detail rows, or with key -1, ends with
        ' quantity and both weights at 0.
        lQuantity = 0
        cGrossWt = 0
        cNetWt = 0
        ' Sums all detail rows of the current key: rows with Unit 3 and 5 give a quantity of 8.
        ' Gross weight comes from ConGlossWt and net weight from ConRealWt.
        rsTmp = G_objService.DB_ExecSelectSQL("Select Unit,ConRealWt,ConGlossWt from SvcCusDetail Where CusBillID=" & lCusBillID)
        Do While Not rsTmp.EOF
            lQuantity += G_objService.SB_MyVal(rsTmp.Fields("Unit").Value)
            cGrossWt += G_objService.SB_MyVal(rsTmp.Fields("ConGlossWt").Value)
            cNetWt += G_objService.SB_MyVal(rsTmp.Fields("ConRealWt").Value)
            rsTmp.MoveNext()
        Loop
        rsTmp.Close()
        ' Called even if the sums match the old values, so a loaded header always becomes OBJ_EDIT
        ' here. The next SaveToDB then runs an UPDATE, which SetTotal itself does not call.
        ChangeObjStatus()

    End Sub

End Class
