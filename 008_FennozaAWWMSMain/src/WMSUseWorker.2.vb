' Maps one row of the WMSUseWorker table to an object whose fields mirror the table's columns, and
' tracks whether that row must be inserted, updated or left alone. LoadFromDB reads a row by
' WorkerID through LoadDataFromDB and marks the object loaded. The property setters move a loaded
' object to the update state only when a value really changes, and SaveToDB then runs the
' statement built by GetInsertSQL or GetUpdateSQL to match that state. Every database call goes
' through G_objService, which SetService assigns only when it reports a live connection.
' MakePersonWorkerCount works on the table directly, spreading one total over the rows that share
' the current WorkGroup and a given main ID.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Status moves as follows: sysNew after construction, ClearData, CopyFromDB or Delete; sysLoad
''' after a successful load or save; sysUpdate when a changing property is set on a loaded object.
''' SaveToDB reads that status to choose between insert, update or no write.
''' </summary>
Public Class WMSUseWorker
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: sysNew inserts, sysUpdate updates, sysLoad writes nothing, and any other
    ''' value is reported as an error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.sysNew
    ''' <summary>
    ''' Messages are appended to this text, never replaced, and nothing shown here empties it, so a
    ''' caller sees every failure text gathered since the object was created.
    ''' </summary>
    Dim strErrorMsg As String = ""

    ''' <summary>
    ''' Primary key of the row. It is -1 while the object has no stored row, and it is the WHERE key
    ''' used by GetUpdateSQL.
    ''' </summary>
    Dim lWorkerID As Integer

    'com_fields
    Dim lWKInnerType As Integer
    ''' <summary>
    ''' Reset to -1 by ClearData, unlike the other integer fields, which reset to 0.
    ''' </summary>
    Dim lWKMainID As Integer
    Dim lWKSubID As Integer
    Dim lWorkerType As Integer
    Dim strWorkerNo As String
    Dim cWorkerCount As Decimal
    Dim strWorkerNote As String
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim lOverFlag As Integer
    Dim dtOverDate As Date
    Dim strOverPersonNo As String
    Dim lUnitType As Integer
    Dim strRepairNo As String
    Dim strRepairNameC As String
    Dim strRepairCode As String
    Dim cRepairHour As Decimal
    Dim cRepairHourTrue As Decimal
    Dim dtBeginDate As Date
    Dim strWorkGroup As String
    Dim cUnitPrice As Decimal
    Dim cTotalAmount As Decimal
    Dim strRepairCompany As String
    Dim strExpatriateStaff As String
    Dim lDispatchType As Integer
    Dim lCheckFlag As Integer
    Dim strCheckPerson As String
    Dim dtCheckDate As Date
    Dim strObjectNo As String
    Dim strDepartmentNo As String
    ''' <summary>
    ''' Written to the table for each row by MakePersonWorkerCount; that method changes the database
    ''' only and does not touch this field.
    ''' </summary>
    Dim cTotalWorkerCount As Decimal
    Dim cBasePrice As Decimal

    '////修理单
    Dim lOrderBillID As Integer

    ''' <summary>
    ''' Leaves the current service in place and returns False when objSvc reports no connection, so
    ''' a disconnected service is never stored.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The setter assigns the status directly without ChangeObjStatus, so a caller can force a row
    ''' back to sysNew (next save inserts a copy) or to sysUpdate (next save rewrites it).
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            If lObjStatus <> vNewValue Then
                lObjStatus = vNewValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters this one never changes the status. Setting a different key on an
    ''' object in sysUpdate makes the next SaveToDB update that other row with this object's values.
    ''' </summary>
    Public Property WorkerID() As Integer
        Get
            Return lWorkerID
        End Get
        Set(ByVal Value As Integer)
            lWorkerID = Value
        End Set
    End Property

    Public Property WKInnerType() As Integer
        Get
            Return lWKInnerType
        End Get
        Set(ByVal Value As Integer)
            ' Each setter below follows the same pattern: the field changes and ChangeObjStatus
            ' runs only when the new value differs. Re-assigning an equal value keeps a loaded
            ' object in sysLoad, so SaveToDB skips the write. For strings, VB's <> treats Nothing
            ' and "" as equal, so switching between them does not mark a change.
            If lWKInnerType <> Value Then
                lWKInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WKMainID() As Integer
        Get
            Return lWKMainID
        End Get
        Set(ByVal Value As Integer)
            If lWKMainID <> Value Then
                lWKMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WKSubID() As Integer
        Get
            Return lWKSubID
        End Get
        Set(ByVal Value As Integer)
            If lWKSubID <> Value Then
                lWKSubID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerType() As Integer
        Get
            Return lWorkerType
        End Get
        Set(ByVal Value As Integer)
            If lWorkerType <> Value Then
                lWorkerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerNo() As String
        Get
            Return strWorkerNo
        End Get
        Set(ByVal Value As String)
            ' A string comparison here, so Nothing and "" count as the same value and leave the
            ' status unchanged.
            If strWorkerNo <> Value Then
                strWorkerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerCount() As Decimal
        Get
            Return cWorkerCount
        End Get
        Set(ByVal Value As Decimal)
            If cWorkerCount <> Value Then
                cWorkerCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerNote() As String
        Get
            Return strWorkerNote
        End Get
        Set(ByVal Value As String)
            If strWorkerNote <> Value Then
                strWorkerNote = Value
                ChangeObjStatus()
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

    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairNo() As String
        Get
            Return strRepairNo
        End Get
        Set(ByVal Value As String)
            If strRepairNo <> Value Then
                strRepairNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairNameC() As String
        Get
            Return strRepairNameC
        End Get
        Set(ByVal Value As String)
            If strRepairNameC <> Value Then
                strRepairNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairCode() As String
        Get
            Return strRepairCode
        End Get
        Set(ByVal Value As String)
            If strRepairCode <> Value Then
                strRepairCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairHour() As Decimal
        Get
            Return cRepairHour
        End Get
        Set(ByVal Value As Decimal)
            If cRepairHour <> Value Then
                cRepairHour = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairHourTrue() As Decimal
        Get
            Return cRepairHourTrue
        End Get
        Set(ByVal Value As Decimal)
            If cRepairHourTrue <> Value Then
                cRepairHourTrue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BeginDate() As Date
        Get
            Return dtBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtBeginDate <> Value Then
                dtBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkGroup() As String
        Get
            Return strWorkGroup
        End Get
        Set(ByVal Value As String)
            If strWorkGroup <> Value Then
                strWorkGroup = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalAmount() As Decimal
        Get
            Return cTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalAmount <> Value Then
                cTotalAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairCompany() As String
        Get
            Return strRepairCompany
        End Get
        Set(ByVal Value As String)
            If strRepairCompany <> Value Then
                strRepairCompany = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpatriateStaff() As String
        Get
            Return strExpatriateStaff
        End Get
        Set(ByVal Value As String)
            If strExpatriateStaff <> Value Then
                strExpatriateStaff = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DispatchType() As Integer
        Get
            Return lDispatchType
        End Get
        Set(ByVal Value As Integer)
            If lDispatchType <> Value Then
                lDispatchType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPerson() As String
        Get
            Return strCheckPerson
        End Get
        Set(ByVal Value As String)
            If strCheckPerson <> Value Then
                strCheckPerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds -1 after ClearData, like WKMainID and WKSubID, so a new row saved without setting it
    ''' stores -1.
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

    Public Property BasePrice() As Decimal
        Get
            Return cBasePrice
        End Get
        Set(ByVal Value As Decimal)
            If cBasePrice <> Value Then
                cBasePrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            Return strObjectNo
        End Get
        Set(ByVal Value As String)
            If strObjectNo <> Value Then
                strObjectNo = Value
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

    Public Property TotalWorkerCount() As Decimal
        Get
            Return cTotalWorkerCount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalWorkerCount <> Value Then
                cTotalWorkerCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument, the key falls back to lWorkerID. On any failure ClearData runs, so the
    ''' object is left empty with lWorkerID -1 and status sysNew, not holding the data it had before
    ''' the call.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrEnd

        If lKey < 0 Then
            lKey = lWorkerID
        End If

        ' A negative key, for example on a fresh object called with no argument, returns False
        ' without an error message and without clearing the data.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both when no row matches and when a query error occurs,
            ' and both cases end in ErrEnd and clear the object.
            If LoadDataFromDB(lKey) = False Then GoTo ErrEnd
            lWorkerID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrEnd
        End If

        ' LoadDataFromDB writes the fields directly, not through the setters, so the status is not
        ' bumped to sysUpdate while loading; setting sysLoad here marks the fresh data as matching
        ' the table.
        lObjStatus = SysObjStatusConstants.sysLoad
        Exit Function

ErrEnd:
        ClearData()
        ' Adds the runtime error text, if any, after any message already set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Turns a stored record into an unsaved copy, so the next SaveToDB inserts a new row. If the
    ''' key is the one already loaded, the data in memory is reused without a reload. Either way
    ''' lWorkerID is set to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRetCode As Boolean

        If lKey < 0 Then
            lKey = lWorkerID
        End If

        ' The loaded-key branch skips a second read. For example, after LoadFromDB(5),
        ' CopyFromDB(5) or CopyFromDB() keeps the fields and only drops the key and status. Any
        ' other key goes through LoadFromDB, whose failure clears the object.
        If lKey < 0 Then
            bRetCode = False
        ElseIf lKey = lWorkerID And _
            lObjStatus = SysObjStatusConstants.sysLoad Then
            lWorkerID = -1
            lObjStatus = SysObjStatusConstants.sysNew
            bRetCode = True
        ElseIf LoadFromDB(lKey) Then
            lWorkerID = -1
            lObjStatus = SysObjStatusConstants.sysNew
            bRetCode = True
        Else
            bRetCode = False
        End If

        Return bRetCode
    End Function

    ''' <summary>
    ''' The result depends on lObjStatus. The status changes only on a successful insert or update,
    ''' so after a failure the object keeps its state and a later call retries the same statement.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo errEnd_Renamed
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.sysNew  '----新增
                    strSQL = GetInsertSQL()
                    ' WorkerID is not among the inserted columns. The value returned here is
                    ' stored as the new key, and only a value above 0 counts as success; 0 or a
                    ' negative value leaves lWorkerID set to that value while the status stays
                    ' sysNew.
                    lWorkerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lWorkerID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo errEnd_Renamed
                    End If
                Case SysObjStatusConstants.sysUpdate  '----更新数据
                    ' The update writes every column, not only changed ones, and targets the row
                    ' whose WorkerID equals lWorkerID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.sysLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo errEnd_Renamed
                    End If
                ' Nothing changed since the load or last save, so no SQL runs and the call reports
                ' success.
                Case SysObjStatusConstants.sysLoad  '----已经存在
                    SaveToDB = True
                ' Reached for sysOther or any other status value set through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo errEnd_Renamed
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo errEnd_Renamed
        End If
        Exit Function

errEnd_Renamed:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' With no argument, deletes the row of the current key. After a successful delete ClearData
    ''' runs even when lKey named a different row from the one loaded, so the object's data is
    ''' always wiped on success.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ErrEnd

        If lKey < 0 Then
            lKey = lWorkerID
        End If

        ' A negative key after the fallback, as on a fresh object, fails with a message and runs
        ' no SQL.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From WMSUseWorker " & _
                "Where WorkerID= " & CStr(lKey)
            ' On failure the fields are kept and only the message grows, so the caller can retry.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.sysNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrEnd
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrEnd
        End If

        ClearData()
        Exit Function

ErrEnd:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Fills every mapped field from the row with the given key, or returns False when no row
    ''' matches. It leaves lWorkerID and lObjStatus to the caller, LoadFromDB, which sets both only
    ''' after this returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTmp As ADODB.Recordset
        Dim strSQL As String

        On Error GoTo ErrEnd

        strSQL = "Select * From WMSUseWorker Where WorkerID = " & CStr(lKey)

        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' An empty result returns False without adding any message, so LoadFromDB reports a
        ' missing row through ErrorToString alone.
        If rsTmp.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            ' Numbers pass through SB_MyVal, strings through SB_MyTrim and dates through
            ' DB_MyDate, so each column is converted by the service before it reaches the typed
            ' field.
            lWKInnerType = G_objService.SB_MyVal(rsTmp.Fields("WKInnerType").Value)
            lWKMainID = G_objService.SB_MyVal(rsTmp.Fields("WKMainID").Value)
            lWKSubID = G_objService.SB_MyVal(rsTmp.Fields("WKSubID").Value)
            lWorkerType = G_objService.SB_MyVal(rsTmp.Fields("WorkerType").Value)
            strWorkerNo = G_objService.SB_MyTrim(rsTmp.Fields("WorkerNo").Value)
            cWorkerCount = G_objService.SB_MyVal(rsTmp.Fields("WorkerCount").Value)
            strWorkerNote = G_objService.SB_MyTrim(rsTmp.Fields("WorkerNote").Value)
            dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
            lOverFlag = G_objService.SB_MyVal(rsTmp.Fields("OverFlag").Value)
            dtOverDate = G_objService.DB_MyDate(rsTmp.Fields("OverDate").Value)
            strOverPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("OverPersonNo").Value)
            lUnitType = G_objService.SB_MyVal(rsTmp.Fields("UnitType").Value)
            strRepairNo = G_objService.SB_MyTrim(rsTmp.Fields("RepairNo").Value)
            strRepairNameC = G_objService.SB_MyTrim(rsTmp.Fields("RepairNameC").Value)
            strRepairCode = G_objService.SB_MyTrim(rsTmp.Fields("RepairCode").Value)
            cRepairHour = G_objService.SB_MyVal(rsTmp.Fields("RepairHour").Value)
            cRepairHourTrue = G_objService.SB_MyVal(rsTmp.Fields("RepairHourTrue").Value)
            dtBeginDate = G_objService.DB_MyDate(rsTmp.Fields("BeginDate").Value)
            strWorkGroup = G_objService.SB_MyTrim(rsTmp.Fields("WorkGroup").Value)
            cUnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
            cTotalAmount = G_objService.SB_MyVal(rsTmp.Fields("TotalAmount").Value)
            strRepairCompany = G_objService.SB_MyTrim(rsTmp.Fields("RepairCompany").Value)
            strExpatriateStaff = G_objService.SB_MyTrim(rsTmp.Fields("ExpatriateStaff").Value)
            lDispatchType = G_objService.SB_MyVal(rsTmp.Fields("DispatchType").Value)
            lCheckFlag = G_objService.SB_MyVal(rsTmp.Fields("CheckFlag").Value)
            strCheckPerson = G_objService.SB_MyTrim(rsTmp.Fields("CheckPerson").Value)
            dtCheckDate = G_objService.DB_MyDate(rsTmp.Fields("CheckDate").Value)
            lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
            cBasePrice = G_objService.SB_MyVal(rsTmp.Fields("BasePrice").Value)
            strObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
            cTotalWorkerCount = G_objService.SB_MyVal(rsTmp.Fields("TotalWorkerCount").Value)
        End If
        ' Closed on the success path as well, so the recordset is not left open after either
        ' branch.
        rsTmp.Close()

        Exit Function

ErrEnd:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The State check avoids a second Close when the error came after the recordset was
        ' already closed, or before it was ever opened.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one UPDATE for all 33 mapped columns. Text values are passed through
    ''' SB_FormatSQLString and wrapped in single quotes, dates are written as quoted yyyy-MM-dd
    ''' HH:mm:ss text, and numbers as unquoted CStr output.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSUseWorker Set "
        strSQL = strSQL & "WKInnerType=" & CStr(lWKInnerType) & ","
        strSQL = strSQL & "WKMainID=" & CStr(lWKMainID) & ","
        strSQL = strSQL & "WKSubID=" & CStr(lWKSubID) & ","
        strSQL = strSQL & "WorkerType=" & CStr(lWorkerType) & ","
        strSQL = strSQL & "WorkerNo='" & G_objService.SB_FormatSQLString(strWorkerNo) & "',"
        strSQL = strSQL & "WorkerCount=" & CStr(cWorkerCount) & ","
        strSQL = strSQL & "WorkerNote='" & G_objService.SB_FormatSQLString(strWorkerNote) & "',"
        ' Dates are always written, so a cleared date goes to the table as 1900-01-01 00:00:00,
        ' not as NULL.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "UnitType=" & CStr(lUnitType) & ","
        strSQL = strSQL & "RepairNo='" & G_objService.SB_FormatSQLString(strRepairNo) & "',"
        strSQL = strSQL & "RepairNameC='" & G_objService.SB_FormatSQLString(strRepairNameC) & "',"
        strSQL = strSQL & "RepairCode='" & G_objService.SB_FormatSQLString(strRepairCode) & "',"
        strSQL = strSQL & "RepairHour=" & CStr(cRepairHour) & ","
        strSQL = strSQL & "RepairHourTrue=" & CStr(cRepairHourTrue) & ","
        strSQL = strSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "',"
        strSQL = strSQL & "UnitPrice=" & CStr(cUnitPrice) & ","
        strSQL = strSQL & "TotalAmount=" & CStr(cTotalAmount) & ","
        strSQL = strSQL & "RepairCompany='" & G_objService.SB_FormatSQLString(strRepairCompany) & "',"
        strSQL = strSQL & "ExpatriateStaff='" & G_objService.SB_FormatSQLString(strExpatriateStaff) & "',"
        strSQL = strSQL & "DispatchType=" & CStr(lDispatchType) & ","
        strSQL = strSQL & "CheckFlag=" & CStr(lCheckFlag) & ","
        strSQL = strSQL & "CheckPerson='" & G_objService.SB_FormatSQLString(strCheckPerson) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "BasePrice=" & CStr(cBasePrice) & ","
        strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' The last assignment carries no trailing comma, so the WHERE clause below follows
        ' directly.
        strSQL = strSQL & "TotalWorkerCount=" & CStr(cTotalWorkerCount) & ""

        strSQL = strSQL & " Where WorkerID=" & CStr(lWorkerID)

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order, 33 entries each. Adding a
    ''' column means adding it at the same position in both lists and in GetUpdateSQL and
    ''' LoadDataFromDB. WorkerID is left out, and SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSUseWorker ("
        strSQL = strSQL & "WKInnerType,"
        strSQL = strSQL & "WKMainID,"
        strSQL = strSQL & "WKSubID,"
        strSQL = strSQL & "WorkerType,"
        strSQL = strSQL & "WorkerNo,"
        strSQL = strSQL & "WorkerCount,"
        strSQL = strSQL & "WorkerNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "RepairNo,"
        strSQL = strSQL & "RepairNameC,"
        strSQL = strSQL & "RepairCode,"
        strSQL = strSQL & "RepairHour,"
        strSQL = strSQL & "RepairHourTrue,"
        strSQL = strSQL & "BeginDate,"
        strSQL = strSQL & "WorkGroup,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "TotalAmount,"
        strSQL = strSQL & "RepairCompany,"
        strSQL = strSQL & "ExpatriateStaff,"
        strSQL = strSQL & "DispatchType,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckPerson,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "BasePrice,"
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "TotalWorkerCount"
        ' Values follow the same quoting rules as GetUpdateSQL: strings escaped and quoted, dates
        ' formatted and quoted, numbers unquoted.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lWKInnerType) & ","
        strSQL = strSQL & CStr(lWKMainID) & ","
        strSQL = strSQL & CStr(lWKSubID) & ","
        strSQL = strSQL & CStr(lWorkerType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerNo) & "',"
        strSQL = strSQL & CStr(cWorkerCount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkerNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & CStr(lOverFlag) & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & CStr(lUnitType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairCode) & "',"
        strSQL = strSQL & CStr(cRepairHour) & ","
        strSQL = strSQL & CStr(cRepairHourTrue) & ","
        strSQL = strSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkGroup) & "',"
        strSQL = strSQL & CStr(cUnitPrice) & ","
        strSQL = strSQL & CStr(cTotalAmount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairCompany) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpatriateStaff) & "',"
        strSQL = strSQL & CStr(lDispatchType) & ","
        strSQL = strSQL & CStr(lCheckFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPerson) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(cBasePrice) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & CStr(cTotalWorkerCount) & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the status to sysNew, so the next SaveToDB
    ''' inserts. Dates reset to 1 January 1900. The three ID fields WKMainID, WKSubID and
    ''' OrderBillID reset to -1, while the other numbers reset to 0. ErrorMessage is not reset here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.sysNew
        lWorkerID = -1
        lWKInnerType = 0
        lWKMainID = -1
        lWKSubID = -1
        lWorkerType = 0
        strWorkerNo = ""
        cWorkerCount = 0
        strWorkerNote = ""
        dtMakingDate = #01/01/1900#
        strMakingPersonNo = ""
        lOverFlag = 0
        dtOverDate = #01/01/1900#
        strOverPersonNo = ""
        lUnitType = 0
        strRepairNo = ""
        strRepairNameC = ""
        strRepairCode = ""
        cRepairHour = 0
        cRepairHourTrue = 0
        dtBeginDate = #01/01/1900#
        strWorkGroup = ""
        cUnitPrice = 0
        cTotalAmount = 0
        strRepairCompany = ""
        strExpatriateStaff = ""
        lDispatchType = 0
        lCheckFlag = 0
        strCheckPerson = ""
        dtCheckDate = #01/01/1900#
        lOrderBillID = -1
        cBasePrice = 0
        strObjectNo = ""
        strDepartmentNo = ""
        cTotalWorkerCount = 0
    End Sub

    ''' <summary>
    ''' Spreads cWorkerMainCount over every row whose WorkGroup equals this object's strWorkGroup
    ''' and whose WKMainID equals the parameter, then writes each share to that row's
    ''' TotalWorkerCount. The parameter and several locals share names with fields and hide them, so
    ''' the object's own fields are not changed. There is no On Error handler, so a failing query
    ''' raises to the caller. The method returns False only when no row matches.
    ''' </summary>
    Public Function MakePersonWorkerCount(ByVal lWKMainID As Integer, ByVal cWorkerMainCount As Decimal, ByVal lDistributeType As Integer) As Boolean

        Dim rsTmp As ADODB.Recordset
        Dim rsTmp2 As ADODB.Recordset
        Dim cPerWorkerCount As Decimal
        Dim cWorkerTotalDeployHour As Decimal
        Dim cWorkerTotalSingleEmployment As Decimal
        Dim cRepairHour As Decimal
        Dim cWorkerCount As Decimal
        Dim i As Integer
        Dim nCountOne As Integer
        Dim nCount As Integer
        Dim JobType As Integer
        Dim lWorkerID As Integer


        ' This recordset supplies the rows to update; the next two queries gather the totals the
        ' shares are based on, computed over the same WorkGroup and WKMainID filter.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From WMSUseWorker Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & CStr(lWKMainID), False)
        If rsTmp.EOF = False Then

            rsTmp2 = G_objService.DB_ExecSelectSQL("Select  COUNT(*),SUM(WorkerCount) From WMSUseWorker" & " Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & CStr(lWKMainID), False)
            If rsTmp2.EOF = False Then
                ' nCount is the number of matching rows and cWorkerTotalSingleEmployment is the
                ' sum of their WorkerCount, the divisors for distribution types 1, 2 and 4.
                nCount = G_objService.SB_MyVal(rsTmp2.Fields(0).Value)
                cWorkerTotalSingleEmployment = G_objService.SB_MyVal(rsTmp2.Fields(1).Value)
            End If

            Dim rsTmp3 As ADODB.Recordset

            rsTmp3 = G_objService.DB_ExecSelectSQL("Select RepairHour,WorkerCount From WMSUseWorker Where WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & CStr(lWKMainID), False)
            ' Sums RepairHour times WorkerCount over the group, the divisor for type 5. Rows of (2
            ' hours, 1) and (3 hours, 2) give 2 + 6 = 8.
            For i = 0 To rsTmp3.RecordCount - 1
                cRepairHour = G_objService.SB_MyVal(rsTmp3.Fields("RepairHour").Value)
                cWorkerCount = G_objService.SB_MyVal(rsTmp3.Fields("WorkerCount").Value)
                cWorkerTotalDeployHour = cWorkerTotalDeployHour + (cRepairHour * cWorkerCount)
                rsTmp3.MoveNext()
            Next

            For i = 0 To rsTmp.RecordCount - 1
                lWorkerID = G_objService.SB_MyVal(rsTmp.Fields("WorkerID").Value)
                cWorkerCount = G_objService.SB_MyVal(rsTmp.Fields("WorkerCount").Value)
                JobType = G_objService.SB_MyVal(rsTmp.Fields("WorkerType").Value)
                cRepairHour = G_objService.SB_MyVal(rsTmp.Fields("RepairHour").Value)

                ' Type 1 gives each row an equal share: 12 over 4 rows gives 3 each. Type 4 below
                ' computes the same way.
                If lDistributeType = 1 Then
                    cPerWorkerCount = cWorkerMainCount / nCount
                ElseIf lDistributeType = 2 Then
                    cPerWorkerCount = (cWorkerCount * cWorkerMainCount) / cWorkerTotalSingleEmployment
                ElseIf lDistributeType = 3 Then
                    Dim rsTmp4 As ADODB.Recordset
                    rsTmp4 = G_objService.DB_ExecSelectSQL("Select COUNT(*) From WMSUseWorker Where WorkerType=" & CStr(JobType) & " and WorkGroup='" & G_objService.SB_FormatSQLString(strWorkGroup) & "' And WKMainID=" & CStr(lWKMainID), False)
                    If rsTmp4.EOF = False Then
                        nCountOne = G_objService.SB_MyVal(rsTmp4.Fields(0).Value)
                    Else
                        nCountOne = 1
                    End If

                    cPerWorkerCount = cWorkerMainCount / nCountOne
                ElseIf lDistributeType = 4 Then
                    cPerWorkerCount = cWorkerMainCount / nCount
                ElseIf lDistributeType = 5 Then
                    cPerWorkerCount = (cRepairHour * cWorkerCount * cWorkerMainCount) / cWorkerTotalDeployHour
                End If

                ' For a distribution type outside 1 to 5, cPerWorkerCount is not reassigned, so
                ' this writes the previous row's value, or 0 on the first row. The result of the
                ' update is not checked, so the method still returns True.
                G_objService.DB_ExecUpdateSQL("Update WMSUseWorker Set TotalWorkerCount=" & CStr(cPerWorkerCount) & " Where  WorkerID=" & CStr(lWorkerID), False)
                rsTmp.MoveNext()


            Next
        Else
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Holds the defaults for a new object; it only delegates to ClearData, so any change to the
    ''' defaults belongs there.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded object becomes sysUpdate. A sysNew object stays new so that its first save
    ''' still inserts, and sysUpdate and sysOther are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.sysNew
            Case SysObjStatusConstants.sysUpdate
            Case SysObjStatusConstants.sysLoad
                lObjStatus = SysObjStatusConstants.sysUpdate
            Case SysObjStatusConstants.sysOther
        End Select
    End Sub

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object starts with lWorkerID -1 and status
    ''' sysNew, ready for LoadFromDB or for setting values and an insert through SaveToDB.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        '----设置默认数据
        SetDefaultNew()
    End Sub

End Class
