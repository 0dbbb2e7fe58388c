' Keeps one SysPrtSend row in memory and moves it to and from the database through the service
' stored by SetService, which must be connected before LoadFromDB, SaveToDB or Delete are called.
' Property setters compare values and, on a real change, call ChangeObjStatus, which turns status
' 1 (matching its row) into 2 (modified). SaveToDB then inserts for status 0, updates for 2 and
' does nothing for 1. The SendData text column is never part of the insert or update statement. It
' is written afterwards by SaveAttachData through a recordset, and only when the SendData setter
' has raised bDataChange. Database methods report failure by returning False and appending text to
' ErrorMessage.
Imports System.Runtime.InteropServices
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SysServer
Imports CalvoBex.SysConst

Public Class SysPrtSend
    Inherits SysBaseCargo

#Region "属性定义"

    ''' <summary>
    ''' Status code: 0 means not yet stored (SaveToDB inserts), 1 matches the stored row, 2 changed
    ''' since load (SaveToDB updates); any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     '对象状态
    ''' <summary>
    ''' The error handlers append to this text rather than replace it, so it grows across failed
    ''' calls on the same object.
    ''' </summary>
    Private strErrorMsg As String                   '最近一次错误信息

    ''' <summary>
    ''' -1 after ClearData means no row; LoadFromDB, CopyFromDB and Delete fall back to this value
    ''' when called without a key.
    ''' </summary>
    Private lSysPrtSendID As Integer                '标识
    Private strSendData As String                   '数据
    Private dtMakingDate As Date                    '制造日期
    Private strJIDFrom As String                    '发送人JID
    Private strJIDTo As String                      '接收人
    Private lReadFlag As Integer                    '读过否
    Private dtReadDate As Date                      '读取日期
#End Region

#Region "外部方法"

    ''' <summary>
    ''' Raised only by the SendData setter and cleared by SaveAttachData after the text column is
    ''' written, so a save rewrites SendData only when it was assigned a different value.
    ''' </summary>
    Private bDataChange As Boolean = False

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise the previous service
    ''' stays and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly without ChangeObjStatus, so a caller can force an
    ''' insert (0) or an update (2) on the next SaveToDB.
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
    ''' Assigning the ID does not change the status; it only selects which row LoadFromDB, Delete or
    ''' an update will address.
    ''' </summary>
    Public Property SysPrtSendID() As Integer
        Get
            SysPrtSendID = lSysPrtSendID
        End Get
        Set(ByVal Value As Integer)
            lSysPrtSendID = Value
        End Set
    End Property

    Public Property SendData() As String
        Get
            SendData = strSendData
        End Get
        Set(ByVal Value As String)
            ' Because of this comparison, assigning the same text neither marks the object
            ' modified nor schedules a rewrite of the text column.
            If strSendData <> Value Then
                strSendData = Value
                Call ChangeObjStatus()
                bDataChange = True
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

    Public Property JIDFrom() As String
        Get
            JIDFrom = strJIDFrom
        End Get
        Set(ByVal Value As String)
            If strJIDFrom <> Value Then
                strJIDFrom = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property JIDTo() As String
        Get
            JIDTo = strJIDTo
        End Get
        Set(ByVal Value As String)
            If strJIDTo <> Value Then
                strJIDTo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadFlag() As Integer
        Get
            ReadFlag = lReadFlag
        End Get
        Set(ByVal Value As Integer)
            If lReadFlag <> Value Then
                lReadFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadDate() As Date
        Get
            ReadDate = dtReadDate
        End Get
        Set(ByVal Value As Date)
            If dtReadDate <> Value Then
                dtReadDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        ' A negative key means use the current ID; if that is also negative nothing is loaded and
        ' the default False is returned.
        If lKey < 0 Then lKey = lSysPrtSendID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' On a missing row or a read error the object is reset through ClearData, so its ID
            ' becomes -1 and its status 0.
            If Not LoadDataFromDB(lKey) Then GoTo ErrorHandler
            lSysPrtSendID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' Status 1 is set only after a successful read, so the loaded values count as unchanged.
        lObjStatus = 1
        Exit Function

ErrorHandler:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Example: an object loaded from row 7 (status 1) and called with 7 is not re-read; it
        ' just drops its ID to -1 and its status to 0, so the next SaveToDB inserts a new row
        ' holding the same values.
        If lKey < 0 Then lKey = lSysPrtSendID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lSysPrtSendID And lObjStatus = 1 Then
            lSysPrtSendID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            ' For any other key the row is read first and then detached the same way; a failed
            ' read returns False with the object cleared.
            If LoadFromDB(lKey) Then
                lSysPrtSendID = -1
                lObjStatus = 0
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler
        SaveToDB = False

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID is expected to return the new key; zero or less is treated as
                    ' a failed insert.
                    lSysPrtSendID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSysPrtSendID > 0 Then
                        ' The new row's text column is written while the status shows 2, and only
                        ' then is the object marked as matching its row.
                        lObjStatus = 2
                        Call SaveAttachData(lSysPrtSendID)                          'SQL Server Text 存储需要另外处理
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case 2
                    strSQL = GetUpdateSQL()
                    ' After a successful update the text column is rewritten only if SendData
                    ' changed; the update statement itself leaves that column untouched.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                        Call SaveAttachData(lSysPrtSendID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case 1
                    ' Nothing changed since load, so no statement is run and the call still counts
                    ' as success.
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lSysPrtSendID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The key is the caller's argument or the current ID; after a successful delete,
            ' ClearData resets the object to a new, unsaved state.
            strSQL = "Delete From SysPrtSend Where SysPrtSendID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = 0
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Call ClearData()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset

        On Error GoTo ErrorHandler
        ' SendData is read here as well, with GetChunk, because it is the text column that
        ' SaveAttachData stores separately.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SysPrtSend Where SysPrtSendID = " & lKey, False)

        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' DB_MyDate, SB_MyTrim and SB_MyVal convert the raw field values; the fields are assigned
        ' directly, bypassing the setters, so the status is not touched.
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strJIDFrom = G_objService.SB_MyTrim(rsData.Fields("JIDFrom").Value)
        strJIDTo = G_objService.SB_MyTrim(rsData.Fields("JIDTo").Value)
        lReadFlag = G_objService.SB_MyVal(rsData.Fields("ReadFlag").Value)
        dtReadDate = G_objService.DB_MyDate(rsData.Fields("ReadDate").Value)
        ' GetChunk reads at most 1000000 bytes or characters, so longer stored text is cut at that
        ' length.
        strSendData = G_objService.SB_MyTrim(rsData.Fields("SendData").GetChunk(1000000))
        rsData.Close()
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, so an error raised before
        ' or after opening is handled the same way.
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPrtSend Set "
        ' Dates are written as text in yyyy-MM-dd HH:mm:ss form, and strings pass through
        ' SB_FormatSQLString before being quoted; SendData is left to SaveAttachData.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "JIDFrom='" & G_objService.SB_FormatSQLString(strJIDFrom) & "',"
        strSQL = strSQL & "JIDTo='" & G_objService.SB_FormatSQLString(strJIDTo) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        strSQL = strSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where SysPrtSendID=" & lSysPrtSendID

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPrtSend ("
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "JIDFrom,"
        strSQL = strSQL & "JIDTo,"
        strSQL = strSQL & "ReadFlag,"
        strSQL = strSQL & "ReadDate"
        strSQL = strSQL & ") Values("

        ' MakingDate comes from the service's current time, not from the MakingDate property, so a
        ' value set on a new object is not what gets stored.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strJIDFrom) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strJIDTo) & "',"
        strSQL = strSQL & lReadFlag & ","
        strSQL = strSQL & "'" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the status to 0 and the ID to -1, with blank sender and receiver, a zero flag and a
    ''' fixed default date, so the next SaveToDB would insert.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = 0
        lSysPrtSendID = -1
        dtMakingDate = CDate("1900-01-01")
        strJIDFrom = ""
        strJIDTo = ""
        lReadFlag = 0
        dtReadDate = CDate("1900-01-01")
    End Sub

#End Region

#Region "内部方法"
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only status 1 moves (to 2); a new object stays 0 so it is still inserted, and 2 or 3 are
    ''' left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case 0
                '新增不变
            Case 2
                '修改不变
            Case 1
                lObjStatus = 2
            Case 3
                '删除
        End Select
    End Sub

    Private Sub SaveAttachData(ByVal lKey As Integer)
        Dim rsData As Recordset = New Recordset
        ' Writes only for a stored row (key above zero) whose SendData was assigned since the last
        ' write.
        If lKey > 0 And bDataChange = True Then
            Dim strSQL As String
            strSQL = "Select SendData From SysPrtSend Where SysPrtSendID=" & lKey
            ' A static cursor with optimistic locking is opened so the fetched row can be edited
            ' and then saved with Update.
            G_objService.DB_GetRecordSet(rsData, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockOptimistic, -1)
            Try
                If Not rsData.EOF Then
                    ' AppendChunk puts the whole string into the text field of the fetched row; if
                    ' the row no longer exists nothing is written.
                    rsData.Fields("SendData").AppendChunk(strSendData)
                    rsData.Update()
                End If
            Finally
                If rsData.State <> ObjectStateEnum.adStateClosed Then
                    ' If Update failed, the pending edit is cancelled before closing; an exception
                    ' still leaves the Try before bDataChange is reset, so it stays True and the
                    ' next save tries again.
                    If rsData.EditMode <> EditModeEnum.adEditNone Then rsData.CancelUpdate()
                    rsData.Close()
                End If
            End Try
            bDataChange = False
        End If
    End Sub

#End Region

End Class
