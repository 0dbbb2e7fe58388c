' Maps one row of the MySalary table to an in-memory object that holds its columns, tracks an edit
' status, and loads, inserts, updates or deletes the row through the shared service G_objService.
' The constructor calls ClearData, so a new object starts NewEmpty with ID -1. LoadFromDB moves it
' to Load, and any setter that really changes a value moves Load to Changed through
' ChangeObjStatus. SaveToDB then chooses INSERT, UPDATE or no write from that status. Failures
' return False and append text to ErrorMessage instead of raising. ErrorMessage is never reset
' here, so it also keeps earlier messages.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class MySalary

    '对象状态
    Private lObjStatus As SysObjStatusConstants
    '错误描述
    Private strErrorMsg As String
    'MySalary根字段（无缺省的必须字段）
    Private lSalaryID As Integer
    'MySalary其它字段
    Private lSalaryType As Integer
    Private lSalaryStatus As Integer
    Private dtSalaryDate As Date
    Private cSalaryTotal As Decimal
    Private strSalaryNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private lCloseFlag As Integer
    ''' <summary>
    ''' The three date fields default to 1900-01-01 in ClearData, and that value is written to the
    ''' database as is when the object is saved.
    ''' </summary>
    Private dtCloseDate As Date
    Private strClosePersonNo As String

    Public Sub New()
        ' A new object is NewEmpty with ID -1, so its first SaveToDB inserts a row.
        Call SetDefaultNew()
    End Sub

    '设置服务
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The shared G_objService is replaced only by a connected service; on False the previous
        ' service stays in use by every database method.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning this bypasses ChangeObjStatus, so a caller can force any status. For
            ' example, setting Load makes SaveToDB return True without writing.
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

    Public Property SalaryID() As Integer
        Get
            SalaryID = lSalaryID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this leaves the status alone, and GetUpdateSQL targets
            ' whatever ID is set here, so changing the ID of a Changed object redirects its UPDATE
            ' to that row.
            lSalaryID = Value
        End Set
    End Property

    Public Property SalaryType() As Integer
        Get
            SalaryType = lSalaryType
        End Get
        Set(ByVal Value As Integer)
            If lSalaryType <> Value Then
                lSalaryType = Value
                ' Only a real change calls ChangeObjStatus, so assigning the current value to a
                ' loaded object keeps it at Load, and SaveToDB then skips the write.
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryStatus() As Integer
        Get
            SalaryStatus = lSalaryStatus
        End Get
        Set(ByVal Value As Integer)
            If lSalaryStatus <> Value Then
                lSalaryStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryDate() As Date
        Get
            SalaryDate = dtSalaryDate
        End Get
        Set(ByVal Value As Date)
            If dtSalaryDate <> Value Then
                dtSalaryDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryTotal() As Decimal
        Get
            SalaryTotal = cSalaryTotal
        End Get
        Set(ByVal Value As Decimal)
            If cSalaryTotal <> Value Then
                cSalaryTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalaryNote() As String
        Get
            SalaryNote = strSalaryNote
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to "", so assigning Nothing over an
            ' empty note counts as no change.
            If strSalaryNote <> Value Then
                strSalaryNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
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

    Public Property CloseFlag() As Integer
        Get
            CloseFlag = lCloseFlag
        End Get
        Set(ByVal Value As Integer)
            If lCloseFlag <> Value Then
                lCloseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CloseDate() As Date
        Get
            CloseDate = dtCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtCloseDate <> Value Then
                dtCloseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClosePersonNo() As String
        Get
            ClosePersonNo = strClosePersonNo
        End Get
        Set(ByVal Value As String)
            If strClosePersonNo <> Value Then
                strClosePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中取出数据，置于对象之中
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo UseDefaultValue
        '检查主键
        If lKey < 0 Then lKey = lSalaryID
        ' With no key given and ID still -1, this returns False, the default, without clearing
        ' fields or setting a message.
        If lKey < 0 Then Exit Function
        '初始化返回变量（缺省为失败）
        LoadFromDB = False

        '开始读取数据
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every other field; only the ID is set here. A missing row or
            ' read error goes to UseDefaultValue.
            If LoadDataFromDB(lKey) Then
                '返回正确数据
                lSalaryID = lKey
                LoadFromDB = True
            Else
                GoTo UseDefaultValue
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo UseDefaultValue
        End If

        '设置对象状态
        lObjStatus = SysObjStatusLoad
        Exit Function

' Every failure path, raised or by GoTo, clears all fields to defaults with status NewEmpty, so a
' failed load discards whatever the object held before.
UseDefaultValue:
        '使用缺省数值
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '从数据库中复制数据，置于对象之中
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        '检查主键
        If lKey < 0 Then lKey = lSalaryID
        ' Memory is reused only when status is Load. A Changed object asked for its own key, say 5
        ' with unsaved edits, goes through LoadFromDB instead, so the copy holds the stored row
        ' and the edits are lost.
        If lKey < 0 Then Exit Function
        ' Already loaded with the same key: clearing the ID and dropping to NewEmpty makes the
        ' next SaveToDB insert a new row and take a new ID.
        If lKey = lSalaryID And lObjStatus = SysObjStatusLoad Then
            '已经在内存中
            lSalaryID = -1
            lObjStatus = SysObjStatusNewEmpty
            CopyFromDB = True
        Else
            '设置主键为无效值
            If LoadFromDB(lKey) Then
                ' Keeps the freshly loaded values but drops the ID and status, so the next
                ' SaveToDB inserts a duplicate under a new ID. On failure LoadFromDB has already
                ' cleared the object.
                lSalaryID = -1
                lObjStatus = SysObjStatusNewEmpty
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    '将对象中的内容存入数据库中
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' The status decides the action: NewEmpty inserts, Changed updates by the current ID,
            ' Load writes nothing and reports success, and any other value fails.
            Select Case lObjStatus
                Case SysObjStatusNewEmpty
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the ID. A result of 0 or less counts as failure,
                    ' and status stays NewEmpty, so a retry inserts again.
                    lSalaryID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSalaryID > 0 Then
                        lObjStatus = SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful write the object is back in step with its row, so a
                        ' later save without edits writes nothing.
                        lObjStatus = SysObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusLoad
                    SaveToDB = True
                Case Else
                    '对象没有定义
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

    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo ErrorHandle

        Dim strSQL As String
        ' The key may name a row other than the loaded one. After success this object is cleared
        ' to a new, empty state only when the key was its own.
        If lKey < 0 Then lKey = lSalaryID
        ' Unlike the load methods, a missing key sets a message before returning False.
        If lKey < 0 Then strErrorMsg = "请输入编号!" : Exit Function
        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key is a Long joined as plain digits, so the statement needs no quoting.
            strSQL = "Delete From MySalary Where SalaryID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                If lKey = lSalaryID Then lObjStatus = SysObjStatusNewEmpty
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
        ' ClearData sets ID -1 and status NewEmpty, and saving afterwards would insert a new row.
        ' Deleting another key leaves this object untouched.
        If lKey = lSalaryID Then Call ClearData()
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo ErrorHandle

        Dim objTmp As ADODB.Recordset

        '读取MySalary的所有数据
        objTmp = G_objService.DB_ExecSelectSQL("Select * From MySalary Where SalaryID = " & CStr(lKey), False)
        With objTmp
            ' No matching row returns False and leaves the fields as they were; LoadFromDB then
            ' clears them.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If
            '读取MySalary表字段
            lSalaryType = G_objService.SB_MyVal(.Fields("SalaryType").Value)
            lSalaryStatus = G_objService.SB_MyVal(.Fields("SalaryStatus").Value)
            dtSalaryDate = G_objService.DB_MyDate(.Fields("SalaryDate").Value)
            cSalaryTotal = G_objService.SB_MyVal(.Fields("SalaryTotal").Value)
            strSalaryNote = G_objService.SB_MyTrim(.Fields("SalaryNote").Value)
            dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            lCloseFlag = G_objService.SB_MyVal(.Fields("CloseFlag").Value)
            dtCloseDate = G_objService.DB_MyDate(.Fields("CloseDate").Value)
            strClosePersonNo = G_objService.SB_MyTrim(.Fields("ClosePersonNo").Value)
            .Close()
        End With
        Exit Function

ErrorHandle:
        '返回出错
        If Not objTmp Is Nothing Then
            ' The error may come before or after .Close, so the recordset is closed only while it
            ' is still open.
            If objTmp.State = ADODB.ObjectStateEnum.adStateOpen Then objTmp.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column, not only changed ones, for the row at the current
    ''' lSalaryID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strFields As String

        strFields = "Update MySalary Set "
        strFields = strFields & "SalaryType=" & CStr(lSalaryType) & ","
        strFields = strFields & "SalaryStatus=" & CStr(lSalaryStatus) & ","
        ' Dates are quoted in a fixed yyyy-MM-dd HH:mm:ss pattern, so the ClearData default goes
        ' out as '1900-01-01 00:00:00'.
        strFields = strFields & "SalaryDate='" & Format(dtSalaryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & "SalaryTotal=" & CStr(cSalaryTotal) & ","
        ' Text fields pass through SB_FormatSQLString and are wrapped in single quotes; numbers
        ' are joined bare with CStr.
        strFields = strFields & "SalaryNote='" & G_objService.SB_FormatSQLString(strSalaryNote) & "',"
        strFields = strFields & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strFields = strFields & "CloseFlag=" & CStr(lCloseFlag) & ","
        strFields = strFields & "CloseDate='" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & "ClosePersonNo='" & G_objService.SB_FormatSQLString(strClosePersonNo) & "'"
        strFields = strFields & " Where SalaryID=" & CStr(lSalaryID)

        GetUpdateSQL = strFields
    End Function

    ''' <summary>
    ''' The column list and value list must stay in the same order. SalaryID is left out, and
    ''' SaveToDB takes the new ID from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strFields As String

        strFields = "Insert Into MySalary ("
        strFields = strFields & "SalaryType,"
        strFields = strFields & "SalaryStatus,"
        strFields = strFields & "SalaryDate,"
        strFields = strFields & "SalaryTotal,"
        strFields = strFields & "SalaryNote,"
        strFields = strFields & "MakingDate,"
        strFields = strFields & "MakingPersonNo,"
        strFields = strFields & "CloseFlag,"
        strFields = strFields & "CloseDate,"
        strFields = strFields & "ClosePersonNo"
        strFields = strFields & ") Values("
        strFields = strFields & CStr(lSalaryType) & ","
        strFields = strFields & CStr(lSalaryStatus) & ","
        strFields = strFields & "'" & Format(dtSalaryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & CStr(cSalaryTotal) & ","
        strFields = strFields & "'" & G_objService.SB_FormatSQLString(strSalaryNote) & "',"
        strFields = strFields & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strFields = strFields & CStr(lCloseFlag) & ","
        strFields = strFields & "'" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strFields = strFields & "'" & G_objService.SB_FormatSQLString(strClosePersonNo) & "'"
        strFields = strFields & ")"

        GetInsertSQL = strFields
    End Function

    ''' <summary>
    ''' Resets every field: ID -1 marks no row, numbers 0, strings empty, dates 1900-01-01, and
    ''' status NewEmpty so the next SaveToDB inserts. ErrorMessage is not cleared.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '置缺省值
        lObjStatus = SysObjStatusNewEmpty
        lSalaryID = -1
        lSalaryType = 0
        lSalaryStatus = 0
        dtSalaryDate = CDate("1900-01-01")
        cSalaryTotal = 0
        strSalaryNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCloseFlag = 0
        dtCloseDate = CDate("1900-01-01")
        strClosePersonNo = ""
    End Sub

    '设置为缺省值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '改变对象的状态
    Private Sub ChangeObjStatus()
        ' Only Load moves to Changed. NewEmpty stays so an unsaved object still inserts, Changed
        ' stays Changed, and Invalid stays so SaveToDB keeps refusing it. Any other status value
        ' is left as it is.
        Select Case lObjStatus
            Case SysObjStatusNewEmpty
                Exit Sub
            Case SysObjStatusChanged
                Exit Sub
            Case SysObjStatusLoad
                lObjStatus = SysObjStatusChanged
                Exit Sub
            Case SysObjStatusInvalid
                Exit Sub
        End Select
    End Sub
End Class
