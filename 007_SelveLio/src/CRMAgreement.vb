' Keeps one agreement record in memory and moves it to and from the CRMAgreement table through the
' service object in G_objService, which must be connected (for example through SetService) before
' any database method is called. Each data field mirrors one column, and the setters move a loaded
' record from ObjReadonly to ObjChanged through ChangeObjStatus. LoadFromDB and CopyFromDB fill
' the fields from a row. SaveToDB turns the status into an Insert or an Update built by
' GetInsertSQL or GetUpdateSQL, and Delete removes a row by key before emptying the object with
' ClearData. Every statement is assembled as text, with string values passed through
' SB_FormatSQLString, while makeQuotedPriceCode builds a prefixed agreement number that the caller
' can assign before saving.
Option Explicit On
Imports CalvoBex
''' <summary>
''' Holds one row of the CRMAgreement table. The object status decides what SaveToDB does: insert
''' for ObjNew, update for ObjChanged, nothing for ObjReadonly.
''' </summary>
Public Class CRMAgreement : Inherits SysBaseCargo

    ''' <summary>
    ''' Only ClearData, LoadFromDB, CopyFromDB, SaveToDB, Delete, ChangeObjStatus and the ObjStatus
    ''' setter write this field, so these are the places to check when a record is inserted or
    ''' updated unexpectedly.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The class appends to this text or overwrites it but never clears it, not even in ClearData,
    ''' so text from earlier failed calls stays until the caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The record key: it is the default key for LoadFromDB and Delete, the value in GetUpdateSQL's
    ''' Where clause and the first value of the insert, and SaveToDB fills it when it is empty on
    ''' insert.
    ''' </summary>
    Private strCRMAgreementNo As String
    Private strCRMOriginalAgreementNo As String
    Private strAgreementTitle As String
    ''' <summary>
    ''' Integer fields hold 0 after ClearData and are written into the SQL without quotes.
    ''' </summary>
    Private lCRMAgreementType As Integer
    ''' <summary>
    ''' DateTime has no empty value, so each of the six date fields holds 1900-01-01 after
    ''' ClearData, and all six are written as text by both SQL builders.
    ''' </summary>
    Private dtDeadlineDate As DateTime
    Private strCRMAgreementName As String
    Private strCRMBaseNo As String
    Private strUnifiedsocialCode As String
    Private lCRMBaseLevelFlag As Integer
    Private strCRMProObjectNo As String
    Private strContactor As String
    Private strTel As String
    Private strMail As String
    Private strAddress As String
    Private strIntroductory As String
    Private lPaymentMethod As Integer
    Private lRates As Integer
    Private strAnticipatedProfit As String
    Private strApecialRequirements As String
    Private lAgreementRange As Integer
    Private strSessionNo As String
    Private strCompanyNo As String
    Private strSalesAffiliatedNo As String
    Private strMakingPersonNo As String
    Private dtMakingDate As DateTime
    Private strLastpersonNo As String
    Private dtLastDate As DateTime
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private strAgreementPosition As String
    Private lAgreementNameType As Integer
    Private strAgreementIndexNew As String
    Private strAgreementIndex As String
    Private strCustomerPersonNo As String
    Private dtDeadlineEndDate As DateTime
    Private dtDelayDate As DateTime
    Private strCustomerContractNo As String
    Private lContractStates As Integer
    Private lAgreementCategory As Integer
    Private strDeletePersonNo As String
    Private dtDeleteDate As DateTime

    Public Sub New()
        ' The new object is cleared at once, so it starts as ObjNew with an empty number and
        ' 1900-01-01 dates, and a SaveToDB without any earlier LoadFromDB inserts a row and
        ' generates its number.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is kept. On failure the previous service stays in place, and False
    ''' is returned.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        ' There is no error handler here, so passing Nothing raises a NullReferenceException to
        ' the caller instead of returning False.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter assigns the status directly, without ChangeObjStatus. A caller can therefore
    ''' force any state, for example ObjChanged to make SaveToDB rewrite an unedited loaded row, or
    ''' ObjNew to insert it again.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            If Not (lObjStatus = value) Then
                lObjStatus = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Some failures append to this text and others overwrite it, so assigning an empty string
    ''' before a call makes the text read afterwards belong to that call alone.
    ''' </summary>
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(value As String)
            strErrorMsg = value
        End Set
    End Property

    Public Property CRMAgreementNo() As String
        Get
            CRMAgreementNo = strCRMAgreementNo
        End Get
        Set(value As String)
            ' Unlike the other data setters, this one neither compares the value nor calls
            ' ChangeObjStatus, so changing only the number leaves the status as it was. Because
            ' GetUpdateSQL uses the number in its Where clause, a new number on an ObjChanged
            ' record makes the next update target the row with that number. On an ObjNew record
            ' the insert uses it instead of a generated one.
            strCRMAgreementNo = value
        End Set
    End Property

    Public Property CRMOriginalAgreementNo() As String
        Get
            CRMOriginalAgreementNo = strCRMOriginalAgreementNo
        End Get
        Set(value As String)
            ' The value is compared first, so assigning an equal value leaves a loaded record
            ' ObjReadonly and SaveToDB writes nothing. Every setter below follows the same rule.
            If Not (strCRMOriginalAgreementNo = value) Then
                strCRMOriginalAgreementNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementTitle() As String
        Get
            AgreementTitle = strAgreementTitle
        End Get
        Set(value As String)
            ' For strings, VB's = operator treats Nothing and an empty string as equal, so
            ' assigning Nothing to an empty field counts as no change, and the field keeps its
            ' empty string.
            If Not (strAgreementTitle = value) Then
                strAgreementTitle = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementType() As Integer
        Get
            CRMAgreementType = lCRMAgreementType
        End Get
        Set(value As Integer)
            ' Integer setters follow the same rule, so assigning 0 to a field that ClearData
            ' already set to 0 does not mark a loaded record changed.
            If Not (lCRMAgreementType = value) Then
                lCRMAgreementType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeadlineDate() As DateTime
        Get
            DeadlineDate = dtDeadlineDate
        End Get
        Set(value As DateTime)
            ' DateTime values are compared down to the tick, so a value that differs only in
            ' milliseconds marks the record changed, even though the SQL builders write whole
            ' seconds only.
            If Not (dtDeadlineDate = value) Then
                dtDeadlineDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementName() As String
        Get
            CRMAgreementName = strCRMAgreementName
        End Get
        Set(value As String)
            If Not (strCRMAgreementName = value) Then
                strCRMAgreementName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(value As String)
            If Not (strCRMBaseNo = value) Then
                strCRMBaseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnifiedsocialCode() As String
        Get
            UnifiedsocialCode = strUnifiedsocialCode
        End Get
        Set(value As String)
            If Not (strUnifiedsocialCode = value) Then
                strUnifiedsocialCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseLevelFlag() As Integer
        Get
            CRMBaseLevelFlag = lCRMBaseLevelFlag
        End Get
        Set(value As Integer)
            If Not (lCRMBaseLevelFlag = value) Then
                lCRMBaseLevelFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMProObjectNo() As String
        Get
            CRMProObjectNo = strCRMProObjectNo
        End Get
        Set(value As String)
            If Not (strCRMProObjectNo = value) Then
                strCRMProObjectNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor() As String
        Get
            Contactor = strContactor
        End Get
        Set(value As String)
            If Not (strContactor = value) Then
                strContactor = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(value As String)
            If Not (strTel = value) Then
                strTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail() As String
        Get
            Mail = strMail
        End Get
        Set(value As String)
            If Not (strMail = value) Then
                strMail = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(value As String)
            If Not (strAddress = value) Then
                strAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Introductory() As String
        Get
            Introductory = strIntroductory
        End Get
        Set(value As String)
            If Not (strIntroductory = value) Then
                strIntroductory = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PaymentMethod() As Integer
        Get
            PaymentMethod = lPaymentMethod
        End Get
        Set(value As Integer)
            If Not (lPaymentMethod = value) Then
                lPaymentMethod = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Rates() As Integer
        Get
            Rates = lRates
        End Get
        Set(value As Integer)
            If Not (lRates = value) Then
                lRates = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AnticipatedProfit() As String
        Get
            AnticipatedProfit = strAnticipatedProfit
        End Get
        Set(value As String)
            If Not (strAnticipatedProfit = value) Then
                strAnticipatedProfit = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ApecialRequirements() As String
        Get
            ApecialRequirements = strApecialRequirements
        End Get
        Set(value As String)
            If Not (strApecialRequirements = value) Then
                strApecialRequirements = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementRange() As Integer
        Get
            AgreementRange = lAgreementRange
        End Get
        Set(value As Integer)
            If Not (lAgreementRange = value) Then
                lAgreementRange = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SessionNo() As String
        Get
            SessionNo = strSessionNo
        End Get
        Set(value As String)
            If Not (strSessionNo = value) Then
                strSessionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CompanyNo() As String
        Get
            CompanyNo = strCompanyNo
        End Get
        Set(value As String)
            If Not (strCompanyNo = value) Then
                strCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesAffiliatedNo() As String
        Get
            SalesAffiliatedNo = strSalesAffiliatedNo
        End Get
        Set(value As String)
            If Not (strSalesAffiliatedNo = value) Then
                strSalesAffiliatedNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(value As String)
            If Not (strMakingPersonNo = value) Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(value As DateTime)
            If Not (dtMakingDate = value) Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastpersonNo() As String
        Get
            LastpersonNo = strLastpersonNo
        End Get
        Set(value As String)
            If Not (strLastpersonNo = value) Then
                strLastpersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastDate() As DateTime
        Get
            LastDate = dtLastDate
        End Get
        Set(value As DateTime)
            If Not (dtLastDate = value) Then
                dtLastDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(value As String)
            If Not (strRemberCode = value) Then
                strRemberCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(value As Integer)
            If Not (lValidFlag = value) Then
                lValidFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementPosition() As String
        Get
            AgreementPosition = strAgreementPosition
        End Get
        Set(value As String)
            If Not (strAgreementPosition = value) Then
                strAgreementPosition = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementNameType() As Integer
        Get
            AgreementNameType = lAgreementNameType
        End Get
        Set(value As Integer)
            If Not (lAgreementNameType = value) Then
                lAgreementNameType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementIndexNew() As String
        Get
            AgreementIndexNew = strAgreementIndexNew
        End Get
        Set(value As String)
            If Not (strAgreementIndexNew = value) Then
                strAgreementIndexNew = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementIndex() As String
        Get
            AgreementIndex = strAgreementIndex
        End Get
        Set(value As String)
            If Not (strAgreementIndex = value) Then
                strAgreementIndex = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerPersonNo() As String
        Get
            CustomerPersonNo = strCustomerPersonNo
        End Get
        Set(value As String)
            If Not (strCustomerPersonNo = value) Then
                strCustomerPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeadlineEndDate() As DateTime
        Get
            DeadlineEndDate = dtDeadlineEndDate
        End Get
        Set(value As DateTime)
            If Not (dtDeadlineEndDate = value) Then
                dtDeadlineEndDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DelayDate() As DateTime
        Get
            DelayDate = dtDelayDate
        End Get
        Set(value As DateTime)
            If Not (dtDelayDate = value) Then
                dtDelayDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerContractNo() As String
        Get
            CustomerContractNo = strCustomerContractNo
        End Get
        Set(value As String)
            If Not (strCustomerContractNo = value) Then
                strCustomerContractNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractStates() As String
        Get
            ContractStates = lContractStates
        End Get
        Set(value As String)
            If Not (lContractStates = value) Then
                lContractStates = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgreementCategory() As String
        Get
            AgreementCategory = lAgreementCategory
        End Get
        Set(value As String)
            If Not (lAgreementCategory = value) Then
                lAgreementCategory = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeletePersonNo() As String
        Get
            DeletePersonNo = strDeletePersonNo
        End Get
        Set(value As String)
            If Not (strDeletePersonNo = value) Then
                strDeletePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteDate() As DateTime
        Get
            DeleteDate = dtDeleteDate
        End Get
        Set(value As DateTime)
            If Not (dtDeleteDate = value) Then
                dtDeleteDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads the row whose number is strKey, or the current number when strKey is empty, into the
    ''' fields. When both are empty it returns False without changing anything; any other failure
    ''' empties the object.
    ''' </summary>
    Public Function LoadFromDB(Optional strKey As String = "") As Boolean
        On Error GoTo L1
        Dim bRe As Boolean
        ' Called with no argument, LoadFromDB() rereads the record already held, which discards
        ' any edits not yet saved.
        If strKey.Length <= 0 Then strKey = strCRMAgreementNo
        If strKey.Length <= 0 Then Return False
        bRe = False
        ' A disconnected service sets a fixed message and then takes the same cleanup path as a
        ' missing row.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(strKey) Then
                ' The number keeps the key exactly as the caller passed it, replacing the trimmed
                ' value read from the row.
                strCRMAgreementNo = strKey
                bRe = True
            Else
                ' A missing row or a read error also goes through ClearData, so a failed reload
                ' wipes any unsaved edits in the fields and leaves the object ObjNew with an empty
                ' number.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The loaded record starts as ObjReadonly, so the first setter that changes a value turns
        ' it into ObjChanged.
        lObjStatus = SysConst.SysObjStatusConstants.ObjReadonly
        Return bRe
' Any failure empties every field and resets the status to ObjNew through ClearData. The error
' text is appended to strErrorMsg, so messages from earlier calls remain in front of it.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns the stored record into an unsaved copy. On success the fields hold that row, the
    ''' number is empty and the status is ObjNew, so the next SaveToDB inserts the copy under a
    ''' generated number. On failure LoadFromDB has already cleared the object.
    ''' </summary>
    Public Function CopyFromDB(Optional strKey As String = "") As Boolean
        Dim bRe As Boolean
        bRe = (strKey.Length < 0)
        If bRe Then strKey = strCRMAgreementNo
        bRe = (strKey.Length < 0)
        If bRe Then Return False
        ' When the same key is already loaded and unchanged, the record is only switched to ObjNew
        ' without another database read, and its number is cleared. The field values in memory
        ' become the copy.
        bRe = ((strKey = strCRMAgreementNo) And (lObjStatus = SysConst.SysObjStatusConstants.ObjReadonly))
        ' With an empty strKey the comparison is made against "". Unless the current number is
        ' empty, this shortcut is skipped, and LoadFromDB("") falls back to the current number and
        ' rereads that row.
        If bRe Then
            strCRMAgreementNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.ObjNew
            Return True
        End If
        ' LoadFromDB leaves the record ObjReadonly. The status is then forced to ObjNew so the
        ' next SaveToDB runs an insert rather than skipping the record.
        bRe = LoadFromDB(strKey)
        If bRe Then
            strCRMAgreementNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.ObjNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns True when the record was written, or when there was nothing to write because the
    ''' status is ObjReadonly. Nothing here sets audit fields such as MakingDate, LastDate or
    ''' LastpersonNo, so they are stored as the caller left them.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String
        Dim bRe As Boolean

        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.ObjNew
                    ' The number is generated with no filter and the five-character seed "00001",
                    ' unlike the filtered three-character seed used in makeQuotedPriceCode.
                    If strCRMAgreementNo.Length <= 0 Then
                        ' The number is generated only when none is set, and it must exist before
                        ' GetInsertSQL, because the insert writes the key column.
                        strCRMAgreementNo = G_objService.SB_GetNextIndex("CRMAgreement", "CRMAgreementNo", "", "00001")
                    End If
                    ' If building or running the statement raises an error instead of returning
                    ' False, the handler below still runs and the status stays ObjNew.
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Marking the record ObjReadonly after a successful write makes a repeated
                        ' SaveToDB call a no-op until a setter changes a field again.
                        lObjStatus = SysConst.SysObjStatusConstants.ObjReadonly
                        bRe = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        ' After a failed insert, the number just generated stays in the field and
                        ' the status stays ObjNew, so a retry inserts under that same number
                        ' rather than asking for a new one.
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.ObjChanged
                    ' The update rewrites all 40 non-key columns from the fields, not only those
                    ' whose setters ran.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.ObjReadonly
                        bRe = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded record counts as saved, and no SQL is sent.
                Case SysConst.SysObjStatusConstants.ObjReadonly
                    bRe = True
                ' Any other status, including ObjDeleted, is refused with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bRe
L1:
        ' The handler adds the text of the pending runtime error, if there is one, after any fixed
        ' message set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by strKey, or by the current number when strKey is empty, and on success leaves this
    ''' object emptied.
    ''' </summary>
    Public Function Delete(Optional strKey As String = "") As Boolean
        Dim strSQL As String
        Dim bRe As Boolean
        On Error GoTo L1

        ' For example, Delete("A2") on an object holding A1 removes row A2 and then still clears
        ' this object, so A1's fields are lost from memory.
        If strKey.Length <= 0 Then strKey = strCRMAgreementNo
        If strKey.Length <= 0 Then
            Delete = False
            ' This message replaces any earlier text instead of being appended, and the function
            ' returns False without reaching the handler.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bRe = False
        If G_objService.DB_IsConnect Then
            ' The row is removed by key alone, whatever the current status of this object.
            strSQL = "Delete From CRMAgreement Where CRMAgreementNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.ObjDeleted
                bRe = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRe = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete, every field is emptied and the status is set to ObjNew, so
        ' the same object can be filled again and saved as a new record.
        ClearData()
        ' bRe is True at this point, because every failure path has already jumped to L1.
        Return bRe
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fields are assigned directly rather than through the properties, so loading never touches
    ''' the status. Only the first row is read. A column added to the table must be added here, in
    ''' both SQL builders and in ClearData.
    ''' </summary>
    Private Function LoadDataFromDB(strKey As String) As Boolean

        Dim objR As ADODB.Recordset
        Dim bRe As Boolean
        On Error GoTo L0
        ' Columns are read by name from Select *, so their order in the table does not matter
        ' here, unlike the position-matched lists in GetInsertSQL.
        objR = G_objService.DB_ExecSelectSQL("Select * From CRMAgreement Where CRMAgreementNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' A missing row returns False with no message of its own. LoadFromDB then clears the
        ' object.
        If objR.EOF Then
            ' The recordset is closed before leaving, so an empty result leaves nothing open.
            objR.Close()
            bRe = False
            Exit Function
        End If
        bRe = True
        ' Each value passes through the service helper for the field's type: SB_MyTrim for
        ' strings, SB_MyVal for integers and DB_MyDate for dates.
        strCRMAgreementNo = G_objService.SB_MyTrim(objR.Fields("CRMAgreementNo").Value)
        strCRMOriginalAgreementNo = G_objService.SB_MyTrim(objR.Fields("CRMOriginalAgreementNo").Value)
        strAgreementTitle = G_objService.SB_MyTrim(objR.Fields("AgreementTitle").Value)
        lCRMAgreementType = G_objService.SB_MyVal(objR.Fields("CRMAgreementType").Value)
        dtDeadlineDate = G_objService.DB_MyDate(objR.Fields("DeadlineDate").Value)
        strCRMAgreementName = G_objService.SB_MyTrim(objR.Fields("CRMAgreementName").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(objR.Fields("CRMBaseNo").Value)
        strUnifiedsocialCode = G_objService.SB_MyTrim(objR.Fields("UnifiedsocialCode").Value)
        lCRMBaseLevelFlag = G_objService.SB_MyVal(objR.Fields("CRMBaseLevelFlag").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(objR.Fields("CRMProObjectNo").Value)
        strContactor = G_objService.SB_MyTrim(objR.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(objR.Fields("Tel").Value)
        strMail = G_objService.SB_MyTrim(objR.Fields("Mail").Value)
        strAddress = G_objService.SB_MyTrim(objR.Fields("Address").Value)
        strIntroductory = G_objService.SB_MyTrim(objR.Fields("Introductory").Value)
        lPaymentMethod = G_objService.SB_MyVal(objR.Fields("PaymentMethod").Value)
        lRates = G_objService.SB_MyVal(objR.Fields("Rates").Value)
        strAnticipatedProfit = G_objService.SB_MyTrim(objR.Fields("AnticipatedProfit").Value)
        strApecialRequirements = G_objService.SB_MyTrim(objR.Fields("ApecialRequirements").Value)
        lAgreementRange = G_objService.SB_MyVal(objR.Fields("AgreementRange").Value)
        strSessionNo = G_objService.SB_MyTrim(objR.Fields("SessionNo").Value)
        strCompanyNo = G_objService.SB_MyTrim(objR.Fields("CompanyNo").Value)
        strSalesAffiliatedNo = G_objService.SB_MyTrim(objR.Fields("SalesAffiliatedNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objR.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objR.Fields("MakingDate").Value)
        strLastpersonNo = G_objService.SB_MyTrim(objR.Fields("LastpersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(objR.Fields("LastDate").Value)
        strRemberCode = G_objService.SB_MyTrim(objR.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(objR.Fields("ValidFlag").Value)
        strAgreementPosition = G_objService.SB_MyTrim(objR.Fields("AgreementPosition").Value)
        lAgreementNameType = G_objService.SB_MyVal(objR.Fields("AgreementNameType").Value)
        strAgreementIndexNew = G_objService.SB_MyTrim(objR.Fields("AgreementIndexNew").Value)
        strAgreementIndex = G_objService.SB_MyTrim(objR.Fields("AgreementIndex").Value)
        strCustomerPersonNo = G_objService.SB_MyTrim(objR.Fields("CustomerPersonNo").Value)
        dtDeadlineEndDate = G_objService.DB_MyDate(objR.Fields("DeadlineEndDate").Value)
        dtDelayDate = G_objService.DB_MyDate(objR.Fields("DelayDate").Value)
        strCustomerContractNo = G_objService.SB_MyTrim(objR.Fields("CustomerContractNo").Value)
        lContractStates = G_objService.SB_MyVal(objR.Fields("ContractStates").Value)
        lAgreementCategory = G_objService.SB_MyVal(objR.Fields("AgreementCategory").Value)
        strDeletePersonNo = G_objService.SB_MyTrim(objR.Fields("DeletePersonNo").Value)
        dtDeleteDate = G_objService.DB_MyDate(objR.Fields("DeleteDate").Value)
        objR.Close()
        Return bRe
L0:
        ' objR is still Nothing if the select itself failed, so it is checked before closing, and
        ' a recordset that is still open is closed before the error text is appended.
        If Not objR Is Nothing AndAlso objR.State <> ADODB.ObjectStateEnum.adStateClosed Then objR.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key column is not in the Set list; it appears only in the Where clause. String values go
    ''' through SB_FormatSQLString and are quoted, integers are written unquoted, and dates are
    ''' written as yyyy-MM-dd HH:mm:ss text.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        ' Being Friend, this can be called by other code in the same assembly to get the statement
        ' without running it.
        Dim strSQL As String
        strSQL = "Update CRMAgreement Set "
        strSQL = strSQL & "CRMOriginalAgreementNo='" & G_objService.SB_FormatSQLString(strCRMOriginalAgreementNo) & "',"
        strSQL = strSQL & "AgreementTitle='" & G_objService.SB_FormatSQLString(strAgreementTitle) & "',"
        ' Integers are concatenated without quotes, so a value of -1 appears as
        ' CRMAgreementType=-1.
        strSQL = strSQL & "CRMAgreementType=" & lCRMAgreementType & ","
        ' With this pattern, Format writes 24-hour time and drops fractions of a second. For
        ' example, 14:05:09.750 is stored as 14:05:09, and a later reload will not equal the value
        ' that was in memory.
        strSQL = strSQL & "DeadlineDate='" & Format(dtDeadlineDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CRMAgreementName='" & G_objService.SB_FormatSQLString(strCRMAgreementName) & "',"
        strSQL = strSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "UnifiedsocialCode='" & G_objService.SB_FormatSQLString(strUnifiedsocialCode) & "',"
        strSQL = strSQL & "CRMBaseLevelFlag=" & lCRMBaseLevelFlag & ","
        strSQL = strSQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Mail='" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "Introductory='" & G_objService.SB_FormatSQLString(strIntroductory) & "',"
        strSQL = strSQL & "PaymentMethod=" & lPaymentMethod & ","
        strSQL = strSQL & "Rates=" & lRates & ","
        strSQL = strSQL & "AnticipatedProfit='" & G_objService.SB_FormatSQLString(strAnticipatedProfit) & "',"
        strSQL = strSQL & "ApecialRequirements='" & G_objService.SB_FormatSQLString(strApecialRequirements) & "',"
        strSQL = strSQL & "AgreementRange=" & lAgreementRange & ","
        strSQL = strSQL & "SessionNo='" & G_objService.SB_FormatSQLString(strSessionNo) & "',"
        strSQL = strSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSQL = strSQL & "SalesAffiliatedNo='" & G_objService.SB_FormatSQLString(strSalesAffiliatedNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastpersonNo='" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "AgreementPosition='" & G_objService.SB_FormatSQLString(strAgreementPosition) & "',"
        strSQL = strSQL & "AgreementNameType=" & lAgreementNameType & ","
        strSQL = strSQL & "AgreementIndexNew='" & G_objService.SB_FormatSQLString(strAgreementIndexNew) & "',"
        strSQL = strSQL & "AgreementIndex='" & G_objService.SB_FormatSQLString(strAgreementIndex) & "',"
        strSQL = strSQL & "CustomerPersonNo='" & G_objService.SB_FormatSQLString(strCustomerPersonNo) & "',"
        strSQL = strSQL & "DeadlineEndDate='" & Format(dtDeadlineEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DelayDate='" & Format(dtDelayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomerContractNo='" & G_objService.SB_FormatSQLString(strCustomerContractNo) & "',"
        strSQL = strSQL & "ContractStates=" & lContractStates & ","
        strSQL = strSQL & "AgreementCategory=" & lAgreementCategory & ","
        strSQL = strSQL & "DeletePersonNo='" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        ' Cleared dates are written as 1900-01-01 00:00:00, not as nulls.
        strSQL = strSQL & "DeleteDate='" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The Where clause starts with a space because the Set list ends without a trailing comma.
        ' A column added after DeleteDate needs a comma on the line before it.
        strSQL = strSQL & " Where CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "'"
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are matched only by position. Both hold 41 entries in the
    ''' same order, so a field added to one list must go in the same place in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into CRMAgreement ("
        ' Columns are listed in the same order as the fields are declared, which keeps this list
        ' easy to check against the value list below.
        strSQL = strSQL & "CRMAgreementNo,"
        strSQL = strSQL & "CRMOriginalAgreementNo,"
        strSQL = strSQL & "AgreementTitle,"
        strSQL = strSQL & "CRMAgreementType,"
        strSQL = strSQL & "DeadlineDate,"
        strSQL = strSQL & "CRMAgreementName,"
        strSQL = strSQL & "CRMBaseNo,"
        strSQL = strSQL & "UnifiedsocialCode,"
        strSQL = strSQL & "CRMBaseLevelFlag,"
        strSQL = strSQL & "CRMProObjectNo,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Mail,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "Introductory,"
        strSQL = strSQL & "PaymentMethod,"
        strSQL = strSQL & "Rates,"
        strSQL = strSQL & "AnticipatedProfit,"
        strSQL = strSQL & "ApecialRequirements,"
        strSQL = strSQL & "AgreementRange,"
        strSQL = strSQL & "SessionNo,"
        strSQL = strSQL & "CompanyNo,"
        strSQL = strSQL & "SalesAffiliatedNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastpersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "AgreementPosition,"
        strSQL = strSQL & "AgreementNameType,"
        strSQL = strSQL & "AgreementIndexNew,"
        strSQL = strSQL & "AgreementIndex,"
        strSQL = strSQL & "CustomerPersonNo,"
        strSQL = strSQL & "DeadlineEndDate,"
        strSQL = strSQL & "DelayDate,"
        strSQL = strSQL & "CustomerContractNo,"
        strSQL = strSQL & "ContractStates,"
        strSQL = strSQL & "AgreementCategory,"
        strSQL = strSQL & "DeletePersonNo,"
        strSQL = strSQL & "DeleteDate"
        strSQL = strSQL & ") Values("
        ' The value lines match the column lines one for one. For example, the fourth value,
        ' lCRMAgreementType, fills the fourth column, CRMAgreementType, and a value missing from
        ' the list shifts every later value into the wrong column.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMOriginalAgreementNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementTitle) & "',"
        strSQL = strSQL & lCRMAgreementType & ","
        strSQL = strSQL & "'" & Format(dtDeadlineDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnifiedsocialCode) & "',"
        strSQL = strSQL & lCRMBaseLevelFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIntroductory) & "',"
        strSQL = strSQL & lPaymentMethod & ","
        strSQL = strSQL & lRates & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAnticipatedProfit) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApecialRequirements) & "',"
        strSQL = strSQL & lAgreementRange & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSessionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesAffiliatedNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementPosition) & "',"
        strSQL = strSQL & lAgreementNameType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementIndexNew) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgreementIndex) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtDeadlineEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDelayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContractNo) & "',"
        strSQL = strSQL & lContractStates & ","
        strSQL = strSQL & lAgreementCategory & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeletePersonNo) & "',"
        ' The last value ends without a comma, as DeleteDate does in the column list. A field
        ' appended after it needs a comma added in both lists.
        strSQL = strSQL & "'" & Format(dtDeleteDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' The status is reset to ObjNew, so clearing a loaded object turns the next SaveToDB into an
    ''' insert. Dates are set to 1900-01-01 rather than left at the DateTime default.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.ObjNew
        ' An empty number means SaveToDB generates a new one on insert, while LoadFromDB or Delete
        ' called without an argument returns False.
        strCRMAgreementNo = ""
        strCRMOriginalAgreementNo = ""
        strAgreementTitle = ""
        lCRMAgreementType = 0
        ' VB's implicit conversion turns the string literal into a DateTime at midnight. A cleared
        ' date therefore equals any other 1900-01-01 00:00:00 value, and assigning that value
        ' again through the setter is not a change.
        dtDeadlineDate = "1900-01-01"
        strCRMAgreementName = ""
        strCRMBaseNo = ""
        strUnifiedsocialCode = ""
        lCRMBaseLevelFlag = 0
        strCRMProObjectNo = ""
        strContactor = ""
        strTel = ""
        strMail = ""
        strAddress = ""
        strIntroductory = ""
        lPaymentMethod = 0
        lRates = 0
        strAnticipatedProfit = ""
        strApecialRequirements = ""
        lAgreementRange = 0
        strSessionNo = ""
        strCompanyNo = ""
        strSalesAffiliatedNo = ""
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        strLastpersonNo = ""
        dtLastDate = "1900-01-01"
        strRemberCode = ""
        lValidFlag = 0
        strAgreementPosition = ""
        lAgreementNameType = 0
        strAgreementIndexNew = ""
        strAgreementIndex = ""
        strCustomerPersonNo = ""
        dtDeadlineEndDate = "1900-01-01"
        dtDelayDate = "1900-01-01"
        strCustomerContractNo = ""
        lContractStates = 0
        lAgreementCategory = 0
        strDeletePersonNo = ""
        dtDeleteDate = "1900-01-01"
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only ObjReadonly moves to ObjChanged. A new record stays ObjNew so it is still inserted, an
    ''' already changed one stays ObjChanged, and a deleted one stays ObjDeleted.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' The cases with empty bodies leave the status as it is, and Case Else does the same
            ' for any status value not listed.
            Case SysConst.SysObjStatusConstants.ObjNew
            Case SysConst.SysObjStatusConstants.ObjChanged
            Case SysConst.SysObjStatusConstants.ObjReadonly
                lObjStatus = SysConst.SysObjStatusConstants.ObjChanged
            Case SysConst.SysObjStatusConstants.ObjDeleted
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' The two arguments shadow the properties of the same names, so the object's own type fields
    ''' are not read here. The result is only returned; the caller must assign it to CRMAgreementNo
    ''' before saving.
    ''' </summary>
    Public Function makeQuotedPriceCode(AgreementNameType As Integer, CRMAgreementType As Integer) As String
        Dim index As String
        Dim lenStr As Integer
        Dim DepartmentNo As String
        Dim DefaultStr As String = ""
        Dim str As String
        Dim sql = ""
        Dim dt As DataTable = Nothing

        ' The lookup expects a matching department row for the parameter value.
        sql = "select StandarCode from MTDepartment where DepartmentNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(100)) & "'"
        dt = G_objService.DB_ExecSelectSQLTable(sql, False)
        ' Only the first row is read. There is no error handler in this function, so a failed
        ' query or an empty result raises an exception to the caller instead of producing a
        ' number.
        DepartmentNo = G_objService.SB_MyTrim(dt.Rows(0).Item("StandarCode"))

        str = G_objService.LG_GetParaStr(100)
        ' Only agreement types 8 and 9 with name types 2, 4, 5 or 10 get a prefix. Each prefix is
        ' a fixed code followed by the current year and month as yyMM, so the sequence restarts
        ' for each new month.
        If CRMAgreementType = 8 Then
            If AgreementNameType = 2 Then
                ' Now() is read when the function is called, so a number built just before a month
                ' change and saved after it keeps the month of the call.
                DefaultStr = "CG3450-HD" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 4 Then
                DefaultStr = "CG3450-YS" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 5 Then
                DefaultStr = "CG3450-CC" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 10 Then
                DefaultStr = "CG3450-QT" & Format(Now(), "yyMM")
            End If
        End If
        If CRMAgreementType = 9 Then
            If AgreementNameType = 2 Then
                DefaultStr = "XS3450-HD" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 4 Then
                DefaultStr = "XS3450-YS" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 5 Then
                DefaultStr = "XS3450-CC" & Format(Now(), "yyMM")
            ElseIf AgreementNameType = 10 Then
                DefaultStr = "XS3450-QT" & Format(Now(), "yyMM")
            End If
        End If


        lenStr = Len(DefaultStr)
        ' The filter keeps only existing numbers that start with the same prefix and are exactly
        ' three characters longer, which matches the three-digit seed "001". For example,
        ' "XS3450-YS" plus four yyMM digits is 13 characters, so only 16-character numbers with
        ' that 13-character start are counted. For any other type and name-type pair the prefix
        ' stays empty, lenStr is 0, and the filter matches three-character numbers.
        index = G_objService.SB_GetNextIndex("CRMAgreement", "CRMAgreementNo", "substring(CRMAgreementNo,1," & lenStr & ")='" & DefaultStr & "'and len(CRMAgreementNo)=" & lenStr + 3, "001")
        ' A result longer than four characters is taken as the whole number. A shorter one is
        ' treated as a suffix and appended to the prefix, so "007" gives the prefix followed by
        ' "007".
        If index.Length > 4 Then
            DefaultStr = index
        Else
            ' With an empty prefix, the result is the index alone, such as "001".
            DefaultStr = DefaultStr & index
        End If

        Return DefaultStr
    End Function

End Class
