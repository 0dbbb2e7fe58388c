' Maps single rows of the MTDSVEmployee and MTDSVGroup tables onto in-memory objects that track
' whether their values still match the database. SetService stores a connected service in
' G_objService, and every later database call goes through it, so it must succeed before loading,
' saving or deleting. LoadFromDB fills the fields through LoadDataFromDB and marks the object
' DBLOAD. Property setters move a DBLOAD object to MODIFY through ChangeObjStatus, and SaveToDB
' then inserts a NEW object or updates a MODIFY one. An ID of -1 means no row, and ClearData
' restores that state.
Option Explicit On

''' <summary>
''' Employee record keyed by BRIVEVIOEmployeeID; the object status decides what SaveToDB writes.
''' </summary>
Public Class MTDSVEmployee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' NEW inserts, MODIFY updates and DBLOAD writes nothing. LoadFromDB, SaveToDB, CopyFromDB,
    ''' Delete, ClearData and ChangeObjStatus change it, and the ObjStatus property can set any
    ''' value directly.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  ''對象狀態

    ''' <summary>
    ''' Failures either append to this text or replace it, and nothing in the class clears it. After
    ''' several failed calls it can hold messages from each of them.
    ''' </summary>
    Private strErrorMsg As String   '錯誤訊息
    ''' <summary>
    ''' Key of the row. ClearData sets -1 to mean none, and LoadFromDB, CopyFromDB and Delete treat
    ''' any negative value as missing.
    ''' </summary>
    Private lBRIVEVIOEmployeeID As Integer
    Private strRemberCode As String
    Private strEmployeeNameC As String
    Private strEmployeeNameE As String
    Private strTeam As String
    Private strEmail As String
    Private strTEL As String
    Private lValidFlag As Integer
    Private strDepartmentno As String
    Private strSectionNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''設置服務
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is stored. When this returns False, the previous G_objService
        ' stays in place and later database calls keep using it.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns without going through ChangeObjStatus, so a caller can force any status.
            ' DBLOAD makes SaveToDB skip writing, and NEW makes it insert the current values as a
            ' new row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    Public Property BRIVEVIOEmployeeID() As Integer
        Get
            Return lBRIVEVIOEmployeeID
        End Get
        Set(ByVal Value As Integer)
            ' The key setter does not call ChangeObjStatus, so changing the ID leaves the status
            ' as it was.
            lBRIVEVIOEmployeeID = Value
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            ' Each setter from here on acts only on a real change, so assigning an equal value
            ' keeps a DBLOAD object in DBLOAD. A differing value runs ChangeObjStatus, which turns
            ' DBLOAD into MODIFY.
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EmployeeNameC() As String
        Get
            Return strEmployeeNameC
        End Get
        Set(ByVal Value As String)
            If strEmployeeNameC <> Value Then
                strEmployeeNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EmployeeNameE() As String
        Get
            Return strEmployeeNameE
        End Get
        Set(ByVal Value As String)
            If strEmployeeNameE <> Value Then
                strEmployeeNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Team() As String
        Get
            Return strTeam
        End Get
        Set(ByVal Value As String)
            If strTeam <> Value Then
                strTeam = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Email() As String
        Get
            Return strEmail
        End Get
        Set(ByVal Value As String)
            If strEmail <> Value Then
                strEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TEL() As String
        Get
            Return strTEL
        End Get
        Set(ByVal Value As String)
            If strTEL <> Value Then
                strTEL = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Departmentno() As String
        Get
            Return strDepartmentno
        End Get
        Set(ByVal Value As String)
            If strDepartmentno <> Value Then
                strDepartmentno = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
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

    ''載入數據
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Loads the row for lKey, or for the current ID when lKey is omitted. A negative key
        ' returns False with no state change and no message. Every other failure, a missing row
        ' included, ends at L1, where ClearData wipes the fields and sets the ID to -1. Example:
        ' an object holding ID 7 whose row no longer exists ends as an empty NEW object.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lBRIVEVIOEmployeeID
        End If

        If lKey < 0 Then
            Return False
        End If

        '********中間是業務邏輯

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB writes the private fields directly and bypasses the setters, so
            ' loading never pushes the status to MODIFY.
            If LoadDataFromDB(lKey) Then
                lBRIVEVIOEmployeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


        ' Reached only after a successful read; from here on, a setter given a new value turns the
        ' status into MODIFY.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD

        '********
        Exit Function
L1:
        Call ClearData()
        ' The text that ErrorToString gives for the current error state is added after any message
        ' set just before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''拷貝數據
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns this object into an unsaved copy of a row. After success the ID is -1 and the
        ' status NEW, so the next SaveToDB inserts a new row with the same values. Example: an
        ' object loaded as ID 12 and still DBLOAD, called with no key, skips the database and just
        ' detaches. If it were MODIFY, the row would be read again and unsaved edits lost.
        Dim bResult As Boolean

        If lKey < 0 Then lKey = lBRIVEVIOEmployeeID

        If lKey < 0 Then
            Return False
        ElseIf lKey = lBRIVEVIOEmployeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD Then
            lBRIVEVIOEmployeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
            Return True
        Else
            ' On failure LoadFromDB has already cleared the object, so a failed copy leaves an
            ' empty NEW object rather than the previous values.
            bResult = LoadFromDB(lKey)
        End If

        If bResult Then
            lBRIVEVIOEmployeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        ' On failure the field values and status are kept, so the caller can read ErrorMessage and
        ' retry. Unlike LoadFromDB, this path never calls ClearData.
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then

            ' NEW inserts and MODIFY updates the row named by lBRIVEVIOEmployeeID. DBLOAD has nothing
            ' to write and still succeeds. Any other status fails, including OBJPROPERTYCHANGED
            ' set through ObjStatus.
            Select Case lObjStatus          '判斷修改對象狀態
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW      '新加入資料
                    strSQL = GetInsertSQL()
                    ' The INSERT leaves out the key column, so the database assigns the ID and
                    ' DB_GetInsertID returns it. A result of 0 or less counts as failure: the
                    ' field keeps that value and the status stays NEW.
                    lBRIVEVIOEmployeeID = G_objService.DB_GetInsertID(strSQL)
                    If lBRIVEVIOEmployeeID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY   '修改資料
                    strSQL = GetUpdateSQL()
                    ' After the update the object matches its row again, so the status goes back
                    ' to DBLOAD and a second SaveToDB writes nothing.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD   '已從數據庫中加載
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
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''刪除數據
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Reads the row before deleting, so a key with no row fails with its own message instead
        ' of running the DELETE. That read overwrites the in-memory fields with the row being
        ' removed, even when lKey differs from the current ID.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lBRIVEVIOEmployeeID
        End If

        If lKey < 0 Then
            Delete = False
            ' Unlike LoadFromDB, a missing key sets a message here, replacing earlier text rather
            ' than appending to it.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        If Not LoadDataFromDB(lKey) Then
            ' Plain assignment, so whatever LoadDataFromDB appended to strErrorMsg is replaced.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect() Then     ' 聯接數據庫
            Dim strSQL As String = "Delete From MTDSVEmployee Where BRIVEVIOEmployeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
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

        ' The object is reset to an empty NEW state with ID -1, so a later SaveToDB on it inserts
        ' a row of default values rather than the deleted one.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads one row into the private fields and returns True only when the row exists. A
        ' missing row returns False without setting a message. Each value passes through the
        ' service's SB_MyTrim, SB_MyVal or DB_MyDate before it is stored.
        On Error GoTo L0

        Dim rsRcd As ADODB.Recordset
        ' lKey is an Integer, so the concatenated key is always a plain number.
        rsRcd = G_objService.DB_ExecSelectSQL("Select * From MTDSVEmployee Where BRIVEVIOEmployeeID= " & lKey)

        ' EOF straight after the query means no row matched the key.
        If rsRcd.EOF Then
            rsRcd.Close()
            Return False
        End If

        LoadDataFromDB = True
        strRemberCode = G_objService.SB_MyTrim(rsRcd.Fields("RemberCode").Value)
        strEmployeeNameC = G_objService.SB_MyTrim(rsRcd.Fields("EmployeeNameC").Value)
        strEmployeeNameE = G_objService.SB_MyTrim(rsRcd.Fields("EmployeeNameE").Value)
        strTeam = G_objService.SB_MyTrim(rsRcd.Fields("Team").Value)
        strEmail = G_objService.SB_MyTrim(rsRcd.Fields("Email").Value)
        strTEL = G_objService.SB_MyTrim(rsRcd.Fields("TEL").Value)
        lValidFlag = G_objService.SB_MyVal(rsRcd.Fields("ValidFlag").Value)
        strDepartmentno = G_objService.SB_MyTrim(rsRcd.Fields("Departmentno").Value)
        strSectionNo = G_objService.SB_MyTrim(rsRcd.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsRcd.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsRcd.Fields("MakingPersonNo").Value)

        rsRcd.Close()
        Exit Function
L0:
        ' AndAlso matters here: if DB_ExecSelectSQL itself raises, rsRcd is still Nothing and the
        ' State check must not run.
        If Not rsRcd Is Nothing AndAlso rsRcd.State = ADODB.ObjectStateEnum.adStateOpen Then rsRcd.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function GetUpdateSQL() As String
        ' Writes every data column, changed or not. Text goes through SB_FormatSQLString inside
        ' single quotes, ValidFlag is a bare number and the date a quoted string. The key is never
        ' part of the SET list.
        Dim strSQL As String
        strSQL = "Update MTDSVEmployee Set "

        strSQL = strSQL & "RemberCode ='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "EmployeeNameC ='" & G_objService.SB_FormatSQLString(strEmployeeNameC) & "',"
        strSQL = strSQL & "EmployeeNameE ='" & G_objService.SB_FormatSQLString(strEmployeeNameE) & "',"
        strSQL = strSQL & "Team ='" & G_objService.SB_FormatSQLString(strTeam) & "',"
        strSQL = strSQL & "Email ='" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSQL = strSQL & "TEL ='" & G_objService.SB_FormatSQLString(strTEL) & "',"
        strSQL = strSQL & "ValidFlag =" & lValidFlag & ","
        strSQL = strSQL & "Departmentno ='" & G_objService.SB_FormatSQLString(strDepartmentno) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The format gives a 24-hour timestamp, so the ClearData default is written as '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        ' The WHERE clause uses the current ID, so changing BRIVEVIOEmployeeID after a load points the
        ' update at that other row.
        strSQL = strSQL & " Where BRIVEVIOEmployeeID =" & lBRIVEVIOEmployeeID

        Return strSQL
    End Function

    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the value list must stay in the same order, with eleven entries
        ' each. The key column is left out so the database generates it for DB_GetInsertID.
        strSQL = "Insert Into MTDSVEmployee ("
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "EmployeeNameC,"
        strSQL = strSQL & "EmployeeNameE,"
        strSQL = strSQL & "Team,"
        strSQL = strSQL & "Email,"
        strSQL = strSQL & "TEL,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "Departmentno,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTeam) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTEL) & "',"
        ' Like the update, the flag is written unquoted.
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentno) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Gives the state of a fresh object: status NEW, ID -1, empty text, zero flag and a fixed
        ' date. strErrorMsg is left as it is.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW

        lBRIVEVIOEmployeeID = -1
        strRemberCode = ""
        strEmployeeNameC = ""
        strEmployeeNameE = ""
        strTeam = ""
        strEmail = ""
        strTEL = ""
        lValidFlag = 0
        strDepartmentno = ""
        strSectionNo = ""
        ' This date is what GetInsertSQL writes when a new object is saved without setting
        ' MakingDate.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()
        ' The constructor runs this, so a new object starts in exactly the state ClearData gives.
        Call ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only DBLOAD moves, and it moves to MODIFY. NEW stays NEW so a changed unsaved object is
        ' still inserted, and MODIFY or OBJPROPERTYCHANGED are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW 'OBJSTATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY 'OBJSTATUS_MODIFY
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD 'OBJSTATUS_DBLOAD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJPROPERTYCHANGED
        End Select
    End Sub
End Class

''' <summary>
''' Group record keyed by GroupID, working against the MTDSVGroup table with the same status rules
''' and failure paths as MTDSVEmployee.
''' </summary>
Public Class MTDSVGroup
    Inherits CalvoBex.SysBaseCargo

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  ''對象狀態

    Private strErrorMsg As String   '錯誤訊息
    ''' <summary>
    ''' -1 means no row; negative values are treated as missing by LoadFromDB, CopyFromDB and
    ''' Delete.
    ''' </summary>
    Private lGroupID As Integer
    Private strTitleName As String
    Private lValidflag As Integer
    Private dtCreateDate As Date
    Private strCreateNo As String
    Private lFartherGroupType As Integer
    Private strGroupName As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''設置服務
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when connected; otherwise the earlier G_objService remains in
        ' use.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' A direct assignment that skips ChangeObjStatus, so any status can be forced,
            ' including ones SaveToDB rejects.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property GroupID() As Integer
        Get
            Return lGroupID
        End Get
        Set(ByVal Value As Integer)
            ' Setting GroupID does not call ChangeObjStatus. Even so, LoadFromDB, CopyFromDB,
            ' Delete and GetUpdateSQL all use whatever value it holds.
            lGroupID = Value
        End Set
    End Property
    Public Property TitleName() As String
        Get
            Return strTitleName
        End Get
        Set(ByVal Value As String)
            ' As in the employee class, only a differing value reaches ChangeObjStatus, which
            ' turns DBLOAD into MODIFY.
            If strTitleName <> Value Then
                strTitleName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Validflag() As Integer
        Get
            Return lValidflag
        End Get
        Set(ByVal Value As Integer)
            If lValidflag <> Value Then
                lValidflag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreateDate() As Date
        Get
            Return dtCreateDate
        End Get
        Set(ByVal Value As Date)
            If dtCreateDate <> Value Then
                dtCreateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreateNo() As String
        Get
            Return strCreateNo
        End Get
        Set(ByVal Value As String)
            If strCreateNo <> Value Then
                strCreateNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FartherGroupType() As Integer
        Get
            Return lFartherGroupType
        End Get
        Set(ByVal Value As Integer)
            If lFartherGroupType <> Value Then
                lFartherGroupType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GroupName() As String
        Get
            Return strGroupName
        End Get
        Set(ByVal Value As String)
            If strGroupName <> Value Then
                strGroupName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''載入數據
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The omitted key falls back to GroupID, and a negative result returns False quietly. Any
        ' later failure clears the object through L1, leaving GroupID at -1.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lGroupID
        End If

        If lKey < 0 Then
            Return False
        End If

        '********中間是業務邏輯

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' The private fields are filled directly, so the status becomes DBLOAD only once the
            ' whole row has been read.
            If LoadDataFromDB(lKey) Then
                lGroupID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD

        '********
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''拷貝數據
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        ' Example: a group loaded as ID 3 in DBLOAD, copied with no key, becomes ID -1 and NEW
        ' without a second read. Saving it then inserts a duplicate group under a new ID.
        If lKey < 0 Then lKey = lGroupID

        If lKey < 0 Then
            Return False
        ElseIf lKey = lGroupID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD Then
            lGroupID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
            Return True
        Else
            ' If the read fails, LoadFromDB has already cleared this object.
            bResult = LoadFromDB(lKey)
        End If

        If bResult Then
            lGroupID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then

            ' A group created with New and then given values is still NEW, so its first save
            ' inserts, and DB_GetInsertID's result becomes GroupID.
            Select Case lObjStatus          '判斷修改對象狀態
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW      '新加入資料
                    strSQL = GetInsertSQL()
                    ' A result of 0 or less is stored in GroupID but treated as failure, leaving
                    ' the status NEW.
                    lGroupID = G_objService.DB_GetInsertID(strSQL)
                    If lGroupID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY   '修改資料
                    strSQL = GetUpdateSQL()
                    ' A successful update returns the object to DBLOAD, so an immediate second
                    ' save writes nothing.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD   '已從數據庫中加載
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
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''刪除數據
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lGroupID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The existence check overwrites the in-memory fields with the row about to be deleted; on
        ' failure this message replaces LoadDataFromDB's text.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect() Then     ' 聯接數據庫
            Dim strSQL As String = "Delete From MTDSVGroup Where GroupID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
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

        ' Resets the object after the row is removed, so the values of the deleted group are not
        ' kept.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsRcd As ADODB.Recordset
        ' The Integer key makes the WHERE value a plain number.
        rsRcd = G_objService.DB_ExecSelectSQL("Select * From MTDSVGroup Where GroupID= " & lKey)

        ' No matching row returns False with no message added.
        If rsRcd.EOF Then
            rsRcd.Close()
            Return False
        End If

        LoadDataFromDB = True
        strTitleName = G_objService.SB_MyTrim(rsRcd.Fields("TitleName").Value)
        lValidflag = G_objService.SB_MyVal(rsRcd.Fields("Validflag").Value)
        dtCreateDate = G_objService.DB_MyDate(rsRcd.Fields("CreateDate").Value)
        strCreateNo = G_objService.SB_MyTrim(rsRcd.Fields("CreateNo").Value)
        lFartherGroupType = G_objService.SB_MyVal(rsRcd.Fields("FartherGroupType").Value)
        strGroupName = G_objService.SB_MyTrim(rsRcd.Fields("GroupName").Value)

        rsRcd.Close()
        Exit Function
L0:
        ' AndAlso keeps the State check from running when the query failed before rsRcd was
        ' assigned.
        If Not rsRcd Is Nothing AndAlso rsRcd.State = ADODB.ObjectStateEnum.adStateOpen Then rsRcd.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTDSVGroup Set "

        strSQL = strSQL & "TitleName ='" & G_objService.SB_FormatSQLString(strTitleName) & "',"
        ' Validflag and FartherGroupType are integers and go in without quotes. The text columns
        ' are quoted after SB_FormatSQLString.
        strSQL = strSQL & "Validflag =" & lValidflag & ","
        strSQL = strSQL & "CreateDate ='" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CreateNo ='" & G_objService.SB_FormatSQLString(strCreateNo) & "',"
        strSQL = strSQL & "FartherGroupType =" & lFartherGroupType & ","
        strSQL = strSQL & "GroupName ='" & G_objService.SB_FormatSQLString(strGroupName) & "'"
        ' The SET list never includes GroupID; the row to change is chosen only here.
        strSQL = strSQL & " Where GroupID =" & lGroupID

        Return strSQL
    End Function

    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' Six columns and six values, kept in the same order; GroupID is generated by the
        ' database.
        strSQL = "Insert Into MTDSVGroup ("
        strSQL = strSQL & "TitleName,"
        strSQL = strSQL & "Validflag,"
        strSQL = strSQL & "CreateDate,"
        strSQL = strSQL & "CreateNo,"
        strSQL = strSQL & "FartherGroupType,"
        strSQL = strSQL & "GroupName"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTitleName) & "',"
        strSQL = strSQL & lValidflag & ","
        strSQL = strSQL & "'" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCreateNo) & "',"
        strSQL = strSQL & lFartherGroupType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGroupName) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets status to NEW, GroupID to -1, text to empty, numbers to 0 and the date to
        ' 1900-01-01. The error text is kept.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW

        lGroupID = -1
        strTitleName = ""
        lValidflag = 0
        dtCreateDate = CDate("1900-01-01")
        strCreateNo = ""
        lFartherGroupType = 0
        strGroupName = ""

    End Sub

    Private Sub SetDefaultNew()
        ' Runs from the constructor so a new group starts in the cleared state.
        Call ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only DBLOAD becomes MODIFY; every other status is left unchanged, so an unsaved NEW
        ' group stays an insert.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW 'OBJSTATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY 'OBJSTATUS_MODIFY
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DBLOAD 'OBJSTATUS_DBLOAD
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_MODIFY
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJPROPERTYCHANGED
        End Select
    End Sub

End Class
