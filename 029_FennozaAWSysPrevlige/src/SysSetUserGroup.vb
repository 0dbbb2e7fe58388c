' Maps a SysSetUserGroup row, keyed by SetUserGroupID, that pairs a user group number with an
' employee number. It uses the same lifecycle driven by lObjStatus: setters mark the object
' Modified, SaveToDB inserts or updates according to that status, and failures return False with
' text appended to ErrorMessage. Before removing the row, Delete runs SubMakeDefPrv. That method
' follows the row to its employee and to the employee's privilege record, calls MakeDefPrv on the
' record and saves it.
Option Strict Off
Option Explicit On 

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex
Imports Microsoft.VisualBasic

Public Class SysSetUserGroup
    Inherits SysBaseCargo

#Region "实体属性定义"
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key. It is -1 after ClearData or CopyFromDB, so a LoadFromDB or Delete with no argument
    ''' on a cleared object stops at the negative-key check.
    ''' </summary>
    Private lSetUserGroupID As Integer
    Private strUserGroupNo As String
    Private strEmployeeNo As String
#End Region
    Public Sub New()
        MyBase.New()

        '设置缺省值
        Call SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "实体公有属性定义"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
    ''' Setting the key does not call ChangeObjStatus, so a key change alone never marks the object
    ''' Modified.
    ''' </summary>
    Public Property SetUserGroupID() As Integer
        Get
            SetUserGroupID = lSetUserGroupID
        End Get
        Set(ByVal Value As Integer)
            lSetUserGroupID = Value
        End Set
    End Property

    Public Property UserGroupNo() As String
        Get
            UserGroupNo = strUserGroupNo
        End Get
        Set(ByVal Value As String)
            ' Assigns and marks the object Modified only when the value differs, so reassigning a
            ' loaded value leaves the status Nothing.
            If strUserGroupNo <> Value Then
                strUserGroupNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeNo() As String
        Get
            EmployeeNo = strEmployeeNo
        End Get
        Set(ByVal Value As String)
            If strEmployeeNo <> Value Then
                strEmployeeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' On success the status becomes Nothing. On failure ClearData resets the fields and sets the
    ''' status to New, which discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadFromDB_Err

        If lKey < 0 Then lKey = lSetUserGroupID
        ' With the cleared key of -1 this returns False and leaves ErrorMessage unchanged.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If Not LoadDataFromDB(lKey) Then GoTo LoadFromDB_Err
            ' LoadDataFromDB does not read the ID column, so the key is taken from lKey here.
            lSetUserGroupID = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
        Exit Function

LoadFromDB_Err:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lSetUserGroupID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lSetUserGroupID And lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing Then
            lSetUserGroupID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then

            lSetUserGroupID = -1

            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo SaveToDB_Err

        SaveToDB = False
        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The returned ID becomes the key, and only a value above 0 counts as success.
                    lSetUserGroupID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSetUserGroupID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.SysObjStatus_Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.SysObjStatus_Nothing
                    SaveToDB = True
                ' ReadOnly and any unknown state end here as failures.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function

SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo Delete_Err

        If lKey < 0 Then lKey = lSetUserGroupID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' This must run while the row still exists, because SubMakeDefPrv reads the row to
            ' find the employee. Its result is ignored, so the delete goes ahead even if that step
            ' fails.
            Call SubMakeDefPrv(lKey)
            strSQL = "Delete From SysSetUserGroup Where SetUserGroupID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        ' Reached only after a successful delete; it sets the key to -1 and the status to New.
        Call ClearData(False)

        Exit Function

Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Returns False without a message when no row matches. Only the two text columns are read, and
    ''' the recordset is closed on every path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoRS As Recordset
        Dim strSQL As String

        On Error GoTo LoadDataFromDB_Error

        strSQL = "Select * From SysSetUserGroup Where SetUserGroupID = " & lKey
        adoRS = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoRS.EOF Then
            LoadDataFromDB = False
            adoRS.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        strUserGroupNo = G_objService.SB_MyTrim(adoRS.Fields("UserGroupNo").Value)
        strEmployeeNo = G_objService.SB_MyTrim(adoRS.Fields("EmployeeNo").Value)
        adoRS.Close()

        Exit Function

LoadDataFromDB_Error:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not adoRS Is Nothing AndAlso adoRS.State <> ObjectStateEnum.adStateClosed Then adoRS.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Both values are quoted and passed through SB_FormatSQLString. For example, group G1,
    ''' employee E9 and key 3 give Update SysSetUserGroup Set UserGroupNo='G1',EmployeeNo='E9' Where
    ''' SetUserGroupID=3.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysSetUserGroup Set "
        strSQL = strSQL & "UserGroupNo='" & G_objService.SB_FormatSQLString(strUserGroupNo) & "',"
        strSQL = strSQL & "EmployeeNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "'"
        strSQL = strSQL & " Where SetUserGroupID=" & lSetUserGroupID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out; SaveToDB reads the new key back through DB_GetInsertID.
        strSQL = "Insert Into SysSetUserGroup ("
        strSQL = strSQL & "UserGroupNo,"
        strSQL = strSQL & "EmployeeNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserGroupNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' The key becomes -1 here, so methods called without a key treat a cleared object as having
    ''' none.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysObjStatus_New

        lSetUserGroupID = -1
        strUserGroupNo = ""
        strEmployeeNo = ""

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Nothing moves to Modified, so a New object is still inserted and editing does not
    ''' change ReadOnly.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New

            Case SysObjStatusConstants.SysObjStatus_Modified

            Case SysObjStatusConstants.SysObjStatus_Nothing
                lObjStatus = SysObjStatusConstants.SysObjStatus_Modified
            Case SysObjStatusConstants.SysObjStatus_ReadOnly

        End Select
    End Sub

    ''' <summary>
    ''' Uses a separate instance, so this object's fields and status are untouched, and the
    ''' parameter hides the field of the same name. It returns False only when the row cannot be
    ''' loaded. A missing employee or privilege record still returns True, and the result of the
    ''' privilege SaveToDB is not checked.
    ''' </summary>
    Private Function SubMakeDefPrv(ByVal lSetUserGroupID As Integer) As Boolean
        Dim objSysSetUserGroup As SysSetUserGroup
        objSysSetUserGroup = New SysSetUserGroup()
        objSysSetUserGroup.SetService(G_objService)
        If Not objSysSetUserGroup.LoadFromDB(lSetUserGroupID) Then
            Return False
        End If
        Dim objEmp As MTEmployee
        objEmp = New MTEmployee()
        objEmp.SetService(G_objService)
        ' The employee is looked up by the row's EmployeeNo text, and the employee's PreviligeID
        ' then selects the privilege record.
        If objEmp.LoadFromDB(objSysSetUserGroup.EmployeeNo) Then
            Dim objPrevilige As SysPrevilige
            objPrevilige = New SysPrevilige()
            objPrevilige.SetService(G_objService)
            If objPrevilige.LoadFromDB(objEmp.PreviligeID) Then
                objPrevilige.MakeDefPrv()
                objPrevilige.SaveToDB()
            End If
        End If
        Return True
    End Function
End Class
