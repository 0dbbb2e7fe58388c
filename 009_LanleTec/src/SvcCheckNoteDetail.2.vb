Imports CalvoBex
Imports ADODB
''' <summary>
''' Holds one SvcCheckNoteDetail row in memory and tracks its status. ClearData sets NEW, a
''' successful load or save sets READED, and a real change made through a setter moves READED to
''' CHANGED. SaveToDB then uses that status to choose between an insert, an update and doing
''' nothing.
''' </summary>
Public Class SvcCheckNoteDetail
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives the Select Case in SaveToDB, so this value decides which SQL statement, if any, gets
    ''' run.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Later failures are appended to the earlier text or overwrite it. Nothing in this class
    ''' resets it to an empty string, not even ClearData.
    ''' </summary>
    Private strErrorMsg As String
    '---------私有货物属性--------
    Private lCheckNoteDetailID As Int32
    Private lCheckNoteID As Int32
    Private lAccountID As Int32
    Private cFeeAmount As Decimal
    Private lCurrencyType As Int32
    Private cExchRate As Decimal
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
   '---------公共货物方法--------
    Public Sub New()
        ' Every new instance starts from the ClearData defaults with status NEW, so a first
        ' SaveToDB inserts.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' LoadFromDB, SaveToDB, Delete and LoadDataFromDB all work through G_objService. The service
    ''' is stored only when it reports a live connection; otherwise G_objService is left as it was
    ''' and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' This setter assigns the status directly and never calls ChangeObjStatus.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property
    '---------公共货物属性--------
    Public Property CheckNoteDetailID() As Int32
        Get
            Return Me.lCheckNoteDetailID
        End Get
        Set(ByVal Value As Int32)
            ' Unlike the other setters, this one does not mark the object CHANGED. It only chooses
            ' the row that LoadFromDB and Delete use by default, and the row that the WHERE clause
            ' of GetUpdateSQL targets.
            Me.lCheckNoteDetailID = Value
        End Set
    End Property
    Public Property CheckNoteID() As Int32
        Get
            Return Me.lCheckNoteID
        End Get
        Set(ByVal Value As Int32)
            ' The same pattern holds for each data setter below: only a real change calls
            ' ChangeObjStatus. Assigning the current value again leaves a READED object READED, so
            ' SaveToDB writes nothing.
            If Me.lCheckNoteID <> Value Then
                Me.lCheckNoteID = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountID() As Int32
        Get
            Return Me.lAccountID
        End Get
        Set(ByVal Value As Int32)
            If Me.lAccountID <> Value Then
                Me.lAccountID = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            Return Me.cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cFeeAmount <> Value Then
                Me.cFeeAmount = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Int32
        Get
            Return Me.lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If Me.lCurrencyType <> Value Then
                Me.lCurrencyType = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExchRate() As Decimal
        Get
            Return Me.cExchRate
        End Get
        Set(ByVal Value As Decimal)
            If Me.cExchRate <> Value Then
                Me.cExchRate = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal. Assigning Nothing when the
            ' field holds "" therefore does not mark the object changed.
            If Me.strMakingPersonNo <> Value Then
                Me.strMakingPersonNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate <> Value Then
                Me.dtMakingDate = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

    '---------公共货物方法--------
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        ' Example: after CheckNoteDetailID = 5, LoadFromDB() loads row 5. With the ClearData value
        ' of -1 it returns False without touching the database or the error message.
        If lKey < 0 Then lKey = Me.lCheckNoteDetailID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the private fields directly, bypassing the setters, so loading
            ' does not flip the status to CHANGED.
            If LoadDataFromDB(lKey) Then
                Me.lCheckNoteDetailID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status becomes READED only here, after a successful read.
        Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_READED
        Exit Function
L1:
        ' On any failure the fields are wiped and the status is reset to NEW, so a failed load
        ' never leaves a half-filled object.
        Call ClearData()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of an existing row. The field values are kept, the ID
    ''' becomes -1 and the status becomes NEW, so the next SaveToDB inserts a new row with its own
    ''' ID. Example: CopyFromDB(7) and then SaveToDB creates a duplicate of row 7.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        'copy object from database use lKey
        If lKey < 0 Then lKey = Me.lCheckNoteDetailID
        If lKey < 0 Then Return False
        ' The same row is already loaded, so the fields are reused. As on the reload path, the ID
        ' is set to -1 and the status becomes NEW.
        If lKey = Me.lCheckNoteDetailID And Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_READED Then
            Me.lCheckNoteDetailID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            Return True
        End If
        ' A failed LoadFromDB has already cleared the fields, so the object is left blank.
        If Me.LoadFromDB(lKey) Then
            Me.lCheckNoteDetailID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True when the row is written or nothing needed writing. On failure it returns False
    ''' with strErrorMsg set.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.OBJ_NEW
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves out CheckNoteDetailID. The new key comes back from
                    ' DB_GetInsertID, and any value of 0 or below is treated as a failed insert.
                    Me.lCheckNoteDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lCheckNoteDetailID > 0 Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_READED
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.OBJ_CHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_READED
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A READED object matches the database, so no SQL is run.
                Case SysConst.SysObjStatusConstants.OBJ_READED
                    SaveToDB = True
                ' OBJ_DELETED, or any other status, is refused.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Stops the successful paths from falling through into the error block.
        Exit Function
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = Me.lCheckNoteDetailID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' Confirms the row exists and overwrites every field with its stored values. A missing key
        ' stops here with False.
        If Not LoadDataFromDB(lKey) Then
            Me.strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From SvcCheckNoteDetail Where CheckNoteDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Together with ClearData below, this leaves the object blank and NEW after a
                ' delete.
                Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Me.ClearData()
        Exit Function
L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Copies one row into the private fields without changing lObjStatus, so the callers set the
    ''' status themselves. Numbers pass through SB_MyVal, the text through SB_MyTrim and the date
    ''' through DB_MyDate. On error it closes the recordset if it is still open and returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcCheckNoteDetail Where CheckNoteDetailID= " & lKey)
        ' No matching row: the recordset is closed and the fields are left untouched.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        Me.lCheckNoteDetailID = G_objService.SB_MyVal(rsData.Fields("CheckNoteDetailID").Value)
        Me.lCheckNoteID = G_objService.SB_MyVal(rsData.Fields("CheckNoteID").Value)
        Me.lAccountID = G_objService.SB_MyVal(rsData.Fields("AccountID").Value)
        Me.cFeeAmount = G_objService.SB_MyVal(rsData.Fields("FeeAmount").Value)
        Me.lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        Me.cExchRate = G_objService.SB_MyVal(rsData.Fields("ExchRate").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        rsData.Close()
        Exit Function
L0:
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Rewrites every column, not only the changed ones, and targets the row with the current
    ''' CheckNoteDetailID. Numbers are concatenated as they are, the text is passed through
    ''' SB_FormatSQLString and quoted, and the date is formatted. Example: ID 12 with FeeAmount
    ''' 100.5 gives "...FeeAmount =100.5,... Where CheckNoteDetailID =12".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmpSQL As String
        strTmpSQL = "Update SvcCheckNoteDetail Set "
        strTmpSQL = strTmpSQL & "CheckNoteID =" & Me.lCheckNoteID & ","
        strTmpSQL = strTmpSQL & "AccountID =" & Me.lAccountID & ","
        strTmpSQL = strTmpSQL & "FeeAmount =" & Me.cFeeAmount & ","
        strTmpSQL = strTmpSQL & "CurrencyType =" & Me.lCurrencyType & ","
        strTmpSQL = strTmpSQL & "ExchRate =" & Me.cExchRate & ","
        strTmpSQL = strTmpSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strTmpSQL = strTmpSQL & "MakingDate ='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strTmpSQL = strTmpSQL & " Where CheckNoteDetailID =" & Me.lCheckNoteDetailID
        GetUpdateSQL = strTmpSQL
    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order, since the values are matched
    ''' by position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmpSQL As String
        strTmpSQL = "Insert Into SvcCheckNoteDetail ("
        strTmpSQL = strTmpSQL & "CheckNoteID,"
        strTmpSQL = strTmpSQL & "AccountID,"
        strTmpSQL = strTmpSQL & "FeeAmount,"
        strTmpSQL = strTmpSQL & "CurrencyType,"
        strTmpSQL = strTmpSQL & "ExchRate,"
        strTmpSQL = strTmpSQL & "MakingPersonNo,"
        strTmpSQL = strTmpSQL & "MakingDate"
        strTmpSQL = strTmpSQL & ") Values("
        strTmpSQL = strTmpSQL & Me.lCheckNoteID & ","
        strTmpSQL = strTmpSQL & Me.lAccountID & ","
        strTmpSQL = strTmpSQL & Me.cFeeAmount & ","
        strTmpSQL = strTmpSQL & Me.lCurrencyType & ","
        strTmpSQL = strTmpSQL & Me.cExchRate & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strTmpSQL = strTmpSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strTmpSQL = strTmpSQL & ")"
        GetInsertSQL = strTmpSQL
    End Function
    ''' <summary>
    ''' Resets the status to NEW and restores the defaults: -1 for the keys and the currency, 0 for
    ''' the amounts, an empty person number and 1900-01-01 for the date. The error message is not
    ''' touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_NEW
        Me.lCheckNoteDetailID = -1
        Me.lCheckNoteID = -1
        Me.lAccountID = -1
        Me.cFeeAmount = 0
        Me.lCurrencyType = -1
        Me.cExchRate = 0
        Me.strMakingPersonNo = ""
        Me.dtMakingDate = CDate("1900-01-01")
    End Sub
    Private Sub SetDefaultNew()
        Call Me.ClearData(False)
    End Sub
    ''' <summary>
    ''' Only READED moves to CHANGED. A NEW object stays NEW so that later edits still lead to an
    ''' insert, while CHANGED and DELETED stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysConst.SysObjStatusConstants.OBJ_NEW
            Case SysConst.SysObjStatusConstants.OBJ_CHANGED
            Case SysConst.SysObjStatusConstants.OBJ_READED
                Me.lObjStatus = SysConst.SysObjStatusConstants.OBJ_CHANGED
            Case SysConst.SysObjStatusConstants.OBJ_DELETED
        End Select
    End Sub
End Class
