' Maps one row of the TsMatCustom table onto an object whose status decides what SaveToDB writes.
' LoadFromDB fills the fields through LoadDataFromDB and marks the object Load. Any real change
' through a property setter then calls ChangeObjStatus, which turns Load into Edit. SaveToDB
' issues an INSERT for New, an UPDATE for Edit and nothing for Load. CopyFromDB loads a row and
' then detaches its ID, so the next save inserts a copy. Every database call goes through
' G_objService, and failures append text to strErrorMsg, which callers read through ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsMatCustom
    Inherits SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB's choice of statement. The constructor starts it at New, and LoadFromDB,
    ''' SaveToDB, ChangeObjStatus, Delete and ClearData move it between states.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text instead of replacing it, and ClearData leaves it alone, so
    ''' text from an earlier failure stays in front of a later one.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means the object has no row yet. After an insert it takes the key returned by
    ''' DB_GetInsertID, and it is the key used by the UPDATE's Where clause.
    ''' </summary>
    Private lTsMatCustomID As Integer
    Private lTsMatCustomerID As Integer
    Private strCusMaterialNo As String
    Private strCusCustomerNo As String
    Private strCustomNo As String
    Private dtCustomDate As Date
    Private strCustomCode As String
    Private strCustomPackage As String
    Private strCustomName As String
    Private strCustomRule As String
    Private strCustomMaterail As String
    Private strNote As String
    ''' <summary>
    ''' ClearData resets this to 1, so a new object is written with ValidFlag=1 unless a caller
    ''' changes it.
    ''' </summary>
    Private lValidFlag As Integer
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String

    Public Sub New()
        ' Starts every instance with default field values, ID -1 and status New, so a SaveToDB
        ' without a prior load inserts.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns the service only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter stores any state without checks. For example, setting Edit makes SaveToDB issue
    ''' an UPDATE even though no field changed.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status alone. Setting an ID and then calling
    ''' LoadFromDB() with no argument loads that row.
    ''' </summary>
    Public Property TsMatCustomID() As Integer
        Get
            TsMatCustomID = lTsMatCustomID
        End Get
        Set(ByVal value As Integer)
            lTsMatCustomID = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the ID, changing the customer ID marks a loaded object edited, so SaveToDB writes
    ''' it.
    ''' </summary>
    Public Property TsMatCustomerID() As Integer
        Get
            TsMatCustomerID = lTsMatCustomerID
        End Get
        Set(ByVal value As Integer)
            If lTsMatCustomerID <> value Then
                lTsMatCustomerID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each setter from here on calls ChangeObjStatus only when the value really differs. VB string
    ''' comparison treats Nothing and "" as equal, so replacing "" with Nothing does not mark the
    ''' object edited.
    ''' </summary>
    Public Property CusMaterialNo() As String
        Get
            CusMaterialNo = strCusMaterialNo
        End Get
        Set(ByVal value As String)
            If strCusMaterialNo <> value Then
                strCusMaterialNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CusCustomerNo() As String
        Get
            CusCustomerNo = strCusCustomerNo
        End Get
        Set(ByVal value As String)
            If strCusCustomerNo <> value Then
                strCusCustomerNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomNo() As String
        Get
            CustomNo = strCustomNo
        End Get
        Set(ByVal value As String)
            If strCustomNo <> value Then
                strCustomNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The comparison covers the full date and time, so a value differing only in seconds still
    ''' counts as a change.
    ''' </summary>
    Public Property CustomDate() As Date
        Get
            CustomDate = dtCustomDate
        End Get
        Set(ByVal value As Date)
            If dtCustomDate <> value Then
                dtCustomDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal value As String)
            If strCustomCode <> value Then
                strCustomCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomPackage() As String
        Get
            CustomPackage = strCustomPackage
        End Get
        Set(ByVal value As String)
            If strCustomPackage <> value Then
                strCustomPackage = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomName() As String
        Get
            CustomName = strCustomName
        End Get
        Set(ByVal value As String)
            If strCustomName <> value Then
                strCustomName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomRule() As String
        Get
            CustomRule = strCustomRule
        End Get
        Set(ByVal value As String)
            If strCustomRule <> value Then
                strCustomRule = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomMaterail() As String
        Get
            CustomMaterail = strCustomMaterail
        End Get
        Set(ByVal value As String)
            If strCustomMaterail <> value Then
                strCustomMaterail = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal value As String)
            If strNote <> value Then
                strNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Integer)
            If lValidFlag <> value Then
                lValidFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value set here is never written: both GetInsertSQL and GetUpdateSQL store Now for
    ''' LatestDate. Setting it still marks a loaded object as edited.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The default -1 falls back to the current ID. If both are negative, the method returns False
    ''' without touching the fields or the message. Example: on an object holding ID 12,
    ''' LoadFromDB() reloads row 12.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lTsMatCustomID
        End If
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is set again here after LoadDataFromDB has already copied it from the
                ' row, so the object ends up keyed by the key it asked for.
                lTsMatCustomID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The object is marked Load only on the success path, after every field has been filled
        ' directly rather than through the setters.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
        Exit Function
L1:
        ' Any failure wipes the object back to defaults with ID -1 and status New, which discards
        ' unsaved edits. A missing row therefore leaves the object empty rather than half filled.
        ClearData(False)
        ' Appends the text for the current Err value. When this line is reached through GoTo
        ' without a runtime error, that part adds nothing useful.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Leaves the object holding a row's data with ID -1 and status New, so SaveToDB inserts a
    ''' duplicate row. Example: with row 12 loaded and unchanged, CopyFromDB() skips the read and
    ''' only detaches. If the object is in Edit, the same call reloads row 12 first and drops the
    ''' edits. CopyFromDB(15) loads row 15 and then detaches it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lTsMatCustomID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTsMatCustomID And lObjStatus = SysObjStatusConstants.SysObjStatusLoad Then
            lTsMatCustomID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            If LoadFromDB(lKey) Then
                lTsMatCustomID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on lObjStatus. Unlike LoadFromDB, a failure here keeps the field values, so the
    ''' caller can fix them and call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned key is stored even when it is not positive. In that case the
                    ' object stays New and keeps that value as its ID.
                    lTsMatCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTsMatCustomID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the load, so there is nothing to write and the call counts
                ' as success.
                Case SysObjStatusConstants.SysObjStatusLoad
                    Return True
                ' Deleted, or any other value stored through ObjStatus, is refused with an error.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Deletes by the given key, which need not be this object's own. After a successful delete,
    ''' ClearData resets this object to defaults with ID -1 and status New either way.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lTsMatCustomID
        If lKey < 0 Then
            Delete = False
            ' Sets the message directly instead of appending, and returns before any database
            ' access.
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If

        If G_objService.DB_IsConnect Then
            Dim strSQL As String = "Delete From TsMatCustom Where TsMatCustomID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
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
        ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by primary key and copies every column straight into the fields. Numbers go
    ''' through SB_MyVal and CInt, strings through SB_MyTrim, and dates through DB_MyDate. An empty
    ''' result returns False without adding text to the message. The recordset is closed on every
    ''' exit path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTmp As Recordset = Nothing
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsMatCustom Where TsMatCustomID = " & lKey, False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lTsMatCustomID = CInt(G_objService.SB_MyVal(rsTmp.Fields("TsMatCustomID").Value))  ''编号
        lTsMatCustomerID = CInt(G_objService.SB_MyVal(rsTmp.Fields("TsMatCustomerID").Value))  ''客户编号
        strCusMaterialNo = G_objService.SB_MyTrim(rsTmp.Fields("CusMaterialNo").Value)  ''编号
        strCusCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("CusCustomerNo").Value)  ''编号
        strCustomNo = G_objService.SB_MyTrim(rsTmp.Fields("CustomNo").Value)  ''海关编号
        dtCustomDate = G_objService.DB_MyDate(rsTmp.Fields("CustomDate").Value)  ''发生时间
        strCustomCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomCode").Value)  ''品名代码
        strCustomPackage = G_objService.SB_MyTrim(rsTmp.Fields("CustomPackage").Value)  ''包装
        strCustomName = G_objService.SB_MyTrim(rsTmp.Fields("CustomName").Value)  ''品名
        strCustomRule = G_objService.SB_MyTrim(rsTmp.Fields("CustomRule").Value)  ''规格型号
        strCustomMaterail = G_objService.SB_MyTrim(rsTmp.Fields("CustomMaterail").Value)  ''材质
        strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)  '备注
        lValidFlag = CInt(G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value))  '有效
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)  '制作日期
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)  '制作人
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)  '最近修改
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)  '修改人
        rsTmp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset may be Nothing, or already closed, if the failure happened during or
        ' before the select, so it is closed only when it is open.
        If rsTmp IsNot Nothing AndAlso rsTmp.State = CInt(ObjectStateEnum.adStateOpen) Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds the UPDATE by string concatenation. Text goes through SB_FormatSQLString and is
    ''' quoted, numbers are unquoted, and dates use yyyy-MM-dd HH:mm:ss. Example: with ID 12 and
    ''' ValidFlag 1, the result contains "ValidFlag=1," and ends with " Where TsMatCustomID=12".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update TsMatCustom Set "
        GetUpdateSQL = GetUpdateSQL & "TsMatCustomerID=" & lTsMatCustomerID & ","
        GetUpdateSQL = GetUpdateSQL & "CusMaterialNo='" & G_objService.SB_FormatSQLString(strCusMaterialNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CusCustomerNo='" & G_objService.SB_FormatSQLString(strCusCustomerNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomNo='" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomDate='" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomCode='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomPackage='" & G_objService.SB_FormatSQLString(strCustomPackage) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomName='" & G_objService.SB_FormatSQLString(strCustomName) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomRule='" & G_objService.SB_FormatSQLString(strCustomRule) & "',"
        GetUpdateSQL = GetUpdateSQL & "CustomMaterail='" & G_objService.SB_FormatSQLString(strCustomMaterail) & "',"
        GetUpdateSQL = GetUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Stamps the current time rather than dtLatestDate, so every update refreshes LatestDate.
        GetUpdateSQL = GetUpdateSQL & "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"
        GetUpdateSQL = GetUpdateSQL & " Where TsMatCustomID=" & lTsMatCustomID
    End Function

    ''' <summary>
    ''' Lists 16 columns and then 16 values in the same order, leaving TsMatCustomID out so the
    ''' database assigns it. A new column has to be added at the same position in both lists, and
    ''' also in GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into TsMatCustom ("
        GetInsertSQL = GetInsertSQL & "TsMatCustomerID,"
        GetInsertSQL = GetInsertSQL & "CusMaterialNo,"
        GetInsertSQL = GetInsertSQL & "CusCustomerNo,"
        GetInsertSQL = GetInsertSQL & "CustomNo,"
        GetInsertSQL = GetInsertSQL & "CustomDate,"
        GetInsertSQL = GetInsertSQL & "CustomCode,"
        GetInsertSQL = GetInsertSQL & "CustomPackage,"
        GetInsertSQL = GetInsertSQL & "CustomName,"
        GetInsertSQL = GetInsertSQL & "CustomRule,"
        GetInsertSQL = GetInsertSQL & "CustomMaterail,"
        GetInsertSQL = GetInsertSQL & "Note,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "LatestDate,"
        GetInsertSQL = GetInsertSQL & "LatestPersonNo"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & lTsMatCustomerID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCusMaterialNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCusCustomerNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtCustomDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomPackage) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomName) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomRule) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCustomMaterail) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetInsertSQL = GetInsertSQL & lValidFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in GetUpdateSQL, LatestDate is written as the current time.
        GetInsertSQL = GetInsertSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets every data field: IDs to -1, strings to "", dates to 1900-01-01 and ValidFlag to 1.
    ''' The status goes to New, while strErrorMsg and G_objService keep their values.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lTsMatCustomID = -1
        lTsMatCustomerID = -1
        strCusMaterialNo = ""
        strCusCustomerNo = ""
        strCustomNo = ""
        dtCustomDate = CDate("1900-01-01")
        strCustomCode = ""
        strCustomPackage = ""
        strCustomName = ""
        strCustomRule = ""
        strCustomMaterail = ""
        strNote = ""
        lValidFlag = 1
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Load becomes Edit. New stays New so an unsaved object still inserts, and Edit and
    ''' Deleted keep their state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusEdit
            Case SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = SysObjStatusConstants.SysObjStatusEdit
            Case SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub

End Class
