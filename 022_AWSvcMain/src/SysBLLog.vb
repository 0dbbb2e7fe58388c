Option Strict Off

''' <summary>
''' Holds one change-log row of the SysBLLog table in memory and keeps a status field that
''' records whether the row is new, loaded unchanged, or edited since loading. SaveToDB reads
''' that status to choose between INSERT, UPDATE or no write. LoadFromDB, SaveToDB and Delete
''' all run their SQL through G_objService, so SetService must succeed before any of them is
''' called.
''' </summary>
Public Class SysBLLog
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NewEmpty means insert, DBDataIsChanged means update, DBDataIsLoaded
    ''' means nothing to write, and any other value is rejected. Only ClearData, LoadFromDB,
    ''' SaveToDB, Delete, CopyFromDB, ChangeObjStatus and the ObjStatus setter move it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for the last failed operation; the failure paths append runtime error text to
    ''' whatever message is already here.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row; -1 means no row yet, which is the value ClearData sets and the
    ''' value CopyFromDB sets after a copy.
    ''' </summary>
    Private lBLLogID As Int32
    Private lBLLogType As Int32
    Private lHBLID As Int32
    Private dtOperateDate As Date
    Private strOperatePersonNo As String
    Private lDBFieldIdx As Int32
    Private strDBCaption As String
    Private strLogContent As String
    Private strValueInit As String
    Private strValueDest As String
    Private strFieldName As String
    Private strFieldNameSub As String
    Private lUpdateFlag As Int32
    Private dtUpdateDate As Date
    Private strUpdatePersonNo As String
    Private strUpdateNote As String
    Private lConfirmFlag As Int32
    Private strConfirmPersonNo As String
    Private dtConfirmDate As Date
    Private strConfirmNote As String

    ''' <summary>
    ''' Starts every instance in the cleared NewEmpty state with key -1, so a first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False the previously
    ''' stored service, if any, stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Lets a caller force the status directly, for example to DBDataIsChanged so that the next
    ''' SaveToDB writes an UPDATE even though no property changed.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
        Get
            ObjStatus = lObjStatus
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters this one never calls ChangeObjStatus, so a caller can set a key
    ''' and then call LoadFromDB() with no argument without the object being marked edited.
    ''' </summary>
    Public Property BLLogID() As Int32
        Set(ByVal Value As Int32)
            lBLLogID = Value
        End Set
        Get
            BLLogID = lBLLogID
        End Get
    End Property

    ''' <summary>
    ''' Each data setter follows this pattern: assigning the value already held does nothing,
    ''' while a real change on a loaded object flips it to DBDataIsChanged through
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property BLLogType() As Int32
        Set(ByVal Value As Int32)
            If lBLLogType <> Value Then
                lBLLogType = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            BLLogType = lBLLogType
        End Get
    End Property

    Public Property HBLID() As Int32
        Set(ByVal Value As Int32)
            If lHBLID <> Value Then
                lHBLID = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            HBLID = lHBLID
        End Get
    End Property

    ''' <summary>
    ''' GetUpdateSQL writes this value, but GetInsertSQL ignores it and writes the service's
    ''' current time instead, so after an insert the in-memory value can differ from the stored
    ''' row until it is reloaded.
    ''' </summary>
    Public Property OperateDate() As Date
        Set(ByVal Value As Date)
            If dtOperateDate <> Value Then
                dtOperateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OperateDate = dtOperateDate
        End Get
    End Property

    ''' <summary>
    ''' Like OperateDate, this is written by UPDATE only; INSERT takes the person number from
    ''' the service parameter string instead.
    ''' </summary>
    Public Property OperatePersonNo() As String
        Set(ByVal Value As String)
            If strOperatePersonNo <> Value Then
                strOperatePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OperatePersonNo = strOperatePersonNo
        End Get
    End Property

    Public Property DBFieldIdx() As Int32
        Set(ByVal Value As Int32)
            If lDBFieldIdx <> Value Then
                lDBFieldIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            DBFieldIdx = lDBFieldIdx
        End Get
    End Property

    Public Property DBCaption() As String
        Set(ByVal Value As String)
            If strDBCaption <> Value Then
                strDBCaption = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            DBCaption = strDBCaption
        End Get
    End Property

    Public Property LogContent() As String
        Set(ByVal Value As String)
            If strLogContent <> Value Then
                strLogContent = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            LogContent = strLogContent
        End Get
    End Property

    Public Property ValueInit() As String
        Set(ByVal Value As String)
            If strValueInit <> Value Then
                strValueInit = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ValueInit = strValueInit
        End Get
    End Property

    Public Property ValueDest() As String
        Set(ByVal Value As String)
            If strValueDest <> Value Then
                strValueDest = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ValueDest = strValueDest
        End Get
    End Property

    Public Property FieldName() As String
        Set(ByVal Value As String)
            If strFieldName <> Value Then
                strFieldName = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FieldName = strFieldName
        End Get
    End Property

    Public Property FieldNameSub() As String
        Set(ByVal Value As String)
            If strFieldNameSub <> Value Then
                strFieldNameSub = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FieldNameSub = strFieldNameSub
        End Get
    End Property

    Public Property UpdateFlag() As Int32
        Set(ByVal Value As Int32)
            If lUpdateFlag <> Value Then
                lUpdateFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            UpdateFlag = lUpdateFlag
        End Get
    End Property

    Public Property UpdateDate() As Date
        Set(ByVal Value As Date)
            If dtUpdateDate <> Value Then
                dtUpdateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            UpdateDate = dtUpdateDate
        End Get
    End Property

    Public Property UpdatePersonNo() As String
        Set(ByVal Value As String)
            If strUpdatePersonNo <> Value Then
                strUpdatePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            UpdatePersonNo = strUpdatePersonNo
        End Get
    End Property

    Public Property UpdateNote() As String
        Set(ByVal Value As String)
            If strUpdateNote <> Value Then
                strUpdateNote = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            UpdateNote = strUpdateNote
        End Get
    End Property

    Public Property ConfirmFlag() As Int32
        Set(ByVal Value As Int32)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ConfirmFlag = lConfirmFlag
        End Get
    End Property

    Public Property ConfirmPersonNo() As String
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
    End Property

    Public Property ConfirmDate() As Date
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ConfirmDate = dtConfirmDate
        End Get
    End Property

    Public Property ConfirmNote() As String
        Set(ByVal Value As String)
            If strConfirmNote <> Value Then
                strConfirmNote = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ConfirmNote = strConfirmNote
        End Get
    End Property

    ''' <summary>
    ''' Loads the row whose key is lKey, or the current BLLogID when lKey is omitted or
    ''' negative. On success the object becomes DBDataIsLoaded. On any failure, including a
    ''' missing row, ClearData wipes every field, so earlier in-memory values are lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bOK As Boolean

        ' A cleared object has BLLogID -1, so LoadFromDB() with no argument then falls through
        ' to the next check and returns False.
        If lKey < 0 Then lKey = lBLLogID

        ' This early return leaves the fields and the error text untouched.
        If Not lKey >= 0 Then Return False

        bOK = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the private fields directly rather than through the
            ' setters, so loading never triggers ChangeObjStatus.
            If LoadDataFromDB(lKey) Then
                lBLLogID = lKey
                bOK = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after the fields are filled, so the DBDataIsLoaded status always describes
        ' a complete row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded
        LoadFromDB = bOK
        Exit Function
L1:
        ' Resets the object to the NewEmpty state with key -1, so a failed load can never
        ' leave half of an old row and half of a new one.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved new record, so that the next SaveToDB inserts a
    ''' duplicate under a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lBLLogID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lBLLogID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded Then
            lBLLogID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewEmpty
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Example: with row 5 loaded, CopyFromDB(8) reads row 8, sets the key to -1 and
            ' the status to NewEmpty; if row 8 is missing, LoadFromDB has already cleared the
            ' object and False is returned.
            lBLLogID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewEmpty
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes according to lObjStatus and returns True when the row in the database matches the
    ''' object afterwards, including the no-write DBDataIsLoaded case.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim sSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NewEmpty

                    sSQL = GetInsertSQL()
                    ' The service returns the new identity; a value of 0 or less is treated as
                    ' a failed insert, and in that case the key has already been overwritten
                    ' with that value.
                    lBLLogID = G_objService.DB_GetInsertID(sSQL, False)
                    If lBLLogID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Updates the row keyed by the current BLLogID; a successful UPDATE returns
                ' the object to DBDataIsLoaded, so a second SaveToDB does not write again.
                Case CalvoBex.SysConst.SysObjStatusConstants.DBDataIsChanged

                    sSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded
                    SaveToDB = True
                ' Reached for DBObjIsDeleted or any other status.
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
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row keyed by lKey, or by the current BLLogID when lKey is omitted or
    ''' negative. On success it always clears this object, even when lKey named some other row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        ' With no argument on a cleared object the key stays -1, and the call stops with an
        ' error message before touching the database.
        If lKey < 0 Then lKey = lBLLogID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim sSQL As String
        Delete = False
        If G_objService.DB_IsConnect() Then
            ' The key is an Int32 concatenated into the SQL, so only a number can reach the
            ' text.
            sSQL = "Delete From SysBLLog Where BLLogID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                ' ClearData below sets the same NewEmpty status and also resets the key to -1.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewEmpty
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

        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Runs SELECT * on the key and copies each column through the service's conversion helpers
    ''' into the private fields. It returns False when no row matches. The caller owns the
    ''' cleanup after a failure, because some fields may already be overwritten.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim Rst As ADODB.Recordset

        Rst = G_objService.DB_ExecSelectSQL("Select * From SysBLLog Where BLLogID = " & lKey, False)
        ' A missing row returns False without error text; LoadFromDB then clears the object.
        If Rst.EOF Then
            Rst.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        ' Set before the fields are read; if any read raises an error, the handler at L0 turns
        ' the result back to False.
        LoadDataFromDB = True

        ' SB_MyVal, DB_MyDate and SB_MyTrim convert the raw field values into the integer,
        ' date and string fields.
        lBLLogType = G_objService.SB_MyVal(Rst.Fields("BLLogType").Value)
        lHBLID = G_objService.SB_MyVal(Rst.Fields("HBLID").Value)
        dtOperateDate = G_objService.DB_MyDate(Rst.Fields("OperateDate").Value)
        strOperatePersonNo = G_objService.SB_MyTrim(Rst.Fields("OperatePersonNo").Value)
        lDBFieldIdx = G_objService.SB_MyVal(Rst.Fields("DBFieldIdx").Value)
        strDBCaption = G_objService.SB_MyTrim(Rst.Fields("DBCaption").Value)
        strLogContent = G_objService.SB_MyTrim(Rst.Fields("LogContent").Value)
        strValueInit = G_objService.SB_MyTrim(Rst.Fields("ValueInit").Value)
        strValueDest = G_objService.SB_MyTrim(Rst.Fields("ValueDest").Value)
        strFieldName = G_objService.SB_MyTrim(Rst.Fields("FieldName").Value)
        strFieldNameSub = G_objService.SB_MyTrim(Rst.Fields("FieldNameSub").Value)
        lUpdateFlag = G_objService.SB_MyVal(Rst.Fields("UpdateFlag").Value)
        dtUpdateDate = G_objService.DB_MyDate(Rst.Fields("UpdateDate").Value)
        strUpdatePersonNo = G_objService.SB_MyTrim(Rst.Fields("UpdatePersonNo").Value)
        strUpdateNote = G_objService.SB_MyTrim(Rst.Fields("UpdateNote").Value)
        lConfirmFlag = G_objService.SB_MyVal(Rst.Fields("ConfirmFlag").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(Rst.Fields("ConfirmPersonNo").Value)
        dtConfirmDate = G_objService.DB_MyDate(Rst.Fields("ConfirmDate").Value)
        strConfirmNote = G_objService.SB_MyTrim(Rst.Fields("ConfirmNote").Value)
        Rst.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not Rst Is Nothing AndAlso Rst.State <> ADODB.ObjectStateEnum.adStateClosed Then Rst.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column of the row keyed by BLLogID. Example: type
    ''' 2 and HBLID 17 begin the SQL as "Update SysBLLog Set
    ''' BLLogType=2,HBLID=17,OperateDate='...'".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysBLLog Set "
        strSQL = strSQL & "BLLogType=" & lBLLogType & ","
        strSQL = strSQL & "HBLID=" & lHBLID & ","
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form; a cleared date is
        ' written as 1900-01-01 00:00:00.
        strSQL = strSQL & "OperateDate='" & Format(dtOperateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Every text column goes through SB_FormatSQLString before being wrapped in single
        ' quotes.
        strSQL = strSQL & "OperatePersonNo='" & G_objService.SB_FormatSQLString(strOperatePersonNo) & "',"
        strSQL = strSQL & "DBFieldIdx=" & lDBFieldIdx & ","
        strSQL = strSQL & "DBCaption='" & G_objService.SB_FormatSQLString(strDBCaption) & "',"
        strSQL = strSQL & "LogContent='" & G_objService.SB_FormatSQLString(strLogContent) & "',"
        strSQL = strSQL & "ValueInit='" & G_objService.SB_FormatSQLString(strValueInit) & "',"
        strSQL = strSQL & "ValueDest='" & G_objService.SB_FormatSQLString(strValueDest) & "',"
        strSQL = strSQL & "FieldName='" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strSQL = strSQL & "FieldNameSub='" & G_objService.SB_FormatSQLString(strFieldNameSub) & "',"
        strSQL = strSQL & "UpdateFlag=" & lUpdateFlag & ","
        strSQL = strSQL & "UpdateDate='" & Format(dtUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UpdatePersonNo='" & G_objService.SB_FormatSQLString(strUpdatePersonNo) & "',"
        strSQL = strSQL & "UpdateNote='" & G_objService.SB_FormatSQLString(strUpdateNote) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmNote='" & G_objService.SB_FormatSQLString(strConfirmNote) & "'"
        ' No separator is placed before the WHERE clause because the ConfirmNote line ends
        ' without a comma; any column added after ConfirmNote must keep that shape.
        strSQL = strSQL & " Where BLLogID=" & lBLLogID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT with 19 columns; the column list and the value list are matched by
    ''' position, so a column added to one list must be added at the same place in the other.
    ''' BLLogID is left out because DB_GetInsertID returns the new key.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysBLLog ("
        strSQL = strSQL & "BLLogType,"
        strSQL = strSQL & "HBLID,"
        strSQL = strSQL & "OperateDate,"
        strSQL = strSQL & "OperatePersonNo,"
        strSQL = strSQL & "DBFieldIdx,"
        strSQL = strSQL & "DBCaption,"
        strSQL = strSQL & "LogContent,"
        strSQL = strSQL & "ValueInit,"
        strSQL = strSQL & "ValueDest,"
        strSQL = strSQL & "FieldName,"
        strSQL = strSQL & "FieldNameSub,"
        strSQL = strSQL & "UpdateFlag,"
        strSQL = strSQL & "UpdateDate,"
        strSQL = strSQL & "UpdatePersonNo,"
        strSQL = strSQL & "UpdateNote,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lBLLogType & ","
        strSQL = strSQL & lHBLID & ","
        ' The operation time comes from the service clock at the moment the SQL is built, not
        ' from dtOperateDate.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        ' The operator number is the service parameter string fetched with 101, not
        ' strOperatePersonNo.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & lDBFieldIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDBCaption) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueInit) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueDest) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFieldName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFieldNameSub) & "',"
        strSQL = strSQL & lUpdateFlag & ","
        ' Unlike the operation time, the update and confirm dates are taken from the fields,
        ' so a new record keeps 1900-01-01 unless the caller sets them.
        strSQL = strSQL & "'" & Format(dtUpdateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpdatePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpdateNote) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to the values used for an empty record and sets the status to
    ''' NewEmpty, so the next SaveToDB inserts. The keys BLLogID and HBLID become -1 and the
    ''' numeric flags become 0.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewEmpty
        lBLLogID = -1
        lBLLogType = 0
        lHBLID = -1
        ' 1900-01-01 is the date used for an unset date; GetUpdateSQL and GetInsertSQL write
        ' it as-is.
        dtOperateDate = CDate("1900-01-01")
        strOperatePersonNo = ""
        lDBFieldIdx = 0
        strDBCaption = ""
        strLogContent = ""
        strValueInit = ""
        strValueDest = ""
        strFieldName = ""
        strFieldNameSub = ""
        lUpdateFlag = 0
        dtUpdateDate = CDate("1900-01-01")
        strUpdatePersonNo = ""
        strUpdateNote = ""
        lConfirmFlag = 0
        strConfirmPersonNo = ""
        dtConfirmDate = CDate("1900-01-01")
        strConfirmNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by the data setters after a real change. Only a loaded record changes, moving to
    ''' DBDataIsChanged; new, already changed and deleted records keep their status, so edits
    ''' made before the first save still produce an INSERT.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NewEmpty

            Case CalvoBex.SysConst.SysObjStatusConstants.DBDataIsChanged

            Case CalvoBex.SysConst.SysObjStatusConstants.DBDataIsLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.DBDataIsChanged

            Case CalvoBex.SysConst.SysObjStatusConstants.DBObjIsDeleted

        End Select
    End Sub
End Class
