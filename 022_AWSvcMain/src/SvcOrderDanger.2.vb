' Holds one row of the SvcOrderDanger table in private fields and exposes each column as a
' property. It reads, inserts, updates and deletes that row through the shared G_objService, which
' SetService must set to a connected server before any database call. A status field drives
' persistence. ClearData puts the object in Append state, a successful LoadFromDB puts it in
' LoadFromDB state, and the change-tracking setters call ChangeObjStatus so that a real edit on a
' loaded object moves it to Update. SaveToDB then picks insert, update or no write from that
' status. Setting UNCode to a new non-empty value also fills several code and name fields from a
' TsIMDG lookup.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

Public Class SvcOrderDanger
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB. Only Append, Update and LoadFromDB lead to a successful
    ''' save; any other value, such as CreateNew, makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and never clear it, so earlier messages stay until the
    ''' object is discarded.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. ClearData and CopyFromDB set it to -1, meaning the row is not yet
    ''' stored. LoadFromDB and a successful insert set it to the real key.
    ''' </summary>
    Private lOrderDangerID As Integer
    Private strIMDGCode As String
    Private strClassCode As String
    Private strUNCode As String
    Private strDeclareCode As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01 midnight, and that value is written to the database if the
    ''' caller never sets a date.
    ''' </summary>
    Private dtCustomDate As Date
    Private strCustomPersonNo As String
    Private strCarrierAgentNo As String
    Private strFlashPoint As String
    Private strPackage As String
    Private strEMS As String
    Private strMFAGCode As String
    Private strDangerNote As String
    Private strProperShpName As String
    Private strMarinePollute As String
    Private strProperShpNameC As String
    Private strPackBinCode As String
    Private strVessleNameC As String
    Private strVoyageC As String
    Private strSubsidiaryRisk As String
    Private strLoadAddress As String
    Private strDgrShipper As String
    ''' <summary>
    ''' The three numeric fields are concatenated unquoted into the SQL built by GetInsertSQL and
    ''' GetUpdateSQL.
    ''' </summary>
    Private lDgrQuantity As Integer
    Private cDgrWeight As Decimal
    Private lDangerDocIndex As Integer

    ''' <summary>
    ''' A new object starts empty, with ID -1 and Append status, so its first SaveToDB inserts a
    ''' row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. On False, any earlier
    ''' G_objService stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Callers can force a status here; for example, setting Update makes the next SaveToDB rewrite
    ''' the row even if no property changed.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As SysObjStatusConstants)
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key alone
    ''' does not mark the object as edited, yet GetUpdateSQL uses this value in its Where clause.
    ''' </summary>
    Public Property OrderDangerID() As Integer
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal lValue As Integer)
            lOrderDangerID = lValue
        End Set
    End Property
    ''' <summary>
    ''' Each setter below follows the same rule: it assigns and calls ChangeObjStatus only when the
    ''' value really differs. Re-assigning the same value therefore leaves a loaded object in
    ''' LoadFromDB state and SaveToDB writes nothing.
    ''' </summary>
    Public Property IMDGCode() As String
        Get
            IMDGCode = strIMDGCode
        End Get
        Set(ByVal strValue As String)
            If strIMDGCode <> strValue Then
                strIMDGCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassCode() As String
        Get
            ClassCode = strClassCode
        End Get
        Set(ByVal strValue As String)
            If strClassCode <> strValue Then
                strClassCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A new non-empty code triggers GetFromTsDanger, which overwrites the IMDG-related fields
    ''' through their setters. Setting the code to "" leaves those fields as they were.
    ''' LoadDataFromDB writes strUNCode directly, so loading a row never triggers the lookup.
    ''' </summary>
    Public Property UNCode() As String
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal strValue As String)
            If strUNCode <> strValue Then
                strUNCode = strValue
                ChangeObjStatus()

                ' The lookup runs after the field is assigned because GetFromTsDanger reads
                ' strUNCode as its key.
                If strUNCode <> "" Then
                    GetFromTsDanger()
                End If
            End If
        End Set
    End Property
    Public Property DeclareCode() As String
        Get
            DeclareCode = strDeclareCode
        End Get
        Set(ByVal strValue As String)
            If strDeclareCode <> strValue Then
                strDeclareCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates compare by value, so setting the same date and time again does not mark the object as
    ''' changed.
    ''' </summary>
    Public Property CustomDate() As Date
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal dtValue As Date)
            If dtCustomDate <> dtValue Then
                dtCustomDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomPersonNo() As String
        Get
            CustomPersonNo = strCustomPersonNo
        End Get
        Set(ByVal strValue As String)
            If strCustomPersonNo <> strValue Then
                strCustomPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarrierAgentNo() As String
        Get
            CarrierAgentNo = strCarrierAgentNo
        End Get
        Set(ByVal strValue As String)
            If strCarrierAgentNo <> strValue Then
                strCarrierAgentNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FlashPoint() As String
        Get
            FlashPoint = strFlashPoint
        End Get
        Set(ByVal strValue As String)
            If strFlashPoint <> strValue Then
                strFlashPoint = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Package() As String
        Get
            Package = strPackage
        End Get
        Set(ByVal strValue As String)
            If strPackage <> strValue Then
                strPackage = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EMS() As String
        Get
            EMS = strEMS
        End Get
        Set(ByVal strValue As String)
            If strEMS <> strValue Then
                strEMS = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MFAGCode() As String
        Get
            MFAGCode = strMFAGCode
        End Get
        Set(ByVal strValue As String)
            If strMFAGCode <> strValue Then
                strMFAGCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DangerNote() As String
        Get
            DangerNote = strDangerNote
        End Get
        Set(ByVal strValue As String)
            If strDangerNote <> strValue Then
                strDangerNote = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProperShpName() As String
        Get
            ProperShpName = strProperShpName
        End Get
        Set(ByVal strValue As String)
            If strProperShpName <> strValue Then
                strProperShpName = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MarinePollute() As String
        Get
            MarinePollute = strMarinePollute
        End Get
        Set(ByVal strValue As String)
            If strMarinePollute <> strValue Then
                strMarinePollute = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProperShpNameC() As String
        Get
            ProperShpNameC = strProperShpNameC
        End Get
        Set(ByVal strValue As String)
            If strProperShpNameC <> strValue Then
                strProperShpNameC = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackBinCode() As String
        Get
            PackBinCode = strPackBinCode
        End Get
        Set(ByVal strValue As String)
            If strPackBinCode <> strValue Then
                strPackBinCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal strValue As String)
            If strVessleNameC <> strValue Then
                strVessleNameC = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyageC() As String
        Get
            VoyageC = strVoyageC
        End Get
        Set(ByVal strValue As String)
            If strVoyageC <> strValue Then
                strVoyageC = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubsidiaryRisk() As String
        Get
            SubsidiaryRisk = strSubsidiaryRisk
        End Get
        Set(ByVal strValue As String)
            If strSubsidiaryRisk <> strValue Then
                strSubsidiaryRisk = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LoadAddress() As String
        Get
            LoadAddress = strLoadAddress
        End Get
        Set(ByVal strValue As String)
            If strLoadAddress <> strValue Then
                strLoadAddress = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DgrShipper() As String
        Get
            DgrShipper = strDgrShipper
        End Get
        Set(ByVal strValue As String)
            If strDgrShipper <> strValue Then
                strDgrShipper = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Quantity is an Integer and is written to SQL as plain digits.
    ''' </summary>
    Public Property DgrQuantity() As Integer
        Get
            DgrQuantity = lDgrQuantity
        End Get
        Set(ByVal lValue As Integer)
            If lDgrQuantity <> lValue Then
                lDgrQuantity = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal weight is concatenated into SQL through its default string conversion.
    ''' </summary>
    Public Property DgrWeight() As Decimal
        Get
            DgrWeight = cDgrWeight
        End Get
        Set(ByVal cValue As Decimal)
            If cDgrWeight <> cValue Then
                cDgrWeight = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DangerDocIndex() As Integer
        Get
            DangerDocIndex = lDangerDocIndex
        End Get
        Set(ByVal lValue As Integer)
            If lDangerDocIndex <> lValue Then
                lDangerDocIndex = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With no argument, the current ID is used. A fresh object has ID -1, so it returns False at
    ''' once without touching its data or the error message. Every other failure reaches L1, which
    ''' calls ClearData, so a failed load also discards the values held before the call.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' Example: on an object holding ID 42, LoadFromDB() reloads row 42; LoadFromDB(7) loads
        ' row 7 and then sets the ID to 7.
        If lKey < 0 Then lKey = lOrderDangerID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False with no message when no row matches, so an unknown key
            ' ends with only ErrorToString's text in the message.
            If LoadDataFromDB(lKey) Then
                lOrderDangerID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Status is set only on the success path, after every field has been filled.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB
        Exit Function
' Shared failure exit: it resets the object to an empty Append state and appends ErrorToString()
' to any message set above.
L1:
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into a template for a new one. In every successful branch the ID becomes
    ''' -1 and the status Append, so the next SaveToDB inserts a copy. If the key is the current ID
    ''' and the object is loaded and unedited, no query runs. Otherwise the row is reloaded, which
    ''' also discards unsaved edits on this object.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderDangerID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderDangerID And lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB Then
            lOrderDangerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusAppend
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lOrderDangerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusAppend
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to link the new row to a bill through
    ''' GetSetIDsString. On a LoadFromDB status nothing is written and the call still returns True.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, _
            ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusAppend
                    strSQL = GetInsertSQL()
                    ' A returned ID of zero or less counts as a failed insert. That value stays in
                    ' lOrderDangerID rather than -1.
                    lOrderDangerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderDangerID > 0 Then
                        ' Status changes before the link step. If the link then fails, the object
                        ' is already in LoadFromDB state, so a later SaveToDB returns True without
                        ' inserting or linking again.
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB
                        SaveToDB = True
                        ' The bill link is written after the insert and uses the new ID, so it
                        ' cannot come first. A failed link makes SaveToDB return False.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.OBOrderDangerID, lBillKey, lOrderDangerID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' The update rewrites every column of the row whose key is lOrderDangerID.
                Case SysObjStatusConstants.SysObjStatusUpdate
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusLoadFromDB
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
' Unlike LoadFromDB's exit, this one keeps the field values and status, so the caller can retry
' after fixing the cause.
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given. On success ClearData
    ''' empties this object even when the deleted key was a different row. On failure the data is
    ''' kept and a message is appended.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderDangerID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Dim strSQL As String
        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so only digits are appended. Transact-SQL accepts DELETE
            ' without FROM.
            strSQL = "Delete SvcOrderDanger Where OrderDangerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusAppend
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
        ' Reached only after a successful delete, leaving ID -1 and Append status for reuse.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads one row by key into the fields. It writes fields directly, not through properties, so
    ''' the status does not change and no TsIMDG lookup runs. The caller, LoadFromDB, sets the ID
    ''' and status and clears the data when this returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsT As ADODB.Recordset
        Dim strSQL As String
        strSQL = "Select * From SvcOrderDanger Where OrderDangerID = " & lKey
        rsT = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row: returns False without setting a message and closes the recordset before
        ' leaving.
        If rsT.EOF Then
            LoadDataFromDB = False
            Call rsT.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strIMDGCode = G_objService.SB_MyTrim(rsT.Fields("IMDGCode").Value)
        strClassCode = G_objService.SB_MyTrim(rsT.Fields("ClassCode").Value)
        strUNCode = G_objService.SB_MyTrim(rsT.Fields("UNCode").Value)
        strDeclareCode = G_objService.SB_MyTrim(rsT.Fields("DeclareCode").Value)
        dtCustomDate = G_objService.DB_MyDate(rsT.Fields("CustomDate").Value)
        strCustomPersonNo = G_objService.SB_MyTrim(rsT.Fields("CustomPersonNo").Value)
        strCarrierAgentNo = G_objService.SB_MyTrim(rsT.Fields("CarrierAgentNo").Value)
        strFlashPoint = G_objService.SB_MyTrim(rsT.Fields("FlashPoint").Value)
        strPackage = G_objService.SB_MyTrim(rsT.Fields("Package").Value)
        strEMS = G_objService.SB_MyTrim(rsT.Fields("EMS").Value)
        strMFAGCode = G_objService.SB_MyTrim(rsT.Fields("MFAGCode").Value)
        strDangerNote = G_objService.SB_MyTrim(rsT.Fields("DangerNote").Value)
        strProperShpName = G_objService.SB_MyTrim(rsT.Fields("ProperShpName").Value)
        strMarinePollute = G_objService.SB_MyTrim(rsT.Fields("MarinePollute").Value)
        strProperShpNameC = G_objService.SB_MyTrim(rsT.Fields("ProperShpNameC").Value)
        strPackBinCode = G_objService.SB_MyTrim(rsT.Fields("PackBinCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsT.Fields("VessleNameC").Value)
        strVoyageC = G_objService.SB_MyTrim(rsT.Fields("VoyageC").Value)
        strSubsidiaryRisk = G_objService.SB_MyTrim(rsT.Fields("SubsidiaryRisk").Value)
        strLoadAddress = G_objService.SB_MyTrim(rsT.Fields("LoadAddress").Value)
        strDgrShipper = G_objService.SB_MyTrim(rsT.Fields("DgrShipper").Value)
        ' SB_MyVal's result is assigned to Integer and Decimal fields by implicit conversion,
        ' allowed because Option Strict is Off.
        lDgrQuantity = G_objService.SB_MyVal(rsT.Fields("DgrQuantity").Value)
        cDgrWeight = G_objService.SB_MyVal(rsT.Fields("DgrWeight").Value)
        lDangerDocIndex = G_objService.SB_MyVal(rsT.Fields("DangerDocIndex").Value)
        Call rsT.Close()
        Exit Function
' rsT is still Nothing if the error came before the select returned, hence the check before
' closing.
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        If Not rsT Is Nothing AndAlso rsT.State <> ADODB.ObjectStateEnum.adStateClosed Then Call rsT.Close()
    End Function
    ''' <summary>
    ''' Builds a full-row UPDATE. Strings pass through SB_FormatSQLString inside single quotes, the
    ''' date is written as yyyy-MM-dd HH:mm:ss text, and numbers are concatenated as they are.
    ''' Example: quantity 3, weight 12.5, index 0, ID 42 ends with
    ''' DgrQuantity=3,DgrWeight=12.5,DangerDocIndex=0 Where OrderDangerID=42.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderDanger Set "
        strSQL = strSQL & "IMDGCode='" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL = strSQL & "ClassCode='" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSQL = strSQL & "UNCode='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "DeclareCode='" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        strSQL = strSQL & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomPersonNo='" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSQL = strSQL & "CarrierAgentNo='" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSQL = strSQL & "FlashPoint='" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "EMS='" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL = strSQL & "MFAGCode='" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSQL = strSQL & "DangerNote='" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSQL = strSQL & "ProperShpName='" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSQL = strSQL & "MarinePollute='" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSQL = strSQL & "ProperShpNameC='" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSQL = strSQL & "PackBinCode='" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "VoyageC='" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSQL = strSQL & "SubsidiaryRisk='" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL = strSQL & "LoadAddress='" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL = strSQL & "DgrShipper='" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        strSQL = strSQL & "DgrQuantity=" & lDgrQuantity & ","
        strSQL = strSQL & "DgrWeight=" & cDgrWeight & ","
        ' Last column: no trailing comma, because the Where clause follows directly.
        strSQL = strSQL & "DangerDocIndex=" & lDangerDocIndex & ""
        strSQL = strSQL & " Where OrderDangerID=" & lOrderDangerID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds the INSERT without OrderDangerID, so the database supplies the key that
    ''' DB_GetInsertID returns. The column list and the value list must stay in the same order. A
    ''' new column also has to be added to GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderDanger ("
        strSQL = strSQL & "IMDGCode,"
        strSQL = strSQL & "ClassCode,"
        strSQL = strSQL & "UNCode,"
        strSQL = strSQL & "DeclareCode,"
        strSQL = strSQL & "CustomDate,"
        strSQL = strSQL & "CustomPersonNo,"
        strSQL = strSQL & "CarrierAgentNo,"
        strSQL = strSQL & "FlashPoint,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "EMS,"
        strSQL = strSQL & "MFAGCode,"
        strSQL = strSQL & "DangerNote,"
        strSQL = strSQL & "ProperShpName,"
        strSQL = strSQL & "MarinePollute,"
        strSQL = strSQL & "ProperShpNameC,"
        strSQL = strSQL & "PackBinCode,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "VoyageC,"
        strSQL = strSQL & "SubsidiaryRisk,"
        strSQL = strSQL & "LoadAddress,"
        strSQL = strSQL & "DgrShipper,"
        strSQL = strSQL & "DgrQuantity,"
        strSQL = strSQL & "DgrWeight,"
        strSQL = strSQL & "DangerDocIndex"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIMDGCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeclareCode) & "',"
        ' With the ClearData default, this writes '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFlashPoint) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMS) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMFAGCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDangerNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperShpName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMarinePollute) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProperShpNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackBinCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubsidiaryRisk) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDgrShipper) & "',"
        ' Numbers are unquoted, matching the numeric columns DgrQuantity, DgrWeight and
        ' DangerDocIndex.
        strSQL = strSQL & lDgrQuantity & ","
        strSQL = strSQL & cDgrWeight & ","
        strSQL = strSQL & lDangerDocIndex & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field, including the key and status, so the object behaves like a newly
    ''' constructed one. It is public so a caller can reuse an instance for a new record.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        Const strDefaultDate As String = "1900-01-01"
        lObjStatus = SysObjStatusConstants.SysObjStatusAppend
        lOrderDangerID = -1
        strIMDGCode = ""
        strClassCode = ""
        strUNCode = ""
        strDeclareCode = ""
        ' Option Strict Off lets the string constant convert implicitly to the Date 1 January 1900
        ' at midnight.
        dtCustomDate = strDefaultDate
        strCustomPersonNo = ""
        strCarrierAgentNo = ""
        strFlashPoint = ""
        strPackage = ""
        strEMS = ""
        strMFAGCode = ""
        strDangerNote = ""
        strProperShpName = ""
        strMarinePollute = ""
        strProperShpNameC = ""
        strPackBinCode = ""
        strVessleNameC = ""
        strVoyageC = ""
        strSubsidiaryRisk = ""
        strLoadAddress = ""
        strDgrShipper = ""
        lDgrQuantity = 0
        cDgrWeight = 0
        lDangerDocIndex = 0
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only LoadFromDB moves to Update. Append stays Append, so an edited new row is still
    ''' inserted. Update and CreateNew stay unchanged. Example: load row 42, set EMS to a new value,
    ''' and the status becomes Update, so SaveToDB runs GetUpdateSQL.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusAppend
            Case SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusLoadFromDB
                lObjStatus = SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusCreateNew
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the TsIMDG entry keyed by the current UN code. If the lookup fails, the fields are
    ''' left as they are and no error is recorded. On success each value goes through its public
    ''' setter, so every changed value also passes through ChangeObjStatus.
    ''' </summary>
    Private Sub GetFromTsDanger()
        Dim objClass As New TsIMDG
        objClass.SetService(G_objService)
        If objClass.LoadFromDB(strUNCode) Then
            ' UNCode is not among the properties set here, so the lookup cannot trigger itself
            ' again.
            IMDGCode = objClass.IMDGCode
            FlashPoint = objClass.FlashPoint
            ' Source and target names differ here: Package takes PackingGrp, ClassCode takes
            ' classOrDiv, MFAGCode takes MFAG and ProperShpNameC takes Ibc_Provide.
            Package = objClass.PackingGrp
            EMS = objClass.EMS
            ClassCode = objClass.classOrDiv
            MFAGCode = objClass.MFAG
            ' Left keeps at most the first 255 characters; a shorter name passes through whole.
            ProperShpName = Left(objClass.ProperShpName, 255)
            MarinePollute = objClass.MarinePollute
            ProperShpNameC = objClass.Ibc_Provide
            SubsidiaryRisk = objClass.SubsidiaryRisk
        End If
    End Sub
End Class
