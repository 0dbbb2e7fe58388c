' Holds one row of the SysTask table in memory and moves it to and from the database through the
' service object stored in G_objService, which SetService assigns only when that service reports a
' live connection. A status value records the row's lifecycle: ClearData marks it new, LoadFromDB
' marks it as read from the database, and any property setter that changes a value turns a loaded
' row into an edited one. SaveToDB reads that status to choose between an INSERT, an UPDATE or
' doing nothing. CopyFromDB reuses a loaded row as the template for a new one, and Delete removes
' a row by ID and resets the object.
Imports ADODB
Imports CalvoBex

Public Class SysTask
    Inherits SysBaseCargo
    ''' <summary>
    ''' Resets every field through ClearData, so a freshly built object has status newLoad and
    ''' TaskID -1, and its first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' On a disconnected service the previous G_objService is kept unchanged and False is returned,
    ''' so callers must check the result before using any of the database methods.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "Object Status control"
    ''' <summary>
    ''' Lifecycle status that drives SaveToDB: newLoad inserts, editing updates, showOnly skips the
    ''' write, and any other value is rejected.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force an
            ' insert or update path regardless of what was edited.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Error text for the last failed call; the error handlers append ErrorToString() to it.
    ''' </summary>
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
#End Region

#Region "Cargo Property"

    Private lTaskID As Integer
    ''' <summary>
    ''' Unlike the other properties, setting TaskID does not call ChangeObjStatus, so changing only
    ''' the ID of a loaded row leaves it showOnly and SaveToDB writes nothing.
    ''' </summary>
    Public Property TaskID() As Integer
        Get
            TaskID = lTaskID
        End Get
        Set(ByVal Value As Integer)
            lTaskID = Value
        End Set
    End Property

    Private strTaskName As String
    Public Property TaskName() As String
        Get
            TaskName = strTaskName
        End Get
        Set(ByVal Value As String)
            ' Each data setter marks the object dirty only when the value actually differs, so
            ' reassigning the same value keeps a loaded row in showOnly and avoids a needless
            ' UPDATE.
            If strTaskName <> Value Then
                strTaskName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtMakingDate As System.DateTime
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtValidToDate As System.DateTime
    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strTaskNote As String
    Public Property TaskNote() As String
        Get
            TaskNote = strTaskNote
        End Get
        Set(ByVal Value As String)
            If strTaskNote <> Value Then
                strTaskNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private lTaskType As Integer
    Public Property TaskType() As Integer
        Get
            TaskType = lTaskType
        End Get
        Set(ByVal Value As Integer)
            If lTaskType <> Value Then
                lTaskType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strTaskKey As String
    Public Property TaskKey() As String
        Get
            TaskKey = strTaskKey
        End Get
        Set(ByVal Value As String)
            If strTaskKey <> Value Then
                strTaskKey = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strCronKey As String
    Public Property CronKey() As String
        Get
            CronKey = strCronKey
        End Get
        Set(ByVal Value As String)
            If strCronKey <> Value Then
                strCronKey = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strCronNote As String
    Public Property CronNote() As String
        Get
            CronNote = strCronNote
        End Get
        Set(ByVal Value As String)
            If strCronNote <> Value Then
                strCronNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strResultType As String
    Public Property ResultType() As String
        Get
            ResultType = strResultType
        End Get
        Set(ByVal Value As String)
            If strResultType <> Value Then
                strResultType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private dtLastRunDate As System.DateTime
    Public Property LastRunDate() As Date
        Get
            LastRunDate = dtLastRunDate
        End Get
        Set(ByVal Value As Date)
            If dtLastRunDate <> Value Then
                dtLastRunDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Private strPlugInName As String
    Public Property PlugInName() As String
        Get
            PlugInName = strPlugInName
        End Get
        Set(ByVal Value As String)
            If strPlugInName <> Value Then
                strPlugInName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' With no argument the current TaskID is used as the key. If that is also negative, False is
    ''' returned without clearing anything; a failed load clears all fields instead.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lTaskID
        If lKey < 0 Then Return False
        bResult = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the private fields directly rather than through the setters,
            ' so reading a row does not trip ChangeObjStatus and mark it as edited.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lTaskID = lKey
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking the row showOnly after a successful read means a later setter change flips it to
        ' editing and SaveToDB issues an UPDATE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly
        Return bResult

' Failure path shared by the missing-connection and missing-row cases: ClearData resets the status
' to newLoad and TaskID to -1, so a failed load never leaves a half-filled row that could later be
' saved over an existing record.
L1:
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into a new unsaved one by keeping its field values but setting TaskID to
    ''' -1 and status to newLoad, so the next SaveToDB inserts a duplicate row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lTaskID

        If lKey < 0 Then
            Return False
        ElseIf lKey = lTaskID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly Then
            lTaskID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
            Return True
        Else
            ' A different key, or an edited copy of the same key, is read fresh through LoadFromDB
            ' first; if that fails, the object is already cleared and False is returned.
            If LoadFromDB(lKey) = True Then
                lTaskID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Writes the row according to its status; on success the status becomes showOnly, so saving
    ''' twice in a row issues at most one statement.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        Dim strSQL As String
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
                    strSQL = GetInsertSQL()
                    ' The new ID reported for the INSERT replaces TaskID; a value of zero or less
                    ' is treated as a failed insert.
                    lTaskID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTaskID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                ' The UPDATE targets the row by the current TaskID, so the object must hold the ID
                ' of the row it was loaded from.
                Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_editing
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing has changed since the last load or save, so success is reported without
                ' touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly
                    Return True

                ' Reached for any other status, such as WaitingDel, which this method has no write
                ' path for.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

L2:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current TaskID when none is passed. On success the whole
    ''' object is cleared even when the key belonged to a different row; on failure the fields are
    ''' left as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1


        If lKey < 0 Then lKey = lTaskID
        Dim bResult As Boolean

        If lKey < 0 Then
            bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If
        bResult = False
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is concatenated as a plain number into the WHERE
            ' clause.
            strSQL = "Delete From SysTask Where TaskID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Resets the fields, the ID and the status to newLoad, so a later SaveToDB would insert
        ' the old values only if they were set again.
        Call ClearData()
        Return bResult

L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the single row with the given TaskID into the private fields. It returns False when no
    ''' row matches, leaving the fields untouched.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) _
    As Boolean

        On Error GoTo L0
        Dim rsData As Recordset

        rsData = G_objService.DB_ExecSelectSQL _
            ("Select * From SysTask Where TaskID = " & lKey, False)
        ' An empty result closes the recordset and returns False before any field is assigned.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Each column passes through a service helper that matches its type (trimmed text, date or
        ' numeric value) before it is stored in the backing field.
        strTaskName = G_objService.SB_MyTrim(rsData.Fields("TaskName").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rsData.Fields("ValidToDate").Value)
        strTaskNote = G_objService.SB_MyTrim(rsData.Fields("TaskNote").Value)
        lTaskType = G_objService.SB_MyVal(rsData.Fields("TaskType").Value)
        strTaskKey = G_objService.SB_MyTrim(rsData.Fields("TaskKey").Value)
        strCronKey = G_objService.SB_MyTrim(rsData.Fields("CronKey").Value)
        strCronNote = G_objService.SB_MyTrim(rsData.Fields("CronNote").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        strResultType = G_objService.SB_MyTrim(rsData.Fields("ResultType").Value)
        dtLastRunDate = G_objService.DB_MyDate(rsData.Fields("LastRunDate").Value)
        strPlugInName = G_objService.SB_MyTrim(rsData.Fields("PlugInName").Value)
        rsData.Close()
        Exit Function

L0:
        strErrorMsg &= ErrorToString()
        ' The recordset is closed here only if it was created and is still open, since the error
        ' may come from the select itself or from a field read.
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every data column. Text values go through SB_FormatSQLString
    ''' and are quoted, integers are written bare, and dates are quoted in the sortable yyyy-MM-dd
    ''' HH:mm:ss form so the database can parse them regardless of locale.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strResult As String

        strResult = "Update SysTask Set "
        strResult &= "TaskName='" & G_objService.SB_FormatSQLString(strTaskName) & "',"
        strResult &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "TaskNote='" & G_objService.SB_FormatSQLString(strTaskNote) & "',"
        strResult &= "TaskType=" & lTaskType & ","
        strResult &= "TaskKey='" & G_objService.SB_FormatSQLString(strTaskKey) & "',"
        strResult &= "CronKey='" & G_objService.SB_FormatSQLString(strCronKey) & "',"
        strResult &= "CronNote='" & G_objService.SB_FormatSQLString(strCronNote) & "',"
        strResult &= "ValidFlag=" & lValidFlag & ","
        strResult &= "ResultType='" & G_objService.SB_FormatSQLString(strResultType) & "',"
        strResult &= "LastRunDate='" & Format(dtLastRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "PlugInName='" & G_objService.SB_FormatSQLString(strPlugInName) & "'"
        ' The row is identified only by lTaskID, which SaveToDB relies on being the ID of the
        ' loaded row.
        strResult &= " Where TaskID=" & lTaskID
        Return strResult

    End Function

    ''' <summary>
    ''' Builds an INSERT for all data columns. TaskID is left out so the database assigns it and
    ''' SaveToDB can read it back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strResult As String

        strResult = "Insert Into SysTask ("
        strResult = strResult & "TaskName,"
        strResult = strResult & "MakingDate,"
        strResult = strResult & "ValidToDate,"
        strResult = strResult & "TaskNote,"
        strResult = strResult & "TaskType,"
        strResult = strResult & "TaskKey,"
        strResult = strResult & "CronKey,"
        strResult = strResult & "CronNote,"
        strResult = strResult & "ValidFlag,"
        strResult = strResult & "ResultType,"
        strResult = strResult & "LastRunDate,"
        strResult = strResult & "PlugInName"
        ' Values must appear in the same order as the column list above; text and dates are
        ' quoted, while TaskType and ValidFlag are written as bare numbers.
        strResult = strResult & ") Values("
        strResult &= "'" & G_objService.SB_FormatSQLString(strTaskName) & "',"
        strResult &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "'" & G_objService.SB_FormatSQLString(strTaskNote) & "',"
        strResult &= lTaskType & ","
        strResult &= "'" & G_objService.SB_FormatSQLString(strTaskKey) & "',"
        strResult &= "'" & G_objService.SB_FormatSQLString(strCronKey) & "',"
        strResult &= "'" & G_objService.SB_FormatSQLString(strCronNote) & "',"
        strResult &= lValidFlag & ","
        strResult &= "'" & G_objService.SB_FormatSQLString(strResultType) & "',"
        strResult &= "'" & Format(dtLastRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult &= "'" & G_objService.SB_FormatSQLString(strPlugInName) & "'"
        strResult &= ")"
        Return strResult

    End Function

    ''' <summary>
    ''' Resets the object to an empty new row: status newLoad, TaskID -1, empty strings, zero
    ''' integers and a fixed default date. It is used by the constructor and after failed loads and
    ''' successful deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
        lTaskID = -1
        strTaskName = ""
        dtMakingDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        strTaskNote = ""
        lTaskType = 0
        strTaskKey = ""
        strCronKey = ""
        strCronNote = ""
        lValidFlag = 0
        strResultType = ""
        dtLastRunDate = "1900-01-01"
        strPlugInName = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Status transition for a field edit. Only showOnly changes, to editing; a new row stays
    ''' newLoad so it is still inserted, and editing and WaitingDel are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_newLoad
            Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_editing
            Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_showOnly
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_editing
            Case CalvoBex.SysConst.SysObjStatusConstants.GC_IDS_WaitingDel
        End Select
    End Sub

End Class
