Option Strict Off
Option Explicit On
Imports CalvoBex
Imports ADODB

''' <summary>
''' Holds one BCMTCodeType row in private fields and moves it between memory and the database
''' through G_objService. The lObjStatus value decides whether SaveToDB inserts, updates or does
''' nothing.
''' </summary>
Public Class BCMTCodeType
    Inherits SysBaseCargo
    ''' <summary>
    ''' Edit state: NEW means the next save inserts, DIRTY means it updates, and CLEAN means memory
    ''' matches the last load or save. Internally it is written only by ClearData, ChangeObjStatus
    ''' and the database methods.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Fixed messages overwrite this field, and the error handlers append ErrorToString output to
    ''' it. No method clears it on success, so it can still hold text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Database key. -1 marks an object with no row, as ClearData sets it. LoadFromDB, CopyFromDB
    ''' and Delete fall back to this key when called without one.
    ''' </summary>
    Private lCodeTypeID As Integer
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private strCodeNameC As String
    Private strCodeNameE As String
    Private strCodeVersion As String
    Private strCodeIndex As String
    Private lCodeCount As Integer
    Private strCodeBegin As String
    Private strCodeDescribe As String
    Private strCodeNote As String
    Private strCodeValue As String
    Private lCodeType As Integer
    Private strBelongIdx As String
    Private strBelongVal As String

    ''' <summary>
    ''' Starts as an empty NEW object with key -1, so a first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports a live connection. When it returns False,
    ''' G_objService is left as it was. Every database method below goes through G_objService.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Callers can force any status here. For example, setting DIRTY on a NEW object makes the next
    ''' SaveToDB run an update instead of an insert.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key alone
    ''' leaves a CLEAN object CLEAN, so SaveToDB writes nothing. On a DIRTY object, the update's
    ''' Where clause uses the new key.
    ''' </summary>
    Public Property CodeTypeID() As Integer
        Get
            CodeTypeID = lCodeTypeID
        End Get
        Set(ByVal Value As Integer)
            lCodeTypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each data setter works the same way. An equal value exits early, so the status stays as it
    ''' is. Otherwise the field is stored and ChangeObjStatus turns CLEAN into DIRTY. For example,
    ''' renaming CodeNameC from "A" to "B" on a loaded object makes the next SaveToDB run an update.
    ''' </summary>
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CodeNameC() As String
        Get
            CodeNameC = strCodeNameC
        End Get
        Set(ByVal Value As String)
            If strCodeNameC = Value Then Exit Property
            strCodeNameC = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CodeNameE() As String
        Get
            CodeNameE = strCodeNameE
        End Get
        Set(ByVal Value As String)
            If strCodeNameE = Value Then Exit Property
            strCodeNameE = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CodeVersion() As String
        Get
            CodeVersion = strCodeVersion
        End Get
        Set(ByVal Value As String)
            If strCodeVersion = Value Then Exit Property
            strCodeVersion = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeIndex() As String
        Get
            CodeIndex = strCodeIndex
        End Get
        Set(ByVal Value As String)
            If strCodeIndex = Value Then Exit Property
            strCodeIndex = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeCount() As Integer
        Get
            CodeCount = lCodeCount
        End Get
        Set(ByVal Value As Integer)
            If lCodeCount = Value Then Exit Property
            lCodeCount = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeBegin() As String
        Get
            CodeBegin = strCodeBegin
        End Get
        Set(ByVal Value As String)
            If strCodeBegin = Value Then Exit Property
            strCodeBegin = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeDescribe() As String
        Get
            CodeDescribe = strCodeDescribe
        End Get
        Set(ByVal Value As String)
            If strCodeDescribe = Value Then Exit Property
            strCodeDescribe = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeNote() As String
        Get
            CodeNote = strCodeNote
        End Get
        Set(ByVal Value As String)
            If strCodeNote = Value Then Exit Property
            strCodeNote = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeValue() As String
        Get
            CodeValue = strCodeValue
        End Get
        Set(ByVal Value As String)
            If strCodeValue = Value Then Exit Property
            strCodeValue = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property CodeType() As Integer
        Get
            CodeType = lCodeType
        End Get
        Set(ByVal Value As Integer)
            If lCodeType = Value Then Exit Property
            lCodeType = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property BelongIdx() As String
        Get
            BelongIdx = strBelongIdx
        End Get
        Set(ByVal Value As String)
            If strBelongIdx = Value Then Exit Property
            strBelongIdx = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property BelongVal() As String
        Get
            BelongVal = strBelongVal
        End Get
        Set(ByVal Value As String)
            If strBelongVal = Value Then Exit Property
            strBelongVal = Value
            Call ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Reads the row for lKey, or for the current CodeTypeID when no key is given, and marks the
    ''' object CLEAN. Any failure, including a missing row, wipes the object back to an empty NEW
    ''' state.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lCodeTypeID
        ' A negative key leaves here returning the default False, without touching the fields or
        ' the error text.
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes straight into the private fields and bypasses the setters, so
            ' loading itself never marks the object DIRTY.
            If LoadDataFromDB(lKey) Then
                lCodeTypeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only after a successful load. The status is set last so the freshly read values
        ' count as saved.
        lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN
        Exit Function
L1:
        ' ClearData resets the key to -1 and the status to NEW, so after a failed load the object
        ' holds none of its earlier data.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy. The fields come from the database but the status is
    ''' NEW, so the next SaveToDB inserts a new row and replaces lCodeTypeID with the key returned
    ''' by the insert.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCodeTypeID
        If lKey < 0 Then Exit Function

        ' Shortcut for when this object already holds the same row unchanged: there is no reload,
        ' only the switch to NEW. lCodeTypeID is -1 until SaveToDB sets the inserted key.
        If lKey = lCodeTypeID And lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN Then
            lCodeTypeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
            CopyFromDB = True
            Exit Function
        End If
        CopyFromDB = LoadFromDB(lKey)
        If Not CopyFromDB Then Exit Function

        ' Dropping the key makes the copy look like an object that has never been stored.
        lCodeTypeID = -1
        lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
        CopyFromDB = True
    End Function

    ''' <summary>
    ''' Writes the object according to its status and leaves it CLEAN on success. It returns False
    ''' with strErrorMsg set when there is no connection, when the status is MIRROR or unknown, or
    ''' when the database call reports failure.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The key is taken from DB_GetInsertID's return value, since CodeTypeID is not
                    ' part of the insert column list.
                    lCodeTypeID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A result of 0 or below counts as failure. In that case lCodeTypeID keeps the
                    ' returned value and the status stays NEW.
                    If lCodeTypeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_DIRTY
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no statement is sent and the
                ' call still succeeds.
                Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN
                    SaveToDB = True
                ' Any other status, such as MIRROR, is not saved.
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
    ''' Deletes the row for lKey, or for this object's own key when none is given. On success it
    ''' clears this object, even when the deleted row was a different one.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If lKey < 0 Then lKey = lCodeTypeID

        ' With no key argument and an object that was never stored, there is nothing to delete.
        ' This path returns without going to L1, so no ErrorToString text is added.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is written as a plain number; for example, key 12 gives "Delete From
            ' BCMTCodeType Where CodeTypeID= 12".
            strSQL = "Delete From BCMTCodeType Where CodeTypeID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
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

        ' After a successful delete, the fields are emptied and the key is set to -1. A later
        ' SaveToDB would therefore insert a blank row rather than update the deleted one.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Runs the select and copies the first row of the result into the fields. It returns False on
    ''' an empty result without setting any message, leaving LoadFromDB to report the failure.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        On Error GoTo L0
        rsData = G_objService.DB_ExecSelectSQL("Select * From BCMTCodeType Where CodeTypeID = " & CStr(lKey), False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Numeric columns pass through the service's SB_MyVal and text columns through SB_MyTrim
        ' before they are stored.
        lCodeTypeID = G_objService.SB_MyVal(rsData.Fields("CodeTypeID").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        strCodeNameC = G_objService.SB_MyTrim(rsData.Fields("CodeNameC").Value)
        strCodeNameE = G_objService.SB_MyTrim(rsData.Fields("CodeNameE").Value)
        strCodeVersion = G_objService.SB_MyTrim(rsData.Fields("CodeVersion").Value)
        strCodeIndex = G_objService.SB_MyTrim(rsData.Fields("CodeIndex").Value)
        lCodeCount = G_objService.SB_MyVal(rsData.Fields("CodeCount").Value)
        strCodeBegin = G_objService.SB_MyTrim(rsData.Fields("CodeBegin").Value)
        strCodeDescribe = G_objService.SB_MyTrim(rsData.Fields("CodeDescribe").Value)
        strCodeNote = G_objService.SB_MyTrim(rsData.Fields("CodeNote").Value)
        strCodeValue = G_objService.SB_MyTrim(rsData.Fields("CodeValue").Value)
        lCodeType = G_objService.SB_MyVal(rsData.Fields("CodeType").Value)
        strBelongIdx = G_objService.SB_MyTrim(rsData.Fields("BelongIdx").Value)
        strBelongVal = G_objService.SB_MyTrim(rsData.Fields("BelongVal").Value)
        rsData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing Then
            If (rsData.State And ObjectStateEnum.adStateOpen) <> 0 Then rsData.Close()
        End If
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one Update covering every data column. Text values are quoted after
    ''' SB_FormatSQLString, and integers go in unquoted through CStr; for example, ValidFlag 1
    ''' becomes "ValidFlag=1,".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update BCMTCodeType Set "
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "CodeNameC='" & G_objService.SB_FormatSQLString(strCodeNameC) & "',"
        strSQL = strSQL & "CodeNameE='" & G_objService.SB_FormatSQLString(strCodeNameE) & "',"
        strSQL = strSQL & "CodeVersion='" & G_objService.SB_FormatSQLString(strCodeVersion) & "',"
        strSQL = strSQL & "CodeIndex='" & G_objService.SB_FormatSQLString(strCodeIndex) & "',"
        strSQL = strSQL & "CodeCount=" & CStr(lCodeCount) & ","
        strSQL = strSQL & "CodeBegin='" & G_objService.SB_FormatSQLString(strCodeBegin) & "',"
        strSQL = strSQL & "CodeDescribe='" & G_objService.SB_FormatSQLString(strCodeDescribe) & "',"
        strSQL = strSQL & "CodeNote='" & G_objService.SB_FormatSQLString(strCodeNote) & "',"
        strSQL = strSQL & "CodeValue='" & G_objService.SB_FormatSQLString(strCodeValue) & "',"
        strSQL = strSQL & "CodeType=" & CStr(lCodeType) & ","
        strSQL = strSQL & "BelongIdx='" & G_objService.SB_FormatSQLString(strBelongIdx) & "',"
        strSQL = strSQL & "BelongVal='" & G_objService.SB_FormatSQLString(strBelongVal) & "'"
        ' The row is chosen by the current lCodeTypeID; for example, key 7 ends the statement with
        ' " Where CodeTypeID=7".
        strSQL = strSQL & " Where CodeTypeID=" & CStr(lCodeTypeID)
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds the Insert for all data columns except CodeTypeID. The column list and the Values
    ''' list must stay in the same order, because values are matched by position.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into BCMTCodeType ("
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "CodeNameC,"
        strSQL = strSQL & "CodeNameE,"
        strSQL = strSQL & "CodeVersion,"
        strSQL = strSQL & "CodeIndex,"
        strSQL = strSQL & "CodeCount,"
        strSQL = strSQL & "CodeBegin,"
        strSQL = strSQL & "CodeDescribe,"
        strSQL = strSQL & "CodeNote,"
        strSQL = strSQL & "CodeValue,"
        strSQL = strSQL & "CodeType,"
        strSQL = strSQL & "BelongIdx,"
        strSQL = strSQL & "BelongVal"
        strSQL = strSQL & ") Values("
        ' Quoting follows the Update builder: text through SB_FormatSQLString inside single
        ' quotes, integers bare through CStr.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeVersion) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeIndex) & "',"
        strSQL = strSQL & CStr(lCodeCount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeBegin) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeDescribe) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeValue) & "',"
        strSQL = strSQL & CStr(lCodeType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBelongIdx) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBelongVal) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to empty text or 0, the key to -1 and the status to NEW. The constructor,
    ''' a failed LoadFromDB and a successful Delete all end up here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
        lCodeTypeID = -1
        strRemberCode = ""
        lValidFlag = 0
        strCodeNameC = ""
        strCodeNameE = ""
        strCodeVersion = ""
        strCodeIndex = ""
        lCodeCount = 0
        strCodeBegin = ""
        strCodeDescribe = ""
        strCodeNote = ""
        strCodeValue = ""
        lCodeType = 0
        strBelongIdx = ""
        strBelongVal = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Called by every data setter after a real change; only CLEAN moves to DIRTY.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' A NEW object stays NEW, so edits made before its first save still lead to an insert.
            Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_NEW
            Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_DIRTY
            Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_CLEAN
                lObjStatus = SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_DIRTY
            ' MIRROR objects keep their status, which SaveToDB then refuses to save.
            Case SysConst.SysObjStatusConstants.SYS_CARGO_STATUS_MIRROR
        End Select
    End Sub
End Class
