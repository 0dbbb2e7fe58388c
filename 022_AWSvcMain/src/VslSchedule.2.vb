' Maps one row of the VslSchedule table onto an object with one private field per column, and
' loads, inserts, updates and deletes that row through G_objService, which SetService assigns once
' it sees a connected server. Every property setter passes real changes through ChangeObjStatus,
' so a row read from the database moves from OBJ_FILLED to OBJ_MODIFIED, while a new object stays
' OBJ_EMPTY. SaveToDB chooses an INSERT or an UPDATE from that status, after SetFlowNo and
' CheckDate have filled derived fields. Failures return False and append text to ErrorMessage.
Imports System.Math
Imports ADODB
Imports CalvoBex

Public Class VslSchedule
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB. OBJ_EMPTY makes the next save insert, OBJ_MODIFIED makes
    ''' it update, and OBJ_FILLED means there is nothing to write; any other value makes SaveToDB
    ''' fail.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error handlers append ErrorToString() to this text, and no method in this class resets it,
    ''' so text from earlier failures stays in front of newer text.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' Key of the loaded or inserted row, and 0 after ClearData. It is left out of the INSERT
    ''' column list and takes its value from DB_GetInsertID instead.
    ''' </summary>
    Dim lScheduleIndex As Int32
    Dim lScheduleType As Int32
    Dim strCarrierNo As String
    Dim strVessleName As String
    Dim strVessleNameC As String
    Dim strVoyage As String
    ''' <summary>
    ''' ClearData resets every date field to the same fixed default. The SQL builders write that
    ''' default like any other date, because they have no empty case for dates.
    ''' </summary>
    Dim dtShippingDate As Date
    Dim strLoadingPortNo As String
    Dim strLinerNo As String
    Dim dtCusOverDate As Date
    Dim dtCFSOverDate As Date
    Dim dtCYOverDate As Date
    Dim strScheduleNote As String
    Dim strPortRegion As String
    Dim strDischargeNote As String
    Dim strDeliveryPortNo As String
    ''' <summary>
    ''' ClearData resets this to -1 rather than 0, and does the same for lScheduleCFSID. Both SQL
    ''' builders write the value as it is.
    ''' </summary>
    Dim lOrderBillID As Int32
    Dim lIssueFlag As Int32
    Dim lCloseFlag As Int32
    Dim dtBLIssueDate As Date
    ''' <summary>
    ''' Filled through SB_MyVal on load and concatenated into the SQL text without quotes.
    ''' </summary>
    Dim cUSDExchangeRate As Decimal
    Dim strMstDRCode As String
    Dim strAllPortNote As String
    Dim lScheduleCFSID As Int32
    Dim strVessleNo As String
    Dim lValidFlag As Int32
    ''' <summary>
    ''' When this is empty at insert time, SetFlowNo fills it from the flow-number generator.
    ''' Updates never regenerate it.
    ''' </summary>
    Dim strScheduleCode As String
    Dim dtValidFromDate As Date
    Dim dtValidToDate As Date
    Dim strDischargePortNo As String
    ''' <summary>
    ''' When this is empty at save time, CheckDate copies strDeliveryPortNo into it.
    ''' </summary>
    Dim strAllDelPortNos As String
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim strDepartmentNo As String
    Dim dtArriveDate As Date
    Dim dtLocalArrDate As Date
    Dim strCFSCompanyNo As String

    ''' <summary>
    ''' Starts every new instance in the cleared OBJ_EMPTY state, so an object saved straight away
    ''' becomes an INSERT.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a server that reports DB_IsConnect is accepted. On False, G_objService keeps whatever
    ''' it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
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
            ' Assigning the current value does nothing. Assigning OBJ_EMPTY wipes every field
            ' through SetDefaultNew, ScheduleIndex included, so it cannot turn a loaded row into a
            ' copy; CopyFromDB does that by writing the field directly.
            If lObjStatus <> Value Then
                Call ChangeObjStatus()
                lObjStatus = Value
                If lObjStatus = SysConst.SysObjStatusConstants.OBJ_EMPTY Then
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Read-only because only LoadFromDB, the insert branch of SaveToDB and ClearData change the
    ''' key that GetUpdateSQL and Delete target.
    ''' </summary>
    Public ReadOnly Property ScheduleIndex() As Int32
        Get
            Return lScheduleIndex
        End Get
    End Property

    Public Property ScheduleType() As Int32
        Get
            Return lScheduleType
        End Get
        Set(ByVal Value As Int32)
            ' Like every setter below, this one compares before storing. Reassigning the current
            ' value leaves an OBJ_FILLED object unmodified, and SaveToDB then writes nothing.
            If lScheduleType <> Value Then
                lScheduleType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            ' VB string inequality treats Nothing and an empty string as equal. Assigning Nothing
            ' to a field that holds an empty string therefore counts as no change, and the field
            ' keeps the empty string.
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            ' If this stays empty while VessleNo is set, CheckDate looks the name up before the
            ' next save. A name set here is never overwritten by that lookup.
            If strVessleName <> Value Then
                strVessleName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            Return strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusOverDate() As Date
        Get
            Return dtCusOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCusOverDate <> Value Then
                dtCusOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CFSOverDate() As Date
        Get
            Return dtCFSOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCFSOverDate <> Value Then
                dtCFSOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CYOverDate() As Date
        Get
            Return dtCYOverDate
        End Get
        Set(ByVal Value As Date)
            If dtCYOverDate <> Value Then
                dtCYOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleNote() As String
        Get
            Return strScheduleNote
        End Get
        Set(ByVal Value As String)
            If strScheduleNote <> Value Then
                strScheduleNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegion() As String
        Get
            Return strPortRegion
        End Get
        Set(ByVal Value As String)
            If strPortRegion <> Value Then
                strPortRegion = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargeNote() As String
        Get
            Return strDischargeNote
        End Get
        Set(ByVal Value As String)
            If strDischargeNote <> Value Then
                strDischargeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            ' CheckDate also uses this value as the fallback for AllDelPortNos, but only when that
            ' field is empty at save time. Later changes here do not refresh it.
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IssueFlag() As Int32
        Get
            Return lIssueFlag
        End Get
        Set(ByVal Value As Int32)
            If lIssueFlag <> Value Then
                lIssueFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CloseFlag() As Int32
        Get
            Return lCloseFlag
        End Get
        Set(ByVal Value As Int32)
            If lCloseFlag <> Value Then
                lCloseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLIssueDate() As Date
        Get
            Return dtBLIssueDate
        End Get
        Set(ByVal Value As Date)
            If dtBLIssueDate <> Value Then
                dtBLIssueDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate() As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MstDRCode() As String
        Get
            Return strMstDRCode
        End Get
        Set(ByVal Value As String)
            If strMstDRCode <> Value Then
                strMstDRCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllPortNote() As String
        Get
            Return strAllPortNote
        End Get
        Set(ByVal Value As String)
            If strAllPortNote <> Value Then
                strAllPortNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleCFSID() As Int32
        Get
            Return lScheduleCFSID
        End Get
        Set(ByVal Value As Int32)
            If lScheduleCFSID <> Value Then
                lScheduleCFSID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal Value As String)
            If strVessleNo <> Value Then
                strVessleNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Int32
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScheduleCode() As String
        Get
            Return strScheduleCode
        End Get
        Set(ByVal Value As String)
            If strScheduleCode <> Value Then
                strScheduleCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            Return dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            Return dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            Return strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllDelPortNos() As String
        Get
            Return strAllDelPortNos
        End Get
        Set(ByVal Value As String)
            If strAllDelPortNos <> Value Then
                strAllDelPortNos = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArriveDate() As Date
        Get
            Return dtArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocalArrDate() As Date
        Get
            Return dtLocalArrDate
        End Get
        Set(ByVal Value As Date)
            If dtLocalArrDate <> Value Then
                dtLocalArrDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CFSCompanyNo() As String
        Get
            Return strCFSCompanyNo
        End Get
        Set(ByVal Value As String)
            If strCFSCompanyNo <> Value Then
                strCFSCompanyNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ' With no argument, the current ScheduleIndex is used. After ClearData that index is 0,
        ' which passes the negative check below and queries key 0.
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If

        ' Reached only when both the argument and the current index are negative. It returns False
        ' without touching the object or ErrorMessage.
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row or a read error goes to L1, which clears the whole object. A failed
            ' reload therefore discards the data that was in memory instead of leaving it stale.
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after every field has been read, so on success
                ' ScheduleIndex and the field values come from the same row.
                lScheduleIndex = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the fields directly and bypasses the setters, so the status is set
        ' here. A successful load ends in OBJ_FILLED even if the object had been modified before.
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_FILLED
        Exit Function
' Shared exit for the no-row case, the missing connection and runtime errors. It appends the text
' for the current Err state to whatever message was set before the jump.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row and then marks the object OBJ_EMPTY without clearing it, so the next SaveToDB
    ''' inserts the loaded values as a new row with a new ScheduleIndex. SetFlowNo fills
    ''' ScheduleCode only when it is empty, so the copy keeps the source row's ScheduleCode.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If

        If lKey < 0 Then
            Return False
        End If

        ' Skips the database when the requested row is already loaded and unchanged. An
        ' OBJ_MODIFIED object with the same key is reloaded instead, and its edits are discarded.
        If lKey = lScheduleIndex And lObjStatus = SysConst.SysObjStatusConstants.OBJ_FILLED Then
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_EMPTY
            Return True
        End If

        ' When this fails, LoadFromDB has already cleared the object, so the caller is left with
        ' an empty object rather than the previous one.
        If LoadFromDB(lKey) Then
            lObjStatus = SysConst.SysObjStatusConstants.OBJ_EMPTY
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' The status picks the statement. EMPTY inserts, MODIFIED updates by ScheduleIndex, FILLED
    ''' succeeds without touching the database, and any other status, such as OBJ_DELETED, fails
    ''' with a message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strTempSQL As String

        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OBJ_EMPTY
                    ' SetFlowNo and CheckDate run before the SQL is built because both may fill
                    ' fields that GetInsertSQL reads. Running them afterwards would save the
                    ' unfilled values.
                    Call SetFlowNo()
                    Call CheckDate()
                    strTempSQL = GetInsertSQL()
                    ' A returned key of 0 or less counts as a failed insert. In that case
                    ' lScheduleIndex holds the returned value and the status stays OBJ_EMPTY.
                    lScheduleIndex = G_objService.DB_GetInsertID(strTempSQL, False)
                    If lScheduleIndex > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_FILLED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_MODIFIED
                    ' Only CheckDate runs on update. SetFlowNo is an insert-only step, so an empty
                    ' ScheduleCode stays empty here.
                    Call CheckDate()
                    strTempSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strTempSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OBJ_FILLED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded object with no changes is treated as already saved.
                Case SysConst.SysObjStatusConstants.OBJ_FILLED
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
' The status is not changed on failure, so a retry repeats the same INSERT or UPDATE. Any fields
' that SetFlowNo or CheckDate filled stay filled.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Deletes the main row and, in the same text batch, the rows in VslSchedulePort,
    ''' VslScheduleCFS and VslScheduleVoy that share the ScheduleIndex, then clears the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strTempSQL As String
        On Error GoTo L1

        ' The default key is the current ScheduleIndex. A fresh or cleared object holds 0, so
        ' calling Delete() without a key targets ScheduleIndex 0.
        If lKey < 0 Then
            lKey = lScheduleIndex
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The main DELETE and the three from GetAttachDelSQL are joined with vbNewLine into
            ' one text and sent in a single DB_ExecUpdateSQL call.
            strTempSQL = "Delete VslSchedule Where ScheduleIndex= " & lKey & vbNewLine & GetAttachDelSQL(lKey)
            If G_objService.DB_ExecUpdateSQL(strTempSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_EMPTY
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

        ' Reached only after a successful delete. ClearData resets every field, ScheduleIndex to
        ' 0, and leaves the status at OBJ_EMPTY, so a later SaveToDB would insert a row of default
        ' values.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Reads one row by key into the fields directly, without the setters, and leaves lObjStatus
    ''' for LoadFromDB to set. Returns False when no row matches or a read fails.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsData As Recordset
        ' Columns are read by name, so their order in the table does not matter. Each name must
        ' match a VslSchedule column, or the read raises an error and jumps to L0.
        rsData = G_objService.DB_ExecSelectSQL("Select * From VslSchedule Where ScheduleIndex = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Values pass through the service helpers by type: SB_MyVal for numbers, SB_MyTrim for
        ' text and DB_MyDate for dates. If a read fails partway, the fields before it are already
        ' overwritten, and LoadFromDB's ClearData then wipes them all.
        lScheduleType = G_objService.SB_MyVal(rsData.Fields("ScheduleType").Value)
        strCarrierNo = G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsData.Fields("VessleName").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsData.Fields("VessleNameC").Value)
        strVoyage = G_objService.SB_MyTrim(rsData.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsData.Fields("ShippingDate").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
        strLinerNo = G_objService.SB_MyTrim(rsData.Fields("LinerNo").Value)
        dtCusOverDate = G_objService.DB_MyDate(rsData.Fields("CusOverDate").Value)
        dtCFSOverDate = G_objService.DB_MyDate(rsData.Fields("CFSOverDate").Value)
        dtCYOverDate = G_objService.DB_MyDate(rsData.Fields("CYOverDate").Value)
        strScheduleNote = G_objService.SB_MyTrim(rsData.Fields("ScheduleNote").Value)
        strPortRegion = G_objService.SB_MyTrim(rsData.Fields("PortRegion").Value)
        strDischargeNote = G_objService.SB_MyTrim(rsData.Fields("DischargeNote").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lIssueFlag = G_objService.SB_MyVal(rsData.Fields("IssueFlag").Value)
        lCloseFlag = G_objService.SB_MyVal(rsData.Fields("CloseFlag").Value)
        dtBLIssueDate = G_objService.DB_MyDate(rsData.Fields("BLIssueDate").Value)
        ' The SB_MyVal result is converted implicitly to Decimal on assignment.
        cUSDExchangeRate = G_objService.SB_MyVal(rsData.Fields("USDExchangeRate").Value)
        strMstDRCode = G_objService.SB_MyTrim(rsData.Fields("MstDRCode").Value)
        strAllPortNote = G_objService.SB_MyTrim(rsData.Fields("AllPortNote").Value)
        lScheduleCFSID = G_objService.SB_MyVal(rsData.Fields("ScheduleCFSID").Value)
        strVessleNo = G_objService.SB_MyTrim(rsData.Fields("VessleNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        strScheduleCode = G_objService.SB_MyTrim(rsData.Fields("ScheduleCode").Value)
        dtValidFromDate = G_objService.DB_MyDate(rsData.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rsData.Fields("ValidToDate").Value)
        strDischargePortNo = G_objService.SB_MyTrim(rsData.Fields("DischargePortNo").Value)
        strAllDelPortNos = G_objService.SB_MyTrim(rsData.Fields("AllDelPortNos").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        dtArriveDate = G_objService.DB_MyDate(rsData.Fields("ArriveDate").Value)
        dtLocalArrDate = G_objService.DB_MyDate(rsData.Fields("LocalArrDate").Value)
        strCFSCompanyNo = G_objService.SB_MyTrim(rsData.Fields("CFSCompanyNo").Value)
        rsData.Close()

        Exit Function
' rsData may be Nothing if the select call itself failed, so it is checked before closing. A
' recordset that is still open is closed before returning False.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Builds one UPDATE that rewrites every column, changed or not, except ScheduleIndex, which
    ''' appears only in the WHERE clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update VslSchedule Set "
        strSQL = strSQL & "ScheduleType=" & lScheduleType & ","
        ' Text values go through SB_FormatSQLString and are wrapped in single quotes. Numbers are
        ' concatenated bare.
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        ' Dates use the pattern yyyy-MM-dd HH:mm:ss. Capital MM is the month, lowercase mm is
        ' minutes and HH is the 24-hour hour, so swapping the case would store different values.
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CusOverDate='" & Format(dtCusOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CFSOverDate='" & Format(dtCFSOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CYOverDate='" & Format(dtCYOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ScheduleNote='" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "DischargeNote='" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "IssueFlag=" & lIssueFlag & ","
        strSQL = strSQL & "CloseFlag=" & lCloseFlag & ","
        strSQL = strSQL & "BLIssueDate='" & Format(dtBLIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strSQL = strSQL & "MstDRCode='" & G_objService.SB_FormatSQLString(strMstDRCode) & "',"
        strSQL = strSQL & "AllPortNote='" & G_objService.SB_FormatSQLString(strAllPortNote) & "',"
        strSQL = strSQL & "ScheduleCFSID=" & lScheduleCFSID & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ScheduleCode='" & G_objService.SB_FormatSQLString(strScheduleCode) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "AllDelPortNos='" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LocalArrDate='" & Format(dtLocalArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last column has no trailing comma, so a column added after it needs a comma added
        ' here as well.
        strSQL = strSQL & "CFSCompanyNo='" & G_objService.SB_FormatSQLString(strCFSCompanyNo) & "'"
        ' The row is chosen by the in-memory key alone, so only the row whose ScheduleIndex equals
        ' lScheduleIndex is updated.
        strSQL = strSQL & " Where ScheduleIndex=" & lScheduleIndex
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are built separately and must stay in the same order.
    ''' Each holds the 36 fields from ScheduleType to CFSCompanyNo, and SaveToDB takes the new key
    ''' from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into VslSchedule ("
        strSQL = strSQL & "ScheduleType,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CusOverDate,"
        strSQL = strSQL & "CFSOverDate,"
        strSQL = strSQL & "CYOverDate,"
        strSQL = strSQL & "ScheduleNote,"
        strSQL = strSQL & "PortRegion,"
        strSQL = strSQL & "DischargeNote,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "IssueFlag,"
        strSQL = strSQL & "CloseFlag,"
        strSQL = strSQL & "BLIssueDate,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "MstDRCode,"
        strSQL = strSQL & "AllPortNote,"
        strSQL = strSQL & "ScheduleCFSID,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ScheduleCode,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "AllDelPortNos,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LocalArrDate,"
        strSQL = strSQL & "CFSCompanyNo"
        ' The values below follow the column order above one for one. For example, OrderBillID is
        ' the 16th column and lOrderBillID the 16th value.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lScheduleType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & Format(dtCusOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCFSOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCYOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScheduleNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lIssueFlag & ","
        strSQL = strSQL & lCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtBLIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllPortNote) & "',"
        strSQL = strSQL & lScheduleCFSID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strScheduleCode) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllDelPortNos) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLocalArrDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCFSCompanyNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to the blank state used by the constructor, the OBJ_EMPTY setter, a failed
    ''' LoadFromDB and a successful Delete: empty strings, most numbers 0, OrderBillID and
    ''' ScheduleCFSID -1, and one shared default for every date. ErrorMessage is not touched.
    ''' </summary>
    Private Sub ClearData()
        lObjStatus = SysConst.SysObjStatusConstants.OBJ_EMPTY

        lScheduleIndex = 0
        lScheduleType = 0
        strCarrierNo = ""
        strVessleName = ""
        strVessleNameC = ""
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        strLoadingPortNo = ""
        strLinerNo = ""
        dtCusOverDate = CDate("1900-01-01")
        dtCFSOverDate = CDate("1900-01-01")
        dtCYOverDate = CDate("1900-01-01")
        strScheduleNote = ""
        strPortRegion = ""
        strDischargeNote = ""
        strDeliveryPortNo = ""
        lOrderBillID = -1
        lIssueFlag = 0
        lCloseFlag = 0
        dtBLIssueDate = CDate("1900-01-01")
        cUSDExchangeRate = 0.0
        strMstDRCode = ""
        strAllPortNote = ""
        lScheduleCFSID = -1
        strVessleNo = ""
        lValidFlag = 0
        strScheduleCode = ""
        dtValidFromDate = CDate("1900-01-01")
        dtValidToDate = CDate("1900-01-01")
        strDischargePortNo = ""
        strAllDelPortNos = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strDepartmentNo = ""
        dtArriveDate = CDate("1900-01-01")
        dtLocalArrDate = CDate("1900-01-01")
        strCFSCompanyNo = ""
    End Sub

    ''' <summary>
    ''' Only delegates to ClearData. The constructor and the OBJ_EMPTY setter come through here,
    ''' while failed loads and deletes call ClearData directly.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only OBJ_FILLED moves, to OBJ_MODIFIED; the other states stay as they are, so edits to an
    ''' OBJ_EMPTY object still end in an INSERT. Example: loading a row gives OBJ_FILLED, setting
    ''' Voyage to new text makes it OBJ_MODIFIED, and SaveToDB then sends an UPDATE and returns it
    ''' to OBJ_FILLED.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_EMPTY
            Case SysConst.SysObjStatusConstants.OBJ_MODIFIED
            Case SysConst.SysObjStatusConstants.OBJ_FILLED
                lObjStatus = SysConst.SysObjStatusConstants.OBJ_MODIFIED
            Case SysConst.SysObjStatusConstants.OBJ_DELETED
        End Select
    End Sub


    ''' <summary>
    ''' Returns three DELETE statements on the child tables, keyed by the same ScheduleIndex and
    ''' separated by vbNewLine. Delete adds the separator between its own statement and this text.
    ''' </summary>
    Private Function GetAttachDelSQL(ByVal lKey As Int32) As String
        Dim strSQL As String

        strSQL = "Delete VslSchedulePort Where ScheduleIndex=" & lKey & vbNewLine
        strSQL = strSQL & "Delete VslScheduleCFS Where ScheduleIndex=" & lKey & vbNewLine
        strSQL = strSQL & "Delete VslScheduleVoy Where ScheduleIndex=" & lKey
        GetAttachDelSQL = strSQL
    End Function

    ''' <summary>
    ''' Fills ScheduleCode from FL_GenerateFlowNo only when it is empty, so a code set by the caller
    ''' or kept by CopyFromDB is not replaced. An empty result from the generator leaves the code
    ''' empty, and the insert goes ahead with it.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strBillNo As String

        If strScheduleCode = "" Then
            strBillNo = G_objService.FL_GenerateFlowNo(90, "")
            If strBillNo <> "" Then
                strScheduleCode = strBillNo
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills derived fields before a save and does not check any dates. It copies DeliveryPortNo
    ''' into AllDelPortNos when that is empty, and fetches the vessel names for VessleNo from
    ''' MTMaintain when VessleName is empty.
    ''' </summary>
    Private Sub CheckDate()
        Dim objTemp As MTMaintain

        If Len(strAllDelPortNos) = 0 Then
            strAllDelPortNos = strDeliveryPortNo
        End If

        ' VB's And evaluates both sides, which does no harm here because Len returns 0 for an
        ' empty or Nothing string. When the lookup succeeds, both names are taken from it, so
        ' VessleNameC is replaced even if it was already set.
        If Len(strVessleNo) > 0 And Len(strVessleName) = 0 Then
            objTemp = New MTMaintain
            Call objTemp.SetService(G_objService)
            objTemp.MaintainType = SysConst.MaintainTypeConstants.MAINTAIN_VESSLE
            ' If no MTMaintain record matches, the names stay empty and the save continues without
            ' an error.
            If objTemp.LoadFromDB(strVessleNo) Then
                strVessleName = objTemp.MainName
                strVessleNameC = objTemp.SubName
            End If
        End If
    End Sub


End Class
