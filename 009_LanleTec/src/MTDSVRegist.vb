' Maps one row of the MTDSVRegist table onto an in-memory object, with one property per column,
' and moves that row to and from the database through the service held in G_objService. The object
' tracks its own state: it starts as New with ID -1, becomes OK after a load or save, and any
' column setter that really changes a value turns OK into Change. SaveToDB reads that state to
' choose between an INSERT built by GetInsertSQL, an UPDATE built by GetUpdateSQL, or no write at
' all. A connected service must be in G_objService, which SetService sets, before LoadFromDB,
' SaveToDB or Delete are called. Failures are reported by a False result plus text appended to
' ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst
Public Class MTDSVRegist
    Inherits SysBaseCargo

#Region "原型代码"
    '---类变量
    Private lObjStatus As SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Only ever set or appended to in this class. ClearData does not reset it, so text from
    ''' earlier failures stays in front of later messages.
    ''' </summary>
    Private strErrorMsg As String '操作错误信息
    ''' <summary>
    ''' Database key, where -1 means no row yet. It is not in the INSERT column list; its value
    ''' comes back from DB_GetInsertID.
    ''' </summary>
    Private lMTDSVRegistID As Integer
    Private strRegistNo As String
    Private strPassword As String
    Private strUserName As String
    Private strMobil As String
    Private strEmail As String
    Private strCustomerNo As String
    Private strCustomerName As String
    Private lSHFlag As Integer
    Private strSHPersonNo As String
    ''' <summary>
    ''' The date fields hold 1900-01-01 after ClearData rather than an empty value, and are written
    ''' back to the database in that form.
    ''' </summary>
    Private dtSHDate As Date
    Private strSHMark As String
    Private lValidFlag As Integer
    Private dtCreateDate As Date
    Private lUserType As Integer
    Private strUpCustomerName As String
    Private strUpMobil As String
    Private strUpEmail As String
    Private lUpFlag As Integer
    Private strUpPersonNo As String
    Private dtUpDateNew As Date
    Private strGroupNo As String

    Public Sub New()
        ' Starts every instance as a blank New record with ID -1, so a first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '---外部函数  
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is stored only when it already reports a connection. On False, whatever
        ' service was held before is kept.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '---外部过程  
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. A caller can, for example,
            ' set Change to force an UPDATE, or set OK to skip the write.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property MTDSVRegistID() As Integer
        Get
            Return lMTDSVRegistID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the column properties, setting the key does not mark the object changed. It
            ' only redirects which row LoadFromDB, GetUpdateSQL and Delete address.
            lMTDSVRegistID = Value
        End Set
    End Property

    Public Property RegistNo() As String
        Get
            Return strRegistNo
        End Get
        Set(ByVal Value As String)
            ' Every column setter follows this pattern: only a value that differs calls
            ' ChangeObjStatus. Reassigning the same value therefore leaves an OK object OK, and
            ' SaveToDB issues no UPDATE.
            If strRegistNo <> Value Then
                strRegistNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Password() As String
        Get
            Return strPassword
        End Get
        Set(ByVal Value As String)
            If strPassword <> Value Then
                strPassword = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return strUserName
        End Get
        Set(ByVal Value As String)
            If strUserName <> Value Then
                strUserName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mobil() As String
        Get
            Return strMobil
        End Get
        Set(ByVal Value As String)
            If strMobil <> Value Then
                strMobil = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Email() As String
        Get
            Return strEmail
        End Get
        Set(ByVal Value As String)
            If strEmail <> Value Then
                strEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SHFlag() As Integer
        Get
            Return lSHFlag
        End Get
        Set(ByVal Value As Integer)
            If lSHFlag <> Value Then
                lSHFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SHPersonNo() As String
        Get
            Return strSHPersonNo
        End Get
        Set(ByVal Value As String)
            If strSHPersonNo <> Value Then
                strSHPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SHDate() As Date
        Get
            Return dtSHDate
        End Get
        Set(ByVal Value As Date)
            If dtSHDate <> Value Then
                dtSHDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SHMark() As String
        Get
            Return strSHMark
        End Get
        Set(ByVal Value As String)
            If strSHMark <> Value Then
                strSHMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreateDate() As Date
        Get
            Return dtCreateDate
        End Get
        Set(ByVal Value As Date)
            If dtCreateDate <> Value Then
                dtCreateDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserType() As Integer
        Get
            Return lUserType
        End Get
        Set(ByVal Value As Integer)
            If lUserType <> Value Then
                lUserType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpCustomerName() As String
        Get
            Return strUpCustomerName
        End Get
        Set(ByVal Value As String)
            If strUpCustomerName <> Value Then
                strUpCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpMobil() As String
        Get
            Return strUpMobil
        End Get
        Set(ByVal Value As String)
            If strUpMobil <> Value Then
                strUpMobil = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpEmail() As String
        Get
            Return strUpEmail
        End Get
        Set(ByVal Value As String)
            If strUpEmail <> Value Then
                strUpEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpFlag() As Integer
        Get
            Return lUpFlag
        End Get
        Set(ByVal Value As Integer)
            If lUpFlag <> Value Then
                lUpFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpPersonNo() As String
        Get
            Return strUpPersonNo
        End Get
        Set(ByVal Value As String)
            If strUpPersonNo <> Value Then
                strUpPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UpDateNew() As Date
        Get
            Return dtUpDateNew
        End Get
        Set(ByVal Value As Date)
            If dtUpDateNew <> Value Then
                dtUpDateNew = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GroupNo() As String
        Get
            Return strGroupNo
        End Get
        Set(ByVal Value As String)
            If strGroupNo <> Value Then
                strGroupNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Resolves the key, reads the row into the fields, and only then records the key and marks the
    ''' object OK. Example: LoadFromDB() on an object whose ID is -1 returns False at once, without
    ''' touching the fields or the message. LoadFromDB(7) with row 7 present leaves ID 7 and status
    ''' OK.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim bFlag As Boolean

        If lKey < 0 Then lKey = lMTDSVRegistID
        If lKey < 0 Then Return False

        bFlag = False
        If G_objService.DB_IsConnect Then
            ' A missing row (LoadDataFromDB returns False) is treated like an error and goes
            ' through the same cleanup.
            If LoadDataFromDB(lKey) Then
                lMTDSVRegistID = lKey
                bFlag = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        lObjStatus = SysObjStatusConstants.ObjectStatusOK
        Return bFlag

ErrorHandler:
        ' Any failure, including a missing row, wipes the fields back to a blank New object with
        ' ID -1, so a caller never keeps a half-filled record. The current error text is then
        ' appended to the message.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns this object into an unsaved copy of a row. After success the fields hold the row's
    ''' values, but the ID is -1 and the status is New, so the next SaveToDB inserts a duplicate row
    ''' with a fresh ID.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bFlag As Boolean

        bFlag = (lKey < 0)
        If bFlag Then lKey = lMTDSVRegistID
        bFlag = (lKey < 0)
        If bFlag Then Return False
        ' If the requested row is the one already held and it is unchanged, the fields are current
        ' and no reload is done. Example: after LoadFromDB(42), both CopyFromDB() and
        ' CopyFromDB(42) just set ID -1 and New. If the object had been edited (status Change),
        ' the row is reloaded first and the edits are lost.
        bFlag = (lKey = lMTDSVRegistID) And (lObjStatus = SysObjStatusConstants.ObjectStatusOK)
        If bFlag Then
            lMTDSVRegistID = -1
            lObjStatus = SysObjStatusConstants.ObjectStatusNew
            Return True
        End If

        ' On failure LoadFromDB has already cleared the object, so a failed copy leaves a blank
        ' New record.
        bFlag = LoadFromDB(lKey)
        If bFlag Then
            lMTDSVRegistID = -1
            lObjStatus = SysObjStatusConstants.ObjectStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status and returns True when the database matches it
    ''' afterwards. An OK object costs no database round trip.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String
        Dim bFlag As Boolean

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjectStatusNew
                    strSQL = GetInsertSQL()
                    ' The insert call must return the new key, and any value of zero or less is
                    ' taken as failure. In that case the ID keeps the returned value while the
                    ' status stays New.
                    lMTDSVRegistID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMTDSVRegistID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjectStatusOK
                        bFlag = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.ObjectStatusChange
                    ' The UPDATE targets the current ID, so the object must have been loaded or
                    ' saved before its status can meaningfully be Change.
                    strSQL = GetUpdateSQL()
                    bFlag = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bFlag Then
                        lObjStatus = SysObjStatusConstants.ObjectStatusOK
                        bFlag = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.ObjectStatusOK
                    bFlag = True
                ' Covers the Deleted status and any other value set through ObjStatus, so such
                ' objects are never written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Return bFlag

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or with the current ID when none is passed, after first
    ''' reading that row into this object. That read overwrites whatever fields were held, even when
    ''' the key names a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String
        Dim bFlag As Boolean

        If lKey < 0 Then lKey = lMTDSVRegistID
        If lKey < 0 Then
            bFlag = False
            strErrorMsg = "请输入编号!"
            Return bFlag
        End If

        ' A key with no matching row stops here with False. This exit does not add ErrorToString
        ' text itself.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From MTDSVRegist"
            strSQL = strSQL & " Where MTDSVRegistID= " & lKey
            bFlag = G_objService.DB_ExecUpdateSQL(strSQL, False)
            If bFlag Then
                lObjStatus = SysObjStatusConstants.ObjectStatusNew
                bFlag = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            bFlag = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' After a successful delete the object is reset to a blank New record with ID -1. A
        ' following SaveToDB would therefore insert rather than update a row that no longer
        ' exists.
        Call ClearData(False)
        Return bFlag

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the column fields from the row with the given key without touching the ID or the
    ''' status; callers set those themselves. Returns False when no row matches or on any error.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String
        Dim rsData As ADODB.Recordset

        strSQL = "Select * From MTDSVRegist Where MTDSVRegistID= " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        With rsData
            ' An empty result leaves every field as it was.
            If .EOF Then
                LoadDataFromDB = False
                Exit Function
            End If
            LoadDataFromDB = True
            ' Text columns go through SB_MyTrim, numeric columns through SB_MyVal and then CInt,
            ' and dates through DB_MyDate, so each column is converted before being stored in its
            ' typed field.
            strRegistNo = G_objService.SB_MyTrim(.Fields("RegistNo").Value)
            strPassword = G_objService.SB_MyTrim(.Fields("Password").Value)
            strUserName = G_objService.SB_MyTrim(.Fields("UserName").Value)
            strMobil = G_objService.SB_MyTrim(.Fields("Mobil").Value)
            strEmail = G_objService.SB_MyTrim(.Fields("Email").Value)
            strCustomerNo = G_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strCustomerName = G_objService.SB_MyTrim(.Fields("CustomerName").Value)
            lSHFlag = CInt(G_objService.SB_MyVal(.Fields("SHFlag").Value))
            strSHPersonNo = G_objService.SB_MyTrim(.Fields("SHPersonNo").Value)
            dtSHDate = G_objService.DB_MyDate(.Fields("SHDate").Value)
            strSHMark = G_objService.SB_MyTrim(.Fields("SHMark").Value)
            lValidFlag = CInt(G_objService.SB_MyVal(.Fields("ValidFlag").Value))
            dtCreateDate = G_objService.DB_MyDate(.Fields("CreateDate").Value)
            lUserType = CInt(G_objService.SB_MyVal(.Fields("UserType").Value))
            strUpCustomerName = G_objService.SB_MyTrim(.Fields("UpCustomerName").Value)
            strUpMobil = G_objService.SB_MyTrim(.Fields("UpMobil").Value)
            strUpEmail = G_objService.SB_MyTrim(.Fields("UpEmail").Value)
            lUpFlag = CInt(G_objService.SB_MyVal(.Fields("UpFlag").Value))
            strUpPersonNo = G_objService.SB_MyTrim(.Fields("UpPersonNo").Value)
            dtUpDateNew = G_objService.DB_MyDate(.Fields("UpDateNew").Value)
            strGroupNo = G_objService.SB_MyTrim(.Fields("GroupNo").Value)
        End With
        ' LoadDataFromDB was already set to True above, so this exit returns success.
        Exit Function

ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes all 21 columns, not just the changed ones, for the row with
    ''' the current ID. Strings pass through SB_FormatSQLString inside single quotes, integers go in
    ''' bare, and dates are quoted in yyyy-MM-dd HH:mm:ss form. For a cleared object, SHDate becomes
    ''' '1900-01-01 00:00:00'.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update MTDSVRegist Set "
        strSQL = strSQL & "RegistNo ='" & G_objService.SB_FormatSQLString(strRegistNo) & "',"
        strSQL = strSQL & "Password ='" & G_objService.SB_FormatSQLString(strPassword) & "',"
        strSQL = strSQL & "UserName ='" & G_objService.SB_FormatSQLString(strUserName) & "',"
        strSQL = strSQL & "Mobil ='" & G_objService.SB_FormatSQLString(strMobil) & "',"
        strSQL = strSQL & "Email ='" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CustomerName ='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "SHFlag =" & lSHFlag & ","
        strSQL = strSQL & "SHPersonNo ='" & G_objService.SB_FormatSQLString(strSHPersonNo) & "',"
        strSQL = strSQL & "SHDate ='" & Format(dtSHDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SHMark ='" & G_objService.SB_FormatSQLString(strSHMark) & "',"
        strSQL = strSQL & "ValidFlag =" & lValidFlag & ","
        strSQL = strSQL & "CreateDate ='" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserType =" & lUserType & ","
        strSQL = strSQL & "UpCustomerName ='" & G_objService.SB_FormatSQLString(strUpCustomerName) & "',"
        strSQL = strSQL & "UpMobil ='" & G_objService.SB_FormatSQLString(strUpMobil) & "',"
        strSQL = strSQL & "UpEmail ='" & G_objService.SB_FormatSQLString(strUpEmail) & "',"
        strSQL = strSQL & "UpFlag =" & lUpFlag & ","
        strSQL = strSQL & "UpPersonNo ='" & G_objService.SB_FormatSQLString(strUpPersonNo) & "',"
        strSQL = strSQL & "UpDateNew ='" & Format(dtUpDateNew, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last assignment has no trailing comma, so the WHERE clause follows directly.
        strSQL = strSQL & "GroupNo ='" & G_objService.SB_FormatSQLString(strGroupNo) & "'"
        strSQL = strSQL & " Where MTDSVRegistID =" & lMTDSVRegistID

        Return strSQL
    End Function

    ''' <summary>
    ''' Lists the same 21 columns as GetUpdateSQL and omits MTDSVRegistID so the database supplies
    ''' it. The value list below must stay in exactly this order and use the same quoting rule for
    ''' each type.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTDSVRegist ("
        strSQL = strSQL & "RegistNo,"
        strSQL = strSQL & "Password,"
        strSQL = strSQL & "UserName,"
        strSQL = strSQL & "Mobil,"
        strSQL = strSQL & "Email,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "SHFlag,"
        strSQL = strSQL & "SHPersonNo,"
        strSQL = strSQL & "SHDate,"
        strSQL = strSQL & "SHMark,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "CreateDate,"
        strSQL = strSQL & "UserType,"
        strSQL = strSQL & "UpCustomerName,"
        strSQL = strSQL & "UpMobil,"
        strSQL = strSQL & "UpEmail,"
        strSQL = strSQL & "UpFlag,"
        strSQL = strSQL & "UpPersonNo,"
        strSQL = strSQL & "UpDateNew,"
        strSQL = strSQL & "GroupNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRegistNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPassword) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMobil) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        ' Integer values are written unquoted; for example, a cleared object gives 0 here.
        strSQL = strSQL & lSHFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSHPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtSHDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSHMark) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lUserType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpCustomerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpMobil) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpEmail) & "',"
        strSQL = strSQL & lUpFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUpPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtUpDateNew, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGroupNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a blank New record: key -1, empty strings, zero flags and 1900-01-01
    ''' dates. It writes the fields directly, so no setter runs and ChangeObjStatus is not involved.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjectStatusNew
        lMTDSVRegistID = -1
        strRegistNo = ""
        strPassword = ""
        strUserName = ""
        strMobil = ""
        strEmail = ""
        strCustomerNo = ""
        strCustomerName = ""
        lSHFlag = 0
        strSHPersonNo = ""
        dtSHDate = CDate("1900-01-01")
        strSHMark = ""
        lValidFlag = 0
        dtCreateDate = CDate("1900-01-01")
        lUserType = 0
        strUpCustomerName = ""
        strUpMobil = ""
        strUpEmail = ""
        lUpFlag = 0
        strUpPersonNo = ""
        dtUpDateNew = CDate("1900-01-01")
        strGroupNo = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '---内部过程  
    Private Sub ChangeObjStatus()

        ' Only an OK object becomes Change. A New object stays New so its first save is still an
        ' INSERT, and Deleted is left alone so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjectStatusNew
                'Nothing
            Case SysObjStatusConstants.ObjectStatusOK
                lObjStatus = SysObjStatusConstants.ObjectStatusChange
            Case SysObjStatusConstants.ObjectStatusChange
                'Nothing
            Case SysObjStatusConstants.ObjectStatusDeleted
                'Nothing
        End Select

    End Sub
#End Region

End Class
