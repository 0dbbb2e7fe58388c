' Maps one row of the svcApplication table onto private fields and keeps a status value that
' decides what SaveToDB does: New inserts, Changed updates, Fetched does nothing. Rows are read
' through LoadDataFromDB, which LoadFromDB, CopyFromDB and Delete all share, and written with SQL
' text built by GetInsertSQL or GetUpdateSQL. All database work goes through G_objService, which
' SetService assigns only when the given server reports a connection. The column setters other
' than ApplicationID call ChangeObjStatus when the value really changes, so editing a fetched
' object turns the next save into an UPDATE. Failures are reported through ErrorMessage.
Imports ADODB
Imports CalvoBex.SysConst
Imports System.Runtime.InteropServices
Imports CalvoBex


Public Class svcApplication
    Inherits SysBaseCargo
    ''' <summary>
    ''' Read by SaveToDB to choose between INSERT, UPDATE, no work, or an error; ClearData resets it
    ''' to New.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Never reset on success, so after a later successful call it can still hold the message from
    ''' an earlier failure.
    ''' </summary>
    Dim strErrorMsg As String '最新一次函数返回的错误序列
    ''' <summary>
    ''' Holds -1 when no row is attached; the load, delete and copy methods treat any negative key
    ''' as "no key".
    ''' </summary>
    Dim lApplicationID As Int32
    Dim lOHtype As Int32
    Dim strFieldtype As String
    Dim strOldvalue As String
    Dim strNewvalue As String
    Dim strApplyPerSonNo As String
    Dim dtApplyDate As Date
    Dim strconfirmPerSonNO As String
    Dim dtconfirmDate As Date
    Dim strmasterCode As String
    Dim lInnerType As Int32

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the server is not connected, this returns False and leaves the previous G_objService in
    ''' place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' Setting the status directly skips ChangeObjStatus, so a caller can force, for
            ' example, Changed to get an UPDATE without editing a column.
            If lObjStatus = lValue Then Exit Property
            lObjStatus = lValue
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property ApplicationID() As Int32
        Get
            Return lApplicationID
        End Get
        Set(ByVal lValue As Int32)
            ' Changing the key does not mark the object Changed; for a Changed object the next
            ' UPDATE targets the new key, and for a Fetched one the save does nothing.
            lApplicationID = lValue
        End Set
    End Property

    Public Property OHtype() As Int32
        Get
            Return lOHtype
        End Get
        Set(ByVal lValue As Int32)
            If lOHtype = lValue Then Exit Property
            lOHtype = lValue
            ' The equality test above means assigning the same value leaves a Fetched object
            ' Fetched and causes no UPDATE.
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Fieldtype() As String
        Get
            Return strFieldtype
        End Get
        Set(ByVal lValue As String)
            If strFieldtype = lValue Then Exit Property
            strFieldtype = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Oldvalue() As String
        Get
            Return strOldvalue
        End Get
        Set(ByVal lValue As String)
            If strOldvalue = lValue Then Exit Property
            strOldvalue = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Newvalue() As String
        Get
            Return strNewvalue
        End Get
        Set(ByVal lValue As String)
            If strNewvalue = lValue Then Exit Property
            strNewvalue = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ApplyPerSonNo() As String
        Get
            Return strApplyPerSonNo
        End Get
        Set(ByVal lValue As String)
            If strApplyPerSonNo = lValue Then Exit Property
            strApplyPerSonNo = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ApplyDate() As Date
        Get
            Return dtApplyDate
        End Get
        Set(ByVal lValue As Date)
            If dtApplyDate = lValue Then Exit Property
            dtApplyDate = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property confirmPerSonNO() As String
        Get
            Return strconfirmPerSonNO
        End Get
        Set(ByVal lValue As String)
            If strconfirmPerSonNO = lValue Then Exit Property
            strconfirmPerSonNO = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property confirmDate() As Date
        Get
            Return dtconfirmDate
        End Get
        Set(ByVal lValue As Date)
            If dtconfirmDate = lValue Then Exit Property
            dtconfirmDate = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property masterCode() As String
        Get
            Return strmasterCode
        End Get
        Set(ByVal lValue As String)
            If strmasterCode = lValue Then Exit Property
            strmasterCode = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property InnerType() As Int32
        Get
            Return lInnerType
        End Get
        Set(ByVal lValue As Int32)
            If lInnerType = lValue Then Exit Property
            lInnerType = lValue
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' With no argument the current key is used. For example, an object with ID 42 reloads row 42,
    ''' while a fresh object with ID -1 returns False without any query.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lApplicationID
        If lKey < 0 Then Return False
        If LoadDataFromDB(lKey) Then
            lApplicationID = lKey
            lObjStatus = SysObjStatusConstants.sysObjStatusFetched
            Return True
        Else
            ' A failed load may have overwritten some fields before it stopped, so everything is
            ' reset, including the ID back to -1 and the status to New.
            ClearData(False)
            Return False
        End If
    End Function

    '若CopyFromDB(-1),则只返回成功和失败，但如果当前有数据，不会重新装入当前数据
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lApplicationID
        If lKey < 0 Then Return False
        ' Shortcut: when the requested row is already loaded, the fields are reused without a
        ' query. For example, a Fetched object with ID 42 given CopyFromDB(42) just detaches and
        ' becomes New with ID -1.
        If (lKey = lApplicationID) And (lObjStatus = SysObjStatusConstants.sysObjStatusFetched) Then
            lApplicationID = -1
            lObjStatus = SysObjStatusConstants.sysObjstatusNew
            Return True
        End If
        ' Loads another row, for example 7, then detaches it so SaveToDB inserts a copy under a
        ' new ID; on failure LoadFromDB has already cleared the fields.
        If LoadFromDB(lKey) Then
            lApplicationID = -1
            lObjStatus = SysObjStatusConstants.sysObjstatusNew
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.sysObjstatusNew
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the database; only a positive value counts as
                    ' success. Otherwise the status stays New and the ID keeps whatever was
                    ' returned.
                    lApplicationID = G_objService.DB_GetInsertID(strSQL, False)
                    If lApplicationID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysObjStatusFetched
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.sysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.sysObjStatusFetched
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.sysObjStatusFetched
                    ' A Fetched object has no pending edits, so saving reports success without
                    ' touching the database.
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch objException As Exception
            strErrorMsg = objException.Message
            Return False
        End Try
    End Function


    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String = String.Empty

        If lKey < 0 Then lKey = lApplicationID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' Reading the row first makes a missing or unreadable key fail before any DELETE runs.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lApplicationID = lKey
        lObjStatus = SysObjStatusConstants.sysObjStatusFetched

        strSQL = "Delete From svcApplication Where ApplicationID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After the row is gone, ClearData detaches the object (ID -1, New), so a later
                ' SaveToDB would insert its default values as a new row.
                lObjStatus = SysObjStatusConstants.sysObjstatusNew
                Call ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch objException As Exception
            strErrorMsg = objException.Message
            Return False
        End Try
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim objRs As Recordset

        Try
            objRs = G_objService.DB_ExecSelectSQL("Select * From svcApplication Where ApplicationID= " & lKey, False)
            With objRs
                ' On end of file, Exit Try skips the Return True below, so the function falls
                ' through to its default False once the Finally block has run.
                If .EOF Then Exit Try
                lOHtype = G_objService.SB_MyVal(.Fields("OHtype").Value)
                strFieldtype = G_objService.SB_MyTrim(.Fields("Fieldtype").Value)
                strOldvalue = G_objService.SB_MyTrim(.Fields("Oldvalue").Value)
                strNewvalue = G_objService.SB_MyTrim(.Fields("Newvalue").Value)
                strApplyPerSonNo = G_objService.SB_MyTrim(.Fields("ApplyPerSonNo").Value)
                dtApplyDate = G_objService.DB_MyDate(.Fields("ApplyDate").Value)
                strconfirmPerSonNO = G_objService.SB_MyTrim(.Fields("confirmPerSonNO").Value)
                dtconfirmDate = G_objService.DB_MyDate(.Fields("confirmDate").Value)
                strmasterCode = G_objService.SB_MyTrim(.Fields("masterCode").Value)
                lInnerType = G_objService.SB_MyVal(.Fields("InnerType").Value)
            End With
            Return True
        Catch objException As Exception
            G_objService.Sys_WriteDebug("svcApplication.LoadDataFromDB", objException.Message)
            Return False
        Finally
            ' Runs on every path, including the EOF exit and exceptions, so the recordset is
            ' closed whenever it was opened.
            If Not objRs Is Nothing AndAlso objRs.State <> ObjectStateEnum.adStateClosed Then objRs.Close()
        End Try
    End Function

    ''' <summary>
    ''' Text columns go through SB_FormatSQLString before being quoted, and dates are written as
    ''' yyyy-MM-dd HH:mm:ss, so a midnight value ends in 00:00:00. Integer columns are concatenated
    ''' unquoted.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String = "Update svcApplication Set "

        strSQL += "OHtype =" & lOHtype & ","

        strSQL += "Fieldtype ='" & G_objService.SB_FormatSQLString(strFieldtype) & "',"

        strSQL += "Oldvalue ='" & G_objService.SB_FormatSQLString(strOldvalue) & "',"

        strSQL += "Newvalue ='" & G_objService.SB_FormatSQLString(strNewvalue) & "',"

        strSQL += "ApplyPerSonNo ='" & G_objService.SB_FormatSQLString(strApplyPerSonNo) & "',"

        strSQL += "ApplyDate ='" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL += "confirmPerSonNO ='" & G_objService.SB_FormatSQLString(strconfirmPerSonNO) & "',"

        strSQL += "confirmDate ='" & Format(dtconfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL += "masterCode ='" & G_objService.SB_FormatSQLString(strmasterCode) & "',"

        strSQL += "InnerType =" & lInnerType
        strSQL += " Where ApplicationID =" & lApplicationID
        Return strSQL
    End Function

    ''' <summary>
    ''' ApplicationID is left out because the database assigns it, and SaveToDB reads it back
    ''' through DB_GetInsertID. The column list and the Values list must stay in the same order.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into " & "svcApplication ("
        strSQL += "OHtype,"
        strSQL += "Fieldtype,"
        strSQL += "Oldvalue,"
        strSQL += "Newvalue,"
        strSQL += "ApplyPerSonNo,"
        strSQL += "ApplyDate,"
        strSQL += "confirmPerSonNO,"
        strSQL += "confirmDate,"
        strSQL += "masterCode,"
        strSQL += "InnerType"
        strSQL += ") " & "Values("
        strSQL += lOHtype & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strFieldtype) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strOldvalue) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strNewvalue) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strApplyPerSonNo) & "',"
        strSQL += "'" & Format(dtApplyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strconfirmPerSonNO) & "',"
        strSQL += "'" & Format(dtconfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strmasterCode) & "',"
        ' InnerType is passed through SB_MyVal here, while GetUpdateSQL concatenates it directly.
        strSQL += "" & G_objService.SB_MyVal(lInnerType) & ""
        strSQL += ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every column field to its empty default and detaches the object, giving ID -1 and
    ''' status New, so that a later save inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.sysObjstatusNew

        lApplicationID = -1

        lOHtype = 0

        strFieldtype = ""

        strOldvalue = ""

        strNewvalue = ""

        strApplyPerSonNo = ""

        ' The string is implicitly converted to a Date, and this is the same default that
        ' GetInsertSQL writes for a date that was never set.
        dtApplyDate = "1900-01-01"

        strconfirmPerSonNO = ""

        dtconfirmDate = "1900-01-01"

        strmasterCode = ""

        lInnerType = 0

    End Sub


    '设置默认信息，一般是在New中调用
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Fetched moves to Changed. A New object stays New, so edits made before its first save
    ''' still produce an INSERT, and the Changed and Copied states are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjstatusNew

            Case SysObjStatusConstants.sysObjStatusChanged

            Case SysObjStatusConstants.sysObjStatusFetched
                lObjStatus = SysObjStatusConstants.sysObjStatusChanged
            Case SysObjStatusConstants.sysObjStatusCopied

        End Select

    End Sub

End Class
