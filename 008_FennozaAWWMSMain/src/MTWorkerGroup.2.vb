' Holds one MTWorkerGroup table row in private fields and reads, inserts, updates and deletes it
' through the service object that SetService stores. lObjStatus decides what SaveToDB does.
' Construction, ClearData and Delete leave the status New. A successful load or save leaves it
' Saved, and most property setters turn Saved into Changed. So a typical flow is SetService, then
' LoadFromDB or property assignments, then SaveToDB. Failures return False and leave text in
' ErrorMessage instead of raising to the caller. Option Strict Off lets the implicit
' string-to-Date assignment in ClearData compile.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Public Class MTWorkerGroup
    Inherits SysBaseCargo

    '/******************************************************************************/
    '/*                   对象基本内置属性的数据结构                               */
    '/******************************************************************************/

    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    '/******************************************************************************/
    '/*                             对象属于性的数据结构                           */
    '/******************************************************************************/

    Dim strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. Every SQL statement in this class filters or inserts on it. If it is
    ''' empty when a New object is saved, a number is generated.
    ''' </summary>
    Dim strWorkerGroupNo As String
    Dim strWorkerGroupNameC As String
    Dim strRemberCode As String
    Dim strWorkerGroupNameE As String
    Dim lValidFlag As Integer
    Dim lDeleteFlag As Integer
    Dim strNote As String
    Dim lSubLevel As Integer
    Dim strFatherNo As String
    Dim strStandarCode As String
    Dim strDepartmentNo As String
    Dim strSectionNo As String
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim strClassNo As String

    Public Sub New()
        MyBase.New()

        ' Routes through ClearData so a new instance starts New, with empty strings, zero flags
        ' and the 1900-01-01 date.
        Call SetDefaultNew()
    End Sub

    '/******************************************************************************/
    '/*                           对象基础函数                                     */
    '/******************************************************************************/

    '数据库服务函数联结函数
    Public Function SetService(objSvc As SysServer) As Boolean
        ' A service that is not connected is rejected and the previously stored G_objService stays
        ' in place.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Lets a caller force a state, for example setting Changed on a loaded object so that
            ' SaveToDB issues an UPDATE.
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

    '/******************************************************************************/
    '/*                           对象基类属性函数                             */
    '/******************************************************************************/

    Public Property WorkerGroupNo() As String
        Get
            WorkerGroupNo = strWorkerGroupNo
        End Get
        Set(ByVal Value As String)
            strWorkerGroupNo = Value
        End Set
    End Property

    Public Property WorkerGroupNameC() As String
        Get
            WorkerGroupNameC = strWorkerGroupNameC
        End Get
        Set(ByVal Value As String)
            ' Setters compare before assigning so that an unchanged value does not mark the object
            ' dirty. For example, on a Saved object, assigning "A" over "A" keeps it Saved, while
            ' assigning "B" makes it Changed.
            If strWorkerGroupNameC <> Value Then
                strWorkerGroupNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkerGroupNameE() As String
        Get
            WorkerGroupNameE = strWorkerGroupNameE
        End Get
        Set(ByVal Value As String)
            If strWorkerGroupNameE <> Value Then
                strWorkerGroupNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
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
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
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
            If strFatherNo <> Value Then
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
            If strStandarCode <> Value Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date values go through the same compare-then-mark rule, so re-assigning the loaded
            ' MakingDate does not trigger an UPDATE.
            If dtMakingDate <> Value Then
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
            If strMakingPersonNo <> Value Then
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
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '/******************************************************************************/
    '/*                           数据库操作函数                                   */
    '/******************************************************************************/

    '载入函数
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error jumps to L1, which wipes the object. A failed load therefore never
        ' leaves a half-filled record.
        On Error GoTo L1

        ' An empty argument falls back to the current key. If both are empty, the method returns
        ' False without touching fields, status or the error text.
        If strKey = "" Then strKey = strWorkerGroupNo

        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both when no row matches and when it hits an error.
            ' Either way, control goes to L1, so a missing key leaves a blank New object.
            If Not LoadDataFromDB(strKey) Then
                GoTo L1
            End If
            strWorkerGroupNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Saved is set only after a successful load, so later setter changes mark the object
        ' Changed and SaveToDB issues an UPDATE.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved
        Exit Function
L1:
        ' ClearData also resets lObjStatus to New, discarding whatever state the object had before
        ' the load attempt.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString
        LoadFromDB = False
        Exit Function
    End Function

    '拷贝函数
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Turns a stored row into a template for a new record by setting the status to New while
        ' keeping every field, including the key. Saving it then fails on the existing-key check
        ' unless WorkerGroupNo is first set to another value or to "" to get a generated number.
        If strKey = "" Then strKey = strWorkerGroupNo

        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strWorkerGroupNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
            CopyFromDB = True
        Else
            If LoadFromDB(strKey) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    '保存函数
    Public Function SaveToDB() As Boolean
        ' Errors from any call below, including CheckKeyExist and the SQL helpers, land in L2.
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
                    ' With an empty key, a number is generated from SB_GetNextIndex using the two
                    ' maintain field names for the worker group type (indexes 0 and 1). The
                    ' generated key stays in the field after the save.
                    If strWorkerGroupNo.Length = 0 Then
                        strWorkerGroupNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.System_Maintain_Worker_Group, 0), G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.System_Maintain_Worker_Group, 1), "", "001")
                    End If

                    ' The duplicate check also runs on generated keys, so an insert never
                    ' overwrites an existing row.
                    If CheckKeyExist(strWorkerGroupNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If

                    ' An empty ClassNo is filled from system parameter string 106 before the
                    ' INSERT is built, and that value stays in the field afterwards.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    Dim strInsertSQL As String
                    strInsertSQL = GetInsertSQL()

                    ' Status becomes Saved only when the statement succeeds. On failure the object
                    ' stays New, so a later call retries the INSERT.
                    If G_objService.DB_ExecUpdateSQL(strInsertSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' Changed objects rewrite all columns of the row whose key is the current
                ' strWorkerGroupNo.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
                    Dim strUpdateSQL As String
                    strUpdateSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strUpdateSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing is pending, so this counts as success without any database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved
                    SaveToDB = True
                ' Any other status, such as Deleted, is refused. ChangeObjStatus never moves an
                ' object out of Deleted.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
' Unlike L1 in LoadFromDB, this handler does not clear data, so the caller keeps the fields and
' status for a retry.
L2:
        strErrorMsg = strErrorMsg & ErrorToString
        SaveToDB = False
        Exit Function
    End Function

    '删除函数
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String = ""
        On Error GoTo L1

        If strKey = "" Then strKey = strWorkerGroupNo

        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' Every string value embedded in quotes in this class passes through
            ' SB_FormatSQLString first.
            strSQL = "Delete From MTWorkerGroup Where WorkerGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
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

        ' Reached only after a successful DELETE, so the object returns to a blank New state.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString
        Delete = False
        Exit Function
    End Function

    '/******************************************************************************/
    '/*                           内部函数                             */
    '/******************************************************************************/

    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Fills every field from the single matching row. SB_MyTrim, SB_MyVal and DB_MyDate
        ' convert the raw column values. It does not change lObjStatus; the caller sets the
        ' status. It returns False with fields untouched when the query returns no row.
        On Error GoTo L0

        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select * From MTWorkerGroup Where WorkerGroupNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' EOF right after opening means no row has this key. The recordset is closed before
        ' returning.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' The key is taken from the argument, not from the column, so the field holds exactly the
        ' string that was searched for.
        strWorkerGroupNo = strKey
        strWorkerGroupNameC = G_objService.SB_MyTrim(rsData.Fields("WorkerGroupNameC").Value)
        strRemberCode = G_objService.SB_MyTrim(rsData.Fields("RemberCode").Value)
        strWorkerGroupNameE = G_objService.SB_MyTrim(rsData.Fields("WorkerGroupNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsData.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsData.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsData.Fields("StandarCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        rsData.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString
        ' rsData is Nothing when the SELECT itself failed, so it is closed only if it exists and
        ' is still open.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every non-key column, not just the edited ones. For example,
    ''' it produces Update MTWorkerGroup Set WorkerGroupNameC='…',…,ClassNo='…' Where
    ''' WorkerGroupNo='G01'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strResult As String

        strResult = "Update MTWorkerGroup Set "
        strResult = strResult & "WorkerGroupNameC='" & G_objService.SB_FormatSQLString(strWorkerGroupNameC) & "',"
        strResult = strResult & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strResult = strResult & "WorkerGroupNameE='" & G_objService.SB_FormatSQLString(strWorkerGroupNameE) & "',"
        ' Integer fields are concatenated without quotes. With ValidFlag 1, for example, this adds
        ' ValidFlag=1.
        strResult = strResult & "ValidFlag=" & lValidFlag & ","
        strResult = strResult & "DeleteFlag=" & lDeleteFlag & ","
        strResult = strResult & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strResult = strResult & "SubLevel=" & lSubLevel & ","
        strResult = strResult & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strResult = strResult & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strResult = strResult & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strResult = strResult & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The date is written as text in a fixed pattern. The ClearData default, for example,
        ' becomes '1900-01-01 00:00:00'.
        strResult = strResult & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strResult = strResult & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "'"

        strResult = strResult & " Where WorkerGroupNo='" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "'"

        GetUpdateSQL = strResult
    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same 15 entries in the same order. A new
    ''' column needs matching edits here, in GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strResult As String

        strResult = "Insert Into MTWorkerGroup ("

        strResult = strResult & "WorkerGroupNo,"
        strResult = strResult & "WorkerGroupNameC,"
        strResult = strResult & "RemberCode,"
        strResult = strResult & "WorkerGroupNameE,"
        strResult = strResult & "ValidFlag,"
        strResult = strResult & "DeleteFlag,"
        strResult = strResult & "Note,"
        strResult = strResult & "SubLevel,"
        strResult = strResult & "FatherNo,"
        strResult = strResult & "StandarCode,"
        strResult = strResult & "DepartmentNo,"
        strResult = strResult & "SectionNo,"
        strResult = strResult & "MakingDate,"
        strResult = strResult & "MakingPersonNo,"
        strResult = strResult & "ClassNo"
        strResult = strResult & ") Values("

        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNameC) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strWorkerGroupNameE) & "',"
        ' Numeric flags and SubLevel go in unquoted, matching how GetUpdateSQL writes them.
        strResult = strResult & lValidFlag & ","
        strResult = strResult & lDeleteFlag & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strResult = strResult & lSubLevel & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strResult = strResult & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strClassNo) & "'"
        strResult = strResult & ")"

        GetInsertSQL = strResult
    End Function

    ''' <summary>
    ''' Public reset, used by the constructor, by a failed LoadFromDB and by a successful Delete. It
    ''' always leaves the object New with empty values.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew

        strWorkerGroupNo = ""
        strWorkerGroupNameC = ""
        strRemberCode = ""
        strWorkerGroupNameE = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strDepartmentNo = ""
        strSectionNo = ""
        ' The string literal is converted implicitly to midnight on 1 January 1900, which then
        ' serves as the stored default MakingDate.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strClassNo = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved moves to Changed. A New object stays New, so edits made before the first save
    ''' still produce an INSERT. Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when a row with this key exists. There is no local handler, so a query error
    ''' propagates to SaveToDB's L2.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select WorkerGroupNo From MTWorkerGroup Where WorkerGroupNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

        If rsData.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsData.Close()
    End Function

End Class
