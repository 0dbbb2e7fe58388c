' Maps one TsTenCode table row, keyed by the text TenCode and carrying CompanyName, onto an object
' that tracks whether it is new, edited or in step with the database. A caller hands over a
' connected service through SetService, then loads with LoadFromDB, edits the properties, and
' writes with SaveToDB, which picks INSERT or UPDATE from the status. Each setter that really
' changes a value goes through ChangeObjStatus, so a loaded object becomes an update. Failures
' give a False return plus text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Public Class TsTenCode
Inherits CalvoBex.SysBaseCargo
    
    '对象状态变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants   '对象状态
''' <summary>
''' Grows by appending in the error handlers and is cleared nowhere in this class, so it can hold
''' several messages at once.
''' </summary>
Private strErrorMsg As String   '错误讯息
    '属性变量
    Private strTenCode As String   'TenCode
Private strCompanyName As String   'CompanyName
    
    
    
    Public Sub New()
MyBase.New()
        Call Me.SetDefaultNew()
End Sub
    
    '设置服务缺省参数
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc   '数据库对象
            SetService = True
        Else
            SetService = False
        End If
    End Function
    
    '对象状态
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
            ErrorMessage = strErrorMsg  '最后一条错误讯息
        End Get
    End Property
    Public Property TenCode() As String
        Get
            TenCode = strTenCode
        End Get
        Set(ByVal Value As String)
            If strTenCode <> Value Then
                strTenCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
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
    ''' <summary>
    ''' The key falls back to the current TenCode, and with both empty the call returns False before
    ''' touching the database. On success the key becomes TenCode and the status NORMAL. On any
    ''' failure the handler clears the object to an empty NEW state, appends the current error text
    ''' and returns False, the value set before the database work.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        
        On Error GoTo L1
        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(strKey) Then
                strTenCode = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success, since every failure path jumps to L1 first.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL   '不管最后结果如何，先设置为 Common
        Exit Function
L1: 
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    
    ''' <summary>
    ''' Turns a stored row into a template for a new one: the data stays loaded but the status
    ''' becomes NEW, so SaveToDB will INSERT, and TenCode is kept as loaded. If the key is the
    ''' loaded, unedited row, no reload is done; otherwise LoadFromDB reads it, and a failed load
    ''' returns False with the object cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        
        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then
            Exit Function
        ElseIf strKey = strTenCode And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Return True
        ElseIf LoadFromDB(strKey) Then
            '将状态设置为更新（等于新增）
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' NORMAL counts as success with no SQL run; any other status, such as LOST, fails with a
    ''' status error. A successful write sets NORMAL, so a second call without edits runs nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        
        On Error GoTo L1
        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then '保存
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                    SaveToDB = True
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
        Return False
    End Function

    
    ''' <summary>
    ''' Removes the row for the given key or, with none given, for the current TenCode. After a
    ''' successful delete the object is cleared to an empty NEW state, even when the key named a
    ''' different row.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        
        On Error GoTo L1
        If strKey = "" Then strKey = strTenCode
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            strSQL = "Delete TsTenCode Where TenCode='" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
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
        Call ClearData()
        Exit Function
L1: 
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    
    ''' <summary>
    ''' Fills only CompanyName from the first matching row; the caller sets TenCode and the status.
    ''' An empty result returns False without touching fields, and on an error the recordset is
    ''' closed if it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        
        On Error GoTo L0
        Dim rrTemp As Recordset
        rrTemp = G_objService.DB_ExecSelectSQL("Select * From TsTenCode Where TenCode = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If rrTemp.EOF Then
            LoadDataFromDB = False
            rrTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strCompanyName = G_objService.SB_MyTrim(rrTemp.Fields("CompanyName").Value)
        rrTemp.Close()
        Exit Function
L0: 
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rrTemp Is Nothing AndAlso rrTemp.State <> ObjectStateEnum.adStateClosed Then rrTemp.Close()
        Return False
    End Function

    
    ''' <summary>
    ''' Text values go through SB_FormatSQLString inside single quotes; the row is picked by the
    ''' current TenCode.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TsTenCode Set "
        strSQL = strSQL & "CompanyName='" & G_objService.SB_FormatSQLString(strCompanyName) & "'"
        strSQL = strSQL & " Where TenCode='" & G_objService.SB_FormatSQLString(strTenCode) & "'"
        GetUpdateSQL = strSQL
    End Function

    
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into TsTenCode ("
        strSQL = strSQL & "TenCode,"
        strSQL = strSQL & "CompanyName"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTenCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyName) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets to a blank NEW object but leaves strErrorMsg as it is.
    ''' </summary>
    Public Sub ClearData()
        '清除对象数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
        strTenCode = ""
        strCompanyName = ""
    End Sub
    
    Private Sub SetDefaultNew()
        '设置对象的缺省值
        Call Me.ClearData()
    End Sub
    
    ''' <summary>
    ''' Only NORMAL moves, to UPDATE; NEW stays NEW so an edited unsaved object still inserts, and
    ''' UPDATE and LOST stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变对象状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_LOST
                '出错：不可能有状态的变更
        End Select
    End Sub
    
End Class
