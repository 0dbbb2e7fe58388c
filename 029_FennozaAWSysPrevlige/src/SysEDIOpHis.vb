' Holds one row of the SysEDIOpHis table in memory and moves it to and from the database through
' the shared service object G_objService. A status field records whether the copy is new,
' unchanged since the last load or save, or edited. The property setters move it from unchanged to
' edited, and SaveToDB uses it to choose between an insert, an update or doing nothing. LoadFromDB
' reads a row by key, CopyFromDB turns a row into an unsaved new one, and Delete removes a row and
' resets the object. Each insert also recomputes ExecCount on the linked SysEDIOpMain row.
Option Strict Off
Option Explicit On

Public Class SysEDIOpHis
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: NEW_VALUE inserts, CHANGE_VALUE updates and OLD_VALUE skips the database;
    ''' any other value, such as SYS_OBJ_DEFAULT_VALUE, makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' No method here resets this text, so each failure path appends ErrorToString() to whatever
    ''' earlier calls left behind.
    ''' </summary>
    Private strErrorMsg As String '出错信息
    ''' <summary>
    ''' Row key, with -1 meaning no row; LoadFromDB, CopyFromDB and Delete use it when they are
    ''' called without a key.
    ''' </summary>
    Private lEDIOpHisID As Integer
    Private lEDIOpMainID As Integer
    Private lHisResult As Integer
    Private dtHisDate As Date
    Private strHisPersonNo As String
    Private strHisErrMsg As String
    Private strHisKey1 As String
    Private strHisKey2 As String
    Private strHisKey3 As String
    Private strHisNote As String
    Private strHisData As String
    Private lEditFlag As Integer
    Private lInitFlag As Integer
    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a fresh object starts as NEW_VALUE with both IDs -1
    ''' and the date 1900-01-01.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '对象初始化
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Replaces G_objService only when objSvc reports a live connection; otherwise it returns False
    ''' and leaves the current service in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus, so a caller can force a
    ''' state, for example OLD_VALUE to stop SaveToDB from writing.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing only the key
    ''' does not mark the object as changed, yet GetUpdateSQL targets whatever key is set here.
    ''' </summary>
    Public Property EDIOpHisID() As Integer
        Get
            EDIOpHisID = lEDIOpHisID
        End Get
        Set(ByVal Value As Integer)
            lEDIOpHisID = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning an equal value exits early and leaves the status alone. For example, after a load
    ''' (OLD_VALUE), setting EDIOpMainID from 4 to 7 gives CHANGE_VALUE, while setting 4 again
    ''' changes nothing.
    ''' </summary>
    Public Property EDIOpMainID() As Integer
        Get
            EDIOpMainID = lEDIOpMainID
        End Get
        Set(ByVal Value As Integer)
            If lEDIOpMainID = Value Then Exit Property
            lEDIOpMainID = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisResult() As Integer
        Get
            HisResult = lHisResult
        End Get
        Set(ByVal Value As Integer)
            If lHisResult = Value Then Exit Property
            lHisResult = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisDate() As Date
        Get
            HisDate = dtHisDate
        End Get
        Set(ByVal Value As Date)
            If dtHisDate = Value Then Exit Property
            dtHisDate = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisPersonNo() As String
        Get
            HisPersonNo = strHisPersonNo
        End Get
        Set(ByVal Value As String)
            If strHisPersonNo = Value Then Exit Property
            strHisPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisErrMsg() As String
        Get
            HisErrMsg = strHisErrMsg
        End Get
        Set(ByVal Value As String)
            If strHisErrMsg = Value Then Exit Property
            strHisErrMsg = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisKey1() As String
        Get
            HisKey1 = strHisKey1
        End Get
        Set(ByVal Value As String)
            If strHisKey1 = Value Then Exit Property
            strHisKey1 = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisKey2() As String
        Get
            HisKey2 = strHisKey2
        End Get
        Set(ByVal Value As String)
            If strHisKey2 = Value Then Exit Property
            strHisKey2 = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisKey3() As String
        Get
            HisKey3 = strHisKey3
        End Get
        Set(ByVal Value As String)
            If strHisKey3 = Value Then Exit Property
            strHisKey3 = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisNote() As String
        Get
            HisNote = strHisNote
        End Get
        Set(ByVal Value As String)
            If strHisNote = Value Then Exit Property
            strHisNote = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property HisData() As String
        Get
            HisData = strHisData
        End Get
        Set(ByVal Value As String)
            If strHisData = Value Then Exit Property
            strHisData = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property EditFlag() As Integer
        Get
            EditFlag = lEditFlag
        End Get
        Set(ByVal Value As Integer)
            If lEditFlag = Value Then Exit Property
            lEditFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property InitFlag() As Integer
        Get
            InitFlag = lInitFlag
        End Get
        Set(ByVal Value As Integer)
            If lInitFlag = Value Then Exit Property
            lInitFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' A key of -1 falls back to the current ID, and if that is also negative the method returns
    ''' False without touching any fields. A missing row, a lost connection or a runtime error all
    ''' jump to hError, which wipes the object through ClearData.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo hError

        If lKey < 0 Then lKey = lEDIOpHisID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False when no row matches, and that is routed to the same
            ' cleanup as a runtime error.
            If (Me.LoadDataFromDB(lKey) = False) Then GoTo hError
            lEDIOpHisID = lKey
            LoadFromDB = True
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo hError
        End If

        ' Reached only on success; the row now matches the database, so later setter calls turn it
        ' into CHANGE_VALUE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE

        Exit Function
hError:
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Produces an unsaved duplicate: the fields keep the row's values, but the ID becomes -1 and
    ''' the status NEW_VALUE, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lEDIOpHisID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lEDIOpHisID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE Then
            lEDIOpHisID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) = True Then
                lEDIOpHisID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Chooses the SQL from lObjStatus and returns True without any database work when nothing
    ''' changed.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo hError

        If G_objService.DB_IsConnect() = True Then
            Dim strSQL As String

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
                    strSQL = GetInsertSQL()
                    ' Any returned ID of 0 or below counts as failure; the field keeps that value
                    ' and the status stays NEW_VALUE.
                    lEDIOpHisID = G_objService.DB_GetInsertID(strSQL, False)
                    If lEDIOpHisID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE
                        SaveToDB = True

                        ' Recounts in the database, setting ExecCount to the number of history
                        ' rows that point at this main row, rather than adding one. It is skipped
                        ' for the -1 set by ClearData, and its result does not affect the True
                        ' already returned.
                        If Me.lEDIOpMainID > 0 Then '更新计数
                            Dim strTmp As String
                            strTmp = "Update SysEDIOpMain Set ExecCount=(Select COUNT(*) from  SysEDIOpHis Where EDIOpMainID=SysEDIOpMain.EDIOpMainID) Where EDIOpMainID=" & CStr(Me.lEDIOpMainID)
                            G_objService.DB_ExecUpdateSQL(strTmp, False)
                        End If
                        GoTo hExit
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo hError
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGE_VALUE
                    ' The update is keyed on lEDIOpHisID, so CHANGE_VALUE is expected to come from
                    ' a loaded row whose ID is still set.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE
                        SaveToDB = True
                        GoTo hExit
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo hError
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE
                    SaveToDB = True
                    GoTo hExit
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo hError
            End Select
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo hError
        End If
hExit:
        Exit Function
hError:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Deletes by the given key or, if none is given, by the current ID, then resets this object
    ''' through ClearData even when the deleted key belongs to another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo hError
        If lKey < 0 Then lKey = lEDIOpHisID
        If lKey < 0 Then
            Delete = False
            ' Reached when there is neither a key argument nor a loaded ID; no SQL is run.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() = True Then
            Dim strSQL As String

            strSQL = "Delete From SysEDIOpHis Where EDIOpHisID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData below also sets NEW_VALUE and an ID of -1, so saving after a delete
                ' inserts a fresh row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo hError '数据删除失败
            End If

            'Data successfully deleted!
            Delete = True
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo hError '没有数据库联结
        End If
        Call ClearData()

        Exit Function
hError:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Copies every column straight into the fields and bypasses the setters, so the status is not
    ''' changed here; LoadFromDB sets OLD_VALUE afterwards. Values pass through the service's
    ''' SB_MyVal, DB_MyDate and SB_MyTrim helpers.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo hError
        Dim Record As ADODB.Recordset
        Record = G_objService.DB_ExecSelectSQL("Select * From SysEDIOpHis Where EDIOpHisID = " & lKey, False)
        If Record.EOF Then
            LoadDataFromDB = False
            Record.Close()
            Exit Function
        End If

        '输入数据
        LoadDataFromDB = True
        Me.lEDIOpHisID = G_objService.SB_MyVal(Record.Fields("EDIOpHisID").Value)
        Me.lEDIOpMainID = G_objService.SB_MyVal(Record.Fields("EDIOpMainID").Value)
        Me.lHisResult = G_objService.SB_MyVal(Record.Fields("HisResult").Value)
        Me.dtHisDate = G_objService.DB_MyDate(Record.Fields("HisDate").Value)
        Me.strHisPersonNo = G_objService.SB_MyTrim(Record.Fields("HisPersonNo").Value)
        Me.strHisErrMsg = G_objService.SB_MyTrim(Record.Fields("HisErrMsg").Value)
        Me.strHisKey1 = G_objService.SB_MyTrim(Record.Fields("HisKey1").Value)
        Me.strHisKey2 = G_objService.SB_MyTrim(Record.Fields("HisKey2").Value)
        Me.strHisKey3 = G_objService.SB_MyTrim(Record.Fields("HisKey3").Value)
        Me.strHisNote = G_objService.SB_MyTrim(Record.Fields("HisNote").Value)
        Me.strHisData = G_objService.SB_MyTrim(Record.Fields("HisData").Value)
        Me.lEditFlag = G_objService.SB_MyVal(Record.Fields("EditFlag").Value)
        Me.lInitFlag = G_objService.SB_MyVal(Record.Fields("InitFlag").Value)
        Record.Close()

        Exit Function
hError:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Closes the recordset on error only if it was opened and not already closed, which avoids
        ' a second error inside the handler.
        If Record IsNot Nothing AndAlso Record.State <> ADODB.ObjectStateEnum.adStateClosed Then Record.Close()
        LoadDataFromDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Writes every column except the key, whether it changed or not. Numbers go in unquoted, for
    ''' example HisResult 2 becomes "HisResult=2,". The date is quoted in yyyy-MM-dd HH:mm:ss form,
    ''' and strings are quoted after passing through SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysEDIOpHis Set "
        strSQL = strSQL & "EDIOpMainID=" & lEDIOpMainID & ","
        strSQL = strSQL & "HisResult=" & lHisResult & ","
        strSQL = strSQL & "HisDate='" & Format(dtHisDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "HisPersonNo='" & G_objService.SB_FormatSQLString(strHisPersonNo) & "',"
        strSQL = strSQL & "HisErrMsg='" & G_objService.SB_FormatSQLString(strHisErrMsg) & "',"
        strSQL = strSQL & "HisKey1='" & G_objService.SB_FormatSQLString(strHisKey1) & "',"
        strSQL = strSQL & "HisKey2='" & G_objService.SB_FormatSQLString(strHisKey2) & "',"
        strSQL = strSQL & "HisKey3='" & G_objService.SB_FormatSQLString(strHisKey3) & "',"
        strSQL = strSQL & "HisNote='" & G_objService.SB_FormatSQLString(strHisNote) & "',"
        strSQL = strSQL & "HisData='" & G_objService.SB_FormatSQLString(strHisData) & "',"
        strSQL = strSQL & "EditFlag=" & lEditFlag & ","
        strSQL = strSQL & "InitFlag=" & lInitFlag & ""
        strSQL = strSQL & " Where EDIOpHisID=" & lEDIOpHisID

        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Leaves out EDIOpHisID; SaveToDB takes the new key from DB_GetInsertID. The column list and
    ''' the value list must stay in the same order, twelve entries each.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SysEDIOpHis ("
        strSQL = strSQL & "EDIOpMainID,"
        strSQL = strSQL & "HisResult,"
        strSQL = strSQL & "HisDate,"
        strSQL = strSQL & "HisPersonNo,"
        strSQL = strSQL & "HisErrMsg,"
        strSQL = strSQL & "HisKey1,"
        strSQL = strSQL & "HisKey2,"
        strSQL = strSQL & "HisKey3,"
        strSQL = strSQL & "HisNote,"
        strSQL = strSQL & "HisData,"
        strSQL = strSQL & "EditFlag,"
        strSQL = strSQL & "InitFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lEDIOpMainID & ","
        strSQL = strSQL & lHisResult & ","
        strSQL = strSQL & "'" & Format(dtHisDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisErrMsg) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisKey1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisKey2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisKey3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHisData) & "',"
        strSQL = strSQL & lEditFlag & ","
        strSQL = strSQL & lInitFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets to the state of an unsaved blank row: NEW_VALUE, both IDs -1, numbers 0 and empty
    ''' strings. strErrorMsg is left untouched. The date is assigned from a string, which relies on
    ''' Option Strict Off.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
        lEDIOpHisID = -1
        lEDIOpMainID = -1
        lHisResult = 0
        dtHisDate = "1900-01-01"
        strHisPersonNo = ""
        strHisErrMsg = ""
        strHisKey1 = ""
        strHisKey2 = ""
        strHisKey3 = ""
        strHisNote = ""
        strHisData = ""
        lEditFlag = 0
        lInitFlag = 0
    End Sub
    ''' <summary>
    ''' Called only from the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        '对象初始化
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only OLD_VALUE moves, becoming CHANGE_VALUE. NEW_VALUE stays new, so an edited unsaved
    ''' object is still inserted; CHANGE_VALUE and SYS_OBJ_DEFAULT_VALUE stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW_VALUE
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGE_VALUE
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_OLD_VALUE
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGE_VALUE
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_DEFAULT_VALUE
        End Select
    End Sub
End Class
