' Holds one row of the MTCustomDoc table in private fields and moves it to and from the database
' through the shared g_objService object. A status field tracks the object's life cycle: ClearData
' resets it to just-new, LoadFromDB marks it read-from-DB, and a property setter that really
' changes a value turns a read object into modified-after-read. SaveToDB uses that status to
' choose between INSERT, UPDATE or no write at all. Every database method goes through
' g_objService, and failures are reported by a False return plus text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class MTCustomDoc
    Inherits SysBaseCargo
    ''' <summary>
    ''' Life-cycle status that SaveToDB reads to pick insert, update or no-op; ChangeObjStatus and
    ''' the load, copy, save and delete paths move it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append ErrorToString() to whatever text is already here, and ClearData does
    ''' not reset it, so text from earlier failures stays in front of newer text.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Row key: every SELECT, UPDATE and DELETE built here filters on it, and SaveToDB generates it
    ''' when it is empty on insert.
    ''' </summary>
    Private strCustomDocNo As String '自定义单据编号
    Private strCustomDocNameC As String '自定义单据中文名
    Private strCustomDocNameE As String '自定义单据英文名
    Private strRemberCode As String '助记符
    Private lValidFlag As Int32 '有效标志0-无效1-有效
    Private lDeleteFlag As Int32 '删除标志0-未删除1-删除缺省0
    Private strNote As String '备注
    Private lSubLevel As Int32 '下属级数
    Private strFatherNo As String '上属编码
    Private strStandarCode As String '标准码
    Private strSectionNo As String '科室经费类别编码
    Private strDepartmentNo As String '分支机构编码
    ''' <summary>
    ''' ClearData resets it to 1900-01-01, and both SQL builders write it as yyyy-MM-dd HH:mm:ss
    ''' text.
    ''' </summary>
    Private dtMakingDate As DateTime '制单日期
    Private strMakingPersonNo As String '制单人编码
    Private strClassNo As String '归属分类编码
    Private lCustomDocType As Int32 '自定义单据类型总账/日报表等
    ''' <summary>
    ''' Assigns the shared service only when it reports a live connection; on False the previous
    ''' g_objService is left in place and later calls keep using it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            g_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Sub New()
        MyBase.New()
        ' A new object starts cleared with status just-new, so its first SaveToDB takes the insert
        ' path.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The setter stores the status directly without going through ChangeObjStatus, so a caller can
    ''' force SaveToDB onto the insert, update or no-op path.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Changing the key does not call ChangeObjStatus; GetUpdateSQL uses this field in its WHERE
    ''' clause, so after a key change an UPDATE targets the row with the new number.
    ''' </summary>
    Public Property CustomDocNo() As String
        Get
            CustomDocNo = strCustomDocNo
        End Get
        Set(ByVal Value As String)
            strCustomDocNo = Value
        End Set
    End Property
    ''' <summary>
    ''' This setter and the ones below store the value and call ChangeObjStatus only when it
    ''' differs, so assigning an equal value leaves a read-from-DB object unmodified and SaveToDB
    ''' writes nothing for it.
    ''' </summary>
    Public Property CustomDocNameC() As String
        Get
            CustomDocNameC = strCustomDocNameC
        End Get
        Set(ByVal Value As String)
            If (strCustomDocNameC <> Value) Then
                strCustomDocNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomDocNameE() As String
        Get
            CustomDocNameE = strCustomDocNameE
        End Get
        Set(ByVal Value As String)
            If (strCustomDocNameE <> Value) Then
                strCustomDocNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If (strRemberCode <> Value) Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If (lValidFlag <> Value) Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeleteFlag() As Int32
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Int32)
            If (lDeleteFlag <> Value) Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If (strNote <> Value) Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubLevel() As Int32
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Int32)
            If (lSubLevel <> Value) Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If (strFatherNo <> Value) Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If (strStandarCode <> Value) Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If (strSectionNo <> Value) Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If (strDepartmentNo <> Value) Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            If (dtMakingDate <> Value) Then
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
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If (strClassNo <> Value) Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomDocType() As Int32
        Get
            CustomDocType = lCustomDocType
        End Get
        Set(ByVal Value As Int32)
            If (lCustomDocType <> Value) Then
                lCustomDocType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Falls back to the current key when none is given and returns False without a query if both
    ''' are empty. On success the fields hold the row and the status is read-from-DB; on any
    ''' failure, including a missing row, ClearData wipes the object, key included, before the error
    ''' text is appended.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo LoadFromDB_err
        Dim lRet As Boolean
        If strKey = "" Then
            strKey = strCustomDocNo
        End If
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If
        lRet = False
        If g_objService.DB_IsConnect Then
            If Me.LoadDataFromDB(strKey) Then
                strCustomDocNo = strKey
                lRet = True
            Else
                GoTo LoadFromDB_err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_err
        End If
        ' Reached only on success, because each failure branch jumps to the handler first.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB
        LoadFromDB = lRet
        Exit Function
LoadFromDB_err:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row: once the status is just-new, the next
    ''' SaveToDB takes the insert path. If the key is the one already loaded and unmodified, the
    ''' database is skipped and only the status flips; otherwise the row is reloaded through
    ''' LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim lRet As Boolean
        lRet = (strKey = "")
        If lRet Then strKey = strCustomDocNo
        lRet = (strKey = "")
        If lRet Then
            CopyFromDB = False
            Exit Function
        End If
        ' A modified-after-read object does not match here, so its pending edits are overwritten
        ' by the reload below.
        lRet = ((strKey = strCustomDocNo) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB))
        If lRet Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
            CopyFromDB = True
            Exit Function
        End If
        lRet = Me.LoadFromDB(strKey)
        If lRet Then
            ' The key stays the loaded one, so SaveToDB's duplicate check refuses the insert
            ' unless the caller first sets CustomDocNo to a new value, or to empty text to draw a
            ' generated number.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Writes according to status: just-new inserts, modified-after-read updates, read-from-DB
    ''' returns True with no SQL, and any other status fails. After a successful insert or update
    ''' the status goes back to read-from-DB, so two SaveToDB calls in a row write once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveToDB_Err
        Dim lRet As Boolean
        Dim strSQLCode As String
        If g_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
                    ' An empty key is filled by the service's numbering call, built from the
                    ' maintain field names for the custom-doc number and company number; the
                    ' number stays in the field even if the insert later fails.
                    If strCustomDocNo.Length = 0 Then
                        strCustomDocNo = g_objService.SB_GetNextIndex(g_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MAINTAIN_TYPE_CUSTOMDOC_NO, 0), g_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MAINTAIN_TYPE_COMPANY_NO, 1), "", "001")
                    End If
                    ' Checked before the insert so a duplicate key gets its own message instead of
                    ' a database error.
                    If CheckKeyExist(strCustomDocNo) Then
                        lRet = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        SaveToDB = lRet
                        Exit Function
                    End If
                    ' An empty class number is filled from service parameter 106 before the INSERT
                    ' text is built, so the written value and the field agree.
                    If strClassNo.Length = 0 Then
                        strClassNo = g_objService.LG_GetParaStr(106)
                    End If
                    strSQLCode = GetInsertSQL()
                    If g_objService.DB_ExecUpdateSQL(strSQLCode, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB
                        lRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If
                ' Only the columns listed in GetUpdateSQL change; the key appears only in its
                ' WHERE clause.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_MODIFY_AFTER_READ
                    strSQLCode = GetUpdateSQL()
                    If g_objService.DB_ExecUpdateSQL(strSQLCode, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB
                        lRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                ' An unmodified loaded object has nothing to write and counts as success.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB
                    lRet = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        SaveToDB = lRet
        Exit Function
SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current one, and asks for a number
    ''' when both are empty. On success ClearData blanks the object to just-new even if the deleted
    ''' key was not the loaded one; on failure the fields are left as they were.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim lRet As Boolean
        Dim strSQLCode As String
        strSQLCode = ""
        On Error GoTo Delete_err
        If strKey.Length = 0 Then strKey = strCustomDocNo
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        lRet = False
        If g_objService.DB_IsConnect Then
            strSQLCode = strSQLCode & "Delete MTCustomDoc Where CustomDocNo= '" & g_objService.SB_FormatSQLString(strKey) & "'"
            If g_objService.DB_ExecUpdateSQL(strSQLCode, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
                lRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_err
            End If
            lRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_err
        End If
        ' Runs only after a successful delete; it also sets the status to just-new again, which
        ' repeats the assignment made above.
        Call ClearData()
        Delete = lRet
        Exit Function
Delete_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Fills every field from the row matching the key and closes the recordset on each exit. A
    ''' missing row returns False with no error text and leaves the fields as they were, after which
    ''' LoadFromDB clears them. Text columns pass through SB_MyTrim, integers through SB_MyVal and
    ''' the date through DB_MyDate. The status is not touched here; the caller sets it.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo LoadDataFromDB_err
        Dim lRet As Boolean
        Dim objTemp As ADODB.Recordset
        objTemp = g_objService.DB_ExecSelectSQL("Select * From MTCustomDoc Where CustomDocNo= '" & g_objService.SB_FormatSQLString(strKey) & "'", False)
        If objTemp.EOF Then
            lRet = False
            LoadDataFromDB = False
            objTemp.Close()
            Exit Function
        End If
        lRet = True
        strCustomDocNo = strKey
        strCustomDocNameC = g_objService.SB_MyTrim(objTemp.Fields("CustomDocNameC").Value)
        strCustomDocNameE = g_objService.SB_MyTrim(objTemp.Fields("CustomDocNameE").Value)
        strRemberCode = g_objService.SB_MyTrim(objTemp.Fields("RemberCode").Value)
        lValidFlag = g_objService.SB_MyVal(objTemp.Fields("ValidFlag").Value)
        lDeleteFlag = g_objService.SB_MyVal(objTemp.Fields("DeleteFlag").Value)
        strNote = g_objService.SB_MyTrim(objTemp.Fields("Note").Value)
        lSubLevel = g_objService.SB_MyVal(objTemp.Fields("SubLevel").Value)
        strFatherNo = g_objService.SB_MyTrim(objTemp.Fields("FatherNo").Value)
        strStandarCode = g_objService.SB_MyTrim(objTemp.Fields("StandarCode").Value)
        strSectionNo = g_objService.SB_MyTrim(objTemp.Fields("SectionNo").Value)
        strDepartmentNo = g_objService.SB_MyTrim(objTemp.Fields("DepartmentNo").Value)
        dtMakingDate = g_objService.DB_MyDate(objTemp.Fields("MakingDate").Value)
        strMakingPersonNo = g_objService.SB_MyTrim(objTemp.Fields("MakingPersonNo").Value)
        strClassNo = g_objService.SB_MyTrim(objTemp.Fields("ClassNo").Value)
        lCustomDocType = g_objService.SB_MyVal(objTemp.Fields("CustomDocType").Value)
        LoadDataFromDB = lRet
        objTemp.Close()
        Exit Function
LoadDataFromDB_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Closes the recordset only if it exists and is still open, because the failure may come
        ' before or after the query returned.
        If Not objTemp Is Nothing AndAlso objTemp.State = ADODB.ObjectStateEnum.adStateOpen Then objTemp.Close()
    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites all non-key columns from the fields and filters on the
    ''' current CustomDocNo. Text goes in quotes after SB_FormatSQLString, integers are appended
    ''' unquoted, and the date is formatted text. Example: ValidFlag 1, CustomDocType 0 and key A01
    ''' end the statement with ValidFlag=1, …, CustomDocType=0 Where CustomDocNo='A01'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQLCode As String
        strSQLCode = "Update MTCustomDoc Set "
        strSQLCode = strSQLCode & "CustomDocNameC='" & g_objService.SB_FormatSQLString(strCustomDocNameC) & "',"
        strSQLCode = strSQLCode & "CustomDocNameE='" & g_objService.SB_FormatSQLString(strCustomDocNameE) & "',"
        strSQLCode = strSQLCode & "RemberCode='" & g_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQLCode = strSQLCode & "ValidFlag=" & lValidFlag & ","
        strSQLCode = strSQLCode & "DeleteFlag=" & lDeleteFlag & ","
        strSQLCode = strSQLCode & "Note='" & g_objService.SB_FormatSQLString(strNote) & "',"
        strSQLCode = strSQLCode & "SubLevel=" & lSubLevel & ","
        strSQLCode = strSQLCode & "FatherNo='" & g_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQLCode = strSQLCode & "StandarCode='" & g_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQLCode = strSQLCode & "SectionNo='" & g_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQLCode = strSQLCode & "DepartmentNo='" & g_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' Gives 24-hour text; a cleared object writes 1900-01-01 00:00:00.
        strSQLCode = strSQLCode & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLCode = strSQLCode & "MakingPersonNo='" & g_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQLCode = strSQLCode & "ClassNo='" & g_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQLCode = strSQLCode & "CustomDocType=" & lCustomDocType & ""
        strSQLCode = strSQLCode & " Where CustomDocNo='" & g_objService.SB_FormatSQLString(strCustomDocNo) & "'"
        GetUpdateSQL = strSQLCode
    End Function
    ''' <summary>
    ''' Lists sixteen columns and then sixteen values in the same order; both lists must be changed
    ''' together when a column is added or moved, or values land in the wrong columns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQLCode As String
        strSQLCode = "Insert Into MTCustomDoc ("
        strSQLCode = strSQLCode & "CustomDocNo,"
        strSQLCode = strSQLCode & "CustomDocNameC,"
        strSQLCode = strSQLCode & "CustomDocNameE,"
        strSQLCode = strSQLCode & "RemberCode,"
        strSQLCode = strSQLCode & "ValidFlag,"
        strSQLCode = strSQLCode & "DeleteFlag,"
        strSQLCode = strSQLCode & "Note,"
        strSQLCode = strSQLCode & "SubLevel,"
        strSQLCode = strSQLCode & "FatherNo,"
        strSQLCode = strSQLCode & "StandarCode,"
        strSQLCode = strSQLCode & "SectionNo,"
        strSQLCode = strSQLCode & "DepartmentNo,"
        strSQLCode = strSQLCode & "MakingDate,"
        strSQLCode = strSQLCode & "MakingPersonNo,"
        strSQLCode = strSQLCode & "ClassNo,"
        strSQLCode = strSQLCode & "CustomDocType"
        strSQLCode = strSQLCode & ") Values("
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strCustomDocNo) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strCustomDocNameC) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strCustomDocNameE) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQLCode = strSQLCode & lValidFlag & ","
        strSQLCode = strSQLCode & lDeleteFlag & ","
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strNote) & "',"
        strSQLCode = strSQLCode & lSubLevel & ","
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQLCode = strSQLCode & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQLCode = strSQLCode & "'" & g_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQLCode = strSQLCode & lCustomDocType & ""
        strSQLCode = strSQLCode & ")"
        GetInsertSQL = strSQLCode
    End Function
    ''' <summary>
    ''' Resets every data field to empty text, zero or 1900-01-01 and the status to just-new; the
    ''' error message is kept.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
        strCustomDocNo = ""
        strCustomDocNameC = ""
        strCustomDocNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strClassNo = ""
        lCustomDocType = 0
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a read-from-DB object changes state, becoming modified-after-read; a just-new object
    ''' stays new so it is still inserted, and modified or not-exist objects keep their status.
    ''' Example: after LoadFromDB, setting Note to a new text gives modified-after-read, and
    ''' SaveToDB then runs an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_JUST_NEW
                'Nothing...
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_MODIFY_AFTER_READ
                'Nothing...
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_READ_FROM_DB
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_MODIFY_AFTER_READ
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_STATUS_NOT_EXIST
                'Nothing...
        End Select
    End Sub
    ''' <summary>
    ''' Queries only the key column and reports whether any row matched. It has no error handler of
    ''' its own, so a query failure goes to the caller's handler, which is SaveToDB's here.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objTemp As ADODB.Recordset
        objTemp = g_objService.DB_ExecSelectSQL("Select CustomDocNo From MTCustomDoc Where CustomDocNo='" & g_objService.SB_FormatSQLString(strNo) & "'", False)
        If objTemp.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        objTemp.Close()
    End Function

End Class
