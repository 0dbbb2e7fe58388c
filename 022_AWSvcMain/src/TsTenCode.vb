' Maps one row of the TsTenCode table, keyed by the TenCode string, onto an object that tracks
' whether it is new, loaded or modified. SetService stores the server object that every load, save
' and delete goes through. It accepts that object only when it reports a live connection, so it
' must be called first. Property setters move a loaded object to the modified state, and SaveToDB
' reads that state to choose between an INSERT, an UPDATE or no database work. Failures return
' False and leave text in ErrorMessage instead of raising.
Option Strict Off
Option Explicit On
Imports System
Imports CalvoBex
Public Class TsTenCode
    Inherits CalvoBex.SysBaseCargo

    '类变量定义
    Private lObjStatus As SysConst.SysObjStatusConstants              '对象状态
    Private strErrorMsg As String                           '结果错误信息

    Private strTenCode As String                       '编号
    Private strCompanyName As String                '公司名称

    ''' <summary>
    ''' Returns False and leaves the stored service unchanged when the passed server is not
    ''' connected.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' 类公开属性定义

    ' 对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Sets the status directly without calling ChangeObjStatus, so a caller can override
            ' which path SaveToDB takes.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ' 编号
    Public Property TenCode() As String
        Get
            TenCode = strTenCode
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the object modified, so reassigning the same code keeps a
            ' loaded object Loaded. Changing the code also changes the key that GetUpdateSQL
            ' targets.
            If strTenCode <> Value Then
                strTenCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ' 公司名称
    Public Property CompanyName() As String
        Get
            CompanyName = strCompanyName
        End Get
        Set(ByVal Value As String)
            If strCompanyName <> Value Then
                strCompanyName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 功能方法定义

    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        On Error GoTo EH_Err

        ' An omitted key falls back to the current code. If both are empty, the method returns
        ' False without touching fields, status or error text.
        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB writes the private field directly, so loading does not pass through
            ' ChangeObjStatus and cannot mark the object modified.
            If LoadDataFromDB(strKey) Then
                strTenCode = strKey
                LoadFromDB = True
            Else
                GoTo EH_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If
        ' Reached only on success, because every failure path jumps past it to EH_Err.
        lObjStatus = 1
        Exit Function

' Any failure, including a key with no matching row, clears all fields and resets status to New,
' so previously loaded data is lost. ErrorToString() appends the current runtime error message,
' which may be empty when the failure came from a missing row rather than an exception.
EH_Err:
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strTenCode And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded Then
            lObjStatus = 0
            CopyFromDB = True
        Else
            If LoadFromDB(strKey) = True Then
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        '对当前数据进行增加，更新，写入等操作
        'True：成功， False：失败

        Dim strSQL As String

        On Error GoTo EH_Err

        If (G_objService.DB_IsConnect = True) Then
            ' New inserts, Modifyed updates, Loaded counts as already saved and returns True with
            ' no database call, and any other status fails. Example: after LoadFromDB, setting
            ' CompanyName to a new value moves Loaded to Modifyed. The first SaveToDB then runs an
            ' UPDATE and returns to Loaded, and a second SaveToDB does nothing.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_New
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo EH_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo EH_Err
                    End If

                Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                    SaveToDB = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo EH_Err
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If

        Exit Function

' Unlike LoadFromDB, a failed save keeps the field values and status, so the call can be retried.
' The literal message set above is followed by any runtime error text.
EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        '删除当前关键字值对应的数据库数据，如果没有提供主关键字，则删除当前已加载的数据
        'True：成功， False：失败

        Dim strSQL As String

        On Error GoTo EH_Err

        ' Without an explicit key, the current code is deleted. An explicit key deletes that row
        ' but still clears this object's fields below.
        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If (G_objService.DB_IsConnect = True) Then
            strSQL = "Delete TsTenCode Where " + _
                            "TenCode='" & G_objService.SB_FormatSQLString(strKey) & "'"

            ' Success depends only on what DB_ExecUpdateSQL returns, not on whether a row with
            ' this code existed.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo EH_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo EH_Err
        End If

        ' Resets the fields to empty and the status to New after a successful delete.
        Call ClearData()
        Exit Function

EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        '按关键字检索数据，并填充类参数
        'True：成功， False：失败

        Dim rsTmp As ADODB.Recordset

        On Error GoTo EH_Err

        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsTenCode Where " + _
                               "TenCode = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)

        ' With no matching row, the method returns False without setting a message, and LoadFromDB
        ' treats that as a failure.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Only CompanyName is read from the row. The code itself comes from the key the caller
        ' passed.
        strCompanyName = G_objService.SB_MyTrim(rsTmp.Fields("CompanyName").Value)
        rsTmp.Close()

        Exit Function

EH_Err:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Closes the recordset only if it exists and is still open, so an exception from the query
        ' itself does not cause a second error here.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        '取得更新数据库记录的SQL语句

        Dim strTmpSQL As String

        strTmpSQL = "Update TsTenCode Set "
        ' String values are escaped with SB_FormatSQLString and wrapped in single quotes.
        strTmpSQL = strTmpSQL + "CompanyName='" & G_objService.SB_FormatSQLString(strCompanyName) & "'"


        ' The WHERE clause uses the current strTenCode. If TenCode was changed after loading, the
        ' update targets the row with the new code, not the loaded one.
        strTmpSQL = strTmpSQL + " Where " + _
                    "TenCode='" & G_objService.SB_FormatSQLString(strTenCode) & "'"
        GetUpdateSQL = strTmpSQL
    End Function

    Private Function GetInsertSQL() As String
        '取得新增数据库记录的SQL语句

        Dim strTmpSQL As String

        strTmpSQL = "Insert Into TsTenCode ("
        strTmpSQL = strTmpSQL + "TenCode,"
        strTmpSQL = strTmpSQL + "CompanyName"

        strTmpSQL = strTmpSQL + ") Values("
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strTenCode) & "',"
        strTmpSQL = strTmpSQL + "'" & G_objService.SB_FormatSQLString(strCompanyName) & "'"

        strTmpSQL = strTmpSQL + ")"
        GetInsertSQL = strTmpSQL
    End Function

    ''' <summary>
    ''' Does not reset strErrorMsg, so earlier error text survives a clear.
    ''' </summary>
    Public Sub ClearData()
        '将类数值全部清0

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_New


        strTenCode = ""
        strCompanyName = ""
    End Sub

    Private Sub SetDefaultNew()
        '修改为缺省新增方式

        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded changes, to Modifyed. New stays New, so an unsaved object is still inserted, and
    ''' Modifyed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '更新参数状态

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_New
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Loaded
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusConstants_Modifyed
            Case SysConst.SysObjStatusConstants.SysObjStatusConstants_Deleted
        End Select
    End Sub

    ''' <summary>
    ''' Each new instance starts with empty fields and status New.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

End Class
