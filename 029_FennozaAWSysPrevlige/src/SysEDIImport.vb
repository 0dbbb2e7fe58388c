' Maps one SysEDIImport row onto an object that tracks its own persistence state. The row holds
' type and status codes, a file name and path, making and import dates with person numbers and
' notes, an import flag, an error description and an ImpDataID. The object starts at OBJ_NEW,
' becomes OBJ_READ after a successful load or save, and turns OBJ_EDIT when a data property
' changes while OBJ_READ. SaveToDB uses that state to run the INSERT from GetInsertSQL or the
' UPDATE from GetUpdateSQL, and Delete removes a row by key. All database work goes through
' G_objService, which must hold a connected server, for example set by SetService, before any of
' these calls.
Imports CalvoBex.SysConst
Imports ADODB

Public Class SysEDIImport
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state, read by SaveToDB to choose between insert, update or no query. The data
    ''' setters move it from OBJ_READ to OBJ_EDIT through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text. The error paths append to it rather than replace it, and nothing here clears
    ''' it, so it can hold messages from several failed calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, where -1 means the object has not been saved. A successful insert replaces it with
    ''' the ID from DB_GetInsertID.
    ''' </summary>
    Private lEDIImportID As Integer
    Private lEDIType As Integer
    Private lEDIStatus As Integer
    Private strEDIFileName As String
    Private strEDIFilePath As String
    ''' <summary>
    ''' Both dates default to 1900-01-01 through ClearData and are always written to the table, so
    ''' an unset date is saved as that value.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strEDINote As String
    Private lImportFlag As Integer
    Private dtImportDate As Date
    Private strImportPersonNo As String
    Private strImportNote As String
    ''' <summary>
    ''' A stored column that is saved like any other field. It is separate from strErrorMsg, which
    ''' only holds this object's own call failures.
    ''' </summary>
    Private strErrorDesc As String
    ''' <summary>
    ''' Defaults to -1 and is written as the number -1 when never set.
    ''' </summary>
    Private lImpDataID As Integer

    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Accepts the server only when it reports a live connection. On False the earlier G_objService
    ''' is kept.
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
    ''' A direct assignment here skips ChangeObjStatus, so a caller can set OBJ_EDIT or OBJ_NEW by
    ''' hand to force an update or an insert.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the data setters, this one does not call ChangeObjStatus, so a key change alone does
    ''' not mark the object for saving. The new key is still used by GetUpdateSQL, Delete and
    ''' LoadFromDB.
    ''' </summary>
    Public Property EDIImportID() As Integer
        Get
            Return lEDIImportID
        End Get
        Set(ByVal Value As Integer)
            lEDIImportID = Value
        End Set
    End Property
    Public Property EDIType() As Integer
        Get
            Return lEDIType
        End Get
        Set(ByVal Value As Integer)
            If lEDIType = Value Then Exit Property
            lEDIType = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EDIStatus() As Integer
        Get
            Return lEDIStatus
        End Get
        Set(ByVal Value As Integer)
            If lEDIStatus = Value Then Exit Property
            lEDIStatus = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EDIFileName() As String
        Get
            Return strEDIFileName
        End Get
        Set(ByVal Value As String)
            If strEDIFileName = Value Then Exit Property
            strEDIFileName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EDIFilePath() As String
        Get
            Return strEDIFilePath
        End Get
        Set(ByVal Value As String)
            If strEDIFilePath = Value Then Exit Property
            strEDIFilePath = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared with =, so only a different date or time marks the object as
            ' edited. Assigning the same moment again changes nothing.
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property EDINote() As String
        Get
            Return strEDINote
        End Get
        Set(ByVal Value As String)
            If strEDINote = Value Then Exit Property
            strEDINote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImportFlag() As Integer
        Get
            Return lImportFlag
        End Get
        Set(ByVal Value As Integer)
            If lImportFlag = Value Then Exit Property
            lImportFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImportDate() As Date
        Get
            Return dtImportDate
        End Get
        Set(ByVal Value As Date)
            If dtImportDate = Value Then Exit Property
            dtImportDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImportPersonNo() As String
        Get
            Return strImportPersonNo
        End Get
        Set(ByVal Value As String)
            If strImportPersonNo = Value Then Exit Property
            strImportPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImportNote() As String
        Get
            Return strImportNote
        End Get
        Set(ByVal Value As String)
            If strImportNote = Value Then Exit Property
            strImportNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ErrorDesc() As String
        Get
            Return strErrorDesc
        End Get
        Set(ByVal Value As String)
            If strErrorDesc = Value Then Exit Property
            strErrorDesc = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ImpDataID() As Integer
        Get
            Return lImpDataID
        End Get
        Set(ByVal Value As Integer)
            If lImpDataID = Value Then Exit Property
            lImpDataID = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Reads the row for lKey, or for the current EDIImportID when lKey is omitted or negative. If
    ''' both are negative it returns False with no message and no state change. On success every
    ''' field holds the row and the status is OBJ_READ. On any failure ClearData runs, so a failed
    ''' load leaves a blank OBJ_NEW object, not the previous data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lEDIImportID
        If lKey < 0 Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row jumps to the handler without setting a message of its own, so only
            ' ErrorToString output is appended.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lEDIImportID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.OBJ_READ
        Exit Function
L1:
        ClearData(False)
        strErrorMsg &= ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Makes an unsaved duplicate of a stored row by clearing the key to -1 and setting OBJ_NEW, so
    ''' the next SaveToDB inserts another row. For example, after LoadFromDB(12), CopyFromDB(12)
    ''' skips the database because the key matches and the state is OBJ_READ. CopyFromDB(15) first
    ''' loads row 15 and fails if it cannot.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lEDIImportID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lEDIImportID And lObjStatus = SysObjStatusConstants.OBJ_READ Then
            lEDIImportID = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lEDIImportID = -1
            lObjStatus = SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' OBJ_NEW runs the insert and keeps the returned ID, OBJ_EDIT runs the update, and OBJ_READ
    ''' succeeds without a query. Any other state sets an error. On failure the status is unchanged,
    ''' so the same call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.OBJ_NEW
                    strSQL = GetInsertSQL()
                    ' The returned value is stored before it is checked, so after a failed insert
                    ' lEDIImportID holds zero or a negative number rather than -1.
                    lEDIImportID = G_objService.DB_GetInsertID(strSQL, False)
                    If lEDIImportID > 0 Then
                        lObjStatus = SysObjStatusConstants.OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_EDIT
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.OBJ_READ
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.OBJ_READ
                    SaveToDB = True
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
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Removes the row for lKey, or for the current key when lKey is omitted or negative. A
    ''' negative key sets a message and stops before any database call. On success ClearData wipes
    ''' this object even when lKey named some other row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lEDIImportID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From SysEDIImport Where EDIImportID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below also sets OBJ_NEW and resets the fields, so the deleted record
                ' can only be saved again by setting its data anew.
                lObjStatus = SysObjStatusConstants.OBJ_NEW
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
        ClearData(False)
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Copies each column of the matching row into its field: numbers through SB_MyVal, text
    ''' through SB_MyTrim and dates through DB_MyDate. With no matching row it returns False, closes
    ''' the recordset and leaves the fields as they were.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        On Error GoTo L0
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysEDIImport Where EDIImportID = " & lKey, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lEDIImportID = G_objService.SB_MyVal(rsData.Fields("EDIImportID").Value)
        lEDIType = G_objService.SB_MyVal(rsData.Fields("EDIType").Value)
        lEDIStatus = G_objService.SB_MyVal(rsData.Fields("EDIStatus").Value)
        strEDIFileName = G_objService.SB_MyTrim(rsData.Fields("EDIFileName").Value)
        strEDIFilePath = G_objService.SB_MyTrim(rsData.Fields("EDIFilePath").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strEDINote = G_objService.SB_MyTrim(rsData.Fields("EDINote").Value)
        lImportFlag = G_objService.SB_MyVal(rsData.Fields("ImportFlag").Value)
        dtImportDate = G_objService.DB_MyDate(rsData.Fields("ImportDate").Value)
        strImportPersonNo = G_objService.SB_MyTrim(rsData.Fields("ImportPersonNo").Value)
        strImportNote = G_objService.SB_MyTrim(rsData.Fields("ImportNote").Value)
        strErrorDesc = G_objService.SB_MyTrim(rsData.Fields("ErrorDesc").Value)
        lImpDataID = G_objService.SB_MyVal(rsData.Fields("ImpDataID").Value)
        rsData.Close()
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        ' The recordset is closed only when it exists and is still open, because the select may
        ' have failed before returning one.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        LoadDataFromDB = False
    End Function
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SysEDIImport Set "
        strSQL &= "EDIType=" & lEDIType & ","
        strSQL &= "EDIStatus=" & lEDIStatus & ","
        ' Text values go through SB_FormatSQLString and are then wrapped in single quotes.
        strSQL &= "EDIFileName='" & G_objService.SB_FormatSQLString(strEDIFileName) & "',"
        strSQL &= "EDIFilePath='" & G_objService.SB_FormatSQLString(strEDIFilePath) & "',"
        ' The format always uses 24-hour time, so 3:05 PM on 1 March 2024 becomes '2024-03-01
        ' 15:05:00', and the cleared default becomes '1900-01-01 00:00:00'.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "EDINote='" & G_objService.SB_FormatSQLString(strEDINote) & "',"
        strSQL &= "ImportFlag=" & lImportFlag & ","
        strSQL &= "ImportDate='" & Format(dtImportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ImportPersonNo='" & G_objService.SB_FormatSQLString(strImportPersonNo) & "',"
        strSQL &= "ImportNote='" & G_objService.SB_FormatSQLString(strImportNote) & "',"
        strSQL &= "ErrorDesc='" & G_objService.SB_FormatSQLString(strErrorDesc) & "',"
        ' The last value has no trailing comma. The empty string appended after it adds nothing to
        ' the statement.
        strSQL &= "ImpDataID=" & lImpDataID & ""
        ' The update is keyed on the current EDIImportID, so that field must still match the
        ' loaded row when an OBJ_EDIT object is saved.
        strSQL &= " Where EDIImportID=" & lEDIImportID
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' EDIImportID is left out of the column list because the database assigns it, and SaveToDB
        ' reads it back through DB_GetInsertID. The thirteen column names and the thirteen values
        ' below must stay in matching order.
        strSQL = "Insert Into SysEDIImport ("
        strSQL &= "EDIType,"
        strSQL &= "EDIStatus,"
        strSQL &= "EDIFileName,"
        strSQL &= "EDIFilePath,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "EDINote,"
        strSQL &= "ImportFlag,"
        strSQL &= "ImportDate,"
        strSQL &= "ImportPersonNo,"
        strSQL &= "ImportNote,"
        strSQL &= "ErrorDesc,"
        strSQL &= "ImpDataID"
        strSQL &= ") Values("
        strSQL &= lEDIType & ","
        strSQL &= lEDIStatus & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strEDIFileName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strEDIFilePath) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strEDINote) & "',"
        strSQL &= lImportFlag & ","
        strSQL &= "'" & Format(dtImportDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strImportPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strImportNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strErrorDesc) & "',"
        strSQL &= lImpDataID & ""
        strSQL &= ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Returns every field to its new-record default and the status to OBJ_NEW. Codes and the flag
    ''' become 0, the two IDs -1, text empty and dates 1900-01-01. The error message is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJ_NEW
        lEDIImportID = -1
        lEDIType = 0
        lEDIStatus = 0
        strEDIFileName = ""
        strEDIFilePath = ""
        ' A string is assigned to a Date here, so Visual Basic converts it implicitly to midnight
        ' on that day.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strEDINote = ""
        lImportFlag = 0
        dtImportDate = "1900-01-01"
        strImportPersonNo = ""
        strImportNote = ""
        strErrorDesc = ""
        lImpDataID = -1
    End Sub
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    ''' <summary>
    ''' Only OBJ_READ is changed, to OBJ_EDIT. OBJ_NEW stays new so the record is still inserted,
    ''' and OBJ_EDIT and OBJ_DELETE are kept as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_NEW
            Case SysObjStatusConstants.OBJ_EDIT
            Case SysObjStatusConstants.OBJ_READ
                lObjStatus = SysObjStatusConstants.OBJ_EDIT
            Case SysObjStatusConstants.OBJ_DELETE
        End Select
    End Sub
End Class
