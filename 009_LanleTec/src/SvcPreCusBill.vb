''' <summary>
''' Holds one row of the SvcPreCusBill table in private fields, exposes it through properties, and
''' reads and writes it with SQL built here and run through G_objService, which SetService must
''' store before any database call. lObjStatus decides what SaveToDB does: ClearData (run by the
''' constructor) gives New with key -1, LoadFromDB gives Old, and a successful save gives NewSaved.
''' A setter that really changes a value turns NewSaved back into Old, so the next save writes
''' again. CopyFromDB loads a row, then drops its key so the next save inserts a duplicate. Delete
''' reloads the row before removing it.
''' </summary>
Public Class SvcPreCusBill
    Inherits CalvoBex.SysBaseCargo
#Region "初始化"
    ''' <summary>
    ''' Starts every object as a blank New record with key -1, so a first SaveToDB inserts rather
    ''' than updates.
    ''' </summary>
    Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a connection; otherwise it returns False
    ''' and leaves G_objService as it was, so later database calls use whatever service was set
    ''' before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        SetService = False
    End Function
#End Region
#Region "全局变量"
    ''' <summary>
    ''' Picks the path in SaveToDB: New inserts, Old updates, NewSaved does nothing. A Modify value
    ''' falls to SaveToDB's Case Else and fails with the state error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set only by SaveToDB and Delete on failure and never cleared on success, so after a True
    ''' result it may still hold an older message. LoadFromDB failures do not write here.
    ''' </summary>
    Private strErrorMsg As String
#End Region
#Region "数据变量"
    ''' <summary>
    ''' Key of the row in memory; -1 means no row. After an insert it takes whatever DB_GetInsertID
    ''' returned.
    ''' </summary>
    Private lPreCusBillID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLastPersonNo As String
    Private dtLastDate As Date
    Private lStatus As Integer
    Private strPreCustomsCode As String
    Private dtOrderIssueDate As Date
    Private strTermsOfTrade As String
    Private strPaymentTerms As String
    Private strSupplierNo As String
    Private strCountryOfOrigin As String
    Private dtPreShippingDate As Date
    Private strInvoiceCode As String
    Private dtInvoiceDate As Date
    Private cPalletQty As Decimal
    Private cGrossWT As Decimal
#End Region
#Region "属性定义"
    ''' <summary>
    ''' Assigns directly, bypassing ChangeObjStatus, so a caller can force a path; for example,
    ''' setting Old makes the next SaveToDB issue an UPDATE on the current key.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
        Get
            ObjStatus = lObjStatus
        End Get
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the data setters, this does not call ChangeObjStatus. On a NewSaved object a new key
    ''' therefore leaves SaveToDB a no-op; on an Old object the next update targets the new key.
    ''' LoadFromDB, CopyFromDB and Delete also fall back to this key when called without one.
    ''' </summary>
    Public Property PreCusBillID() As Integer
        Set(ByVal value As Integer)
            lPreCusBillID = value
        End Set
        Get
            PreCusBillID = lPreCusBillID
        End Get
    End Property
    ''' <summary>
    ''' All data setters follow this pattern. Only a real change calls ChangeObjStatus, so assigning
    ''' the value already held keeps NewSaved, and SaveToDB then sends nothing.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OrderBillID = lOrderBillID
        End Get
    End Property
    Public Property HBillID() As Integer
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            HBillID = lHBillID
        End Get
    End Property
    Public Property MakingPersonNo() As String
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over an
            ' empty string counts as no change and the status stays as it was.
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
    End Property
    Public Property MakingDate() As Date
        Set(ByVal value As Date)
            ' Date values compare exactly, including the time part; a new value that differs only
            ' by seconds still counts as a change.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            MakingDate = dtMakingDate
        End Get
    End Property
    Public Property LastPersonNo() As String
        Set(ByVal value As String)
            If strLastPersonNo <> value Then
                strLastPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            LastPersonNo = strLastPersonNo
        End Get
    End Property
    Public Property LastDate() As Date
        Set(ByVal value As Date)
            If dtLastDate <> value Then
                dtLastDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            LastDate = dtLastDate
        End Get
    End Property
    Public Property Status() As Integer
        Set(ByVal value As Integer)
            If lStatus <> value Then
                lStatus = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Status = lStatus
        End Get
    End Property
    Public Property PreCustomsCode() As String
        Set(ByVal value As String)
            If strPreCustomsCode <> value Then
                strPreCustomsCode = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            PreCustomsCode = strPreCustomsCode
        End Get
    End Property
    Public Property OrderIssueDate() As Date
        Set(ByVal value As Date)
            If dtOrderIssueDate <> value Then
                dtOrderIssueDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OrderIssueDate = dtOrderIssueDate
        End Get
    End Property
    Public Property TermsOfTrade() As String
        Set(ByVal value As String)
            If strTermsOfTrade <> value Then
                strTermsOfTrade = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            TermsOfTrade = strTermsOfTrade
        End Get
    End Property
    Public Property PaymentTerms() As String
        Set(ByVal value As String)
            If strPaymentTerms <> value Then
                strPaymentTerms = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            PaymentTerms = strPaymentTerms
        End Get
    End Property
    Public Property SupplierNo() As String
        Set(ByVal value As String)
            If strSupplierNo <> value Then
                strSupplierNo = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            SupplierNo = strSupplierNo
        End Get
    End Property
    Public Property CountryOfOrigin() As String
        Set(ByVal value As String)
            If strCountryOfOrigin <> value Then
                strCountryOfOrigin = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            CountryOfOrigin = strCountryOfOrigin
        End Get
    End Property
    Public Property PreShippingDate() As Date
        Set(ByVal value As Date)
            If dtPreShippingDate <> value Then
                dtPreShippingDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            PreShippingDate = dtPreShippingDate
        End Get
    End Property
    Public Property InvoiceCode() As String
        Set(ByVal value As String)
            If strInvoiceCode <> value Then
                strInvoiceCode = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            InvoiceCode = strInvoiceCode
        End Get
    End Property
    Public Property InvoiceDate() As Date
        Set(ByVal value As Date)
            If dtInvoiceDate <> value Then
                dtInvoiceDate = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            InvoiceDate = dtInvoiceDate
        End Get
    End Property
    Public Property PalletQty() As Decimal
        Set(ByVal value As Decimal)
            ' Decimal compares by value, so 12.50 replacing 12.5 is no change and leaves the
            ' status alone.
            If cPalletQty <> value Then
                cPalletQty = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            PalletQty = cPalletQty
        End Get
    End Property
    Public Property GrossWT() As Decimal
        Set(ByVal value As Decimal)
            If cGrossWT <> value Then
                cGrossWT = value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            GrossWT = cGrossWT
        End Get
    End Property
#End Region
#Region "数据操作"
    ''' <summary>
    ''' A negative argument, including the default -1, falls back to the held key. If that is
    ''' negative as well, as after ClearData, the method returns False without touching the
    ''' database. A key of 0 is still queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPreCusBillID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        ' The key and status are set only after the fields load, so a failed load never leaves Old
        ' paired with another row's key.
        If LoadDataFromDB(lKey) Then
            lPreCusBillID = lKey
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_Old
            LoadFromDB = True
        Else
            ' LoadDataFromDB may have filled some fields before a conversion failed. Clearing here
            ' leaves a blank New object with key -1 rather than half a row.
            Call ClearData(False)
            LoadFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate. On success the fields hold the row's values,
    ''' the key is -1 and the status is New.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPreCusBillID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' Same key and just saved: the fields in memory already match the row, so nothing is
        ' reloaded. As on the reload path, the key drops to -1 and the status flips to New, and the
        ' next SaveToDB then inserts these values as a further row.
        If lKey = lPreCusBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_NewSaved Then
            lPreCusBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
            CopyFromDB = True
            Exit Function
        End If
        ' On failure LoadFromDB has already cleared the object, so the caller gets a blank New
        ' record and False.
        If LoadFromDB(lKey) Then
            lPreCusBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function
    ''' <summary>
    ''' Returns True for NewSaved without any SQL. Each failure leaves its reason in ErrorMessage. A
    ''' success always ends in NewSaved, so a second call with no edits between is a no-op.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String = String.Empty
        Dim Ex As Exception
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
                    strSql = GetInsertSQL()
                    ' The returned value replaces the key even when it is 0 or less. A failed
                    ' insert therefore leaves a non-positive key and the status New, and a retry
                    ' inserts again.
                    lPreCusBillID = G_objService.DB_GetInsertID(strSql, False)
                    If lPreCusBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_NewSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_Old
                    ' The UPDATE's Where uses the held key, so the object must have been loaded,
                    ' or saved and edited, for the right row to change.
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_NewSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_NewSaved
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch Ex
            strErrorMsg = Ex.Message
            SaveToDB = False
        End Try
    End Function
    ''' <summary>
    ''' The key falls back as in LoadFromDB. The row is reloaded first, so a key with no row fails
    ''' before any DELETE is sent, and the object ends up holding the row being deleted.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSql As String = String.Empty
        Dim Ex As Exception
        If lKey < 0 Then lKey = lPreCusBillID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Exit Function
        End If
        ' When the key has no row, the fields are left as they were. When a conversion throws
        ' midway, the fields are left partly overwritten, under the old key and status.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lPreCusBillID = lKey
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_Old
        ' The key is an Integer joined into the text, so only its digits reach the SQL.
        strSql = "Delete From SvcPreCusBill Where PreCusBillID= " & lKey
        Try
            ' After a successful delete the object is reset to a blank New record with key -1.
            ' Saving it without new data would insert a row of defaults.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
                Call ClearData(False)
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch Ex
            strErrorMsg = Ex.Message
            Delete = False
        End Try
    End Function
    ''' <summary>
    ''' Fills only the data fields; callers set the key and status. A Nothing table or zero rows
    ''' returns False with the fields untouched, and only the first row returned is read.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim TmpTable As DataTable
        Dim Ex As Exception
        Try
            TmpTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcPreCusBill Where PreCusBillID= " & lKey, False)
            If TmpTable Is Nothing Then
                LoadDataFromDB = False
                Exit Function
            ElseIf TmpTable.Rows.Count = 0 Then
                LoadDataFromDB = False
                Exit Function
            End If
            ' Fields are assigned in order. If a conversion such as CInt throws, the fields before
            ' it keep their new values and the rest keep their old ones.
            lOrderBillID = CInt(G_objService.SB_MyVal(TmpTable.Rows(0)("OrderBillID")))
            lHBillID = CInt(G_objService.SB_MyVal(TmpTable.Rows(0)("HBillID")))
            strMakingPersonNo = G_objService.SB_MyTrim(TmpTable.Rows(0)("MakingPersonNo"))
            dtMakingDate = G_objService.DB_MyDate(TmpTable.Rows(0)("MakingDate"))
            strLastPersonNo = G_objService.SB_MyTrim(TmpTable.Rows(0)("LastPersonNo"))
            dtLastDate = G_objService.DB_MyDate(TmpTable.Rows(0)("LastDate"))
            lStatus = CInt(G_objService.SB_MyVal(TmpTable.Rows(0)("Status")))
            strPreCustomsCode = G_objService.SB_MyTrim(TmpTable.Rows(0)("PreCustomsCode"))
            dtOrderIssueDate = G_objService.DB_MyDate(TmpTable.Rows(0)("OrderIssueDate"))
            strTermsOfTrade = G_objService.SB_MyTrim(TmpTable.Rows(0)("TermsOfTrade"))
            strPaymentTerms = G_objService.SB_MyTrim(TmpTable.Rows(0)("PaymentTerms"))
            strSupplierNo = G_objService.SB_MyTrim(TmpTable.Rows(0)("SupplierNo"))
            strCountryOfOrigin = G_objService.SB_MyTrim(TmpTable.Rows(0)("CountryOfOrigin"))
            dtPreShippingDate = G_objService.DB_MyDate(TmpTable.Rows(0)("PreShippingDate"))
            strInvoiceCode = G_objService.SB_MyTrim(TmpTable.Rows(0)("InvoiceCode"))
            dtInvoiceDate = G_objService.DB_MyDate(TmpTable.Rows(0)("InvoiceDate"))
            cPalletQty = CDec(G_objService.SB_MyVal(TmpTable.Rows(0)("PalletQty")))
            cGrossWT = CDec(G_objService.SB_MyVal(TmpTable.Rows(0)("GrossWT")))
            LoadDataFromDB = True
        Catch Ex
            ' Load errors go to the debug log, not ErrorMessage, and the caller sees only False.
            G_objService.Sys_WriteDebug("SvcPreCusBill.LoadDataFromDB", Ex.Message)
            LoadDataFromDB = False
        End Try
    End Function
    ''' <summary>
    ''' Lists every data column with its current field value. It must cover the same columns as
    ''' GetInsertSQL and LoadDataFromDB, or a save and reload would lose a value.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        GetUpdateSQL = "Update SvcPreCusBill Set "
        GetUpdateSQL = GetUpdateSQL & "OrderBillID =" & lOrderBillID & ","
        GetUpdateSQL = GetUpdateSQL & "HBillID =" & lHBillID & ","
        ' Strings are passed through SB_FormatSQLString and then wrapped in single quotes. Numbers
        ' are joined unquoted.
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written in yyyy-MM-dd HH:mm:ss form; the ClearData default becomes '1900-01-01
        ' 00:00:00'.
        GetUpdateSQL = GetUpdateSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "LastPersonNo ='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "LastDate ='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "Status =" & lStatus & ","
        GetUpdateSQL = GetUpdateSQL & "PreCustomsCode ='" & G_objService.SB_FormatSQLString(strPreCustomsCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "OrderIssueDate ='" & Format(dtOrderIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "TermsOfTrade ='" & G_objService.SB_FormatSQLString(strTermsOfTrade) & "',"
        GetUpdateSQL = GetUpdateSQL & "PaymentTerms ='" & G_objService.SB_FormatSQLString(strPaymentTerms) & "',"
        GetUpdateSQL = GetUpdateSQL & "SupplierNo ='" & G_objService.SB_FormatSQLString(strSupplierNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CountryOfOrigin ='" & G_objService.SB_FormatSQLString(strCountryOfOrigin) & "',"
        GetUpdateSQL = GetUpdateSQL & "PreShippingDate ='" & Format(dtPreShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "InvoiceDate ='" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "PalletQty =" & cPalletQty & ","
        ' The last column has no trailing comma, so the Where clause follows it directly.
        GetUpdateSQL = GetUpdateSQL & "GrossWT =" & cGrossWT & ""
        GetUpdateSQL = GetUpdateSQL & " Where PreCusBillID =" & lPreCusBillID
    End Function
    ''' <summary>
    ''' The key column is left out of the insert. SaveToDB takes the new key from DB_GetInsertID
    ''' instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into SvcPreCusBill ("
        GetInsertSQL = GetInsertSQL & "OrderBillID,"
        GetInsertSQL = GetInsertSQL & "HBillID,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "LastPersonNo,"
        GetInsertSQL = GetInsertSQL & "LastDate,"
        GetInsertSQL = GetInsertSQL & "Status,"
        GetInsertSQL = GetInsertSQL & "PreCustomsCode,"
        GetInsertSQL = GetInsertSQL & "OrderIssueDate,"
        GetInsertSQL = GetInsertSQL & "TermsOfTrade,"
        GetInsertSQL = GetInsertSQL & "PaymentTerms,"
        GetInsertSQL = GetInsertSQL & "SupplierNo,"
        GetInsertSQL = GetInsertSQL & "CountryOfOrigin,"
        GetInsertSQL = GetInsertSQL & "PreShippingDate,"
        GetInsertSQL = GetInsertSQL & "InvoiceCode,"
        GetInsertSQL = GetInsertSQL & "InvoiceDate,"
        GetInsertSQL = GetInsertSQL & "PalletQty,"
        GetInsertSQL = GetInsertSQL & "GrossWT"
        GetInsertSQL = GetInsertSQL & ") Values("
        ' Values must stay in the same order as the column list above. Moving one line here
        ' without its column would write values into the wrong columns.
        GetInsertSQL = GetInsertSQL & lOrderBillID & ","
        GetInsertSQL = GetInsertSQL & lHBillID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & lStatus & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPreCustomsCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtOrderIssueDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strTermsOfTrade) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPaymentTerms) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSupplierNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCountryOfOrigin) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtPreShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & cPalletQty & ","
        GetInsertSQL = GetInsertSQL & cGrossWT & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function
#End Region
#Region "类控制"
    ''' <summary>
    ''' Resets the object to a blank New record. Both ids and both bill references become -1, dates
    ''' become 1900-01-01, numbers become 0 and strings become empty. The bCopy argument is not read
    ''' here.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
        lPreCusBillID = -1
        ' OrderBillID and HBillID default to -1, not 0, so saving without setting them writes -1
        ' into those columns.
        lOrderBillID = -1
        lHBillID = -1
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        lStatus = 0
        strPreCustomsCode = ""
        dtOrderIssueDate = CDate("1900-01-01")
        strTermsOfTrade = ""
        strPaymentTerms = ""
        strSupplierNo = ""
        strCountryOfOrigin = ""
        dtPreShippingDate = CDate("1900-01-01")
        strInvoiceCode = ""
        dtInvoiceDate = CDate("1900-01-01")
        cPalletQty = 0
        cGrossWT = 0
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only NewSaved moves, to Old. A New object still inserts, and an Old one still updates. For
    ''' example, an insert returns key 57 and sets NewSaved; changing GrossWT from 10 to 12 flips
    ''' the status to Old, and the next SaveToDB sends an Update with "Where PreCusBillID =57".
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_New
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_Old
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_NewSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysOS_Old
            Case CalvoBex.SysConst.SysObjStatusConstants.SysOS_Modify
        End Select
    End Sub
#End Region
End Class
