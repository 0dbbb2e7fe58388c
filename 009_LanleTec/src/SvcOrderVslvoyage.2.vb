' Keeps one SvcOrderVslvoyage row in memory as typed fields and moves it between the object and
' the database through the G_objService connection, which SetService supplies. Each property
' setter that changes a value calls ChangeObjStatus, so a loaded (Stored) object becomes Modify.
' SaveToDB then picks INSERT, UPDATE or nothing from that status. LoadFromDB, CopyFromDB and
' Delete take an optional key that falls back to the current OrderVslvoyageID. A failure leaves
' the reason in ErrorMessage, and ClearData returns the object to the Empty state with ID -1.
Imports CalvoBex

Public Class SvcOrderVslvoyage
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB branches on: New inserts, Modify updates, Stored does nothing,
    ''' and any other value, including Empty and Copyed, makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Some failures assign to this message and others append to it, and nothing in this class
    ''' resets it, so text can build up across several failed calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 (set by ClearData) means no database row, and the key-taking methods treat any negative
    ''' key as missing.
    ''' </summary>
    Private lOrderVslvoyageID As Integer
    Private strAgentNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private dtArriveDate As Date
    Private strLinerNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    Private strAirCarrierCode As String
    Private strMBLCode As String
    Private strVessleNameC As String
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lWholePartType As Integer
    Private strVessleNo As String
    Private strVessleCode As String

    ''' <summary>
    ''' A new object starts Empty with ID -1; to insert it, the caller must set ObjStatus to
    ''' svcObjNew before SaveToDB, because setters never move an Empty object to New.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Adopts the server only when it reports a live connection; otherwise the previously held
    ''' G_objService stays in use and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As SysConst.SysObjStatusConstants)
            If lObjStatus = lStatus Then Exit Property
            lObjStatus = lStatus
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal lData As Integer)
            If lOrderVslvoyageID = lData Then Exit Property
            lOrderVslvoyageID = lData
            ChangeObjStatus()
        End Set
    End Property
    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal strData As String)
            If strAgentNo = strData Then Exit Property
            strAgentNo = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal strData As String)
            If strVessleName = strData Then Exit Property
            strVessleName = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal strData As String)
            If strVoyage = strData Then Exit Property
            strVoyage = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal dtData As Date)
            If dtShippingDate = dtData Then Exit Property
            dtShippingDate = dtData
            ChangeObjStatus()
        End Set
    End Property
    Public Property ArriveDate() As Date
        Get
            ArriveDate = dtArriveDate
        End Get
        Set(ByVal dtData As Date)
            If dtArriveDate = dtData Then Exit Property
            dtArriveDate = dtData
            ChangeObjStatus()
        End Set
    End Property
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal strData As String)
            If strLinerNo = strData Then Exit Property
            strLinerNo = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal strData As String)
            If strCarrierNo = strData Then Exit Property
            strCarrierNo = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = strOrderAgentNo
        End Get
        Set(ByVal strData As String)
            If strOrderAgentNo = strData Then Exit Property
            strOrderAgentNo = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property AirCarrierCode() As String
        Get
            AirCarrierCode = strAirCarrierCode
        End Get
        Set(ByVal strData As String)
            If strAirCarrierCode = strData Then Exit Property
            strAirCarrierCode = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property MBLCode() As String
        Get
            MBLCode = strMBLCode
        End Get
        Set(ByVal strData As String)
            If strMBLCode = strData Then Exit Property
            strMBLCode = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal strData As String)
            If strVessleNameC = strData Then Exit Property
            strVessleNameC = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal lData As Integer)
            If lAirSeaType = lData Then Exit Property
            lAirSeaType = lData
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal lData As Integer)
            If lImExType = lData Then Exit Property
            lImExType = lData
            ChangeObjStatus()
        End Set
    End Property
    Public Property WholePartType() As Integer
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal lData As Integer)
            If lWholePartType = lData Then Exit Property
            lWholePartType = lData
            ChangeObjStatus()
        End Set
    End Property
    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(ByVal strData As String)
            If strVessleNo = strData Then Exit Property
            strVessleNo = strData
            ChangeObjStatus()
        End Set
    End Property
    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal strData As String)
            If strVessleCode = strData Then Exit Property
            strVessleCode = strData
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' With the default -1 the current ID is reloaded; if that is also negative the function exits
    ''' with the default False and leaves the message unchanged.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lOrderVslvoyageID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        Dim bLoadOK As Boolean
        bLoadOK = False
        ' The ID and the Stored status are set only after LoadDataFromDB succeeds, so a partial
        ' read never leaves the object looking stored.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                lOrderVslvoyageID = lKey
                bLoadOK = True
            Else
                ' A missing row also lands here, and ClearData at L1 then wipes every field and
                ' the ID, so a failed load never keeps the previous record's data.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.svcObjStored
        Return bLoadOK

L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function
    ''' <summary>
    ''' Marks the object as a copy source: when the key is the one already loaded and Stored, no
    ''' query runs and only the status changes to Copyed.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOrderVslvoyageID
        End If
        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lOrderVslvoyageID And _
               lObjStatus = SysConst.SysObjStatusConstants.svcObjStored Then
            ' Copyed is not a case SaveToDB handles, so saving a copy needs an explicit status
            ' change first.
            lObjStatus = SysConst.SysObjStatusConstants.svcObjCopyed
            Return True
        End If

        ' Any other key is loaded fresh; a failed load has already cleared the object inside
        ' LoadFromDB, so only False is passed on.
        If LoadFromDB(lKey) = True Then
            lObjStatus = SysConst.SysObjStatusConstants.svcObjCopyed
            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' lFromType and lBillKey matter only on insert: a non-negative lFromType links the new ID to
    ''' bill lBillKey, and a negative one, e.g. -1, skips that link.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1

        Dim bUpdOK As Boolean
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.svcObjNew
                    strSQL = GetInsertSQL()
                    ' The generated ID comes back from DB_GetInsertID rather than being sent in
                    ' the INSERT; only a value above zero counts as success.
                    lOrderVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderVslvoyageID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.svcObjStored
                        bUpdOK = True

                        ' Runs only after the insert succeeded, so the statement built by
                        ' GetSetIDsString always receives a real new ID; its outcome does not
                        ' change the True already decided.
                        If CInt(lFromType) >= 0 Then
                            G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, _
                                    SysConst.SvcIDOrderBillConstants.svcOrderVslvoyageID, _
                                    lBillKey, lOrderVslvoyageID), False)
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.svcObjModify
                    strSQL = GetUpdateSQL()
                    ' The UPDATE is keyed on lOrderVslvoyageID, so the ID must still hold the
                    ' loaded row's key when the status is Modify.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.svcObjStored
                        bUpdOK = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' succeeds.
                Case SysConst.SysObjStatusConstants.svcObjStored
                    bUpdOK = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bUpdOK
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given, and in both cases the
    ''' object is cleared afterwards, even when the key named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderVslvoyageID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bDelOK As Boolean
        bDelOK = False

        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so the concatenation can only add digits to the WHERE clause.
            strSQL = "Delete SvcOrderVslvoyage Where OrderVslvoyageID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The Empty status set here is also what ClearData below sets, and ClearData
                ' additionally resets the ID to -1 so later calls treat the object as unsaved.
                lObjStatus = SysConst.SysObjStatusConstants.svcObjEmpty
                bDelOK = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bDelOK = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bDelOK

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Copies the row's columns into the fields but not the ID, which LoadFromDB assigns only when
    ''' this returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0


        Dim rsA As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From SvcOrderVslvoyage Where OrderVslvoyageID = " & lKey
        rsA = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No matching row: the recordset is closed and False returned with no message of its own,
        ' so LoadFromDB's error path supplies the text.
        If rsA.EOF() Then
            LoadDataFromDB = False
            rsA.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column passes through a service helper before it is stored: strings through
        ' SB_MyTrim, dates through DB_MyDate, and the three type codes through SB_MyVal then CInt.
        strAgentNo = G_objService.SB_MyTrim(rsA.Fields("AgentNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsA.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsA.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsA.Fields("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(rsA.Fields("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(rsA.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rsA.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(rsA.Fields("OrderAgentNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(rsA.Fields("AirCarrierCode").Value)
        strMBLCode = G_objService.SB_MyTrim(rsA.Fields("MBLCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsA.Fields("VessleNameC").Value)
        lAirSeaType = CInt(G_objService.SB_MyVal(rsA.Fields("AirSeaType").Value))
        lImExType = CInt(G_objService.SB_MyVal(rsA.Fields("ImExType").Value))
        lWholePartType = CInt(G_objService.SB_MyVal(rsA.Fields("WholePartType").Value))
        strVessleNo = G_objService.SB_MyTrim(rsA.Fields("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(rsA.Fields("VessleCode").Value)


        rsA.Close()

        Exit Function
L0:
        ' The recordset may be unassigned or already closed when the error happens, so it is
        ' closed only if it exists and is still open.
        If Not rsA Is Nothing Then
            If rsA.State = ADODB.ObjectStateEnum.adStateOpen Then rsA.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Strings go through SB_FormatSQLString inside single quotes, dates are written as yyyy-MM-dd
    ''' HH:mm:ss text, and the three Integer codes are unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderVslvoyage Set "

        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        ' Both dates are sent with their time part, so a date with no time is written as 00:00:00
        ' rather than date-only.
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "WholePartType=" & lWholePartType & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        ' Only the last assignment ends without a comma, so a new column added after it needs a
        ' comma added here.
        strSQL = strSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "'"


        ' The WHERE uses the in-memory ID, so an object still at -1 would update no row.
        strSQL = strSQL & " Where OrderVslvoyageID=" & lOrderVslvoyageID
        GetUpdateSQL = strSQL

    End Function
    ''' <summary>
    ''' The sixteen column names and the sixteen values further down must stay in the same order;
    ''' the ID column is left out and obtained afterwards through DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderVslvoyage ("
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "AirCarrierCode,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleCode"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        ' Integer codes are appended unquoted, so they reach the statement as plain numbers.
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' With bCopy True only the status and ID are reset and every data field is kept, so the same
    ''' values can later be inserted as a new row; bCopy is ByRef but never assigned here.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.svcObjEmpty

        lOrderVslvoyageID = -1

        If bCopy = False Then
            strAgentNo = ""
            strVessleName = ""
            strVoyage = ""
            ' The date fields are reset to this fixed date instead of being left at Date's default
            ' value, and that date is what a cleared object writes on insert.
            dtShippingDate = "1900-01-01"
            dtArriveDate = "1900-01-01"
            strLinerNo = ""
            strCarrierNo = ""
            strOrderAgentNo = ""
            strAirCarrierCode = ""
            strMBLCode = ""
            strVessleNameC = ""
            lAirSeaType = 0
            lImExType = 0
            lWholePartType = 0
            strVessleNo = ""
            strVessleCode = ""
        End If

    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Stored moves, to Modify; Empty, Modify and Deleted stay as they are, and statuses with
    ''' no case, such as New or Copyed, also stay unchanged, so edits to a new object still lead to
    ''' an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.svcObjEmpty
            Case SysConst.SysObjStatusConstants.svcObjModify
            Case SysConst.SysObjStatusConstants.svcObjStored
                lObjStatus = SysConst.SysObjStatusConstants.svcObjModify
            Case SysConst.SysObjStatusConstants.svcObjDeleted
        End Select
    End Sub
End Class
