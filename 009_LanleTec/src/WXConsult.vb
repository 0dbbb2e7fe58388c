' Holds one row of the WXConsult table in private fields, tracks whether that row is new, edited
' or in step with the database, and reads, inserts, updates or deletes it through G_objService,
' which SetService sets once the server reports a connection. Property setters that really change
' a value move an OK object to Edit via ChangeObjStatus, and SaveToDB then chooses an insert or an
' update from that state. LoadFromDB marks the object OK. CopyFromDB loads a row, then drops the
' key to -1 and the state to NEW, so the next save inserts a copy. Failures append text to
' strErrorMsg, which the class never resets, so ErrorMessage can still hold text from earlier
' calls.
Imports CalvoBex.SysConst
Imports ADODB
Imports CalvoBex

Public Class WXConsult
    Inherits SysBaseCargo

#Region "私有成员"
    ''' <summary>
    ''' NEW means no row is held yet and the key is normally -1, Edit means a field changed since
    ''' the last load or save, and OK means the fields match the database row.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     '标示此对象的状态
    Private strErrorMsg As String                   '错误消息
    ''' <summary>
    ''' -1 means no row. LoadFromDB, Delete and DB_GetInsertID after an insert assign it, and calls
    ''' made without a key fall back to it.
    ''' </summary>
    Private lConsultID As Integer
    Private strConsultname As String
    Private strConsultTel As String
    Private strConsultNote As String
    Private lValidFlag As Integer
    Private dtConsultDate As Date
    Private strauditperson As String
    Private dtauditdate As Date
    Private lauditflag As Integer
    Private lConsulttype As Integer
#End Region

#Region "构造函数"
    ''' <summary>
    ''' A new object starts empty: NEW state, key -1, empty strings, zero flags and both dates at
    ''' 1900-01-01.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
#End Region

    ''' <summary>
    ''' The server is stored only when DB_IsConnect is true. Otherwise G_objService keeps what it
    ''' held before and the call returns False.
    ''' </summary>
    Public Overloads Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "对象状态"
    ''' <summary>
    ''' 对象状态
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Writes the state directly, without ChangeObjStatus, so a caller can force any state,
            ' for example Edit to make SaveToDB run an update.
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property
    ''' <summary>
    ''' 错误消息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
#End Region


#Region "对象属性"
    ''' <summary>
    ''' 私有编号主键
    ''' </summary>
    Public Property ConsultID() As Integer
        Get
            ConsultID = lConsultID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one leaves the state alone. Changing the key of an OK
            ' object does not mark it Edit, and SaveToDB writes nothing for it.
            lConsultID = value
        End Set
    End Property

    Public Property Consultname() As String
        Get
            Consultname = strConsultname
        End Get
        Set(ByVal value As String)
            ' Assigning an equal value exits early and keeps an OK object OK. Only a real change
            ' reaches ChangeObjStatus, and every data setter below follows this pattern.
            If strConsultname = value Then Exit Property
            strConsultname = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConsultTel() As String
        Get
            ConsultTel = strConsultTel
        End Get
        Set(ByVal value As String)
            If strConsultTel = value Then Exit Property
            strConsultTel = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConsultNote() As String
        Get
            ConsultNote = strConsultNote
        End Get
        Set(ByVal value As String)
            If strConsultNote = value Then Exit Property
            strConsultNote = value
            ChangeObjStatus()
        End Set
    End Property


    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Integer)
            If lValidFlag = value Then Exit Property
            lValidFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ConsultDate() As Date
        Get
            ConsultDate = dtConsultDate
        End Get
        Set(ByVal value As Date)
            ' The comparison includes the time part, so the same day with a different time counts
            ' as a change.
            If dtConsultDate = value Then Exit Property
            dtConsultDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property auditperson() As String
        Get
            auditperson = strauditperson
        End Get
        Set(ByVal value As String)
            If strauditperson = value Then Exit Property
            strauditperson = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property auditdate() As Date
        Get
            auditdate = dtauditdate
        End Get
        Set(ByVal value As Date)
            If dtauditdate = value Then Exit Property
            dtauditdate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property auditflag() As Integer
        Get
            auditflag = lauditflag
        End Get
        Set(ByVal value As Integer)
            If lauditflag = value Then Exit Property
            lauditflag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Consulttype() As Integer
        Get
            Consulttype = lConsulttype
        End Get
        Set(ByVal value As Integer)
            If lConsulttype = value Then Exit Property
            lConsulttype = value
            ChangeObjStatus()
        End Set
    End Property

#End Region

#Region "公共方法"
    ''' <summary>
    ''' 数据库读取
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A runtime error jumps to L1, which wipes every field back to the NEW state before adding
        ' the error text.
        On Error GoTo L1

        ' An omitted or negative key uses the current ConsultID. If that is still negative, as on
        ' a new object, the function returns False and records no message.
        If lKey < 0 Then lKey = lConsultID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            '進入Load 變更對像狀態
            If LoadDataFromDB(lKey) Then
                lConsultID = lKey
                LoadFromDB = True
            Else
                Exit Function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        ' Only a successful read reaches this line. The fields were filled without the setters, so
        ' nothing had already switched the state to Edit.
        lObjStatus = SysObjStatusConstants.OBJSTATUS_OK
        Exit Function
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' 复制一个已存在的数据(必定先有原始数据)
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim blnResult As Boolean
        If lKey < 0 Then lKey = lConsultID
        blnResult = lKey < 0
        If blnResult Then CopyFromDB = False : Exit Function
        ' An entry already loaded and unchanged is not read again. As on the reload path, lConsultID
        ' drops to -1 and the entry becomes NEW, so the next SaveToDB inserts a new row.
        If lKey = lConsultID And lObjStatus = SysObjStatusConstants.OBJSTATUS_OK Then
            lConsultID = -1
            lObjStatus = SysObjStatusConstants.OBJSTATUS_NEW
            CopyFromDB = True : Exit Function
        End If

        ' If no row matches, LoadFromDB returns False and the current fields remain; only a
        ' runtime error inside it clears them.
        blnResult = LoadFromDB(lKey)
        If blnResult Then
            '成功
            lConsultID = -1
            lObjStatus = SysObjStatusConstants.OBJSTATUS_NEW
            CopyFromDB = True
        Else
            '失败导致数据清空
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' 数据库存取(*)
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJSTATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The returned value is stored before it is checked. On a result of 0 or less,
                    ' lConsultID keeps that value while the state stays NEW.
                    lConsultID = G_objService.DB_GetInsertID(strSQL, False)
                    If lConsultID > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJSTATUS_OK
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Exit Function
                    End If
                Case SysObjStatusConstants.OBJSTATUS_Edit
                    strSQL = GetUpdateSQL()
                    ' The update targets the row named by the current lConsultID, so changing
                    ' ConsultID redirects it.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.OBJSTATUS_OK
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Exit Function
                    End If
                ' An OK object returns True with no database call.
                Case SysObjStatusConstants.OBJSTATUS_OK
                    '已经是最新的对象状态，不用再存盘了
                    SaveToDB = True
                ' Any other state, such as LOCK, returns False without touching the database.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        Exit Function
' The result is never set on this path, so the function returns False.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' 数据库删除
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1

        ' Same key fallback as LoadFromDB, but a missing key here records a message.
        If lKey < 0 Then lKey = lConsultID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Re-reading first confirms that the row exists. If it does not, nothing is deleted and
        ' the current fields stay.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lConsultID = lKey
        lObjStatus = SysObjStatusConstants.OBJSTATUS_OK

        ' LoadDataFromDB above has already used G_objService, so this check only decides whether
        ' the delete statement is sent.
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From WXConsult Where ConsultID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a successful delete, ClearData below also resets the key to -1 and empties
                ' every field.
                lObjStatus = SysObjStatusConstants.OBJSTATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
#End Region

#Region "私有方法"
    ''' <summary>
    ''' 获取对象信息
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRecord As Recordset
        Dim strSQL As String
        On Error GoTo L0
        ' The key is an Integer, so it is placed into the statement as digits without quotes.
        strSQL = "Select * From WXConsult Where ConsultID= " & lKey
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An empty result closes the recordset and leaves every field untouched.
        If objRecord.EOF Then
            objRecord.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True

        ' Fields are assigned directly rather than through the properties, so reading never
        ' triggers ChangeObjStatus.
        strConsultname = G_objService.SB_MyTrim(objRecord.Fields("Consultname").Value)
        strConsultTel = G_objService.SB_MyTrim(objRecord.Fields("ConsultTel").Value)
        strConsultNote = G_objService.SB_MyTrim(objRecord.Fields("ConsultNote").Value)
        lValidFlag = G_objService.SB_MyVal(objRecord.Fields("ValidFlag").Value)
        dtConsultDate = G_objService.DB_MyDate(objRecord.Fields("ConsultDate").Value)
        strauditperson = G_objService.SB_MyTrim(objRecord.Fields("auditperson").Value)
        dtauditdate = G_objService.DB_MyDate(objRecord.Fields("auditdate").Value)
        lauditflag = G_objService.SB_MyVal(objRecord.Fields("auditflag").Value)
        lConsulttype = G_objService.SB_MyVal(objRecord.Fields("Consulttype").Value)

        objRecord.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The error path closes the recordset only if it was created and is still open.
        If Not objRecord Is Nothing AndAlso objRecord.State = ObjectStateEnum.adStateOpen Then objRecord.Close()
    End Function

    ''' <summary>
    ''' Every column is written, not just the changed ones. Text goes through SB_FormatSQLString and
    ''' dates use the yyyy-MM-dd HH:mm:ss pattern.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        GetUpdateSQL = "Update WXConsult Set "
        GetUpdateSQL = GetUpdateSQL & "Consultname ='" & G_objService.SB_FormatSQLString(strConsultname) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConsultTel ='" & G_objService.SB_FormatSQLString(strConsultTel) & "',"
        GetUpdateSQL = GetUpdateSQL & "ConsultNote ='" & G_objService.SB_FormatSQLString(strConsultNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag =" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "ConsultDate ='" & Format(dtConsultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "auditperson ='" & G_objService.SB_FormatSQLString(strauditperson) & "',"
        GetUpdateSQL = GetUpdateSQL & "auditdate ='" & Format(dtauditdate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "auditflag =" & lauditflag & ","
        GetUpdateSQL = GetUpdateSQL & "Consulttype =" & lConsulttype & ""
        GetUpdateSQL = GetUpdateSQL & " Where ConsultID =" & lConsultID
    End Function

    ''' <summary>
    ''' ConsultID is not in the column list. SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strValues As String
        GetInsertSQL = "Insert Into WXConsult ("
        GetInsertSQL = GetInsertSQL & "Consultname,"
        GetInsertSQL = GetInsertSQL & "ConsultTel,"
        GetInsertSQL = GetInsertSQL & "ConsultNote,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"
        GetInsertSQL = GetInsertSQL & "ConsultDate,"
        GetInsertSQL = GetInsertSQL & "auditperson,"
        GetInsertSQL = GetInsertSQL & "auditdate,"
        GetInsertSQL = GetInsertSQL & "auditflag,"
        GetInsertSQL = GetInsertSQL & "Consulttype"
        GetInsertSQL = GetInsertSQL & ") Values("

        ' Values follow the same nine-column order as the list above, and text and dates are
        ' quoted as in GetUpdateSQL.
        strValues = "'" & G_objService.SB_FormatSQLString(strConsultname) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strConsultTel) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strConsultNote) & "',"
        strValues = strValues & lValidFlag & ","
        strValues = strValues & "'" & Format(dtConsultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strauditperson) & "',"
        strValues = strValues & "'" & Format(dtauditdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & lauditflag & ","
        strValues = strValues & lConsulttype & ""
        GetInsertSQL = GetInsertSQL & strValues
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets the object to a blank NEW state with key -1. Both LoadFromDB's error path and a
    ''' successful Delete end here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJSTATUS_NEW
        lConsultID = -1
        strConsultname = ""
        strConsultTel = ""
        strConsultNote = ""
        lValidFlag = 0
        dtConsultDate = CDate("1900-01-01")
        strauditperson = ""
        dtauditdate = CDate("1900-01-01")
        lauditflag = 0
        lConsulttype = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only OK moves to Edit. A NEW object stays NEW, so edits before the first save still produce
    ''' an insert, and a LOCK object stays LOCK, which SaveToDB rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJSTATUS_NEW
            Case SysObjStatusConstants.OBJSTATUS_Edit
            Case SysObjStatusConstants.OBJSTATUS_OK
                lObjStatus = SysObjStatusConstants.OBJSTATUS_Edit
            Case SysObjStatusConstants.OBJSTATUS_LOCK
        End Select
    End Sub
#End Region

End Class
