' Holds one quote row of the CRMQuote table in private fields and moves it to and from the
' database through the service object G_objService, which SetService assigns. Each property setter
' that changes a value calls ChangeObjStatus, which turns an Origin object into a Modified one,
' and SaveToDB uses that status to choose between an INSERT from GetInsertSQL and an UPDATE from
' GetUpdateSQL. LoadFromDB fills the fields through LoadDataFromDB and marks them Origin.
' CopyFromDB loads a row and then drops its ID so the next save inserts a duplicate. Delete and
' every failed load clear the fields back to the Appending defaults set by ClearData.
Option Explicit On

Imports CalvoBex.SysConst
Imports ADODB


Public Class CRMQuote
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Tracks the object's save state: Appending means no row yet (insert), Origin means the fields
    ''' match the row, and Modified means an update is pending. The setters, LoadFromDB, SaveToDB,
    ''' Delete and ClearData all write it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append text to this field. Success paths never reset it, so a caller should
    ''' read it only after a False return.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. A value of -1, set by ClearData, means the object holds no stored
    ''' row, and the key-taking methods treat any negative key as missing.
    ''' </summary>
    Private lQuotedPriceID As Integer

    Private strCRMProObjectNo As String
    Private strQuotedPriceCode As String
    Private strQuotedPriceTitle As String
    Private strSalesContactsNo As String
    Private lQuotedPriceStatus As Integer
    Private strCompanyNo As String
    Private dtQuotedPriceDate As Date
    Private dtValidityDate As Date
    Private strQuotedPriceContent As String
    Private strApprovalPersonNo As String
    Private strAuditContent As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLastPersonNo As String
    Private dtLastDate As Date
    Private strCRMBaseNo As String
    Private strCRMAgreementNo As String
    Private strCRMContactNo As String
    Private strPosition As String
    Private lVATTaz As Integer
    Private strQuotationNote As String
    Private lQuotationType As Integer
    Private strQuotationHistoryNo As String
    Private strPortNo As String
    Private strSiteNo As String
    Private strConsignee As String


    ''' <summary>
    ''' Through SetDefaultNew and ClearData, a new object starts as Appending with QuotedPriceID =
    ''' -1 and blank or zero fields, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only if it reports a live connection. On False, whatever service was set
    ''' before stays in place, and every database method in this class goes through that shared
    ''' field.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike the data properties, this setter assigns the status directly and never goes through
    ''' ChangeObjStatus. A caller can therefore force Origin to make SaveToDB skip writing, or force
    ''' Appending to make it insert.
    ''' </summary>
    Public Property ObjStatus As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If

        End Set
    End Property

    Public Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
        Set(value As String)
            strErrorMsg = value
        End Set
    End Property

    ''' <summary>
    ''' Setting the key does not mark the object Modified. Changing it on a loaded object only
    ''' retargets the WHERE clause of the next update.
    ''' </summary>
    Public Property QuotedPriceID As Integer
        Get
            Return lQuotedPriceID
        End Get
        Set(value As Integer)
            lQuotedPriceID = value
        End Set
    End Property

    Public Property CRMProObjectNo As String
        Get
            Return strCRMProObjectNo
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' is not a change. Only a real difference triggers ChangeObjStatus, and the same holds
            ' for every string setter below.
            If strCRMProObjectNo <> value Then
                strCRMProObjectNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotedPriceCode As String
        Get
            Return strQuotedPriceCode
        End Get
        Set(value As String)
            If strQuotedPriceCode <> value Then
                strQuotedPriceCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotedPriceTitle As String
        Get
            Return strQuotedPriceTitle
        End Get
        Set(value As String)
            If strQuotedPriceTitle <> value Then
                strQuotedPriceTitle = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesContactsNo As String
        Get
            Return strSalesContactsNo
        End Get
        Set(value As String)
            If strSalesContactsNo <> value Then
                strSalesContactsNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotedPriceStatus As Integer
        Get
            Return lQuotedPriceStatus
        End Get
        Set(value As Integer)
            ' Integer and Date setters follow the same rule. For example, assigning 2 when the
            ' stored value is already 2 leaves the status alone, while assigning 3 on an Origin
            ' object makes it Modified.
            If lQuotedPriceStatus <> value Then
                lQuotedPriceStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CompanyNo As String
        Get
            Return strCompanyNo
        End Get
        Set(value As String)
            If strCompanyNo <> value Then
                strCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotedPriceDate As Date
        Get
            Return dtQuotedPriceDate
        End Get
        Set(value As Date)
            ' Setting the date that was already loaded, for example from a form that rewrites
            ' every field, leaves a just-loaded object at Origin, so SaveToDB does not issue an
            ' UPDATE.
            If dtQuotedPriceDate <> value Then
                dtQuotedPriceDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidityDate As Date
        Get
            Return dtValidityDate
        End Get
        Set(value As Date)
            If dtValidityDate <> value Then
                dtValidityDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotedPriceContent As String
        Get
            Return strQuotedPriceContent
        End Get
        Set(value As String)
            If strQuotedPriceContent <> value Then
                strQuotedPriceContent = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApprovalPersonNo As String
        Get
            Return strApprovalPersonNo
        End Get
        Set(value As String)
            If strApprovalPersonNo <> value Then
                strApprovalPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AuditContent As String
        Get
            Return strAuditContent
        End Get
        Set(value As String)
            If strAuditContent <> value Then
                strAuditContent = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastPersonNo As String
        Get
            Return strLastPersonNo
        End Get
        Set(value As String)
            If strLastPersonNo <> value Then
                strLastPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastDate As Date
        Get
            Return dtLastDate
        End Get
        Set(value As Date)
            If dtLastDate <> value Then
                dtLastDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseNo As String
        Get
            Return strCRMBaseNo
        End Get
        Set(value As String)
            If strCRMBaseNo <> value Then
                strCRMBaseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementNo As String
        Get
            Return strCRMAgreementNo
        End Get
        Set(value As String)
            If strCRMAgreementNo <> value Then
                strCRMAgreementNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMContactNo As String
        Get
            Return strCRMContactNo
        End Get
        Set(value As String)
            If strCRMContactNo <> value Then
                strCRMContactNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Position As String
        Get
            Return strPosition
        End Get
        Set(value As String)
            If strPosition <> value Then
                strPosition = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VATTaz As Integer
        Get
            Return lVATTaz
        End Get
        Set(value As Integer)
            If lVATTaz <> value Then
                lVATTaz = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotationNote As String
        Get
            Return strQuotationNote
        End Get
        Set(value As String)
            If strQuotationNote <> value Then
                strQuotationNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotationType As Integer
        Get
            Return lQuotationType
        End Get
        Set(value As Integer)
            If lQuotationType <> value Then
                lQuotationType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuotationHistoryNo As String
        Get
            Return strQuotationHistoryNo
        End Get
        Set(value As String)
            If strQuotationHistoryNo <> value Then
                strQuotationHistoryNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortNo As String
        Get
            Return strPortNo
        End Get
        Set(value As String)
            If strPortNo <> value Then
                strPortNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SiteNo As String
        Get
            Return strSiteNo
        End Get
        Set(value As String)
            If strSiteNo <> value Then
                strSiteNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee As String
        Get
            Return strConsignee
        End Get
        Set(value As String)
            If strConsignee <> value Then
                strConsignee = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one quote by key into this object. With no argument, it reloads the current
    ''' QuotedPriceID. On any failure, the previous contents are wiped by ClearData rather than
    ''' kept.
    ''' </summary>
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        'On Error GoTo L1

        If lKey < 0 Then
            ' The optional key defaults to -1, which means "use the current ID".
            lKey = lQuotedPriceID
        End If

        ' On a fresh or cleared object the current ID is also -1, so the method returns False here
        ' without reaching the database and without touching ErrorMessage.
        If lKey < 0 Then
            Return False
        End If

        Dim bln As Boolean = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row matches the key. That case jumps to L1
            ' without assigning a message, so only the ErrorToString text is added to whatever
            ' ErrorMessage already held.
            If LoadDataFromDB(lKey) Then
                lQuotedPriceID = lKey
                bln = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Fields were written straight to the private variables, bypassing the setters, so the
        ' status is set to Origin here explicitly to mark the object as matching the row.
        lObjStatus = SysObjStatusConstants.Origin
        Return bln
L1:
        ' Clearing on failure also resets the status to Appending and the ID to -1. A following
        ' SaveToDB would then insert a blank quote instead of updating the old row.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares a duplicate of a stored quote. After success the fields hold the source row's
    ''' values, but the ID is -1 and the status is Appending, so SaveToDB inserts a new row with a
    ''' new key.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lQuotedPriceID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' Reusing the quote already loaded and unchanged skips a second read. The ID is reset and
        ' the status flips to Appending, as in the loaded path below.
        If lKey = lQuotedPriceID And lObjStatus = SysObjStatusConstants.Origin Then
            lQuotedPriceID = -1
            lObjStatus = SysObjStatusConstants.Appending
            Return True
        End If


        ' When the load fails, LoadFromDB has already cleared the object, so the caller gets False
        ' and a blank Appending object.
        If LoadFromDB(lKey) = False Then
            Return False
        Else
            lQuotedPriceID = -1
            lObjStatus = SysObjStatusConstants.Appending
            Return True
        End If

    End Function


    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True when the database matches the
    ''' fields afterwards. Every successful path ends in Origin, so calling it twice writes only
    ''' once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        'On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.Appending
                    ' The INSERT leaves out QuotedPriceID, so the key comes from the database
                    ' through DB_GetInsertID and is stored straight into lQuotedPriceID.
                    strSQL = GetInsertSQL()
                    lQuotedPriceID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A key of zero or less counts as a failed insert. The status then stays
                    ' Appending while lQuotedPriceID keeps the returned value.
                    If lQuotedPriceID > 0 Then
                        lObjStatus = SysObjStatusConstants.Origin
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.Modified
                    ' The UPDATE rewrites all 26 data columns, not only the changed ones, and
                    ' selects the row with the current lQuotedPriceID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Origin
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so no SQL is sent.
                Case SysObjStatusConstants.Origin
                    Return True
                ' Only the Deleted status falls through to here among the states that
                ' ChangeObjStatus names, and it is reported as an object-state error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

' Every failure branch reaches this label through an explicit GoTo and then returns False.
L1:
        strErrorMsg &= ErrorToString()
        Return False

    End Function


    ''' <summary>
    ''' Removes a row by key, defaulting to the current ID, and then clears this object. The
    ''' function name doubles as the result variable.
    ''' </summary>
    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        'On Error GoTo L1
        If lKey < 0 Then
            lKey = lQuotedPriceID
        End If

        ' A negative key, including the -1 of a fresh or cleared object, is rejected with a
        ' message before any SQL is built.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The key is an Integer concatenated as a number, so the WHERE clause needs no
            ' quoting.
            strSQL = "Delete From CRMQuote Where QuotedPriceID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets Appending again, so after a successful delete the object is
                ' indistinguishable from a new one.
                lObjStatus = SysObjStatusConstants.Appending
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

        ' This runs only on the success path. When the delete fails, the fields stay as they were.
        Call ClearData()
        Return Delete
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Runs one SELECT by key and copies the first row's columns into the fields. It returns False
    ''' only when the recordset is empty. Columns are read by name, so each field name here must
    ''' exist in the CRMQuote table.
    ''' </summary>
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        'On Error GoTo L0

        Dim rsData As ADODB.Recordset

        rsData = G_objService.DB_ExecSelectSQL("Select * From CRMQuote Where QuotedPriceID = " & lKey, False)

        ' With no matching row, the recordset is closed before returning, and the fields keep
        ' their previous values. The caller, LoadFromDB, then clears them.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If


        LoadDataFromDB = True

        ' The key is re-read from the row rather than copied from lKey. Numeric columns pass
        ' through SB_MyVal and CInt, text columns through SB_MyTrim, and date columns through
        ' DB_MyDate.
        lQuotedPriceID = CInt(G_objService.SB_MyVal(rsData.Fields("QuotedPriceID").Value))

        strCRMProObjectNo = G_objService.SB_MyTrim(rsData.Fields("CRMProObjectNo").Value)
        strQuotedPriceCode = G_objService.SB_MyTrim(rsData.Fields("QuotedPriceCode").Value)
        strQuotedPriceTitle = G_objService.SB_MyTrim(rsData.Fields("QuotedPriceTitle").Value)
        strSalesContactsNo = G_objService.SB_MyTrim(rsData.Fields("SalesContactsNo").Value)
        lQuotedPriceStatus = CInt(G_objService.SB_MyVal(rsData.Fields("QuotedPriceStatus").Value))
        strCompanyNo = G_objService.SB_MyTrim(rsData.Fields("CompanyNo").Value)
        dtQuotedPriceDate = G_objService.DB_MyDate(rsData.Fields("QuotedPriceDate").Value)
        dtValidityDate = G_objService.DB_MyDate(rsData.Fields("ValidityDate").Value)
        strQuotedPriceContent = G_objService.SB_MyTrim(rsData.Fields("QuotedPriceContent").Value)
        strApprovalPersonNo = G_objService.SB_MyTrim(rsData.Fields("ApprovalPersonNo").Value)
        strAuditContent = G_objService.SB_MyTrim(rsData.Fields("AuditContent").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rsData.Fields("LastPersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rsData.Fields("LastDate").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(rsData.Fields("CRMBaseNo").Value)
        strCRMAgreementNo = G_objService.SB_MyTrim(rsData.Fields("CRMAgreementNo").Value)
        strCRMContactNo = G_objService.SB_MyTrim(rsData.Fields("CRMContactNo").Value)
        strPosition = G_objService.SB_MyTrim(rsData.Fields("Position").Value)
        lVATTaz = CInt(G_objService.SB_MyVal(rsData.Fields("VATTaz").Value))
        strQuotationNote = G_objService.SB_MyTrim(rsData.Fields("QuotationNote").Value)
        lQuotationType = CInt(G_objService.SB_MyVal(rsData.Fields("QuotationType").Value))
        strQuotationHistoryNo = G_objService.SB_MyTrim(rsData.Fields("QuotationHistoryNo").Value)
        strPortNo = G_objService.SB_MyTrim(rsData.Fields("PortNo").Value)
        strSiteNo = G_objService.SB_MyTrim(rsData.Fields("SiteNo").Value)
        strConsignee = G_objService.SB_MyTrim(rsData.Fields("Consignee").Value)
        rsData.Close()


        Return LoadDataFromDB
L0:
        strErrorMsg &= ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Builds an UPDATE for every data column from the current fields. The column names match those
    ''' read in LoadDataFromDB and written in GetInsertSQL, so a new column must be added to all
    ''' three.
    ''' </summary>
    Friend Function GetUpdateSQL() As String


        Dim strSQL As String = "Update CRMQuote Set "

        ' Text values pass through SB_FormatSQLString before being wrapped in single quotes.
        strSQL &= "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL &= "QuotedPriceCode='" & G_objService.SB_FormatSQLString(strQuotedPriceCode) & "',"
        strSQL &= "QuotedPriceTitle='" & G_objService.SB_FormatSQLString(strQuotedPriceTitle) & "',"
        strSQL &= "SalesContactsNo='" & G_objService.SB_FormatSQLString(strSalesContactsNo) & "',"
        ' Integer values are concatenated without quotes.
        strSQL &= "QuotedPriceStatus=" & lQuotedPriceStatus & ","
        strSQL &= "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        ' Dates are written as text in a fixed pattern, independent of the machine's culture. For
        ' example, the ClearData default becomes '1900-01-01 00:00:00'.
        strSQL &= "QuotedPriceDate='" & Format(dtQuotedPriceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "ValidityDate='" & Format(dtValidityDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "QuotedPriceContent='" & G_objService.SB_FormatSQLString(strQuotedPriceContent) & "',"
        strSQL &= "ApprovalPersonNo='" & G_objService.SB_FormatSQLString(strApprovalPersonNo) & "',"
        strSQL &= "AuditContent='" & G_objService.SB_FormatSQLString(strAuditContent) & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL &= "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL &= "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL &= "CRMContactNo='" & G_objService.SB_FormatSQLString(strCRMContactNo) & "',"
        strSQL &= "Position='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSQL &= "VATTaz=" & lVATTaz & ","
        strSQL &= "QuotationNote='" & G_objService.SB_FormatSQLString(strQuotationNote) & "',"
        strSQL &= "QuotationType=" & lQuotationType & ","
        strSQL &= "QuotationHistoryNo='" & G_objService.SB_FormatSQLString(strQuotationHistoryNo) & "',"
        strSQL &= "PortNo='" & G_objService.SB_FormatSQLString(strPortNo) & "',"
        strSQL &= "SiteNo='" & G_objService.SB_FormatSQLString(strSiteNo) & "',"
        ' The last assignment has no trailing comma because the WHERE clause follows directly. A
        ' column appended after it must move the comma.
        strSQL &= "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "'"
        ' The row is chosen by lQuotedPriceID as it is at build time.
        strSQL &= " Where QuotedPriceID=" & lQuotedPriceID

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT of the same 26 data columns, leaving QuotedPriceID to the database. The
    ''' column list and the VALUES list are matched only by position, so both must be edited in the
    ''' same order.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into CRMQuote ("


        strSQL &= "CRMProObjectNo,"
        strSQL &= "QuotedPriceCode,"
        strSQL &= "QuotedPriceTitle,"
        strSQL &= "SalesContactsNo,"
        strSQL &= "QuotedPriceStatus,"
        strSQL &= "CompanyNo,"
        strSQL &= "QuotedPriceDate,"
        strSQL &= "ValidityDate,"
        strSQL &= "QuotedPriceContent,"
        strSQL &= "ApprovalPersonNo,"
        strSQL &= "AuditContent,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "LastPersonNo,"
        strSQL &= "LastDate,"
        strSQL &= "CRMBaseNo,"
        strSQL &= "CRMAgreementNo,"
        strSQL &= "CRMContactNo,"
        strSQL &= "Position,"
        strSQL &= "VATTaz,"
        strSQL &= "QuotationNote,"
        strSQL &= "QuotationType,"
        strSQL &= "QuotationHistoryNo,"
        strSQL &= "PortNo,"
        strSQL &= "SiteNo,"
        ' Consignee closes the column list without a comma, mirroring the last value below.
        strSQL &= "Consignee"

        strSQL &= ") Values("

        strSQL &= "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strQuotedPriceCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strQuotedPriceTitle) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSalesContactsNo) & "',"
        ' Unquoted numeric value, in the fifth position to match QuotedPriceStatus in the column
        ' list.
        strSQL &= lQuotedPriceStatus & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSQL &= "'" & Format(dtQuotedPriceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Format(dtValidityDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strQuotedPriceContent) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strApprovalPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strAuditContent) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL &= "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCRMContactNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSQL &= lVATTaz & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strQuotationNote) & "',"
        strSQL &= lQuotationType & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strQuotationHistoryNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPortNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strSiteNo) & "',"
        ' Quoting and escaping follow the same scheme as GetUpdateSQL, so the two builders write
        ' identical values for the same fields.
        strSQL &= "'" & G_objService.SB_FormatSQLString(strConsignee) & "'"
        strSQL &= ")"

        Return strSQL

    End Function


    ''' <summary>
    ''' Resets every field to its blank default: "" for text, 0 for integers and 1900-01-01 for
    ''' dates. It also sets the ID to -1 and the status to Appending, which makes the next SaveToDB
    ''' an insert. The constructor, LoadFromDB on failure and Delete on success all rely on it.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        ' The status is assigned directly rather than through ChangeObjStatus, so clearing never
        ' yields Modified.
        lObjStatus = SysObjStatusConstants.Appending

        lQuotedPriceID = -1

        strCRMProObjectNo = ""
        strQuotedPriceCode = ""
        strQuotedPriceTitle = ""
        strSalesContactsNo = ""
        lQuotedPriceStatus = 0
        strCompanyNo = ""
        ' This default date is what GetInsertSQL writes when a caller never sets the date.
        dtQuotedPriceDate = CDate("1900-01-01")
        dtValidityDate = CDate("1900-01-01")
        strQuotedPriceContent = ""
        strApprovalPersonNo = ""
        strAuditContent = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strCRMBaseNo = ""
        strCRMAgreementNo = ""
        strCRMContactNo = ""
        strPosition = ""
        lVATTaz = 0
        strQuotationNote = ""
        lQuotationType = 0
        strQuotationHistoryNo = ""
        strPortNo = ""
        strSiteNo = ""
        strConsignee = ""

    End Sub

    ''' <summary>
    ''' This is the shared initialiser called from New.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. Only Origin moves, to Modified. Appending
    ''' stays Appending, so edits to a new or copied object still lead to an insert. Modified and
    ''' Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Appending
            Case SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Origin
                lObjStatus = SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Deleted
        End Select
    End Sub

End Class
