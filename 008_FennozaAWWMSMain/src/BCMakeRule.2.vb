' Holds one row of the BCMakeRule table in memory and moves it to and from the database through
' the inherited G_objService connection. A status field controls saving. The constructor and
' ClearData set NewDataStatus, a successful LoadFromDB sets EditStatus, and a property setter that
' changes a value turns EditStatus into UpdateStatus. SaveToDB then picks INSERT, UPDATE or no
' write from that status. The database methods need a connected service, which SetService stores.
' They report failure by returning False and appending text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports ADODB

Public Class BCMakeRule
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Current persistence state. SaveToDB reads it to choose INSERT, UPDATE or no write.
    ''' LoadFromDB, CopyFromDB, Delete, ClearData and ChangeObjStatus all rewrite it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Code sets a message before jumping to a handler, and the handler appends the runtime error
    ''' text. ClearData and the other methods never empty it, so text from an earlier failed call
    ''' can still be present after a later one.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means the object has no stored row. LoadFromDB sets it from the row, SaveToDB
    ''' sets it from the id the insert returns, and CopyFromDB and ClearData reset it to -1.
    ''' </summary>
    Private lBCMakeRuleID As Integer '自增字段
    Private strMakeCargoNo As String '货物编号
    Private strMakeStyle1 As String '编码风格1
    Private strMakeStyle2 As String '编码风格2
    Private strExampleCode As String '示范编码
    Private strMakeType1No As String '编码类型1
    Private strMakeType2No As String '编码类型2
    Private strMakeType3No As String '编码类型3
    Private strMakeType4No As String '编码类型4
    Private strMakeType5No As String '编码类型5
    Private strMakeType6No As String '编码类型6
    Private strMakeType7No As String '编码类型7
    Private strMakeType8No As String '编码类型8
    Private strMakeType9No As String '编码类型9
    Private strMakeNote As String '说明
    Private dtMakingDate As Date '编码调整日期
    Private strMakingPersonNo As String '编码调整人员

    ''' <summary>
    ''' ClearData runs first, so a fresh object starts in NewDataStatus with ID -1, empty strings
    ''' and the 1900-01-01 date.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. Otherwise the previous
    ''' G_objService stays in place and the call returns False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            Me.G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter assigns without going through ChangeObjStatus. A caller can therefore force a
    ''' state, for example UpdateStatus to make SaveToDB issue an UPDATE for an unchanged object.
    ''' </summary>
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
    ''' Unlike the data properties, this setter does not call ChangeObjStatus, so changing only the
    ''' key leaves an EditStatus object unmarked and SaveToDB writes nothing. GetUpdateSQL builds
    ''' its WHERE clause from this value, so changing it retargets the next UPDATE.
    ''' </summary>
    Public Property BCMakeRuleID() As Integer
        Get
            BCMakeRuleID = lBCMakeRuleID
        End Get
        Set(ByVal Value As Integer)
            lBCMakeRuleID = Value
        End Set
    End Property
    ''' <summary>
    ''' Every data setter below follows the same rule. It writes and calls ChangeObjStatus only when
    ''' the new value differs, so assigning an equal value leaves an EditStatus object unchanged and
    ''' SaveToDB skips the write.
    ''' </summary>
    Public Property MakeCargoNo() As String
        Get
            MakeCargoNo = strMakeCargoNo
        End Get
        Set(ByVal Value As String)
            If strMakeCargoNo <> Value Then
                strMakeCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeStyle1() As String
        Get
            MakeStyle1 = strMakeStyle1
        End Get
        Set(ByVal Value As String)
            If strMakeStyle1 <> Value Then
                strMakeStyle1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeStyle2() As String
        Get
            MakeStyle2 = strMakeStyle2
        End Get
        Set(ByVal Value As String)
            If strMakeStyle2 <> Value Then
                strMakeStyle2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExampleCode() As String
        Get
            ExampleCode = strExampleCode
        End Get
        Set(ByVal Value As String)
            If strExampleCode <> Value Then
                strExampleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType1No() As String
        Get
            MakeType1No = strMakeType1No
        End Get
        Set(ByVal Value As String)
            If strMakeType1No <> Value Then
                strMakeType1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType2No() As String
        Get
            MakeType2No = strMakeType2No
        End Get
        Set(ByVal Value As String)
            If strMakeType2No <> Value Then
                strMakeType2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType3No() As String
        Get
            MakeType3No = strMakeType3No
        End Get
        Set(ByVal Value As String)
            If strMakeType3No <> Value Then
                strMakeType3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType4No() As String
        Get
            MakeType4No = strMakeType4No
        End Get
        Set(ByVal Value As String)
            If strMakeType4No <> Value Then
                strMakeType4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType5No() As String
        Get
            MakeType5No = strMakeType5No
        End Get
        Set(ByVal Value As String)
            If strMakeType5No <> Value Then
                strMakeType5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType6No() As String
        Get
            MakeType6No = strMakeType6No
        End Get
        Set(ByVal Value As String)
            If strMakeType6No <> Value Then
                strMakeType6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType7No() As String
        Get
            MakeType7No = strMakeType7No
        End Get
        Set(ByVal Value As String)
            If strMakeType7No <> Value Then
                strMakeType7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType8No() As String
        Get
            MakeType8No = strMakeType8No
        End Get
        Set(ByVal Value As String)
            If strMakeType8No <> Value Then
                strMakeType8No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeType9No() As String
        Get
            MakeType9No = strMakeType9No
        End Get
        Set(ByVal Value As String)
            If strMakeType9No <> Value Then
                strMakeType9No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakeNote() As String
        Get
            MakeNote = strMakeNote
        End Get
        Set(ByVal Value As String)
            If strMakeNote <> Value Then
                strMakeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The value is compared as a Date. A cleared or new object holds 1900-01-01, and both SQL
    ''' builders write that value like any other date.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means "use the current ID". If that is also negative, as on a new object, the
    ''' function exits with False and adds no message. On success the status becomes EditStatus. On
    ''' any failure, including a missing row, the handler clears the whole object, so data held
    ''' before the call is lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then
            lKey = lBCMakeRuleID
        End If

        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False

        ' The status line after this If is reached only on success, because every failure branch
        ' jumps to ErrorHandle.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = False Then
                GoTo ErrorHandle
            End If
            lBCMakeRuleID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = SysObjStatusConstants.EditStatus
        Exit Function

ErrorHandle:
        ' Clearing here leaves the object in NewDataStatus with ID -1, so a later SaveToDB inserts
        ' an empty row instead of updating the old one.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function
    ''' <summary>
    ''' Turns the object into an unsaved duplicate: ID -1 and NewDataStatus, so the next SaveToDB
    ''' inserts a new row with the same field values. A key other than the current one always loads
    ''' that row first. For example, CopyFromDB(9) on an object holding row 5 loads row 9 and then
    ''' detaches it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lBCMakeRuleID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' The loaded, unedited record is already in memory, so it is reused without a reload. The
        ' ID is set to -1 until the insert path in SaveToDB sets the new one. An edited object
        ' (UpdateStatus) takes the reload below instead and loses its edits.
        If (lKey = lBCMakeRuleID) And (lObjStatus = SysObjStatusConstants.EditStatus) Then
            lBCMakeRuleID = -1
            lObjStatus = SysObjStatusConstants.NewDataStatus
            CopyFromDB = True
            Exit Function
        End If

        ' LoadFromDB sets EditStatus on success, and the next two lines overwrite it. On failure
        ' LoadFromDB has already cleared the object, and ErrorMessage holds the reason.
        If LoadFromDB(lKey) Then
            lBCMakeRuleID = -1
            lObjStatus = SysObjStatusConstants.NewDataStatus
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function
    ''' <summary>
    ''' INSERT for NewDataStatus and UPDATE for UpdateStatus. Both return the object to EditStatus
    ''' on success. EditStatus means nothing changed, so True is returned without touching the
    ''' database. DeleteStatus or any other value is reported as a status error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect() Then
            Dim strSql As String
            Select Case lObjStatus
                Case SysObjStatusConstants.NewDataStatus
                    strSql = GetInsertSQL()
                    ' Any id of 0 or below counts as a failed insert. That value stays in
                    ' lBCMakeRuleID and the status stays NewDataStatus, so calling SaveToDB again
                    ' attempts another insert.
                    lBCMakeRuleID = G_objService.DB_GetInsertID(strSql, False)
                    If lBCMakeRuleID > 0 Then
                        lObjStatus = SysObjStatusConstants.EditStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.UpdateStatus
                    strSql = GetUpdateSQL()
                    ' A False result from the service is treated like a raised error. Status stays
                    ' UpdateStatus, so the same update can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.EditStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.EditStatus
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row for lKey, or for the current ID when no key is given. On success the object
    ''' is cleared even if lKey named a different row. Delete(3) on an object holding row 5 removes
    ''' row 3 from the table and also empties this object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then
            lKey = lBCMakeRuleID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSql As String
            strSql = "Delete From BCMakeRule Where BCMakeRuleID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysObjStatusConstants.NewDataStatus '因为可以再用一个关键字保存该对象
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Runs only after a successful delete. Every failure path jumps past it, so on failure the
        ' in-memory fields are kept.
        Call ClearData(False)
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Copies the first matching row into every field, including the ID. An empty result returns
    ''' False without setting a message, so LoadFromDB's handler appends only the runtime error
    ''' text. The key is an Integer, so it is concatenated into the SQL without quotes.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle

        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select * From BCMakeRule Where BCMakeRuleID = " & lKey, False)
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lBCMakeRuleID = CInt(G_objService.SB_MyVal(rs.Fields("BCMakeRuleID").Value))
        strMakeCargoNo = G_objService.SB_MyTrim(rs.Fields("MakeCargoNo").Value)
        strMakeStyle1 = G_objService.SB_MyTrim(rs.Fields("MakeStyle1").Value)
        strMakeStyle2 = G_objService.SB_MyTrim(rs.Fields("MakeStyle2").Value)
        strExampleCode = G_objService.SB_MyTrim(rs.Fields("ExampleCode").Value)
        strMakeType1No = G_objService.SB_MyTrim(rs.Fields("MakeType1No").Value)
        strMakeType2No = G_objService.SB_MyTrim(rs.Fields("MakeType2No").Value)
        strMakeType3No = G_objService.SB_MyTrim(rs.Fields("MakeType3No").Value)
        strMakeType4No = G_objService.SB_MyTrim(rs.Fields("MakeType4No").Value)
        strMakeType5No = G_objService.SB_MyTrim(rs.Fields("MakeType5No").Value)
        strMakeType6No = G_objService.SB_MyTrim(rs.Fields("MakeType6No").Value)
        strMakeType7No = G_objService.SB_MyTrim(rs.Fields("MakeType7No").Value)
        strMakeType8No = G_objService.SB_MyTrim(rs.Fields("MakeType8No").Value)
        strMakeType9No = G_objService.SB_MyTrim(rs.Fields("MakeType9No").Value)
        strMakeNote = G_objService.SB_MyTrim(rs.Fields("MakeNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        rs.Close()
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rs can still be Nothing when the select itself raised, and it may already be closed, so
        ' the state is checked before Close.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False

    End Function
    ''' <summary>
    ''' Each string field passes through SB_FormatSQLString inside single quotes. The date is
    ''' written with a 24-hour pattern, so 1900-01-01 becomes '1900-01-01 00:00:00'. BCMakeRuleID is
    ''' used only in the WHERE clause, so it must still match the loaded row; otherwise the update
    ''' hits another row or none.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String
        strSql = "Update BCMakeRule Set "
        strSql = strSql & "MakeCargoNo='" & G_objService.SB_FormatSQLString(strMakeCargoNo) & "',"
        strSql = strSql & "MakeStyle1='" & G_objService.SB_FormatSQLString(strMakeStyle1) & "',"
        strSql = strSql & "MakeStyle2='" & G_objService.SB_FormatSQLString(strMakeStyle2) & "',"
        strSql = strSql & "ExampleCode='" & G_objService.SB_FormatSQLString(strExampleCode) & "',"
        strSql = strSql & "MakeType1No='" & G_objService.SB_FormatSQLString(strMakeType1No) & "',"
        strSql = strSql & "MakeType2No='" & G_objService.SB_FormatSQLString(strMakeType2No) & "',"
        strSql = strSql & "MakeType3No='" & G_objService.SB_FormatSQLString(strMakeType3No) & "',"
        strSql = strSql & "MakeType4No='" & G_objService.SB_FormatSQLString(strMakeType4No) & "',"
        strSql = strSql & "MakeType5No='" & G_objService.SB_FormatSQLString(strMakeType5No) & "',"
        strSql = strSql & "MakeType6No='" & G_objService.SB_FormatSQLString(strMakeType6No) & "',"
        strSql = strSql & "MakeType7No='" & G_objService.SB_FormatSQLString(strMakeType7No) & "',"
        strSql = strSql & "MakeType8No='" & G_objService.SB_FormatSQLString(strMakeType8No) & "',"
        strSql = strSql & "MakeType9No='" & G_objService.SB_FormatSQLString(strMakeType9No) & "',"
        strSql = strSql & "MakeNote='" & G_objService.SB_FormatSQLString(strMakeNote) & "',"
        strSql = strSql & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSql = strSql & " Where BCMakeRuleID=" & lBCMakeRuleID
        GetUpdateSQL = strSql
    End Function
    ''' <summary>
    ''' The column list and the value list each have 16 entries and must stay in the same order;
    ''' adding a column means adding it to both. BCMakeRuleID is left out because the table
    ''' generates it, and SaveToDB reads it back through DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String
        strSql = "Insert Into BCMakeRule ("
        strSql = strSql & "MakeCargoNo,"
        strSql = strSql & "MakeStyle1,"
        strSql = strSql & "MakeStyle2,"
        strSql = strSql & "ExampleCode,"
        strSql = strSql & "MakeType1No,"
        strSql = strSql & "MakeType2No,"
        strSql = strSql & "MakeType3No,"
        strSql = strSql & "MakeType4No,"
        strSql = strSql & "MakeType5No,"
        strSql = strSql & "MakeType6No,"
        strSql = strSql & "MakeType7No,"
        strSql = strSql & "MakeType8No,"
        strSql = strSql & "MakeType9No,"
        strSql = strSql & "MakeNote,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "MakingPersonNo"
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeCargoNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeStyle1) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeStyle2) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strExampleCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType1No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType2No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType3No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType4No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType5No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType6No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType7No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType8No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeType9No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakeNote) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Resets every data field, the ID and the status to the same state as a new object.
    ''' ErrorMessage and the service are left as they were. Callers use it to discard a failed load
    ''' and to reset after a delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.NewDataStatus
        lBCMakeRuleID = -1
        strMakeCargoNo = ""
        strMakeStyle1 = ""
        strMakeStyle2 = ""
        strExampleCode = ""
        strMakeType1No = ""
        strMakeType2No = ""
        strMakeType3No = ""
        strMakeType4No = ""
        strMakeType5No = ""
        strMakeType6No = ""
        strMakeType7No = ""
        strMakeType8No = ""
        strMakeType9No = ""
        strMakeNote = ""
        ' This fixed date is the empty value for MakingDate. It compares unequal to any real date,
        ' so setting MakingDate after a clear marks an EditStatus object dirty.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    ''' <summary>
    ''' Only EditStatus moves, to UpdateStatus. A NewDataStatus object stays new, so edits before
    ''' its first save still produce an INSERT. UpdateStatus stays as it is, and DeleteStatus is
    ''' never changed by setters.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.NewDataStatus
            Case SysObjStatusConstants.UpdateStatus
            Case SysObjStatusConstants.EditStatus
                lObjStatus = SysObjStatusConstants.UpdateStatus
            Case SysObjStatusConstants.DeleteStatus
        End Select
    End Sub

End Class
