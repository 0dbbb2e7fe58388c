' Maps one row of SysPrtSend onto an object, loading, saving and deleting it through G_objService.
' lObjStatus is set to OnDB by a load and moves to ToDBChg on a real change, and SaveToDB uses it
' to choose insert, update or no write. The SendData column is handled apart from the others. It
' is left out of GetInsertSQL and GetUpdateSQL, read with GetChunk in LoadDataFromDB, and written
' by SaveAttachData with AppendChunk once the row exists. bDataChange links the two paths, so
' SendData is rewritten only after the SendData setter or CopyFromDB has marked it.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Public Class SysPrtSend

    '*******
    '系统打印发布表
    '*******

    Dim lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Cleared at the start of LoadFromDB, SaveToDB and Delete, and failures append to it.
    ''' ClearData leaves it unchanged.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' -1 marks an object with no row. The insert branch of SaveToDB replaces it with the id from
    ''' DB_GetInsertID.
    ''' </summary>
    Dim lSysPrtSendID As Integer
    Dim strSendData As String
    Dim dtMakingDate As Date
    Dim strJIDFrom As String
    Dim strJIDTo As String
    Dim lReadFlag As Integer
    Dim dtReadDate As Date

    ''' <summary>
    ''' Set by the SendData setter and by CopyFromDB, and cleared once SaveAttachData has run for a positive key.
    ''' ClearData also resets it; LoadFromDB does not.
    ''' </summary>
    Private bDataChange As Boolean = False

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' A disconnected objSvc is not stored, and the earlier service stays in place.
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
    ''' Sets the status directly without ChangeObjStatus, which changes the branch SaveToDB takes.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            If lObjStatus = value Then
                ' do nothing
            Else
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only here, so callers cannot reset the text. Each load, save or delete starts it empty.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property SysPrtSendID() As Integer
        Get
            SysPrtSendID = lSysPrtSendID
        End Get
        Set(ByVal value As Integer)
            lSysPrtSendID = value
        End Set
    End Property
    ''' <summary>
    ''' Besides the usual status change, this sets bDataChange so SaveAttachData writes the new text
    ''' on the next save that reaches it. Assigning an equal value marks nothing.
    ''' </summary>
    Public Property SendData() As String
        Get
            SendData = strSendData
        End Get
        Set(ByVal value As String)
            If strSendData <> value Then
                strSendData = value
                ChangeObjStatus()
                bDataChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like the other column setters, this changes the status only when the value really differs.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property JIDFrom() As String
        Get
            JIDFrom = strJIDFrom
        End Get
        Set(ByVal value As String)
            If strJIDFrom <> value Then
                strJIDFrom = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property JIDTo() As String
        Get
            JIDTo = strJIDTo
        End Get
        Set(ByVal value As String)
            If strJIDTo <> value Then
                strJIDTo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadFlag() As Integer
        Get
            ReadFlag = lReadFlag
        End Get
        Set(ByVal value As Integer)
            If lReadFlag <> value Then
                lReadFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadDate() As Date
        Get
            ReadDate = dtReadDate
        End Get
        Set(ByVal value As Date)
            If dtReadDate <> value Then
                dtReadDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative lKey falls back to the current id, and a still negative id returns False without
    ''' any query. On a failure ClearData wipes the fields, so the object ends with id -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        strErrorMsg = ""
        If lKey < 0 Then lKey = lSysPrtSendID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not read the id column, so the id comes from lKey here.
                lSysPrtSendID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.OnDB
        Exit Function
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Makes the object a ToDB copy and sets bDataChange, because GetInsertSQL omits SendData and
    ''' only SaveAttachData can carry the copied text into the new row. With the object's own id
    ''' while OnDB, the fields are reused. Any other key loads that row first and then resets the id
    ''' to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bOK As Boolean
        If lKey < 0 Then lKey = lSysPrtSendID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        If lKey = lSysPrtSendID And lObjStatus = SysConst.SysObjStatusConstants.OnDB Then
            lObjStatus = SysConst.SysObjStatusConstants.ToDB
            bDataChange = True
            CopyFromDB = True
        Else
            bOK = LoadFromDB(lKey)
            If bOK Then
                lSysPrtSendID = -1
                lObjStatus = SysConst.SysObjStatusConstants.ToDB
                bDataChange = True
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Status 0 inserts, 2 updates, and 1 writes nothing and returns True. After either write,
    ''' SaveAttachData stores SendData if bDataChange is set. An exception raised inside it is
    ''' caught by the handler at L1, which returns False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        strErrorMsg = ""
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    strSQL = GetInsertSQL()
                    lSysPrtSendID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSysPrtSendID > 0 Then
                        ' Status 2 holds while SendData is written. If SaveAttachData raises, the
                        ' handler returns False with status 2 and the new id, so a retry takes the
                        ' update branch and does not insert a second row.
                        lObjStatus = 2
                        SaveAttachData(lSysPrtSendID)
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case 2
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                        SaveAttachData(lSysPrtSendID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case 1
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
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by key at once, without loading the row or checking any flag. A negative key falls
    ''' back to the current id, and when that is also negative the function returns False with a
    ''' message. On success ClearData leaves a blank object with id -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        strErrorMsg = ""
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lSysPrtSendID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysPrtSend Where SysPrtSendID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = 0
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
        Delete = False

    End Function
    ''' <summary>
    ''' GetChunk with ActualSize reads the whole long field in one call. An empty field sets
    ''' strSendData to an empty string.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim objRs As Recordset
        Dim strSQL As String

        ' Text columns pass through SB_MyTrim, ReadFlag through SB_MyVal and CInt, and both dates
        ' through DB_MyDate. When no row matches, the function returns False and the fields keep
        ' their values.
        strSQL = "Select * From SysPrtSend Where SysPrtSendID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF Then
            LoadDataFromDB = True
            dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
            strJIDFrom = G_objService.SB_MyTrim(objRs.Fields("JIDFrom").Value)
            strJIDTo = G_objService.SB_MyTrim(objRs.Fields("JIDTo").Value)
            lReadFlag = CInt(G_objService.SB_MyVal(objRs.Fields("ReadFlag").Value))
            dtReadDate = G_objService.DB_MyDate(objRs.Fields("ReadDate").Value)
            If objRs.Fields("SendData").ActualSize > 0 Then
                strSendData = G_objService.SB_MyTrim(objRs.Fields("SendData").GetChunk(objRs.Fields("SendData").ActualSize))
            Else
                strSendData = ""
            End If
        Else
            LoadDataFromDB = False
        End If
        objRs.Close()

        Exit Function
L0:
        ' LoadFromDB clears all fields after this failure path returns.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not objRs Is Nothing Then
            If objRs.State <> ObjectStateEnum.adStateClosed Then objRs.Close()
        End If

    End Function
    ''' <summary>
    ''' Both dates are written as yyyy-MM-dd HH:mm:ss, so the time of day is kept on update.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' SendData is not part of this UPDATE, and SaveAttachData writes it separately. Example:
        ' id 5 with ReadFlag 1 gives ...ReadFlag=1,ReadDate='...' Where SysPrtSendID=5.
        strSQL = "Update SysPrtSend Set "
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "JIDFrom='" & G_objService.SB_FormatSQLString(strJIDFrom) & "',"
        strSQL = strSQL & "JIDTo='" & G_objService.SB_FormatSQLString(strJIDTo) & "',"
        strSQL = strSQL & "ReadFlag=" & lReadFlag & ","
        strSQL = strSQL & "ReadDate='" & Format(dtReadDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where SysPrtSendID=" & lSysPrtSendID

        Return strSQL

    End Function
    ''' <summary>
    ''' MakingDate is written from SB_GetTimeNow, not from dtMakingDate, and ReadDate is written as
    ''' yyyy-MM-dd without its time of day. SendData and the id are left out: SaveToDB takes the id
    ''' from DB_GetInsertID and then writes SendData through SaveAttachData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL1, strSQL2 As String

        strSQL1 = "Insert Into SysPrtSend ("
        strSQL1 = strSQL1 & "MakingDate,"
        strSQL1 = strSQL1 & "JIDFrom,"
        strSQL1 = strSQL1 & "JIDTo,"
        strSQL1 = strSQL1 & "ReadFlag,"
        strSQL1 = strSQL1 & "ReadDate"
        strSQL1 = strSQL1 & ") Values("

        strSQL2 = "'" & G_objService.SB_GetTimeNow & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strJIDFrom) & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strJIDTo) & "',"
        strSQL2 = strSQL2 & lReadFlag & ","
        strSQL2 = strSQL2 & "'" & Format(dtReadDate, "yyyy-MM-dd") & "'"

        Return strSQL1 & strSQL2 & ")"

    End Function
    ''' <summary>
    ''' SendData and bDataChange are also reset, so no pending SendData write carries over.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Because Option Strict is Off, both date strings are converted to a Date of 1 January
        ' 1900.
        lObjStatus = SysConst.SysObjStatusConstants.ToDB
        lSysPrtSendID = -1
        dtMakingDate = "1900-01-01"
        strJIDFrom = ""
        strJIDTo = ""
        lReadFlag = 0
        dtReadDate = "1900-01-01"
        strSendData = ""
        bDataChange = False

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only OnDB becomes ToDBChg, and every other status stays as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ToDB
            Case SysConst.SysObjStatusConstants.ToDBChg
            Case SysConst.SysObjStatusConstants.OnDB
                lObjStatus = SysConst.SysObjStatusConstants.ToDBChg
            Case SysConst.SysObjStatusConstants.ToDBDel
        End Select

    End Sub

    ''' <summary>
    ''' Writes strSendData into the SendData column of row lKey through an updatable keyset
    ''' recordset on DBConnection, because the INSERT and UPDATE statements leave that column out.
    ''' It does nothing unless lKey is positive and bDataChange is set. On an error any pending edit
    ''' is cancelled and the exception is rethrown to SaveToDB, so bDataChange stays set. The
    ''' recordset is closed either way. If no row matches, nothing is written but the flag is still
    ''' cleared.
    ''' </summary>
    Private Sub SaveAttachData(ByVal lKey As Integer)
        Dim objRs As Recordset = New Recordset
        If lKey > 0 And bDataChange Then

            Dim strSQL As String

            strSQL = "Select SendData From SysPrtSend Where SysPrtSendID=" & lKey
            objRs.Open(strSQL, G_objService.DBConnection, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
            Try
                If Not objRs.EOF Then
                    ' The first AppendChunk after the recordset opens overwrites the field's old
                    ' contents rather than adding to them.
                    objRs.Fields("SendData").AppendChunk(strSendData)
                    objRs.Update()
                End If
            Catch
                If objRs.EditMode <> EditModeEnum.adEditNone Then objRs.CancelUpdate()
                Throw
            Finally
                objRs.Close()
            End Try
            bDataChange = False
        End If
    End Sub


End Class
