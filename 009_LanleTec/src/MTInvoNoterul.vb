' Holds one MTInvoNoterul row in memory and moves it to and from the database through the service
' object in G_objService, which SetService must install before LoadFromDB, CopyFromDB, SaveToDB or
' Delete is called. The object status drives persistence: ClearData leaves it NEW with ID -1, a
' successful load or insert makes it LOADED, and a change through a field setter turns LOADED into
' MODIFIED via ChangeObjStatus. SaveToDB picks insert, update or nothing from that status.
' Failures append text to strErrorMsg, read through ErrorMessage, and the public methods report
' the outcome as a Boolean instead of raising.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class MTInvoNoterul
    Inherits SysBaseCargo
#Region "Property Variables (Private) - Basic - BaseInfo"
    ''' <summary>
    ''' Persistence state that SaveToDB switches on; only ClearData, the load, save and delete
    ''' paths, ChangeObjStatus and the ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key; -1 means no database row, and the public methods fall back to it when called
    ''' without a key.
    ''' </summary>
    Private lInvoNoterulID As Int32
    Private strRulName As String
    Private strObjectNo As String
    Private strRulMark As String
    Private lPrintFeeNameType As Int32
    Private lInvoType As Int32
    Private lCurrencyType As Int32
    Private lValidFlag As Int32
    Private strMakingPersonNo As String
    Private dtMakingdate As DateTime
    Private strInvoNoterulNo As String
#End Region
    ''' <summary>
    ''' Starts as a cleared NEW object with ID -1, so a save without any load inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
#Region "Functions - Interface"
    ''' <summary>
    ''' Keeps the service only if it reports a live connection; otherwise G_objService is left as it
    ''' was and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        Dim bDBConnect As Boolean
        bDBConnect = objSvc.DB_IsConnect()
        If bDBConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
#End Region

#Region "Property Set/Get - Basic - BaseInfo"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force any status, such as
            ' LOADED to make SaveToDB do nothing.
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
    Public Property InvoNoterulID() As Int32
        Get
            InvoNoterulID = lInvoNoterulID
        End Get
        Set(ByVal Value As Int32)
            lInvoNoterulID = Value
        End Set
    End Property
    Public Property RulName() As String
        Get
            RulName = strRulName
        End Get
        Set(ByVal Value As String)
            ' Each field setter below follows this pattern: an equal value changes nothing, a
            ' different one is stored and, if the object was LOADED, it becomes MODIFIED.
            If strRulName <> Value Then
                strRulName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            If strObjectNo <> Value Then
                strObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RulMark() As String
        Get
            RulMark = strRulMark
        End Get
        Set(ByVal Value As String)
            If strRulMark <> Value Then
                strRulMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintFeeNameType() As Int32
        Get
            PrintFeeNameType = lPrintFeeNameType
        End Get
        Set(ByVal Value As Int32)
            If lPrintFeeNameType <> Value Then
                lPrintFeeNameType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoType() As Int32
        Get
            InvoType = lInvoType
        End Get
        Set(ByVal Value As Int32)
            If lInvoType <> Value Then
                lInvoType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As Int32
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag <> Value Then
                lValidFlag = Value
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
    Public Property Makingdate() As DateTime
        Get
            Makingdate = dtMakingdate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingdate <> Value Then
                dtMakingdate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoNoterulNo() As String
        Get
            InvoNoterulNo = strInvoNoterulNo
        End Get
        Set(ByVal Value As String)
            ' On a NEW object any value set here is replaced by SaveToDB before the insert.
            If strInvoNoterulNo <> Value Then
                strInvoNoterulNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "Functions - Public - (Public) - Basic - BaseInfo"
    ''' <summary>
    ''' With no key, or a negative one, the current ID is used; a cleared object has ID -1 and so
    ''' returns False at once without querying.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lInvoNoterulID
        End If
        If lKey < 0 Then Exit Function
        Dim bResult As Boolean
        Dim bDBConnect As Boolean
        bResult = False
        bDBConnect = G_objService.DB_IsConnect()
        If bDBConnect Then
            ' The ID is taken from the key only after the row was read, so it matches the fields
            ' now held.
            If LoadDataFromDB(lKey) Then
                lInvoNoterulID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marked LOADED last so that field values read here never count as a modification.
        lObjStatus = SysObjStatusConstants.c_DATA_STATUS_LOADED
        LoadFromDB = bResult
        Exit Function
L1:
        ' Any failure, including a missing row, wipes all fields and resets the ID to -1, so a
        ' failed reload discards what the object held.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns the row with the given key into an unsaved copy; on success the next SaveToDB inserts
    ''' a fresh row with a new number instead of updating the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lInvoNoterulID
        If lKey < 0 Then
            Return False
        Else
            ' Fast path when this key is already loaded: as on the reload path, the ID drops to
            ' -1 and the status flips to NEW, so the next SaveToDB inserts a new row from the
            ' current fields.
            If lKey = lInvoNoterulID And lObjStatus = SysObjStatusConstants.c_DATA_STATUS_LOADED Then
                lInvoNoterulID = -1
                lObjStatus = SysObjStatusConstants.c_DATA_STATUS_NEW
                Return True
            Else
                ' LoadFromDB clears the object on failure, so a False result also leaves it empty
                ' and NEW.
                Dim bResult As Boolean : bResult = LoadFromDB(lKey)
                If bResult Then
                    lInvoNoterulID = -1
                    lObjStatus = SysObjStatusConstants.c_DATA_STATUS_NEW
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' NEW inserts, MODIFIED updates, LOADED returns True without touching the database, and any
    ''' other status is reported as an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bDBConnect As Boolean
        Dim strSQL As String
        Dim bResult As Boolean
        bDBConnect = G_objService.DB_IsConnect()
        If bDBConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.c_DATA_STATUS_NEW
                    ' A new number is fetched from the service just before the insert, overwriting
                    ' whatever InvoNoterulNo held.
                    strInvoNoterulNo = G_objService.SB_GetNextIndex("MTInvoNoterul", "InvoNoterulNo", "And LEN(BillingInfoNo)=5", "00001")
                    strSQL = GetInsertSQL()
                    lInvoNoterulID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Any returned ID above zero counts as success; on failure the status stays
                    ' NEW, so calling again retries the insert and fetches another number.
                    If lInvoNoterulID > 0 Then
                        lObjStatus = SysObjStatusConstants.c_DATA_STATUS_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.c_DATA_STATUS_MODIFIED
                    strSQL = GetUpdateSQL()
                    ' The update addresses the row by lInvoNoterulID, so that key must still match
                    ' the loaded row.
                    bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bResult Then
                        lObjStatus = SysObjStatusConstants.c_DATA_STATUS_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so no SQL is sent.
                Case SysObjStatusConstants.c_DATA_STATUS_LOADED
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bResult
        Exit Function
L1:
        ' The error text is appended rather than replacing the message set just before the jump.
        strErrorMsg &= ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is passed; a negative result fails
    ''' with a message and no query.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lInvoNoterulID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Dim bDataExist As Boolean
        ' The row is read first, which overwrites the in-memory fields; a missing row fails here
        ' and nothing is deleted.
        bDataExist = LoadDataFromDB(lKey)
        If Not bDataExist Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        Dim strSQL As String
        Dim bDBConnect As Boolean
        Dim bResult As Boolean
        bDBConnect = G_objService.DB_IsConnect()
        If bDBConnect Then
            ' The key is an Int32, so concatenating it yields only a number in the WHERE clause.
            strSQL = "Delete From MTInvoNoterul Where InvoNoterulID= " & lKey
            bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
            If bResult Then
                lObjStatus = SysObjStatusConstants.c_DATA_STATUS_NEW
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a delete the object is cleared to NEW with ID -1, so a later SaveToDB would insert
        ' its cleared default values.
        Call ClearData()
        Delete = bResult
        Exit Function
L1:
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function
#End Region

#Region "Functions - Private - (Private) - Basic - BaseInfo"
    ''' <summary>
    ''' Reads one row by key into the fields only; the ID and status are left for the caller to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0
        Dim strSQL As String
        strSQL = "Select * From MTInvoNoterul Where InvoNoterulID= " & lKey
        Dim rsData As ADODB.Recordset
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An empty result set means the key does not exist; the fields are left untouched in that
        ' case.
        If rsData.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        ' Every column is passed through a service helper before it is stored in its field.
        strRulName = G_objService.SB_MyTrim(rsData.Fields("RulName").Value)
        strObjectNo = G_objService.SB_MyTrim(rsData.Fields("ObjectNo").Value)
        strRulMark = G_objService.SB_MyTrim(rsData.Fields("RulMark").Value)
        lPrintFeeNameType = G_objService.SB_MyVal(rsData.Fields("PrintFeeNameType").Value)
        lInvoType = G_objService.SB_MyVal(rsData.Fields("InvoType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingdate = G_objService.DB_MyDate(rsData.Fields("Makingdate").Value)
        strInvoNoterulNo = G_objService.SB_MyTrim(rsData.Fields("InvoNoterulNo").Value)

        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes every column, not only the changed ones, addressing the row by the current ID.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTInvoNoterul Set "
        strSQL = strSQL & "RulName ='" & G_objService.SB_FormatSQLString(strRulName) & "',"
        strSQL = strSQL & "ObjectNo ='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "RulMark ='" & G_objService.SB_FormatSQLString(strRulMark) & "',"
        strSQL = strSQL & "PrintFeeNameType =" & lPrintFeeNameType & ","
        strSQL = strSQL & "InvoType =" & lInvoType & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "ValidFlag =" & lValidFlag & ","
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates go in as text in year-month-day hour:minute:second form, e.g. the cleared default
        ' becomes 1900-01-01 00:00:00.
        strSQL = strSQL & "Makingdate ='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InvoNoterulNo ='" & G_objService.SB_FormatSQLString(strInvoNoterulNo) & "'"
        strSQL = strSQL & " Where InvoNoterulID =" & lInvoNoterulID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Column list and value list must stay in the same order; string fields are quoted and passed
    ''' through SB_FormatSQLString, numbers are concatenated as they are.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MTInvoNoterul ("
        strSQL = strSQL & "RulName,"
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "RulMark,"
        strSQL = strSQL & "PrintFeeNameType,"
        strSQL = strSQL & "InvoType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "Makingdate,"
        strSQL = strSQL & "InvoNoterulNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRulName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRulMark) & "',"
        strSQL = strSQL & lPrintFeeNameType & ","
        strSQL = strSQL & lInvoType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoNoterulNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets all fields to their defaults, the ID to -1 and the status to NEW; strErrorMsg is left
    ''' as it is, so messages from earlier calls keep accumulating.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.c_DATA_STATUS_NEW
        lInvoNoterulID = -1
        strRulName = ""
        strObjectNo = ""
        strRulMark = ""
        lPrintFeeNameType = 0
        lInvoType = 0
        lCurrencyType = 0
        ' Cleared objects default to a ValidFlag of 1, while the other numeric fields default to
        ' 0.
        lValidFlag = 1
        strMakingPersonNo = ""
        ' The string is converted implicitly to a DateTime of 1900-01-01 at midnight.
        dtMakingdate = "1900-01-01"
        strInvoNoterulNo = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only LOADED moves, to MODIFIED; NEW stays NEW so a later save still inserts, and MODIFIED or
    ''' NULL are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.c_DATA_STATUS_NEW
            Case SysObjStatusConstants.c_DATA_STATUS_MODIFIED
            Case SysObjStatusConstants.c_DATA_STATUS_LOADED
                lObjStatus = SysObjStatusConstants.c_DATA_STATUS_MODIFIED
            Case SysObjStatusConstants.c_DATA_STATUS_NULL
        End Select
    End Sub
#End Region

End Class
