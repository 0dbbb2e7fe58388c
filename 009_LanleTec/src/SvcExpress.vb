' Keeps one row of the SvcExpress table in memory and moves it to and from the database through
' G_objService, which SetService must set before any call that reads, writes or builds SQL. A load
' fills the private fields from a row and marks the object Loaded. Property setters that really
' change a value call ChangeObjStatus, and SaveToDB reads lObjStatus to choose between insert,
' update or doing nothing. All SQL is built as text by concatenation, in GetInsertSQL,
' GetUpdateSQL and inline in Delete and LoadDataFromDB. Failures return False and leave the reason
' in ErrorMessage instead of raising.
Imports CalvoBex
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants
Imports CalvoBex.SysServer

''' <summary>
''' The object's life runs through the statuses New, Loaded and Added. ClearData sets New, a load
''' sets Loaded, a save sets Added, and an edit after a save drops Added back to Loaded.
''' </summary>
Public Class SvcExpress
    Inherits SysBaseCargo
    '--------------------------------------------------------
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only failure paths write this field. A later success does not clear it, so it can still hold
    ''' an older failure's text.
    ''' </summary>
    Private strErrorMsg As String

    '-------------------------------------------------------------------
    Private lExpressID As Integer
    Private lExpressType As Integer
    Private lStatusExpress As Integer
    Private strExpressCode As String
    Private strExpressCorpNo As String
    ''' <summary>
    ''' MakingDate and OverDate default to 1900-01-01 (from ClearData), not to DateTime.MinValue, so
    ''' a fresh object writes that date rather than an empty value.
    ''' </summary>
    Private dtMakingDate As DateTime
    Private strMakingPersonNo As String
    Private lPayType As Integer
    Private cFeeAmount As Decimal
    Private strCustomerNo As String
    Private strCustomerName As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strAddress As String
    Private strCity As String
    Private strDescription As String
    Private strExpressNote As String
    Private lOverFlag As Integer
    Private strOverPersonNo As String
    Private dtOverDate As DateTime
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private strExpressNo As String
    '-------------------------------------------------------------------
    Public Sub New()

        ' Runs ClearData through SetDefaultNew, so a new object starts with ExpressID -1, status
        ' New and every field at its empty default.
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Accepts the server only when DB_IsConnect is true. On False, G_objService keeps whatever it
    ''' held before, possibly nothing.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Setting this directly skips the state rules. For example, a caller can force Loaded on an
    ''' unsaved object so that the next save runs an UPDATE on ExpressID -1.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Returning early on an equal value leaves the field untouched; unlike the data
            ' setters, nothing else is updated here.
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' This setter neither compares nor calls ChangeObjStatus. Changing the id on a Loaded object
    ''' silently retargets the WHERE clause of the next update.
    ''' </summary>
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal Value As Integer)
            lExpressID = Value
        End Set
    End Property
    Public Property ExpressType() As Integer
        Get
            Return lExpressType
        End Get
        Set(ByVal Value As Integer)
            ' The equality guard means writing back the current value does not count as an edit.
            ' An Added object stays Added, and its next SaveToDB stays a no-op.
            If lExpressType = Value Then Return
            lExpressType = Value
            ' After a save this turns Added back into Loaded, so the next SaveToDB issues an
            ' UPDATE instead of returning at once.
            ChangeObjStatus()
        End Set
    End Property
    Public Property StatusExpress() As Integer
        Get
            Return lStatusExpress
        End Get
        Set(ByVal Value As Integer)
            If lStatusExpress = Value Then Return
            lStatusExpress = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressCode() As String
        Get
            Return strExpressCode
        End Get
        Set(ByVal Value As String)
            ' VB's string = treats Nothing and "" as equal. Setting Nothing on a cleared field
            ' therefore returns here, and the field keeps "".
            If strExpressCode = Value Then Return
            strExpressCode = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressCorpNo() As String
        Get
            Return strExpressCorpNo
        End Get
        Set(ByVal Value As String)
            If strExpressCorpNo = Value Then Return
            strExpressCorpNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingDate() As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime equality compares ticks. A value that differs only in milliseconds still
            ' counts as a change, even though the SQL format keeps only whole seconds.
            If dtMakingDate = Value Then Return
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Return
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property PayType() As Integer
        Get
            Return lPayType
        End Get
        Set(ByVal Value As Integer)
            If lPayType = Value Then Return
            lPayType = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' FeeAmount is a Decimal, compared exactly. Setting 10.0 over 10 is treated as equal, so no
    ''' status change follows.
    ''' </summary>
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount = Value Then Return
            cFeeAmount = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Return
            strCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName = Value Then Return
            strCustomerName = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor = Value Then Return
            strContactor = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal Value As String)
            If strTel = Value Then Return
            strTel = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal Value As String)
            If strFax = Value Then Return
            strFax = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress = Value Then Return
            strAddress = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property City() As String
        Get
            Return strCity
        End Get
        Set(ByVal Value As String)
            If strCity = Value Then Return
            strCity = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal Value As String)
            If strDescription = Value Then Return
            strDescription = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressNote() As String
        Get
            Return strExpressNote
        End Get
        Set(ByVal Value As String)
            If strExpressNote = Value Then Return
            strExpressNote = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            ' OverFlag, OverPersonNo and OverDate are separate fields with no rule tying them
            ' together; each setter marks the object dirty on its own.
            If lOverFlag = Value Then Return
            lOverFlag = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo = Value Then Return
            strOverPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OverDate() As DateTime
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtOverDate = Value Then Return
            dtOverDate = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Return
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Return
            strSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ExpressNo() As String
        Get
            Return strExpressNo
        End Get
        Set(ByVal Value As String)
            If strExpressNo = Value Then Return
            strExpressNo = Value
            ChangeObjStatus()
        End Set
    End Property
    ''' <summary>
    ''' Reads the row into this object. On success it fixes ExpressID to the key and sets the status
    ''' to Loaded; on any failure it wipes the object back to New.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' The default -1 means "reload my own row". For example, with ExpressID 42, LoadFromDB()
        ' reloads row 42, while on a cleared object both tests fail and it returns False.
        If lKey < 0 Then lKey = lExpressID
        If lKey < 0 Then Return False

        ' LoadDataFromDB fills only the data fields. The key and status are set here, and only
        ' after the read fully succeeded.
        If LoadDataFromDB(lKey) Then
            lExpressID = lKey
            lObjStatus = SysObjStatusLoaded
            Return True
        Else
            ' A failed read may have filled some fields before stopping, so ClearData resets them
            ' all, along with the id and status, rather than leaving a half-loaded object.
            ClearData()
            Return False
        End If
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. The object keeps the row's values but loses
    ''' the key, so the next SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then lKey = lExpressID
        If lKey < 0 Then Return False

        ' This is the shortcut for an object just saved with no edits since. Its fields already
        ' match the row, so as on the reload path it only loses the key and drops back to New, and
        ' the next save inserts a second row with the same values.
        If lKey = lExpressID And lObjStatus = SysObjStatusAdded Then
            lExpressID = -1
            lObjStatus = SysObjStatusNew
            Return True
        End If

        ' A failed LoadFromDB has already run ClearData, so on False the object is empty and New,
        ' not left as it was.
        If LoadFromDB(lKey) Then
            ' The reset to -1 and New must come after LoadFromDB, because that call itself sets
            ' the key and Loaded.
            lExpressID = -1
            lObjStatus = SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Dispatches on lObjStatus. New inserts, Loaded updates, Added does nothing, and any other
    ''' status fails. On every success the status ends as Added.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '----------------------------------------------------------
        Dim strSQL As String = String.Empty
        '----------------------------------------------------------
        Try
            '----------------------------------------------------------
            Select Case lObjStatus
                Case SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' ExpressID is not in the insert column list, so the database assigns it and
                    ' DB_GetInsertID hands it back. The value is stored before it is checked.
                    lExpressID = G_objService.DB_GetInsertID(strSQL, False)
                    ' On failure the returned value (for example 0) stays in lExpressID while the
                    ' status stays New, so calling SaveToDB again tries another insert.
                    If lExpressID > 0 Then
                        lObjStatus = SysObjStatusAdded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                ' GetUpdateSQL writes every column for the current lExpressID, whichever fields
                ' were actually changed.
                Case SysObjStatusLoaded
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Added rather than Loaded, so a repeat SaveToDB with no edit between
                        ' returns True without touching the database.
                        lObjStatus = SysObjStatusAdded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' Nothing has changed since the last insert or update, so there is nothing to
                ' send.
                Case SysObjStatusAdded
                    Return True
                ' This covers Deleted and any value forced through the ObjStatus setter.
                ' ChangeObjStatus never leaves Deleted, so such an object cannot be saved until
                ' ClearData or a load resets it.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
            '----------------------------------------------------------
        Catch Exp As Exception
            ' Exceptions from building or running the SQL end here, and the status is left as it
            ' was before the call.
            strErrorMsg = Exp.Message
            Return False
        End Try
        '----------------------------------------------------------
    End Function
    ''' <summary>
    ''' Deletes by key, defaulting to this object's own id. A successful delete always leaves the
    ''' object cleared and New, whatever key was passed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '-----------------------------------------------------------
        Dim strSQL As String = String.Empty
        '----------------------------------------------------------------
        If lKey < 0 Then lKey = lExpressID
        ' An unsaved object has id -1 and fails here unless a key is passed in.
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' This is an existence check that also overwrites the fields with the target row's values.
        ' If the later delete fails, those values remain while lExpressID and the status are
        ' unchanged.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key is an Integer, so its text is only digits and a sign. Delete(7) gives "Delete
        ' From SvcExpress Where ExpressID= 7".
        strSQL = "Delete From SvcExpress Where ExpressID= " & lKey
        '----------------------------------------------------------------
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData also sets New, so after this line the object behaves exactly as a
                ' freshly constructed one.
                lObjStatus = SysObjStatusNew
                ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch Exp As Exception
            strErrorMsg = Exp.Message
            Return False
        End Try
        '----------------------------------------------------------
    End Function
    ''' <summary>
    ''' Fills every data field from the first matching row but never touches lExpressID or
    ''' lObjStatus. LoadFromDB and Delete each decide what to do with those.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '----------------------------------------------------------
        Dim dtData As DataTable
        '----------------------------------------------------------
        Try
            ' A missing table result and an empty one are both treated as "no such row" on the
            ' lines after this.
            dtData = G_objService.DB_ExecSelectSQLTable("Select * From SvcExpress Where ExpressID= " & lKey, False)
            If dtData Is Nothing Then Return False
            If dtData.Rows.Count = 0 Then Return False
            ' ExpressID is the lookup key, so only Rows(0) is read.
            With dtData.Rows(0)
                ' Numeric columns go through SB_MyVal before CInt or CDec. Text columns go through
                ' SB_MyTrim and dates through DB_MyDate, so each field keeps its .NET type.
                lExpressType = CInt(G_objService.SB_MyVal(.Item("ExpressType")))
                lStatusExpress = CInt(G_objService.SB_MyVal(.Item("StatusExpress")))
                strExpressCode = G_objService.SB_MyTrim(.Item("ExpressCode"))
                strExpressCorpNo = G_objService.SB_MyTrim(.Item("ExpressCorpNo"))
                dtMakingDate = G_objService.DB_MyDate(.Item("MakingDate"))
                strMakingPersonNo = G_objService.SB_MyTrim(.Item("MakingPersonNo"))
                lPayType = CInt(G_objService.SB_MyVal(.Item("PayType")))
                cFeeAmount = CDec(G_objService.SB_MyVal(.Item("FeeAmount")))
                strCustomerNo = G_objService.SB_MyTrim(.Item("CustomerNo"))
                strCustomerName = G_objService.SB_MyTrim(.Item("CustomerName"))
                strContactor = G_objService.SB_MyTrim(.Item("Contactor"))
                strTel = G_objService.SB_MyTrim(.Item("Tel"))
                strFax = G_objService.SB_MyTrim(.Item("Fax"))
                strAddress = G_objService.SB_MyTrim(.Item("Address"))
                strCity = G_objService.SB_MyTrim(.Item("City"))
                strDescription = G_objService.SB_MyTrim(.Item("Description"))
                strExpressNote = G_objService.SB_MyTrim(.Item("ExpressNote"))
                lOverFlag = CInt(G_objService.SB_MyVal(.Item("OverFlag")))
                strOverPersonNo = G_objService.SB_MyTrim(.Item("OverPersonNo"))
                dtOverDate = G_objService.DB_MyDate(.Item("OverDate"))
                strDepartmentNo = G_objService.SB_MyTrim(.Item("DepartmentNo"))
                strSectionNo = G_objService.SB_MyTrim(.Item("SectionNo"))
                strExpressNo = G_objService.SB_MyTrim(.Item("ExpressNo"))
            End With
            Return True
            '----------------------------------------------------------
        Catch Exp As Exception
            ' The message goes only to the debug log; strErrorMsg is not set. Callers of
            ' LoadFromDB therefore see False with whatever ErrorMessage already held.
            G_objService.Sys_WriteDebug("SvcExpress.LoadDataFromDB", Exp.Message)
            Return False
        End Try
        '----------------------------------------------------------
    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites all 23 data columns for the row whose id is lExpressID. Only
    ''' SaveToDB's Loaded branch calls it.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        '----------------------------------------------------------
        Dim strSQL As String
        '----------------------------------------------------------

        strSQL = "Update SvcExpress Set "

        ' Integer and Decimal fields go in bare. Each string field is passed through
        ' SB_FormatSQLString and then wrapped in single quotes.
        strSQL = strSQL & "ExpressType =" & lExpressType & ","
        strSQL = strSQL & "StatusExpress =" & lStatusExpress & ","
        strSQL = strSQL & "ExpressCode ='" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strSQL = strSQL & "ExpressCorpNo ='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        ' Dates go in as quoted text to the second. The default 1900-01-01 becomes '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Strings.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "PayType =" & lPayType & ","
        strSQL = strSQL & "FeeAmount =" & cFeeAmount & ","
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CustomerName ='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "Contactor ='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel ='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax ='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Address ='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "City ='" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "Description ='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "ExpressNote ='" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "OverDate ='" & Strings.Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The last assignment has no trailing comma, so " Where" can follow directly. Adding a
        ' column means moving the comma rule along with it.
        strSQL = strSQL & "ExpressNo ='" & G_objService.SB_FormatSQLString(strExpressNo) & "'"

        ' Me.lExpressID is read at build time. On an object whose key is -1, this WHERE matches no
        ' row.
        strSQL = strSQL & " Where ExpressID =" & Me.lExpressID

        Return strSQL
        '----------------------------------------------------------
    End Function

    ''' <summary>
    ''' Builds the INSERT for all 23 data columns, leaving out ExpressID so the database assigns it
    ''' for DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        '----------------------------------------------------------
        Dim strSQL As String
        '----------------------------------------------------------

        strSQL = "Insert Into SvcExpress ("

        ' The column list here and the value list below are matched only by position. A column
        ' added to one must go to the same place in the other.
        strSQL = strSQL & "ExpressType,"
        strSQL = strSQL & "StatusExpress,"
        strSQL = strSQL & "ExpressCode,"
        strSQL = strSQL & "ExpressCorpNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "PayType,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "City,"
        strSQL = strSQL & "Description,"
        strSQL = strSQL & "ExpressNote,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "ExpressNo"
        strSQL = strSQL & ") Values("


        ' The empty "" prefixes change nothing. Numbers still go in unquoted, exactly as in
        ' GetUpdateSQL.
        strSQL = strSQL & "" & lExpressType & ","
        strSQL = strSQL & "" & lStatusExpress & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        ' Same date format as the update, so a cleared object inserts '1900-01-01 00:00:00' for
        ' both dates.
        strSQL = strSQL & "'" & Strings.Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "" & lPayType & ","
        strSQL = strSQL & "" & cFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressNote) & "',"
        strSQL = strSQL & "" & lOverFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & Strings.Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressNo) & "'"
        strSQL = strSQL & ")"

        Return strSQL
        '----------------------------------------------------------
    End Function
    ''' <summary>
    ''' Resets the status to New, the id to -1, numbers to 0, strings to "" and dates to 1900-01-01.
    ''' It is the single reset used by the constructor, a failed LoadFromDB and a successful Delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '----------------------------------------------------------
        lObjStatus = SysObjStatusNew

        ' -1 is the value LoadFromDB, CopyFromDB and Delete treat as "no key" when no key is
        ' passed.
        lExpressID = -1
        lExpressType = 0
        lStatusExpress = 0
        strExpressCode = ""
        strExpressCorpNo = ""
        ' CDate parses this fixed ISO text, so the default date is the same in every culture.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lPayType = 0
        cFeeAmount = 0
        strCustomerNo = ""
        strCustomerName = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCity = ""
        strDescription = ""
        strExpressNote = ""
        lOverFlag = 0
        strOverPersonNo = ""
        dtOverDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strSectionNo = ""
        strExpressNo = ""

        '----------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Separates construction defaults from ClearData, though today it does nothing else.
    ''' </summary>
    Private Sub SetDefaultNew()

        '----------------------------------------------------------
        ClearData()
        '----------------------------------------------------------
    End Sub
    ''' <summary>
    ''' Called by each data setter after a real change. Only Added moves, back to Loaded; New,
    ''' Loaded and Deleted are listed so they stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '----------------------------------------------------------
        Select Case lObjStatus
            ' A New object edited before its first save stays New, so SaveToDB still inserts it.
            Case SysObjStatusNew
            Case SysObjStatusLoaded
            Case SysObjStatusAdded
                ' This is the only transition in the class back from Added, which turns a
                ' post-save edit into a pending UPDATE.
                lObjStatus = SysObjStatusLoaded
            Case SysObjStatusDeleted
        End Select
        '----------------------------------------------------------
    End Sub

End Class
