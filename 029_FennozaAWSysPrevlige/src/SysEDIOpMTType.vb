' Holds one row of the SysEDIOpMTType table in memory and keeps it in step with the database
' through the shared G_objService. Property setters move the object from Original to Changed
' through ChangeObjStatus, and only when the new value differs. SaveToDB then sends an INSERT for
' Created or an UPDATE for Changed, and returns the object to Original. LoadFromDB fills the
' fields from a row, CopyFromDB turns a loaded row into an unsaved copy, and Delete removes a row
' and blanks the fields. Every database method reads G_objService, so a connected service must be
' in place first, which SetService does when its argument reports a connection.
Imports CalvoBex.SysGlobal
Imports CalvoBex.SysConst
Public Class SysEDIOpMTType
    Inherits CalvoBex.SysBaseCargo


#Region " Member variant declare "

    ''' <summary>
    ''' Drives SaveToDB: Created sends an INSERT, Changed an UPDATE, Original does nothing, and any
    ''' other value such as Deleted makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants   '对象状态(0=New,1=Loaded,2=Changed,3=Deleted)
    ''' <summary>
    ''' Failure paths assign or append text here, and a later successful call leaves the earlier
    ''' text in place.
    ''' </summary>
    Private strErrorMsg As String '错误信息

    ''' <summary>
    ''' A value of -1 marks a record with no database row yet (ClearData, CopyFromDB). SaveToDB
    ''' replaces it with the ID returned by the insert.
    ''' </summary>
    Private lEDIOpMTTypeID As Integer
    Private lEDIOpTypeIdx As Integer  '方式种类INDEX(0=货代公司,1=客户公司,9=本公司)
    Private strEDIOpTypeName As String  '方式种类(0=货代公司,1=客户公司,9=本公司)
    Private strEDIOpMethod As String  '交换方法(FTP,WEBSER,EMAIL)
    Private lMTInOutType As Integer  '传送方向类型(0=进/1=出/2=进出)
    Private strMTSendURL As String  '传送URL含用户密码(WEBSER发送目的,FTP发送信箱)
    Private strMTSendParaOther As String  '以外参数(WEBSER发送消息BODY)接收不同时放在此
    Private strMTSendParaData As String  '入出口传送方式(0=PUT,1=GET)处理电文内容
    Private lValidFlag As Integer  '有效否(0=无效,1=有效)
    Private dtMakingDate As Date  '制作日期
    Private strMakingPersonNo As String  '制作者编号
    Private strMTEDIUid As String  'EDIUID
    Private strMTEDIPwd As String  'EDIPWD
    Private strMTEDINote As String  'EDINote

#End Region

    '--------------------------------------
    'My class methods
    '--------------------------------------

#Region " Set services reference "

    ''' <summary>
    ''' Stores objSvc in the shared G_objService only when it reports a connection. If it does not,
    ''' this returns False and the previous service stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
#End Region

#Region " Properties assignment"

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writes the status directly without going through ChangeObjStatus, so a caller can
            ' force a state, for example Changed to make SaveToDB issue an UPDATE.
            If Not lObjStatus = Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property EDIOpMTTypeID() As Integer
        Get
            EDIOpMTTypeID = lEDIOpMTTypeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this does not mark the object Changed, yet GetUpdateSQL
            ' uses this value in its WHERE clause, so it decides which row an update hits.
            lEDIOpMTTypeID = Value
        End Set
    End Property

    Public Property EDIOpTypeIdx() As Integer
        Get
            EDIOpTypeIdx = lEDIOpTypeIdx
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: assigning an equal value leaves the status
            ' alone, so reassigning loaded values does not cause a needless UPDATE.
            If Not lEDIOpTypeIdx = Value Then
                lEDIOpTypeIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIOpTypeName() As String
        Get
            EDIOpTypeName = strEDIOpTypeName
        End Get
        Set(ByVal Value As String)
            If Not strEDIOpTypeName = Value Then
                strEDIOpTypeName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIOpMethod() As String
        Get
            EDIOpMethod = strEDIOpMethod
        End Get
        Set(ByVal Value As String)
            If Not strEDIOpMethod = Value Then
                strEDIOpMethod = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTInOutType() As Integer
        Get
            MTInOutType = lMTInOutType
        End Get
        Set(ByVal Value As Integer)
            If Not lMTInOutType = Value Then
                lMTInOutType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSendURL() As String
        Get
            MTSendURL = strMTSendURL
        End Get
        Set(ByVal Value As String)
            If Not strMTSendURL = Value Then
                strMTSendURL = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSendParaOther() As String
        Get
            MTSendParaOther = strMTSendParaOther
        End Get
        Set(ByVal Value As String)
            If Not strMTSendParaOther = Value Then
                strMTSendParaOther = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSendParaData() As String
        Get
            MTSendParaData = strMTSendParaData
        End Get
        Set(ByVal Value As String)
            If Not strMTSendParaData = Value Then
                strMTSendParaData = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Not lValidFlag = Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Not dtMakingDate = Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Not strMakingPersonNo = Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTEDIUid() As String
        Get
            MTEDIUid = strMTEDIUid
        End Get
        Set(ByVal Value As String)
            If Not strMTEDIUid = Value Then
                strMTEDIUid = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTEDIPwd() As String
        Get
            MTEDIPwd = strMTEDIPwd
        End Get
        Set(ByVal Value As String)
            If Not strMTEDIPwd = Value Then
                strMTEDIPwd = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTEDINote() As String
        Get
            MTEDINote = strMTEDINote
        End Get
        Set(ByVal Value As String)
            If Not strMTEDINote = Value Then
                strMTEDINote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " Database operations"

    ''' <summary>
    ''' With no argument the current ID is used. A fresh object has ID -1, so LoadFromDB() returns
    ''' False at once and leaves the fields and the error text untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle

        If lKey < 0 Then lKey = lEDIOpMTTypeID
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If (G_objService.DB_IsConnect = True) Then
            If (LoadDataFromDB(lKey) = True) Then
                lEDIOpMTTypeID = lKey
                LoadFromDB = True
            Else
                ' A missing row makes LoadDataFromDB return False, and that failure is routed to
                ' the same cleanup as a thrown error.
                GoTo ErrHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' Loading sets the fields directly, bypassing the setters, so the status is set here to
        ' Original only after a successful read.
        lObjStatus = SysObjStatusConstants.Original

        Exit Function
ErrHandle:
        ' ClearData resets the object to an empty Created record with ID -1, so a failed load
        ' never leaves the previous record's data behind.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the fields keep their values while the ID becomes -1 and the
    ''' status Created, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lEDIOpMTTypeID
        If lKey < 0 Then
            Return False
        End If

        ' Shortcut that skips the database read. For example, an object loaded with ID 12 and not
        ' edited, called with no argument, becomes ID -1 / Created at once. If it had been edited
        ' (Changed), the row is read again and the edits are lost.
        If lKey = lEDIOpMTTypeID And lObjStatus = SysObjStatusConstants.Original Then
            lEDIOpMTTypeID = -1
            lObjStatus = SysObjStatusConstants.Created
            Return True
        End If

        ' A failed load here has already cleared the object through LoadFromDB's handler.
        If Me.LoadFromDB(lKey) = True Then
            lEDIOpMTTypeID = -1
            lObjStatus = SysObjStatusConstants.Created
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Returns True for an Original object without touching the database. Any path that fails
    ''' returns False and keeps the current status, so the call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String

        On Error GoTo ErrHandle
        SaveToDB = False

        If (G_objService.DB_IsConnect = True) Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Created
                    strSql = Me.GetInsertSQL()
                    ' Only a positive returned ID counts as success. Otherwise this non-positive
                    ' value stays in the ID field and the status stays Created.
                    lEDIOpMTTypeID = G_objService.DB_GetInsertID(strSql, False)
                    If (lEDIOpMTTypeID > 0) Then
                        lObjStatus = SysObjStatusConstants.Original
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If
                Case SysObjStatusConstants.Changed
                    strSql = Me.GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strSql, False)) Then
                        lObjStatus = SysObjStatusConstants.Original
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle
                    End If
                Case SysObjStatusConstants.Original
                    Return True
                ' Reached for Deleted or any unlisted status. Such an object cannot be saved until
                ' its status is changed.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        Exit Function

ErrHandle:
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' With no argument, this deletes the row for the current ID. With an explicit key, it deletes
    ''' that row but still clears this object's own fields on success.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle
        Dim strSql As String

        If lKey < 0 Then lKey = lEDIOpMTTypeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer, so it is concatenated as a plain number with no quoting.
            strSql = "Delete From SysEDIOpMTType Where EDIOpMTTypeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                lObjStatus = SysObjStatusConstants.Created
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' After a successful delete, the object becomes an empty Created record with ID -1. Saving
        ' it without new data would insert a blank row.
        Call ClearData()
        Exit Function

ErrHandle:
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Runs a SELECT for one key and copies every column into the fields. It returns False when no
    ''' row matches, and in that case the fields are left as they were.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTmp As ADODB.Recordset = Nothing

        On Error GoTo LoadDataFromDBErr

        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysEDIOpMTType Where EDIOpMTTypeID = " & lKey, False)

        ' An empty result is not an error, so the recordset is closed here rather than in the
        ' error handler.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Numeric columns pass through SB_MyVal before CInt, and text columns through SB_MyTrim;
        ' the date column uses DB_MyDate.
        lEDIOpMTTypeID = CInt(G_objService.SB_MyVal(rsTmp.Fields("EDIOpMTTypeID").Value))
        lEDIOpTypeIdx = CInt(G_objService.SB_MyVal(rsTmp.Fields("EDIOpTypeIdx").Value))
        strEDIOpTypeName = G_objService.SB_MyTrim(rsTmp.Fields("EDIOpTypeName").Value)
        strEDIOpMethod = G_objService.SB_MyTrim(rsTmp.Fields("EDIOpMethod").Value)
        lMTInOutType = CInt(G_objService.SB_MyVal(rsTmp.Fields("MTInOutType").Value))
        strMTSendURL = G_objService.SB_MyTrim(rsTmp.Fields("MTSendURL").Value)
        strMTSendParaOther = G_objService.SB_MyTrim(rsTmp.Fields("MTSendParaOther").Value)
        strMTSendParaData = G_objService.SB_MyTrim(rsTmp.Fields("MTSendParaData").Value)
        lValidFlag = CInt(G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value))
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        strMTEDIUid = G_objService.SB_MyTrim(rsTmp.Fields("MTEDIUid").Value)
        strMTEDIPwd = G_objService.SB_MyTrim(rsTmp.Fields("MTEDIPwd").Value)
        strMTEDINote = G_objService.SB_MyTrim(rsTmp.Fields("MTEDINote").Value)
        rsTmp.Close()

        Exit Function

LoadDataFromDBErr:
        strErrorMsg &= ErrorToString()
        ' The recordset may be Nothing if the SELECT itself failed, or already closed, so it is
        ' closed only when it exists and is open.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds every column from the current fields rather than only the changed ones. Text is
    ''' passed through SB_FormatSQLString and quoted, while integers go in unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        strSql = "Update SysEDIOpMTType Set "
        strSql &= "EDIOpTypeIdx=" & lEDIOpTypeIdx & ","
        strSql &= "EDIOpTypeName='" & G_objService.SB_FormatSQLString(strEDIOpTypeName) & "',"
        strSql &= "EDIOpMethod='" & G_objService.SB_FormatSQLString(strEDIOpMethod) & "',"
        strSql &= "MTInOutType=" & lMTInOutType & ","
        strSql &= "MTSendURL='" & G_objService.SB_FormatSQLString(strMTSendURL) & "',"
        strSql &= "MTSendParaOther='" & G_objService.SB_FormatSQLString(strMTSendParaOther) & "',"
        strSql &= "MTSendParaData='" & G_objService.SB_FormatSQLString(strMTSendParaData) & "',"
        strSql &= "ValidFlag=" & lValidFlag & ","
        ' The 24-hour pattern keeps afternoon times unambiguous. For example, 2:05:09 PM is
        ' written as 14:05:09.
        strSql &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql &= "MTEDIUid='" & G_objService.SB_FormatSQLString(strMTEDIUid) & "',"
        strSql &= "MTEDIPwd='" & G_objService.SB_FormatSQLString(strMTEDIPwd) & "',"
        strSql &= "MTEDINote='" & G_objService.SB_FormatSQLString(strMTEDINote) & "'"
        ' The ID itself is not in the SET list. It only selects the row, so an ID changed through
        ' its setter targets a different row.
        strSql &= " Where EDIOpMTTypeID=" & lEDIOpMTTypeID

        GetUpdateSQL = strSql

    End Function

    ''' <summary>
    ''' The ID column is left out so that the database assigns it, and SaveToDB reads it back
    ''' through DB_GetInsertID. The 13 column names and the 13 values below must stay in the same
    ''' order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        strSql = "Insert Into SysEDIOpMTType ("
        strSql &= "EDIOpTypeIdx,"
        strSql &= "EDIOpTypeName,"
        strSql &= "EDIOpMethod,"
        strSql &= "MTInOutType,"
        strSql &= "MTSendURL,"
        strSql &= "MTSendParaOther,"
        strSql &= "MTSendParaData,"
        strSql &= "ValidFlag,"
        strSql &= "MakingDate,"
        strSql &= "MakingPersonNo,"
        strSql &= "MTEDIUid,"
        strSql &= "MTEDIPwd,"
        strSql &= "MTEDINote"
        strSql &= ") Values("
        strSql &= lEDIOpTypeIdx & ","
        strSql &= "'" & G_objService.SB_FormatSQLString(strEDIOpTypeName) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strEDIOpMethod) & "',"
        strSql &= lMTInOutType & ","
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTSendURL) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTSendParaOther) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTSendParaData) & "',"
        strSql &= lValidFlag & ","
        strSql &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTEDIUid) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTEDIPwd) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(strMTEDINote) & "'"
        strSql &= ")"

        GetInsertSQL = strSql

    End Function

#End Region

    ''' <summary>
    ''' Resets every field to its empty default and the status to Created. LoadFromDB, Delete and
    ''' the constructor all rely on this to produce a blank new record.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Created
        lEDIOpMTTypeID = -1
        lEDIOpTypeIdx = 0
        strEDIOpTypeName = ""
        strEDIOpMethod = ""
        lMTInOutType = 0
        strMTSendURL = ""
        strMTSendParaOther = ""
        strMTSendParaData = ""
        lValidFlag = 0
        ' A fixed placeholder date stands in for "not set", because a Date field cannot be empty.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strMTEDIUid = ""
        strMTEDIPwd = ""
        strMTEDINote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Original becomes Changed. A Created object stays Created so that it is still inserted,
    ''' and Changed and Deleted stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Created
                Exit Sub
            Case SysObjStatusConstants.Changed
                Exit Sub
            Case SysObjStatusConstants.Original
                lObjStatus = SysObjStatusConstants.Changed
            Case SysObjStatusConstants.Deleted
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' A new instance starts as an empty Created record with ID -1, ready to be filled and saved
    ''' with an INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
End Class
