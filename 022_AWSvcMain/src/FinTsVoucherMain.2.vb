' Loads, saves and deletes one row of the FinTsVoucherMain table, which acts as a rule header for
' building voucher fee rows. The object tracks its own state. Setters that change a value call
' ChangeObjStatus, which turns a saved object into an updated one. LoadFromDB marks the object
' Saved, while CopyFromDB and ClearData reset it to New with ID -1. SaveToDB then chooses INSERT,
' UPDATE or no action from that state. SetService must succeed before any database call, since
' every method works through the shared G_objService. MakeToVoucher finds the header that fits a
' loaded FinVoucher, gathers its FinTsVoucherItem lines, and for fin type 0 writes FinVoucherFee
' rows by matching each source amount to a line.
Imports System.Math
Imports CalvoBex.SysConst
Imports ADODB


Public Class FinTsVoucherMain
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: New inserts, Update rewrites the row, Saved does nothing, and
    ''' any other value is an error.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    Dim strErrorMsg As String

    ''' <summary>
    ''' Holds -1 after ClearData, which means no row yet. SaveToDB fills it from the insert, and
    ''' Load, Copy and Delete use it when no key is passed.
    ''' </summary>
    Dim lVoucherMainID As Integer   '主键
    Dim lVoucherMainType As Integer
    Dim lVoucherFinType As Integer
    Dim lVCdtDbtType As Integer
    Dim lAirSeaType As Integer
    Dim lImExType As Integer
    Dim strDepartmentNo As String
    Dim strSectionNo As String
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String


#Region "Object Status Member"

    ''' <summary>
    ''' Starts through ClearData, so a fresh object has status New, ID -1, zero codes, empty strings
    ''' and MakingDate 1900-01-01.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. On False, any service set earlier
    ''' stays in place and the database methods keep using it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus, so a caller can force any
    ''' state, for example Update to make SaveToDB rewrite an unchanged row.
    ''' </summary>
    Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property
    ''' <summary>
    ''' The message is assigned on known failures and has ErrorToString appended in the error
    ''' handlers. ClearData does not reset it, so text from an earlier call can still be present.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#End Region


#Region "Property Value Members"
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key alone
    ''' does not mark the object dirty, but it does change which row the UPDATE and Delete target.
    ''' </summary>
    Public Property VoucherMainID() As Integer
        Get
            Return lVoucherMainID
        End Get
        Set(ByVal Value As Integer)
            lVoucherMainID = Value
        End Set
    End Property

    Public Property VoucherMainType() As Integer
        Get
            Return lVoucherMainType
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change marks the object dirty. Assigning the same value leaves a Saved
            ' object Saved, so SaveToDB then skips the database.
            If lVoucherMainType <> Value Then
                lVoucherMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property VoucherFinType() As Integer
        Get
            Return lVoucherFinType
        End Get
        Set(ByVal Value As Integer)
            If lVoucherFinType <> Value Then
                lVoucherFinType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property VCdtDbtType() As Integer
        Get
            Return lVCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lVCdtDbtType <> Value Then
                lVCdtDbtType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' In Visual Basic, Nothing and "" compare as equal here, so switching between them
            ' does not count as a change.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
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
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "General Data Procedure Member"

    ''' <summary>
    ''' A key of -1 means "use the current ID". When both are negative, the method returns False at
    ''' once and leaves the fields and the error message untouched. Key 0 passes the check and is
    ''' queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo CatchLoadFromDB

        Dim bRest As Boolean
        If lKey < 0 Then
            lKey = lVoucherMainID
        End If
        If lKey < 0 Then
            Return False
        End If

        bRest = False
        ' Any failure, whether no connection, no row or a runtime error, falls through to the
        ' handler. That handler wipes the fields, so a failed load leaves a New object with ID -1.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB has already copied the ID from the row. This line sets it again
                ' to the requested key.
                lVoucherMainID = lKey
                bRest = True
            Else
                GoTo CatchLoadFromDB
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo CatchLoadFromDB
        End If

        ' Marking the object Saved here means a later setter change flips it to Update rather than
        ' leaving it New.
        lObjStatus = SysObjStatusConstants.ngStatusSave
        Return bRest

CatchLoadFromDB:

        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Loads a row and then detaches it. With ID -1 and status New, the next SaveToDB inserts the
    ''' same values as a new row with a fresh key. Errors are handled inside LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bRest As Boolean
        If lKey < 0 Then
            lKey = lVoucherMainID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' If the key is already held and the status is 1, the ID becomes -1 and the status New;
        ' the database is not read.
        If lKey = lVoucherMainID And lObjStatus = 1 Then
            lVoucherMainID = -1
            lObjStatus = SysObjStatusConstants.ngStatusNew
            Return True
        End If
        ' On failure, LoadFromDB has already cleared the object, so the caller gets False and a
        ' blank New object.
        bRest = LoadFromDB(lKey)
        If bRest Then 'Set new

            lVoucherMainID = -1

            lObjStatus = SysObjStatusConstants.ngStatusNew
            Return True
        End If
        Return False

    End Function
    ''' <summary>
    ''' Returns True without touching the database when the status is Saved. The error branches all
    ''' go to the handler, which appends ErrorToString to the message.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo CatchSaveToDB
        Dim bRest As Boolean
        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysObjStatusConstants.ngStatusNew
                    Dim lNewKey As Integer
                    Dim strSQL As String
                    strSQL = GetInsertSQL()
                    ' Only a positive key counts as success. On 0 or a negative value the status
                    ' stays New, so a retry inserts again.
                    lNewKey = G_objService.DB_GetInsertID(strSQL) 'Save to data table
                    If lNewKey > 0 Then
                        lVoucherMainID = lNewKey
                        lObjStatus = SysObjStatusConstants.ngStatusSave
                        bRest = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo CatchSaveToDB
                    End If
                ' Declaring strSQL again is legal here because each Case block has its own scope.
                Case SysObjStatusConstants.ngStatusUpdate
                    Dim strSQL As String
                    ' The UPDATE targets lVoucherMainID, so this branch needs the ID of a loaded
                    ' or previously inserted row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then 'Save to data table
                        lObjStatus = SysObjStatusConstants.ngStatusSave
                        bRest = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo CatchSaveToDB
                    End If
                Case SysObjStatusConstants.ngStatusSave
                    bRest = True
                ' Delete status and any value other than New, Update and Saved end here as an
                ' error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo CatchSaveToDB
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo CatchSaveToDB
        End If

        Return bRest

CatchSaveToDB:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes by key, defaulting to the current ID. Success is judged only by DB_ExecUpdateSQL's
    ''' result, whatever number of rows it affected.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo CatchDelete

        If lKey < 0 Then
            lKey = lVoucherMainID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Dim bRest As Boolean
        bRest = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From FinTsVoucherMain Where VoucherMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then 'Delete from data table
                bRest = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo CatchDelete
            End If
            bRest = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo CatchDelete
        End If

        ' An object whose own row was deleted ends with status New and ID -1.
        If lKey = lVoucherMainID Then ClearData()
        Return bRest
CatchDelete:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Copies every column of the matching row into the fields without touching lObjStatus, which
    ''' the caller sets. Numbers go through SB_MyVal, strings through SB_MyTrim and the date through
    ''' DB_MyDate.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim bRest As Boolean
        Dim rsData As Recordset

        On Error GoTo CatchLoadData

        rsData = G_objService.DB_ExecSelectSQL("Select * From FinTsVoucherMain Where VoucherMainID = " & lKey)
        ' No row for the key returns False after closing the recordset, and no error text is added
        ' here.
        If rsData.EOF Then
            bRest = False
            rsData.Close()
            Return bRest
        End If

        bRest = True
        lVoucherMainID = G_objService.SB_MyVal(rsData.Fields("VoucherMainID").Value)
        lVoucherMainType = G_objService.SB_MyVal(rsData.Fields("VoucherMainType").Value)
        lVoucherFinType = G_objService.SB_MyVal(rsData.Fields("VoucherFinType").Value)
        lVCdtDbtType = G_objService.SB_MyVal(rsData.Fields("VCdtDbtType").Value)
        lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsData.Fields("ImExType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        rsData.Close()
        Return bRest

CatchLoadData:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Numeric fields are written unquoted. Strings go inside quotes after SB_FormatSQLString, and
    ''' the date uses the "yyyy-MM-dd HH:mm:ss" pattern. The key is not in the SET list and only
    ''' selects the row.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update FinTsVoucherMain Set "
        strSQL = strSQL & "VoucherMainType=" & lVoucherMainType & ","
        strSQL = strSQL & "VoucherFinType=" & lVoucherFinType & ","
        strSQL = strSQL & "VCdtDbtType=" & lVCdtDbtType & ","
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & " Where VoucherMainID=" & lVoucherMainID

        Return strSQL
    End Function

    ''' <summary>
    ''' The key column is left out so the database assigns it and DB_GetInsertID can return it. The
    ''' nine column names and the nine values must stay in the same order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String


        strSQL = "Insert Into FinTsVoucherMain ("
        strSQL = strSQL & "VoucherMainType,"
        strSQL = strSQL & "VoucherFinType,"
        strSQL = strSQL & "VCdtDbtType,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lVoucherMainType & ","
        strSQL = strSQL & lVoucherFinType & ","
        strSQL = strSQL & lVCdtDbtType & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & ")"
        Return strSQL
    End Function

#End Region


#Region "Local Tool Procedure member"
    ''' <summary>
    ''' Resets every field to its empty value and the status to New with ID -1. The error message is
    ''' left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ngStatusNew
        lVoucherMainID = -1
        lVoucherMainType = 0
        lVoucherFinType = 0
        lVCdtDbtType = 0
        lAirSeaType = 0
        lImExType = 0
        strDepartmentNo = ""
        strSectionNo = ""
        ' The string is converted to a Date implicitly, which gives the default making date for a
        ' new object.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()

        ClearData()
    End Sub
    ''' <summary>
    ''' Only Saved becomes Update. New stays New so SaveToDB still inserts, and Update and Delete
    ''' are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ngStatusNew

            Case SysObjStatusConstants.ngStatusUpdate

            Case SysObjStatusConstants.ngStatusSave
                lObjStatus = SysObjStatusConstants.ngStatusUpdate
            Case SysObjStatusConstants.ngStatusDelete

        End Select

    End Sub
#End Region

    ''################通过凭证生成TsMain确定后续生成流程
    ''1.审审

    Function MakeToVoucher(ByVal lMainKey As Integer) As Boolean
        ' Loads voucher lMainKey, finds the rule header for its fin type, direction and
        ' department, loads that header's lines and passes them to the matching flow. Failures are
        ' reported through ErrorMessage. The return value is True once the lines were passed on.
        Dim rsData As ADODB.Recordset
        Dim strSQL As String
        Dim oTsItems As ArrayList
        Dim oVoucher As FinVoucher
        Dim oItem As FinTsVoucherItem

        oTsItems = New ArrayList
        oVoucher = New FinVoucher
        oVoucher.SetService(G_objService)


        If oVoucher.LoadFromDB(lMainKey) Then
            ' Matches on the voucher's fin type, credit/debit type and department. If several
            ' headers match, only the first row returned is used.
            strSQL = "Select VoucherMainID From FinTsVoucherMain Where VoucherFinType=" & oVoucher.VoucherFinType & " And VCdtDbtType=" & oVoucher.VCdtDbtType & " And DepartmentNo='" & G_objService.SB_FormatSQLString(oVoucher.DepartmentNo) & "'"
            rsData = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsData.EOF Then
                ' Reads the item IDs of that header. The same recordset variable now holds the
                ' item list.
                strSQL = "Select VoucherItemID From FinTsVoucherItem Where VoucherMainID=" & rsData.Fields("VoucherMainID").Value
                rsData = G_objService.DB_ExecSelectSQL(strSQL)
                While Not rsData.EOF
                    oItem = New FinTsVoucherItem
                    Call oItem.SetService(G_objService)
                    ' Items that fail to load are skipped without any error, so the rule continues
                    ' with the lines that did load.
                    If oItem.LoadFromDB(rsData.Fields("VoucherItemID").Value) Then
                        oTsItems.Add(oItem)
                    End If
                    rsData.MoveNext()
                End While

                ' Fin type 0 goes to SubMakeVoucherSSSF with the loaded voucher; any other type
                ' goes to SubMakeVoucherYSYF with the key only. The result of either call is
                ' ignored, so MakeToVoucher returns True whenever a rule header was found.
                If oVoucher.VoucherFinType = 0 Then
                    Call SubMakeVoucherSSSF(oVoucher, oTsItems)
                Else
                    Call SubMakeVoucherYSYF(lMainKey, oTsItems)
                End If


            Else
                strErrorMsg = "未找到匹配的凭证生成规则，请检查!"
                Return False
            End If
        Else
            strErrorMsg = "装载凭证信息错误!"
            Return False

        End If




        Return True
    End Function

    ''审审生成流程
    ''明细费用大于0的根据CDType为0的进行生成
    ''剩下的按ItemCacuType为11-调整赛的逻辑生成
    ''生成之后按ItemCacuType为12-生成剩余费用进行生成，如果还有剩余的数据
    Private Function SubMakeVoucherSSSF(ByVal oVoucher As FinVoucher, ByVal oTsItems As ArrayList) As Boolean
        ' Works in stages. The initial amount is matched against a calc type 0 line, and bank fee
        ' and prepay are looked up with types 1 and 2. Each write-off log row of the voucher is
        ' tested against type 10, which saves one fee per row, and type 11, which sums into one
        ' fee per line. A type 12 line then takes any remaining difference.
        Dim lMatchIDX As Integer
        Dim oItem As FinTsVoucherItem
        Dim oVoucherFee As FinVoucherFee
        Dim strSQL As String
        Dim rsFee As ADODB.Recordset
        Dim oAccount As SvcAccount
        '脚本执行变量
        Dim oScript As Fennoza.SysScript.SysScript
        '防止同一个行项目的计算费用中是出现2笔分拆的计算费用
        Dim aryVoucherFee As ArrayList

        ' One script object is created here and reused for every fee type lookup in this call.
        oScript = New Fennoza.SysScript.SysScript(True)
        aryVoucherFee = New ArrayList
        ' This single fee object serves both the initial-amount fee and the residual fee, and
        ' ClearData is called before each use. Log-row fees get their own objects below.
        oVoucherFee = New FinVoucherFee
        Call oVoucherFee.SetService(G_objService)
        oAccount = New SvcAccount
        Call oAccount.SetService(G_objService)

        If oVoucher.VInitFeeAmount > 0 Then
            ' Only calc type, currency and direction are filtered here. The -1 values for account
            ' type, invoice type and tax rate act as wildcards in SubMatchTsItem.
            lMatchIDX = SubMatchTsItem(oTsItems, 0, -1, -1, oVoucher.VInitCurrType, oVoucher.VCdtDbtType, -1)
            If lMatchIDX >= 0 Then
                oItem = oTsItems(lMatchIDX)
                Call oVoucherFee.ClearData()
                oVoucherFee.VoucherID = oVoucher.VoucherID
                oVoucherFee.MakingDate = Now
                oVoucherFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oVoucherFee.LatestDate = Now
                oVoucherFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

                oVoucherFee.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oVoucher.VoucherBankNo, oVoucher.VCdtDbtType)
                oVoucherFee.FeeAmount = VoucherFormatMoney(oVoucher.VInitFeeAmount)
                oVoucherFee.CurrencyType = oVoucher.VInitCurrType
                oVoucherFee.CreditDebitType = oVoucher.VCdtDbtType

                oVoucherFee.VouExchRate = oVoucher.USDExchangRate
                oVoucherFee.VouFeeCurrType = 0
                ' Converts the fee with the voucher's rate. For example, FeeAmount 100 at rate 7
                ' gives VouFeeAmount 700, and with ItemDisRate 0.5 the debit or credit side below
                ' gets 350.
                oVoucherFee.VouFeeAmount = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate)

                ' A line direction of 0 fills the debit side. Any other value fills the credit
                ' side.
                If oItem.ItemCdtDbtType = 0 Then
                    oVoucherFee.VouDebitFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate * oItem.ItemDisRate)
                Else
                    oVoucherFee.VouCreditFee = VoucherFormatMoney(oVoucherFee.FeeAmount * oVoucherFee.VouExchRate * oItem.ItemDisRate)
                End If


                ' A fixed fee type number on the line wins over the script. If both are empty,
                ' FinFeeTypeNo is not set here.
                If oItem.ItemFeeTypeNo.Length > 0 Then
                    oVoucherFee.FinFeeTypeNo = oItem.ItemFeeTypeNo
                ElseIf oItem.ItemFeeTypeScript.Length > 0 Then
                    ' oAccount has not been loaded at this point, so the script receives an
                    ' account object with nothing read from the database.
                    oVoucherFee.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScript, oItem.ItemFeeTypeScript, oAccount, oVoucher)
                End If

                oVoucherFee.FeeNote = ""
                ' The result of SaveToDB is not checked, so a failed save does not stop the later
                ' stages.
                oVoucherFee.SaveToDB()

            Else

            End If
        End If

        If oVoucher.VBankFeeAmount > 0 Then
            lMatchIDX = SubMatchTsItem(oTsItems, 1, -1, -1, oVoucher.VBankFeeCurrType, oVoucher.VCdtDbtType, -1)
            If lMatchIDX >= 0 Then

            Else

            End If
        End If

        If oVoucher.PrePayAmount > 0 Then
            lMatchIDX = SubMatchTsItem(oTsItems, 2, -1, -1, oVoucher.VInitCurrType, oVoucher.VCdtDbtType, -1)
            If lMatchIDX >= 0 Then

            Else

            End If
        End If

        ' Collects the write-off log rows tied to this voucher, each joined to its account, order
        ' bill and account object.
        strSQL = "Select SvcAccount.OrderBillID,SvcOrderBill.OrderBillCode,SvcOrderBill.ShippingDate,SvcOrderBill.DRCode,FinCode,SysAccOverLog.AccOverLogID,SvcAccount.AccountID,SvcAccount.AccountObjectNo,SvcAccount.AccountCode,SvcAccount.TaxRate,AccountObject.SubtractName,"
        strSQL = strSQL & "SvcAccount.InvoiceType,SysAccOverLog.ExchAmount,SysAccOverLog.FinAmount,SysAccOverLog.OverExchRate,SysAccOverLog.InitExchRate,SysAccOverLog.PayAmount,SysAccOverLog.OverFee,SvcAccount.CurrencyType,SvcAccount.CreditDebitType,SvcAccount.AccExchRate,SysAccOverLog.OverFee,SysAccOverLog.OverInvoCode,SysAccOverLog.PayCurrencyType,"
        strSQL = strSQL & "SvcAccount.TotalFeeAmount,SvcAccount.AccountType,AccountObject.ObjectNameC,SysAccOverLog.MakingDate,SysAccOverLog.OverPayType,SysAccOverLog.OverNote"

        ' The *= operator is the legacy outer-join form, so log rows whose account object has no
        ' match in MTObject are still returned, with empty object columns.
        strSQL = strSQL & " From SysAccOverLog,SvcAccount,MTObject As AccountObject,SvcOrderBill Where  SvcAccount.AccountObjectNo *= AccountObject.ObjectNo And SysAccOverLog.AccountID=SvcAccount.AccountID and  SvcAccount.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL = strSQL & " And (SysAccOverLog.VoucherID=" & oVoucher.VoucherID & ")"

        rsFee = G_objService.DB_ExecSelectSQL(strSQL)
        If Not rsFee.EOF Then
            While Not rsFee.EOF
                ' Type 10 is matched with all five row values: account type, invoice type,
                ' currency, direction and tax rate. A match writes one fee for this log row right
                ' away.
                lMatchIDX = SubMatchTsItem(oTsItems, 10, G_objService.SB_MyVal(rsFee.Fields("AccountType").Value), G_objService.SB_MyVal(rsFee.Fields("InvoiceType").Value), G_objService.SB_MyVal(rsFee.Fields("CurrencyType").Value), G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value), G_objService.SB_MyVal(rsFee.Fields("TaxRate").Value))
                If lMatchIDX >= 0 Then
                    oItem = oTsItems(lMatchIDX)

                    ' A new fee object for each row keeps the saved fees separate from one
                    ' another.
                    oVoucherFee = New FinVoucherFee
                    oVoucherFee.SetService(G_objService)
                    oVoucherFee.VoucherID = oVoucher.VoucherID
                    oVoucherFee.OrderBillID = G_objService.SB_MyTrim(rsFee.Fields("OrderBillID").Value)
                    oVoucherFee.AccOverLogID = G_objService.SB_MyVal(rsFee.Fields("AccOverLogID").Value)
                    oVoucherFee.MakingDate = Now
                    oVoucherFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oVoucherFee.LatestDate = Now
                    oVoucherFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

                    oVoucherFee.FeeObjectNo = G_objService.SB_MyTrim(rsFee.Fields("AccountObjectNo").Value)
                    oVoucherFee.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oVoucherFee.FeeObjectNo, G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value))
                    oVoucherFee.FeeOjbectName = G_objService.SB_MyTrim(rsFee.Fields("SubtractName").Value)

                    oVoucherFee.RefCode = G_objService.SB_MyTrim(rsFee.Fields("OrderBillCode").Value)
                    oVoucherFee.FentryCode = G_objService.SB_MyTrim(rsFee.Fields("DRCode").Value)

                    oVoucherFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsFee.Fields("OverFee").Value))
                    oVoucherFee.CurrencyType = G_objService.SB_MyVal(rsFee.Fields("CurrencyType").Value)
                    ' Takes the default rate for the fee currency, limited by an extra condition
                    ' to rates dated no later than the voucher date.
                    oVoucherFee.VouExchRate = G_objService.SV_GetDefTsExchRate(oVoucherFee.CurrencyType, 0, " And ExchDate<='" & Format(oVoucher.VoucherDate, "yyyy-MM-dd") & "'")

                    oVoucherFee.VouFeeCurrType = G_objService.SB_MyVal(rsFee.Fields("PayCurrencyType").Value)
                    oVoucherFee.VouFeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsFee.Fields("PayAmount").Value))

                    oVoucherFee.CreditDebitType = G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value)

                    If oItem.ItemFeeTypeNo.Length > 0 Then
                        oVoucherFee.FinFeeTypeNo = oItem.ItemFeeTypeNo
                    ElseIf oItem.ItemFeeTypeScript.Length > 0 Then
                        ' The account is loaded only when a script must run, so the script sees
                        ' the account of the current log row.
                        oAccount.LoadFromDB(G_objService.SB_MyVal(rsFee.Fields("AccountID").Value))

                        oVoucherFee.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScript, oItem.ItemFeeTypeScript, oAccount, oVoucher)
                    End If
                    oVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.mstFinObjectData, oVoucherFee.FeeObjectNo) & " " & oVoucherFee.RefCode
                    oVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.mstFinFeeType, oVoucherFee.FinFeeTypeNo)

                    oVoucherFee.SaveToDB()
                Else

                End If

                ' The same log row is also tested against type 11, so one row can yield both a
                ' type 10 fee and a share of a type 11 total.
                lMatchIDX = SubMatchTsItem(oTsItems, 11, G_objService.SB_MyVal(rsFee.Fields("AccountType").Value), G_objService.SB_MyVal(rsFee.Fields("InvoiceType").Value), G_objService.SB_MyVal(rsFee.Fields("CurrencyType").Value), G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value), G_objService.SB_MyVal(rsFee.Fields("TaxRate").Value))
                If lMatchIDX >= 0 Then
                    oItem = oTsItems(lMatchIDX)
                    oVoucherFee = New FinVoucherFee
                    oVoucherFee.SetService(G_objService)
                    oVoucherFee.VoucherID = oVoucher.VoucherID
                    oVoucherFee.OrderBillID = G_objService.SB_MyTrim(rsFee.Fields("OrderBillID").Value)
                    oVoucherFee.AccOverLogID = G_objService.SB_MyVal(rsFee.Fields("AccOverLogID").Value)

                    oVoucherFee.MakingDate = Now
                    oVoucherFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oVoucherFee.LatestDate = Now
                    oVoucherFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

                    oVoucherFee.FeeObjectNo = G_objService.SB_MyTrim(rsFee.Fields("AccountObjectNo").Value)
                    oVoucherFee.FinFeeObjectNo = VoucherCvtObjToFinCode(G_objService, oVoucherFee.FeeObjectNo, G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value))

                    oVoucherFee.FeeOjbectName = G_objService.SB_MyTrim(rsFee.Fields("SubtractName").Value)
                    oVoucherFee.RefCode = G_objService.SB_MyTrim(rsFee.Fields("OrderBillCode").Value)
                    oVoucherFee.FentryCode = G_objService.SB_MyTrim(rsFee.Fields("DRCode").Value)


                    oVoucherFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsFee.Fields("OverFee").Value))

                    oVoucherFee.CurrencyType = G_objService.SB_MyVal(rsFee.Fields("CurrencyType").Value)
                    oVoucherFee.VouExchRate = G_objService.SV_GetDefTsExchRate(oVoucherFee.CurrencyType, 0, " And ExchDate<='" & Format(oVoucher.VoucherDate, "yyyy-MM-dd") & "'")

                    oVoucherFee.VouFeeCurrType = G_objService.SB_MyVal(rsFee.Fields("PayCurrencyType").Value)
                    oVoucherFee.VouFeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(rsFee.Fields("PayAmount").Value))

                    oVoucherFee.CreditDebitType = G_objService.SB_MyVal(rsFee.Fields("CreditDebitType").Value)

                    If oItem.ItemFeeTypeNo.Length > 0 Then
                        oVoucherFee.FinFeeTypeNo = oItem.ItemFeeTypeNo
                    ElseIf oItem.ItemFeeTypeScript.Length > 0 Then
                        oAccount.LoadFromDB(G_objService.SB_MyVal(rsFee.Fields("AccountID").Value))
                        oVoucherFee.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScript, oItem.ItemFeeTypeScript, oAccount, oVoucher)
                    End If

                    oVoucherFee.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.mstFinObjectData, oVoucherFee.FeeObjectNo) & " " & oVoucherFee.RefCode
                    oVoucherFee.FeeTypeName = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.mstFinFeeType, oVoucherFee.FinFeeTypeNo)
                    ' Type 11 fees are not saved here. They are kept in the list, and the line
                    ' records which entry to save later.
                    aryVoucherFee.Add(oVoucherFee)


                    ' For example, two rows matching the same line with OverFee 30 and 20 give
                    ' TotalFeeAmount 50 and TotalCount 2. ArrIdx points to the second row's fee,
                    ' which is later saved once with FeeAmount 50.
                    oItem.TotalFeeAmount = oItem.TotalFeeAmount + VoucherFormatMoney(G_objService.SB_MyVal(rsFee.Fields("OverFee").Value))
                    oItem.TotalCount = oItem.TotalCount + 1
                    oItem.ArrIdx = aryVoucherFee.Count - 1

                End If


                rsFee.MoveNext()
            End While


            Dim I As Integer

            ' Saves one summed fee for each type 11 line whose total is above zero. Lines with a
            ' zero or negative total write nothing.
            For I = 0 To oTsItems.Count - 1
                oItem = oTsItems.Item(I)
                If oItem.ItemCacuType = 11 And oItem.TotalFeeAmount > 0 Then
                    ' Apart from FeeAmount, the saved fee keeps the object, reference and payment
                    ' values of the last log row that matched the line.
                    oVoucherFee = aryVoucherFee.Item(oItem.ArrIdx)
                    oVoucherFee.FeeAmount = oItem.TotalFeeAmount
                    oVoucherFee.SaveToDB()
                End If
            Next

            ' The type 12 line is matched only on currency 0, with every other filter open.
            lMatchIDX = SubMatchTsItem(oTsItems, 12, -1, -1, 0, -1, -1)
            If lMatchIDX >= 0 Then
                oItem = oTsItems(lMatchIDX)

                ' Reloads the voucher so the two pay totals are read from the database at this
                ' point, not from the copy loaded at the start.
                If oVoucher.LoadFromDB(oVoucher.VoucherID) Then
                    ' For example, credit total 1000 and pay total 980 differ by 20. A line
                    ' direction of 0 puts 20 on the debit side; otherwise the credit side gets 980
                    ' - 1000 = -20.
                    If oVoucher.VPayMakeCreditAmount - oVoucher.VPayMakeAmount <> 0 Then
                        ' oVoucherFee still refers to the last fee object assigned above, and
                        ' ClearData resets it before it is filled as the residual fee.
                        Call oVoucherFee.ClearData()
                        oVoucherFee.VoucherID = oVoucher.VoucherID
                        oVoucherFee.MakingDate = Now
                        oVoucherFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        oVoucherFee.LatestDate = Now
                        oVoucherFee.LatestPersonNo = G_objService.LG_GetParaStr(101)


                        If oItem.ItemCdtDbtType = 0 Then
                            oVoucherFee.VouDebitFee = VoucherFormatMoney((oVoucher.VPayMakeCreditAmount - oVoucher.VPayMakeAmount))
                        Else
                            oVoucherFee.VouCreditFee = VoucherFormatMoney((oVoucher.VPayMakeAmount - oVoucher.VPayMakeCreditAmount))
                        End If



                        If oItem.ItemFeeTypeNo.Length > 0 Then
                            oVoucherFee.FinFeeTypeNo = oItem.ItemFeeTypeNo
                        ElseIf oItem.ItemFeeTypeScript.Length > 0 Then
                            ' oAccount here is whichever account was last loaded for a script in
                            ' the loop, or an unloaded object if none was.
                            oVoucherFee.FinFeeTypeNo = SubGetScriptFinFeeTypeNo(oScript, oItem.ItemFeeTypeScript, oAccount, oVoucher)
                        End If

                        oVoucherFee.SaveToDB()
                    End If
                End If
            End If

        Else
            ' When the voucher has no write-off log rows, the type 10, 11 and 12 stages write
            ' nothing. A type 0 fee may already have been saved above.
            strErrorMsg = "未找到此凭证下的销账记录，请检查!"
            Return False
        End If


        Return False
    End Function

    Private Function SubMakeVoucherYSYF(ByVal lVoucherID As Integer, ByVal oTsItems As ArrayList) As Boolean
        Return False
    End Function

    '根据匹配类型及各项条件获取oTsItems中匹配项的索引值
    Private Function SubMatchTsItem(ByVal oTsItems As ArrayList, ByVal lMatchType As Integer, ByVal lAccountType As Integer, ByVal lInvoiceType As Integer, ByVal lCurrencyType As Integer, ByVal lCrediDebitType As Integer, ByVal sTaxRate As Single) As Integer
        ' Returns the index of the first line whose ItemCacuType equals lMatchType and whose
        ' filters agree, or -1 if none does. A filter is skipped when either side is -1. For
        ' example, a line with currency 2 and tax -1 matches a call with currency 2 and tax 0.06.
        ' Invoice type is compared against ItemPrepayFlag.
        Dim I As Integer
        Dim oItem As FinTsVoucherItem
        Dim bMatch As Boolean

        For I = 0 To oTsItems.Count - 1
            oItem = oTsItems.Item(I)

            If oItem.ItemCacuType = lMatchType Then
                ' Each candidate starts as a match, and any filter that disagrees clears it.
                bMatch = True

                ' Tax rates are compared as exact Single values.
                If oItem.ItemTaxRate <> -1 And sTaxRate <> -1 Then
                    If oItem.ItemTaxRate <> sTaxRate Then
                        bMatch = False
                    End If
                End If
                If oItem.ItemAccType <> -1 And lAccountType <> -1 Then
                    If oItem.ItemAccType <> lAccountType Then
                        bMatch = False
                    End If
                End If

                If oItem.ItemPrepayFlag <> -1 And lInvoiceType <> -1 Then
                    If oItem.ItemPrepayFlag <> lInvoiceType Then
                        bMatch = False
                    End If
                End If

                If oItem.ItemCurrency <> -1 And lCurrencyType <> -1 Then
                    If oItem.ItemCurrency <> lCurrencyType Then
                        bMatch = False
                    End If
                End If

                If oItem.ItemCdtDbtType <> -1 And lCrediDebitType <> -1 Then
                    If oItem.ItemCdtDbtType <> lCrediDebitType Then
                        bMatch = False
                    End If
                End If

                If bMatch Then
                    Return I
                End If
            End If
        Next
        Return -1
    End Function


    ''执行脚本部分
    Private Function SubGetScriptFinFeeTypeNo(ByVal oScript As Fennoza.SysScript.SysScript, ByVal strScript As String, ByVal oAccount As SvcAccount, ByVal oVoucher As FinVoucher) As String
        ' Visual Basic bounds give 11 input slots and 4 output slots. Only input 0 (account) and
        ' input 1 (voucher) are filled, and only output 0 is read back.
        Dim oScriptInputs(10) As Object
        Dim oScriptOutputs(3) As Object

        ' The shared script object gets new source code on every call, so each lookup runs the
        ' script text of its own line.
        oScript.SourceCode = strScript
        oScriptInputs(0) = oAccount
        oScriptInputs(1) = oVoucher
        Try
            ' A False result or an exception both yield an empty fee type. The exception message
            ' is also written through Sys_WriteDebug.
            If oScript.Running(G_objService, oScriptInputs, oScriptOutputs) Then
                Return G_objService.SB_MyTrim(oScriptOutputs(0))
            Else
                Return ""
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SubGetScriptFinFeeTypeNo", ex.Message)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns strNote unchanged. The account and voucher arguments are not read.
    ''' </summary>
    Private Function SubCvtFinItemNote(ByVal strNote As String, ByVal oAccount As SvcAccount, ByVal oVoucher As FinVoucher) As String
        Dim strRest As String

        strRest = strNote

        Return strRest
    End Function

End Class
