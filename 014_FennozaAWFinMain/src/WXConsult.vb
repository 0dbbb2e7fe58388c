' Maps one WXConsult table row onto an object that tracks its own persistence state. LoadFromDB
' and LoadDataFromDB fill the private fields from the row, the public setters mark the object
' changed and may log the edit, and SaveToDB picks an insert, an update or nothing from
' lObjStatus. ClearData resets every field and sets the state to New with ConsultID -1, which is
' how a fresh object starts. SetService must succeed before any load, save or delete, because each
' of them goes through G_objService.
Imports CalvoBex

Public Class WXConsult
    Inherits SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB: New inserts, Change updates, Ready writes nothing, and
    ''' any other value fails.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    Private strErrorMsg As String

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


    ''' <summary>
    ''' Starts every instance cleared, with ConsultID -1 and state New, so a save without a load
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only while it reports a connection; otherwise G_objService is left as it
    ''' was and False is returned, and later database calls still use the old value.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Assigning the status directly skips ChangeObjStatus and ChangeLog, so callers can force an
    ''' insert or mark the object Ready.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return (lObjStatus)
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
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

#Region "数据属性 WXConsult 数据"


    Public Property ConsultID() As Integer
        Get
            Return lConsultID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this neither logs nor marks the object changed, so setting
            ' the key on a New object still leads SaveToDB to insert and then overwrite it with
            ' the new ID.
            lConsultID = Value
        End Set
    End Property

    Public Property Consultname() As String
        Get
            Return strConsultname
        End Get
        Set(ByVal Value As String)
            ' Each data setter follows this order: compare, log the old and new values while the
            ' old one is still held, assign, then move Ready to Change; assigning an equal value
            ' does nothing.
            If strConsultname <> Value Then
                Call ChangeLog("Consultname", strConsultname, Value)
                strConsultname = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsultTel() As String
        Get
            Return strConsultTel
        End Get
        Set(ByVal Value As String)
            If strConsultTel <> Value Then
                Call ChangeLog("ConsultTel", strConsultTel, Value)
                strConsultTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsultNote() As String
        Get
            Return strConsultNote
        End Get
        Set(ByVal Value As String)
            If strConsultNote <> Value Then
                Call ChangeLog("ConsultNote", strConsultNote, Value)
                strConsultNote = Value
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
                ' The Integer values are converted to String for ChangeLog, for example 1 becomes
                ' "1".
                Call ChangeLog("ValidFlag", lValidFlag, Value)
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsultDate() As Date
        Get
            Return dtConsultDate
        End Get
        Set(ByVal Value As Date)
            ' Dates likewise reach ChangeLog in their default string form.
            If dtConsultDate <> Value Then
                Call ChangeLog("ConsultDate", dtConsultDate, Value)
                dtConsultDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property auditperson() As String
        Get
            Return strauditperson
        End Get
        Set(ByVal Value As String)
            If strauditperson <> Value Then
                Call ChangeLog("auditperson", strauditperson, Value)
                strauditperson = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property auditdate() As Date
        Get
            Return dtauditdate
        End Get
        Set(ByVal Value As Date)
            If dtauditdate <> Value Then
                Call ChangeLog("auditdate", dtauditdate, Value)
                dtauditdate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property auditflag() As Integer
        Get
            Return lauditflag
        End Get
        Set(ByVal Value As Integer)
            If lauditflag <> Value Then
                Call ChangeLog("auditflag", lauditflag, Value)
                lauditflag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consulttype() As Integer
        Get
            Return lConsulttype
        End Get
        Set(ByVal Value As Integer)
            If lConsulttype <> Value Then
                Call ChangeLog("Consulttype", lConsulttype, Value)
                lConsulttype = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region " Common Functions "

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' The default -1 means reload the current key; a fresh object still holds -1 and returns
        ' False without querying.
        If lKey < 0 Then
            lKey = lConsultID
        End If
        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) Then
            lConsultID = lKey
            ' A successful load marks the object Ready, so a following SaveToDB writes nothing
            ' until a field is edited.
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady
            Return True
        Else
            ' A failed load clears every field, so the object drops back to New with ConsultID -1
            ' instead of keeping half-old data.
            Call ClearData()
            Return False
        End If

    End Function

    '将另外的数据复制到当前数据
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lConsultID
        End If
        If lKey < 0 Then Return False

        ' The row is already in memory, so switching to New is enough: the next SaveToDB inserts a
        ' copy and replaces lConsultID with the new key.
        If lKey = lConsultID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        ' Example: CopyFromDB(7) on an object holding row 5 loads row 7, then sets the ID to -1
        ' and the state to New, so saving creates a separate row.
        If LoadFromDB(lKey) Then
            lConsultID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim strSql As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSql = GetInsertSQL()
                    ' DB_GetInsertID returns the new key; a non-positive value is stored in
                    ' lConsultID before the error return, and the state stays New so a retry still
                    ' inserts.
                    lConsultID = G_objService.DB_GetInsertID(strSql, False)
                    If lConsultID <= 0 Then
                        strErrorMsg = "新增数据错误!"
                        Return False
                    Else
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady
                        Return True
                    End If
                ' The update rewrites every column, not only the edited ones, keyed by the current
                ' lConsultID.
                Case SysConst.SysObjStatusConstants.SysObjStatusChange
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' Ready means there is nothing to write, so saving an unedited loaded object
                ' succeeds without touching the database.
                Case SysConst.SysObjStatusConstants.SysObjStatusReady
                    Return True
                ' The Delete state and any other value land here.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' Exceptions from the service become an error message and a False result rather than
            ' propagating.
            strErrorMsg = ex.Message
            Return False
        End Try


    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String

        strSql = String.Empty

        If lKey < 0 Then
            lKey = lConsultID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' Loading first makes a missing row fail with an error before any Delete statement is
        ' sent, and leaves the fields holding the row about to be removed.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lConsultID = lKey
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusReady
        strSql = "Delete From WXConsult Where ConsultID= " & CStr(lKey)

        Try
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' After a successful delete the object is reset to a blank New record, so saving
                ' it again would insert rather than update.
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew

                Call Me.ClearData()

                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

#End Region

#Region " Private Functions "

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim tmpDataTable As DataTable

        Try
            ' Only the first returned row is read; a missing table result or zero rows both give
            ' False.
            tmpDataTable = G_objService.DB_ExecSelectSQLTable("Select * From WXConsult Where ConsultID= " & CStr(lKey), False)
            If tmpDataTable Is Nothing Then Return False
            If tmpDataTable.Rows.Count = 0 Then Return False

            ' Fields are set directly rather than through the setters, so loading neither logs
            ' changes nor alters lObjStatus, and callers set the key and state afterwards. Values
            ' pass through SB_MyTrim, SB_MyVal and DB_MyDate before being stored.
            strConsultname = G_objService.SB_MyTrim(tmpDataTable.Rows(0).Item("Consultname"))
            strConsultTel = G_objService.SB_MyTrim(tmpDataTable.Rows(0).Item("ConsultTel"))
            strConsultNote = G_objService.SB_MyTrim(tmpDataTable.Rows(0).Item("ConsultNote"))
            lValidFlag = G_objService.SB_MyVal(tmpDataTable.Rows(0).Item("ValidFlag"))
            dtConsultDate = G_objService.DB_MyDate(tmpDataTable.Rows(0).Item("ConsultDate"))
            strauditperson = G_objService.SB_MyTrim(tmpDataTable.Rows(0).Item("auditperson"))
            dtauditdate = G_objService.DB_MyDate(tmpDataTable.Rows(0).Item("auditdate"))
            lauditflag = G_objService.SB_MyVal(tmpDataTable.Rows(0).Item("auditflag"))
            lConsulttype = G_objService.SB_MyVal(tmpDataTable.Rows(0).Item("Consulttype"))
            Return True
        Catch ex As Exception
            ' Errors, such as a missing column, are written to the debug log and reported as
            ' False.
            Call G_objService.Sys_WriteDebug("WXConsult.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    Public Function GetUpdateSQL() As String
        Dim strSql As String = "Update WXConsult Set "

        ' String fields go through SB_FormatSQLString and are quoted; numbers are inserted with
        ' CStr.
        strSql = strSql & "Consultname ='" & G_objService.SB_FormatSQLString(strConsultname) & "',"
        strSql = strSql & "ConsultTel ='" & G_objService.SB_FormatSQLString(strConsultTel) & "',"
        strSql = strSql & "ConsultNote ='" & G_objService.SB_FormatSQLString(strConsultNote) & "',"
        strSql = strSql & "ValidFlag =" & CStr(lValidFlag) & ","
        ' Dates use a fixed format, so the ClearData default 1900-01-01 is written as '1900-01-01
        ' 00:00:00'.
        strSql = strSql & "ConsultDate ='" & Format(dtConsultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "auditperson ='" & G_objService.SB_FormatSQLString(strauditperson) & "',"
        strSql = strSql & "auditdate ='" & Format(dtauditdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "auditflag =" & CStr(lauditflag) & ","
        strSql = strSql & "Consulttype =" & CStr(lConsulttype) & ""
        ' The last set column has no trailing comma, and the key comes from lConsultID, so a key
        ' of -1 matches no row.
        strSql = strSql & " Where ConsultID =" & CStr(lConsultID)
        Return strSql
    End Function

    Public Function GetInsertSQL() As String
        ' ConsultID is left out of the column list, so its value comes from the database and
        ' SaveToDB reads it back through DB_GetInsertID.
        Dim strSql As String = "Insert Into WXConsult ("

        strSql = strSql & "Consultname,"
        strSql = strSql & "ConsultTel,"
        strSql = strSql & "ConsultNote,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "ConsultDate,"
        strSql = strSql & "auditperson,"
        strSql = strSql & "auditdate,"
        strSql = strSql & "auditflag,"
        strSql = strSql & "Consulttype"
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConsultname) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConsultTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConsultNote) & "',"
        strSql = strSql & CStr(lValidFlag) & ","
        strSql = strSql & "'" & Format(dtConsultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strauditperson) & "',"
        strSql = strSql & "'" & Format(dtauditdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & CStr(lauditflag) & ","
        strSql = strSql & CStr(lConsulttype) & ""
        strSql = strSql & ")"

        Return strSql
    End Function


    ''' <summary>
    ''' Also called by LoadFromDB on failure and by Delete on success, so both leave the object as a
    ''' blank New record.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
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

        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Ready becomes Change; an unsaved New object stays New so it still inserts, and a Delete
    ''' state is left alone.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
                '维持新增不变
            Case SysConst.SysObjStatusConstants.SysObjStatusChange
                '维持更新不变
            Case SysConst.SysObjStatusConstants.SysObjStatusReady
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusChange
            Case SysConst.SysObjStatusConstants.SysObjStatusDelete
                '不变化
        End Select
    End Sub

    ''' <summary>
    ''' Values are only written to the debug log, not to a table, and only for saved rows with
    ''' ConsultID above 0.
    ''' </summary>
    Private Sub ChangeLog(ByVal strCode As String, ByVal strOldVal As String, ByVal strNewVal As String)
        Dim strSubject As String
        '需要记录所有直接修改的内容

        If lConsultID <= 0 Then
            '最初状态内容不保存
            Exit Sub
        End If
        strSubject = G_objService.DB_GetSystemValue(30001)
        ' The check is a substring match on the text stored under system value 30001, so the field
        ' name only has to appear somewhere in it.
        If Not strSubject.Contains(strCode) Then Exit Sub

        Call G_objService.Sys_WriteDebug("blCodeOld", strOldVal)
        Call G_objService.Sys_WriteDebug("blCodeNew", strNewVal)
    End Sub
#End Region

End Class
