' Maps one row of the SysEDIOpMain table onto this object and records the outcome of EDI
' operations against such rows. A service object must first be handed in through SetService,
' because every database method goes through G_objService. LoadFromDB fills the fields and marks
' the object DataOpen. The property setters move it to DataNew, and SaveToDB then chooses between
' INSERT, UPDATE or nothing from that status. MakeEDIResult builds its own SysEDIOpMain and
' SysEDIOpHis instances to find or create the main row and to append a history row for each call.
Imports ADODB
Imports CalvoBex.SysConst

Partial Public Class SysEDIOpMain
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that drives SaveToDB: ClearData means not yet stored (insert), DataOpen
    ''' means loaded or saved and unchanged, DataNew means changed since loading (update).
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failing checks assign a message here, and the error labels then append ErrorToString; a
    ''' successful call does not clear it, so callers should read it only after a False result.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row; -1 means no row, and LoadFromDB, CopyFromDB and Delete use it when
    ''' they are called without a key.
    ''' </summary>
    Private lEDIOpMainID As Integer
    Private lEDIType As Integer
    Private lOPType As Integer
    Private lMainID As Integer
    Private lSubID As Integer
    Private strOutKey1 As String
    Private strOutKey2 As String
    Private strOutKey3 As String
    Private lEDIResult As Integer
    Private dtEDIDate As Date
    Private strEDIPersonNo As String
    Private strEDIErrMsg As String
    Private strEDIOpNote As String
    Private lExecCount As Integer

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False the previously stored
    ''' service, if any, stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Lets callers force the status directly, for example to DataNew so that the next SaveToDB
    ''' issues an UPDATE without any field having changed.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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

    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so changing the key leaves the status as it is;
    ''' it only changes which row a later UPDATE, Delete or argument-less LoadFromDB targets.
    ''' </summary>
    Public Property EDIOpMainID() As Integer
        Get
            Return lEDIOpMainID
        End Get
        Set(ByVal Value As Integer)
            lEDIOpMainID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every setter from here on changes state only when the value differs, so assigning the same
    ''' value leaves a DataOpen object DataOpen and SaveToDB skips the write.
    ''' </summary>
    Public Property EDIType() As Integer
        Get
            Return lEDIType
        End Get
        Set(ByVal Value As Integer)
            If lEDIType <> Value Then
                lEDIType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OPType() As Integer
        Get
            Return lOPType
        End Get
        Set(ByVal Value As Integer)
            If lOPType <> Value Then
                lOPType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainID() As Integer
        Get
            Return lMainID
        End Get
        Set(ByVal Value As Integer)
            If lMainID <> Value Then
                lMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubID() As Integer
        Get
            Return lSubID
        End Get
        Set(ByVal Value As Integer)
            If lSubID <> Value Then
                lSubID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutKey1() As String
        Get
            Return strOutKey1
        End Get
        Set(ByVal Value As String)
            If strOutKey1 <> Value Then
                strOutKey1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutKey2() As String
        Get
            Return strOutKey2
        End Get
        Set(ByVal Value As String)
            If strOutKey2 <> Value Then
                strOutKey2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutKey3() As String
        Get
            Return strOutKey3
        End Get
        Set(ByVal Value As String)
            If strOutKey3 <> Value Then
                strOutKey3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIResult() As Integer
        Get
            Return lEDIResult
        End Get
        Set(ByVal Value As Integer)
            If lEDIResult <> Value Then
                lEDIResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIDate() As Date
        Get
            Return dtEDIDate
        End Get
        Set(ByVal Value As Date)
            If dtEDIDate <> Value Then
                dtEDIDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIPersonNo() As String
        Get
            Return strEDIPersonNo
        End Get
        Set(ByVal Value As String)
            If strEDIPersonNo <> Value Then
                strEDIPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIErrMsg() As String
        Get
            Return strEDIErrMsg
        End Get
        Set(ByVal Value As String)
            If strEDIErrMsg <> Value Then
                strEDIErrMsg = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EDIOpNote() As String
        Get
            Return strEDIOpNote
        End Get
        Set(ByVal Value As String)
            If strEDIOpNote <> Value Then
                strEDIOpNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExecCount() As Integer
        Get
            Return lExecCount
        End Get
        Set(ByVal Value As Integer)
            If lExecCount <> Value Then
                lExecCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative or omitted key falls back to the current EDIOpMainID; if that is also negative
    ''' (as after ClearData), nothing is read and False is returned.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lEDIOpMainID
        End If
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        ' LoadDataFromDB writes the fields directly, bypassing the setters, so the status is not
        ' touched until the DataOpen assignment after a successful read.
        If G_objService.DB_IsConnect Then
            If Not LoadDataFromDB(lKey) Then
                GoTo L1
            End If
            lEDIOpMainID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.ObjStatus_DataOpen
        Exit Function

' Any failure, including a missing row, resets every field through ClearData, so the object never
' keeps a partial or earlier record after a failed load.
L1:
        ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the data is kept, but the key becomes -1 and the
    ''' status ClearData, so the next SaveToDB inserts a new row. For example, with row 5 already
    ''' open, CopyFromDB(5) skips the reload and only resets the key and status.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lEDIOpMainID
        End If
        If lKey < 0 Then
            Return False
        ElseIf lKey = lEDIOpMainID And lObjStatus = SysObjStatusConstants.ObjStatus_DataOpen Then
            lEDIOpMainID = -1
            lObjStatus = SysObjStatusConstants.ObjStatus_ClearData
            Return True
        Else
            If LoadFromDB(lKey) Then
                lEDIOpMainID = -1
                lObjStatus = SysObjStatusConstants.ObjStatus_ClearData
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement from lObjStatus; a Deleted status, or any status other than the three
    ''' handled, is rejected with an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatus_ClearData
                    strSQL = GetInsertSQL()
                    ' The insert omits EDIOpMainID, and the service returns the generated key;
                    ' only a value above zero counts as success and becomes the object's key.
                    lEDIOpMainID = G_objService.DB_GetInsertID(strSQL, False)
                    If lEDIOpMainID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjStatus_DataOpen
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.ObjStatus_DataNew
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjStatus_DataOpen
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.ObjStatus_DataOpen
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function

L2:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by key and then clears this object's fields, even when lKey named a different row
    ''' than the one currently loaded.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lEDIOpMainID
        End If

        Dim strSQL As String

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If G_objService.DB_IsConnect Then
                ' The key is an Integer, so plain concatenation into the WHERE clause yields a
                ' numeric literal.
                strSQL = "Delete From SysEDIOpMain Where EDIOpMainID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.ObjStatus_ClearData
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
        End If

        ClearData()
        Exit Function

L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads at most the first matching row. An empty result returns False without setting a
    ''' message, which LoadFromDB then handles by clearing the data.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsData As ADODB.Recordset

        rsData = G_objService.DB_ExecSelectSQL("Select * From SysEDIOpMain Where EDIOpMainID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column goes through the service's conversion helpers (SB_MyVal for numbers,
        ' SB_MyTrim for text, DB_MyDate for the date) before it is stored.
        lEDIOpMainID = G_objService.SB_MyVal(rsData.Fields("EDIOpMainID").Value)
        lEDIType = G_objService.SB_MyVal(rsData.Fields("EDIType").Value)
        lOPType = G_objService.SB_MyVal(rsData.Fields("OPType").Value)
        lMainID = G_objService.SB_MyVal(rsData.Fields("MainID").Value)
        lSubID = G_objService.SB_MyVal(rsData.Fields("SubID").Value)
        strOutKey1 = G_objService.SB_MyTrim(rsData.Fields("OutKey1").Value)
        strOutKey2 = G_objService.SB_MyTrim(rsData.Fields("OutKey2").Value)
        strOutKey3 = G_objService.SB_MyTrim(rsData.Fields("OutKey3").Value)
        lEDIResult = G_objService.SB_MyVal(rsData.Fields("EDIResult").Value)
        dtEDIDate = G_objService.DB_MyDate(rsData.Fields("EDIDate").Value)
        strEDIPersonNo = G_objService.SB_MyTrim(rsData.Fields("EDIPersonNo").Value)
        strEDIErrMsg = G_objService.SB_MyTrim(rsData.Fields("EDIErrMsg").Value)
        strEDIOpNote = G_objService.SB_MyTrim(rsData.Fields("EDIOpNote").Value)
        lExecCount = G_objService.SB_MyVal(rsData.Fields("ExecCount").Value)
        rsData.Close()
        Exit Function

' Closes the recordset only if it was opened and is still open, so an error before or after
' opening does not leave it dangling.
L0:
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column except the key, taking the values from the fields, and matches the row
    ''' by the current EDIOpMainID. String values are passed through SB_FormatSQLString and wrapped
    ''' in single quotes. The date is written as text in yyyy-MM-dd HH:mm:ss form, e.g.
    ''' EDIDate='2000-01-02 03:04:05'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String

        strUpdateSQL = "Update SysEDIOpMain Set "
        strUpdateSQL &= "EDIType=" & lEDIType & ","
        strUpdateSQL &= "OPType=" & lOPType & ","
        strUpdateSQL &= "MainID=" & lMainID & ","
        strUpdateSQL &= "SubID=" & lSubID & ","
        strUpdateSQL &= "OutKey1='" & G_objService.SB_FormatSQLString(strOutKey1) & "',"
        strUpdateSQL &= "OutKey2='" & G_objService.SB_FormatSQLString(strOutKey2) & "',"
        strUpdateSQL &= "OutKey3='" & G_objService.SB_FormatSQLString(strOutKey3) & "',"
        strUpdateSQL &= "EDIResult=" & lEDIResult & ","
        strUpdateSQL &= "EDIDate='" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdateSQL &= "EDIPersonNo='" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        strUpdateSQL &= "EDIErrMsg='" & G_objService.SB_FormatSQLString(strEDIErrMsg) & "',"
        strUpdateSQL &= "EDIOpNote='" & G_objService.SB_FormatSQLString(strEDIOpNote) & "',"
        strUpdateSQL &= "ExecCount=" & lExecCount & ""
        strUpdateSQL &= " Where EDIOpMainID=" & lEDIOpMainID

        GetUpdateSQL = strUpdateSQL
    End Function

    ''' <summary>
    ''' The value list must follow the column list above one for one; adding a column means adding
    ''' it in the same position in both lists and in GetUpdateSQL.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String

        strInsertSQL = "Insert Into SysEDIOpMain ("
        strInsertSQL &= "EDIType,"
        strInsertSQL &= "OPType,"
        strInsertSQL &= "MainID,"
        strInsertSQL &= "SubID,"
        strInsertSQL &= "OutKey1,"
        strInsertSQL &= "OutKey2,"
        strInsertSQL &= "OutKey3,"
        strInsertSQL &= "EDIResult,"
        strInsertSQL &= "EDIDate,"
        strInsertSQL &= "EDIPersonNo,"
        strInsertSQL &= "EDIErrMsg,"
        strInsertSQL &= "EDIOpNote,"
        strInsertSQL &= "ExecCount"
        strInsertSQL &= ") Values("
        strInsertSQL &= lEDIType & ","
        strInsertSQL &= lOPType & ","
        strInsertSQL &= lMainID & ","
        strInsertSQL &= lSubID & ","
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strOutKey1) & "',"
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strOutKey2) & "',"
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strOutKey3) & "',"
        strInsertSQL &= lEDIResult & ","
        strInsertSQL &= "'" & Format(dtEDIDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strEDIPersonNo) & "',"
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strEDIErrMsg) & "',"
        strInsertSQL &= "'" & G_objService.SB_FormatSQLString(strEDIOpNote) & "',"
        strInsertSQL &= lExecCount & ""
        strInsertSQL &= ")"
        GetInsertSQL = strInsertSQL
    End Function

    ''' <summary>
    ''' Resets to the defaults of a new record; -1 in the key, MainID and SubID fields marks them as
    ''' unset, and the status becomes ClearData so a later SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjStatus_ClearData
        lEDIOpMainID = -1
        lEDIType = 0
        lOPType = 0
        lMainID = -1
        lSubID = -1
        strOutKey1 = ""
        strOutKey2 = ""
        strOutKey3 = ""
        lEDIResult = 0
        ' The string literal is converted implicitly to a Date.
        dtEDIDate = "1900-01-01"
        strEDIPersonNo = ""
        strEDIErrMsg = ""
        strEDIOpNote = ""
        lExecCount = 0

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only DataOpen changes, to DataNew. A ClearData object stays ClearData while its fields are
    ''' being filled, so it is still inserted rather than updated.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStatus_ClearData
                'Nothing
            Case SysObjStatusConstants.ObjStatus_DataNew
                'Nothing
            Case SysObjStatusConstants.ObjStatus_DataOpen
                lObjStatus = SysObjStatusConstants.ObjStatus_DataNew
            Case SysObjStatusConstants.ObjStatus_Deleted
                'Nothing
        End Select
    End Sub
    ''' <summary>
    ''' Records one EDI result: it finds the main row for this EDI type, optionally updates it, and
    ''' always tries to add a history row; it returns True in every case except a failed reload of a
    ''' found row. Inside the method, lEDIResult refers to the parameter, which hides the field of
    ''' the same name.
    ''' </summary>
    Public Function MakeEDIResult(ByVal lMyEDIType As Integer, _
                                  ByVal bUpdateMain As Boolean, _
                                  ByVal lEDIResult As Integer, _
                                  ByVal strMyEDIErrMsg As String, _
                                  ByVal lMyMainID As Integer, _
                                  ByVal lMySubID As Integer, _
                                  ByVal strMyOutKey1 As String, _
                                  ByVal strMyEDI As String, _
                                  ByVal strMyNote As String) As Boolean
        ' Both helper objects are separate instances, so the fields of the object this method is
        ' called on are not changed; only its strErrorMsg is set when a load fails.
        Dim objEDIHis As New SysEDIOpHis
        objEDIHis.SetService(G_objService)

        Dim objEDIOpMain As New SysEDIOpMain
        objEDIOpMain.SetService(G_objService)
        Dim rsData As ADODB.Recordset

        Dim strSQL As String

        ' The error text is cut to its first 512 characters before it is stored in either the main
        ' or the history row.
        strMyEDIErrMsg = Left(strMyEDIErrMsg, 512)

        Dim lEDIOpMainResult As Integer
        strSQL = ""
        ' The lookup prefers MainID and falls back to OutKey1. For example, MainID 0 with OutKey1
        ' "A1" searches by OutKey1, while MainID 0 with an empty OutKey1 builds no query and goes
        ' straight to creating a new row.
        If lMyMainID > 0 Then
            strSQL = "Select EDIOpMainID,EDIResult From SysEDIOpMain Where EDIType=" & lMyEDIType & " And MainID=" & lMyMainID
        ElseIf strMyOutKey1.Length > 0 Then
            strSQL = "Select EDIOpMainID,EDIResult From SysEDIOpMain Where EDIType=" & lMyEDIType & " And OutKey1='" & G_objService.SB_FormatSQLString(strMyOutKey1) & "'"
        End If

        If strSQL.Length > 0 Then
            rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' When several rows match, only the first one returned is used.
            If Not rsData.EOF Then
                lEDIOpMainResult = G_objService.SB_MyVal(rsData.Fields("EDIResult").Value)
                Dim lFoundKey As Integer = G_objService.SB_MyVal(rsData.Fields("EDIOpMainID").Value)
                ' The recordset is closed here before the early returns below, because the found
                ' path never reaches the Close further down.
                rsData.Close()
                If Not objEDIOpMain.LoadFromDB(lFoundKey) Then
                    strErrorMsg = "装载数据错误!"
                    Return False
                End If

                ' A positive result marks the main row as done (EDIResult=1) and clears its error
                ' text; a zero or negative result leaves EDIResult unchanged and stores the error
                ' text instead. In both cases the main row is written only when bUpdateMain is
                ' set.
                If lEDIResult > 0 Then
                    If bUpdateMain Then
                        objEDIOpMain.EDIResult = 1
                        objEDIOpMain.EDIDate = Now
                        objEDIOpMain.EDIPersonNo = G_objService.LG_GetParaStr(101)
                        objEDIOpMain.EDIErrMsg = ""
                        ' The save result is not checked, so a failed update still leads to the
                        ' history row and a True return.
                        objEDIOpMain.SaveToDB()
                    End If
                    objEDIHis.EDIOpMainID = objEDIOpMain.EDIOpMainID
                    objEDIHis.HisResult = lEDIResult
                    objEDIHis.HisDate = Now
                    objEDIHis.HisPersonNo = G_objService.LG_GetParaStr(101)
                    objEDIHis.HisErrMsg = strMyEDIErrMsg
                    objEDIHis.HisKey1 = strMyOutKey1
                    objEDIHis.HisData = strMyEDI
                    objEDIHis.HisNote = strMyNote
                    objEDIHis.SaveToDB()
                Else
                    If bUpdateMain Then
                        objEDIOpMain.EDIDate = Now
                        objEDIOpMain.EDIPersonNo = G_objService.LG_GetParaStr(101)
                        objEDIOpMain.EDIErrMsg = strMyEDIErrMsg
                        objEDIOpMain.SaveToDB()
                    End If
                    objEDIHis.EDIOpMainID = objEDIOpMain.EDIOpMainID
                    objEDIHis.HisResult = lEDIResult
                    objEDIHis.HisDate = Now
                    objEDIHis.HisPersonNo = G_objService.LG_GetParaStr(101)
                    objEDIHis.HisErrMsg = strMyEDIErrMsg
                    objEDIHis.HisKey1 = strMyOutKey1
                    objEDIHis.HisData = strMyEDI
                    objEDIHis.HisNote = strMyNote
                    objEDIHis.SaveToDB()

                End If
                Return True
            End If
            ' Reached only when the query found no row; the recordset is closed before a new main
            ' row is built.
            rsData.Close()
        End If

        ' objEDIOpMain is still in ClearData status here (fresh, or cleared by a failed load is
        ' not possible on this path), so these setters leave the status unchanged and SaveToDB
        ' performs an INSERT. Unlike the update path, EDIResult stores the raw result value rather
        ' than 1.
        objEDIOpMain.OPType = 0
        objEDIOpMain.EDIType = lMyEDIType
        objEDIOpMain.MainID = lMyMainID
        objEDIOpMain.SubID = lMySubID
        objEDIOpMain.OutKey1 = strMyOutKey1
        objEDIOpMain.EDIResult = lEDIResult
        objEDIOpMain.EDIDate = Now
        objEDIOpMain.EDIPersonNo = G_objService.LG_GetParaStr(101)
        objEDIOpMain.EDIErrMsg = strMyEDIErrMsg
        ' The history row needs the new main key, so it is written only when the insert succeeded;
        ' the method returns True either way.
        If objEDIOpMain.SaveToDB() Then
            objEDIHis.EDIOpMainID = objEDIOpMain.EDIOpMainID
            objEDIHis.HisResult = lEDIResult
            objEDIHis.HisDate = Now
            objEDIHis.HisPersonNo = G_objService.LG_GetParaStr(101)
            objEDIHis.HisErrMsg = strMyEDIErrMsg
            objEDIHis.HisKey1 = strMyOutKey1
            objEDIHis.HisData = strMyEDI
            objEDIHis.HisNote = strMyNote
            objEDIHis.SaveToDB()
        End If
        Return True
    End Function
End Class
