' Generates accounting vouchers and their fee lines from service account records and voucher
' templates, and builds period-end vouchers. The batch entry methods save a FinVoucher header,
' stamp the source SvcAccount rows with its VoucherID and then call MakeVoucher. MakeVoucher and
' MakeVouchers reload the header, delete its system-generated lines, load the ordered template
' items and pass both to a builder. Builders query the source rows and let SubMatchTsItem pick,
' for each row, the first template item on each side. Each row and item become FinVoucherFee lines
' in a shared list, which is summed into the header totals, inserted as one batch, and followed by
' a second save of the header. Failures leave a message in strErrorMsg, and the period routines
' first delete earlier vouchers whose note carries the same period text.
Imports System.Text
Imports LanleTec
Imports CalvoBex.SysConst
Imports ADODB
Public Class FinTsVoucherMain
    Inherits LanleTec.FinTsVoucherMain

#Region "变量"
    '当前错误描述
    Private strErrorMsg As String
    ''' <summary>
    ''' Reset to an empty string by SubMakeVoucherByAccountOver just before the management-cost
    ''' lines of bill-less accounts are built.
    ''' </summary>
    Private feenotes As String = ""

    ''' <summary>
    ''' Exposes strErrorMsg to callers. Nothing in this class resets it, so a message left by an
    ''' earlier failure is still returned after a later call succeeds.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Copies the template header keyed by lMyKey into this instance and re-creates all of its
    ''' items under it. A key of zero or less, or a header that fails to load, returns False before
    ''' anything is written. ObjStatus is set to SOS_NORMAL before SaveToDB, and the VoucherMainID
    ''' the object holds after that save becomes the parent of every copied item.
    ''' </summary>
    Public Function DoCopy(lMyKey As Integer) As Boolean
        If lMyKey <= 0 Then Return False
        If LoadFromDB(lMyKey) = False Then Return False

        ObjStatus = SysObjStatusConstants.SOS_NORMAL
        If SaveToDB() = False Then Return False


        ' The item list is read with the source key lMyKey, not with the saved header's ID, so it
        ' selects the items of the template being copied.
        Dim strSQL = "Select FinTsVoucherItem.VoucherItemID from FinTsVoucherItem where VoucherMainID=" & lMyKey
        Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)

        ' Each item is loaded by its ID, gets the same status as the header and is re-parented to
        ' the saved header before its own save. The method reports True once the loop has run over
        ' every item row.
        tmpTable.AsEnumerable().ToList().ForEach(Sub(r)
                                                     Dim insertItem = New FinTsVoucherItem()
                                                     insertItem.SetService(G_objService)
                                                     insertItem.LoadFromDB(r.Field(Of Integer)("VoucherItemID"))
                                                     insertItem.ObjStatus = SysObjStatusConstants.SOS_NORMAL
                                                     insertItem.VoucherMainID = VoucherMainID
                                                     insertItem.SaveToDB()
                                                 End Sub)
        Return True
    End Function


#End Region

    ''' <summary>
    ''' Builds up to two vouchers dated dtMyDate from accounts ready for posting: one for rows with
    ''' CreditDebitType 0 and one for rows with CreditDebitType 1, each only when its query returns
    ''' rows. strAttSQL is appended verbatim after the fixed conditions, so a non-empty value has to
    ''' continue the WHERE clause, for example with " and ...". Each voucher is saved first so that
    ''' it owns a VoucherID; the selected accounts are then stamped with that ID and MakeVoucher
    ''' builds the lines.
    ''' </summary>
    Public Function MakeACCToVoucherNew(ByVal dtMyDate As DateTime, ByVal strAttSQL As String) As Boolean
        Dim tmpVoucherMain As New FinVoucher


        ' The same FinVoucher object serves both passes. It gets the shared service here and is
        ' cleared and refilled before each pass.
        tmpVoucherMain.SetService(Me.G_objService)

        Dim strSQL As String
        '计算方法：费用金额 科目余额

        strSQL = ""
        ' Eligible rows: the joined SvcHBill has MBLCloseFlag 1, the amount is non-zero, HBillID
        ' is positive, the account has no voucher yet (AccVoucherID -1), AccountType is 0 or 2,
        ' and lockFeeDate lies after a fixed cutoff.
        strSQL = strSQL & " select SvcAccount.AccountID, SvcAccount.TotalFeeAmount,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,"
        strSQL = strSQL & " SvcAccount.ExchangeRate,SvcAccount.HBillID,SvcAccount.AccountType,SvcAccount.InnerFeeType,svchbill.mastercode  from SvcAccount "
        strSQL = strSQL & " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID where SvcHBill.MBLCloseFlag =1"
        strSQL = strSQL & " and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0 And SvcAccount.AccVoucherID=-1 "
        strSQL = strSQL & " and (SvcAccount.AccountType=0 or SvcAccount.AccountType=2) "
        strSQL = strSQL & " and SvcAccount.lockFeeDate>='2018-12-31 23:59:59.000' "
        ' The caller's fragment is the last piece of the base query, so the side filter appended
        ' below follows it with its own " and".
        strSQL = strSQL & strAttSQL
        Dim strBillNo As String
        Dim TmpTable As DataTable
        strBillNo = ""
        '先计算贷方金额
        TmpTable = G_objService.DB_ExecSelectSQLTable(strSQL & " and SvcAccount.CreditDebitType=0")
        ' Rows with CreditDebitType 0 are handled first. Because the side filter keeps the two
        ' sets apart and stamped rows leave the AccVoucherID=-1 set, the second pass sees only
        ' CreditDebitType 1 rows that are still unposted.
        If Not TmpTable Is Nothing Then
            If TmpTable.Rows.Count > 0 Then
                ' ClearData runs before the fields are filled, so the second pass starts from a
                ' cleared object rather than from the first voucher's values.
                tmpVoucherMain.ClearData()
                tmpVoucherMain.ObjStatus = SysObjStatusConstants.SOS_NORMAL
                ' Department and maker come from service parameters 100 and 101, the same numbers
                ' the builders use for audit fields.
                tmpVoucherMain.DepartmentNo = G_objService.LG_GetParaStr(100)  '部门编号
                tmpVoucherMain.VoucherFinType = 0
                tmpVoucherMain.VoucherDate = dtMyDate  '凭证日期
                tmpVoucherMain.MakingDate = Now()  '制作日期
                tmpVoucherMain.VCdtDbtType = 0 '收入 成本
                tmpVoucherMain.MakingPersonNo = G_objService.LG_GetParaStr(101)  '制作人
                ' FlowNo receives both the fin type and the voucher date here, so the serial
                ' follows dtMyDate; MakeAccToVoucher calls it without a date.
                tmpVoucherMain.VoucherCode = tmpVoucherMain.FlowNo(tmpVoucherMain.VoucherFinType, tmpVoucherMain.VoucherDate) '流水号
                ' The note is the mastercode of the first returned row, even when the voucher
                ' gathers accounts from several bills.
                tmpVoucherMain.VoucherNote = TmpTable.Rows(0).Item("mastercode").ToString()
                ' Accounts are stamped only after a successful save, because the UPDATE needs the
                ' new VoucherID. When the save fails this side is skipped without setting
                ' strErrorMsg.
                If tmpVoucherMain.SaveToDB = True Then
                    strBillNo = ""
                    Dim lRow As Integer
                    Dim strMakingName As String
                    For lRow = 0 To TmpTable.Rows.Count - 1
                        ' The maker number is read again for every row and falls back to ADMIN
                        ' when parameter 101 is empty.
                        strMakingName = G_objService.LG_GetParaStr(101)
                        If strMakingName = "" Then
                            strMakingName = "ADMIN"
                        End If
                        ' One UPDATE per account links it to the voucher and marks it finished at
                        ' the current time, which also removes it from the AccVoucherID=-1 set of
                        ' later runs. Example: 3 selected rows issue 3 statements.
                        G_objService.DB_ExecUpdateSQL("Update SvcAccount set AccVoucherID=" & tmpVoucherMain.VoucherID & ",FinOverFlag=1,FinOverDate='" & Now() & "',FinOverPersonNo='" & strMakingName & "' from SvcAccount  where SvcAccount.AccountID in (" & TmpTable.Rows(lRow).Item("AccountID").ToString() & ")")
                    Next
                    ' MakeVoucher runs after the stamping loop because, for VoucherType 0, its
                    ' builder selects SvcAccount rows by AccVoucherID; accounts not yet stamped
                    ' would have no lines. Its Boolean result is not used here.
                    MakeVoucher(tmpVoucherMain.VoucherID)
                End If
            End If
        End If

        '进行借方金额处理
        TmpTable = G_objService.DB_ExecSelectSQLTable(strSQL & " and SvcAccount.CreditDebitType=1")
        ' Second pass for CreditDebitType 1 rows. It mirrors the first with VCdtDbtType 1, so
        ' MakeVoucher looks for the template whose VCdtDbtType is 1.
        If Not TmpTable Is Nothing Then
            If TmpTable.Rows.Count > 0 Then
                tmpVoucherMain.ClearData()
                tmpVoucherMain.ObjStatus = SysObjStatusConstants.SOS_NORMAL
                tmpVoucherMain.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
                tmpVoucherMain.VoucherFinType = 0
                tmpVoucherMain.VoucherDate = dtMyDate  '凭证日期
                tmpVoucherMain.MakingDate = Now()  '制作日期
                tmpVoucherMain.VCdtDbtType = 1 '收入 成本
                tmpVoucherMain.MakingPersonNo = G_objService.LG_GetParaStr(101)  '制作人
                tmpVoucherMain.VoucherCode = tmpVoucherMain.FlowNo(tmpVoucherMain.VoucherFinType, tmpVoucherMain.VoucherDate) '流水号
                ' As in the first pass, the note is the first row's mastercode.
                tmpVoucherMain.VoucherNote = TmpTable.Rows(0).Item("mastercode").ToString()
                If tmpVoucherMain.SaveToDB = True Then
                    strBillNo = ""
                    Dim lRow As Integer
                    For lRow = 0 To TmpTable.Rows.Count - 1
                        G_objService.DB_ExecUpdateSQL("Update SvcAccount set AccVoucherID=" & tmpVoucherMain.VoucherID & ",FinOverFlag=1,FinOverDate='" & Now() & "',FinOverPersonNo='" & G_objService.LG_GetParaStr(101) & "' from SvcAccount  where SvcAccount.AccountID in (" & TmpTable.Rows(lRow).Item("AccountID").ToString() & ")")
                    Next
                    MakeVoucher(tmpVoucherMain.VoucherID)
                End If
            End If
        End If
        ' Returns True whatever happened above, including empty queries and failed saves, so
        ' callers learn nothing of partial results from this value.
        Return True
    End Function
    ''' <summary>
    ''' Variant of the batch posting that reads all eligible accounts in one query and splits them
    ''' in memory by CreditDebitType. Its filters sit in the JOIN's ON clause and it has no
    ''' lock-date cutoff; strAttSQL is still appended last. Each side's voucher is created with
    ''' VoucherType 0, so MakeVoucher takes the credit/debit path, and the side's accounts are
    ''' stamped by one UPDATE over an ID list.
    ''' </summary>
    Public Function MakeAccToVoucher(ByVal dtMyDate As DateTime, ByVal strAttSQL As String) As Boolean
        Dim tmpVoucherMain As New FinVoucher


        tmpVoucherMain.SetService(Me.G_objService)

        Dim strSQL As String
        '计算方法：费用金额 科目余额

        strSQL = ""
        ' Same column list as MakeACCToVoucherNew, including mastercode for the voucher note.
        strSQL = strSQL & " select SvcAccount.AccountID, SvcAccount.TotalFeeAmount,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,"
        strSQL = strSQL & " SvcAccount.ExchangeRate,SvcAccount.HBillID,SvcAccount.AccountType,SvcAccount.InnerFeeType ,svchbill.mastercode from SvcAccount "
        strSQL = strSQL & " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID and SvcHBill.MBLCloseFlag =1"
        strSQL = strSQL & " and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0 And SvcAccount.AccVoucherID=-1"
        strSQL = strSQL & " and (SvcAccount.AccountType=0 or SvcAccount.AccountType=2) "
        strSQL = strSQL & strAttSQL

        Dim TmpTable As DataTable

        TmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)

        Dim strAccountID As String = ""
        ' queryCredit is a deferred LINQ query, so each Count and For Each scans TmpTable again.
        ' Field(Of Integer) expects CreditDebitType to be a non-null integer column.
        Dim queryCredit = From r In TmpTable Where r.Field(Of Integer)("CreditDebitType") = 0
        If queryCredit.Count > 0 Then
            tmpVoucherMain.ClearData()
            tmpVoucherMain.ObjStatus = SysObjStatusConstants.SOS_NORMAL
            tmpVoucherMain.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
            tmpVoucherMain.VoucherFinType = 0
            tmpVoucherMain.VoucherDate = dtMyDate  '凭证日期
            tmpVoucherMain.MakingDate = Now()  '制作日期
            tmpVoucherMain.VCdtDbtType = 0 '收入 成本
            ' VoucherType 0 is what makes MakeVoucher choose SubMakeVoucherCreditDebit for this
            ' voucher.
            tmpVoucherMain.VoucherType = 0
            tmpVoucherMain.MakingPersonNo = G_objService.LG_GetParaStr(101)  '制作人
            ' FlowNo is called with the fin type only here, unlike MakeACCToVoucherNew, which also
            ' passes the voucher date.
            tmpVoucherMain.VoucherCode = tmpVoucherMain.FlowNo(tmpVoucherMain.VoucherFinType) '流水号
            ' The note comes from the first row of the whole table, which may belong to the other
            ' side.
            tmpVoucherMain.VoucherNote = TmpTable.Rows(0).Item("mastercode").ToString()
            If tmpVoucherMain.SaveToDB = True Then
                strAccountID = ""
                ' Builds a comma list for one IN clause. Example: IDs 7, 9 and 12 grow the string
                ' as 7, then 7,9, then 7,9,12.
                For Each r In queryCredit
                    strAccountID = strAccountID & IIf(strAccountID.Length = 0, r("AccountID"), "," & r("AccountID"))
                Next
                ' One UPDATE stamps the whole side with the voucher ID, the finished flag, the
                ' current time and the maker number.
                G_objService.DB_ExecUpdateSQL("Update SvcAccount set AccVoucherID=" & tmpVoucherMain.VoucherID & ",FinOverFlag=1,FinOverDate='" & Now() & "',FinOverPersonNo='" & G_objService.LG_GetParaStr(101) & "' from SvcAccount  where SvcAccount.AccountID in (" & strAccountID & ")")
                MakeVoucher(tmpVoucherMain.VoucherID)
            End If
        End If

        Dim queryDebit = From r In TmpTable Where r.Field(Of Integer)("CreditDebitType") = 1
        ' Writes the number of CreditDebitType 0 rows through the service's debug writer.
        G_objService.Sys_WriteDebug("queryCredit.Count", queryCredit.Count)
        ' Second voucher for CreditDebitType 1 rows, built the same way with VCdtDbtType 1 and its
        ' own ID list.
        If queryDebit.Count > 0 Then
            tmpVoucherMain.ClearData()
            tmpVoucherMain.ObjStatus = SysObjStatusConstants.SOS_NORMAL
            tmpVoucherMain.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
            tmpVoucherMain.VoucherFinType = 0
            tmpVoucherMain.VoucherDate = dtMyDate  '凭证日期
            tmpVoucherMain.MakingDate = Now()  '制作日期
            tmpVoucherMain.VCdtDbtType = 1 '收入 成本
            tmpVoucherMain.VoucherType = 0
            tmpVoucherMain.MakingPersonNo = G_objService.LG_GetParaStr(101)  '制作人
            tmpVoucherMain.VoucherCode = tmpVoucherMain.FlowNo(tmpVoucherMain.VoucherFinType) '流水号
            tmpVoucherMain.VoucherNote = TmpTable.Rows(0).Item("mastercode").ToString()
            If tmpVoucherMain.SaveToDB = True Then
                strAccountID = ""
                For Each r In queryDebit
                    strAccountID = strAccountID & IIf(strAccountID.Length = 0, r("AccountID"), "," & r("AccountID"))
                Next
                G_objService.DB_ExecUpdateSQL("Update SvcAccount set AccVoucherID=" & tmpVoucherMain.VoucherID & ",FinOverFlag=1,FinOverDate='" & Now() & "',FinOverPersonNo='" & G_objService.LG_GetParaStr(101) & "' from SvcAccount  where SvcAccount.AccountID in (" & strAccountID & ")")
                MakeVoucher(tmpVoucherMain.VoucherID)
            End If
        End If
        ' True is returned whether or not either voucher was created.
        Return True
    End Function

#Region "基本信息操作函数"

    ''' <summary>
    ''' Regenerates the system lines of one voucher from a template. It deletes the voucher's lines
    ''' with VouFromType 1 and takes the first FinTsVoucherMain whose VoucherFinType equals the
    ''' voucher's VoucherType and whose VCdtDbtType matches. It loads that template's items in
    ''' ItemOrderIdx order and hands voucher and items to a builder: SubMakeVoucherCreditDebit for
    ''' VoucherType 0, SubMakeVoucherByAccountOver for VoucherType 1. A voucher that fails to load,
    ''' has another VoucherType or finds no template returns True; in the last case its system lines
    ''' are already deleted.
    ''' </summary>
    Public Function MakeVoucher(ByVal lMyVoucherID As Integer) As Boolean
        Dim tmpVoucherMain As New FinVoucher
        Dim OriCollection = New ArrayList
        tmpVoucherMain.SetService(Me.G_objService)
        Dim strSQL As String = ""
        If tmpVoucherMain.LoadFromDB(lMyVoucherID) = True Then
            '清除凭证的费用信息
            If tmpVoucherMain.VoucherType = 0 Then  '借贷的凭证处理
                ' Only lines with VouFromType 1 are removed, so lines of other origin survive a
                ' regeneration. DeleteFin refuses to delete VouFromType 1 lines, which leaves them
                ' to this rebuild.
                strSQL = "delete FinVoucherFee where VouFromType=1 and VoucherID=" & lMyVoucherID
                G_objService.DB_ExecSelectSQL(strSQL)
                ' The template is chosen by comparing its VoucherFinType with the voucher's
                ' VoucherType. If several templates match, only the first returned row is used.
                strSQL = "Select VoucherMainID From FinTsVoucherMain Where VoucherFinType=" & tmpVoucherMain.VoucherType & " and VCdtDbtType=" & tmpVoucherMain.VCdtDbtType
                Dim tmpRecS As Recordset
                tmpRecS = G_objService.DB_ExecSelectSQL(strSQL)
                If tmpRecS.EOF = False Then
                    ' Order matters because SubMatchTsItem returns the first item that fits; an
                    ' item with a lower ItemOrderIdx wins over a later one that would also match.
                    strSQL = "Select VoucherItemID From FinTsVoucherItem Where VoucherMainID=" & tmpRecS.Fields("VoucherMainID").Value & "  Order  by ItemOrderIdx "
                    tmpRecS = G_objService.DB_ExecSelectSQL(strSQL)
                    Do While tmpRecS.EOF = False
                        Dim TmpTsItem As New FinTsVoucherItem
                        TmpTsItem.SetService(Me.G_objService)
                        ' Items that fail to load are skipped, so the builder runs with the
                        ' remaining ones.
                        If TmpTsItem.LoadFromDB(tmpRecS.Fields("VoucherItemID").Value) Then
                            OriCollection.Add(TmpTsItem)
                        End If
                        tmpRecS.MoveNext()
                    Loop
                    If SubMakeVoucherCreditDebit(tmpVoucherMain, OriCollection) Then
                        ' Header debit and credit amounts are refreshed from the saved lines after
                        ' success and after failure alike.
                        tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
                        Return True
                    End If
                    tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
                    Return False
                End If
            ElseIf tmpVoucherMain.VoucherType = 1 Then  '生成服务费收入凭证
                strSQL = "delete FinVoucherFee where VouFromType=1 and VoucherID=" & lMyVoucherID
                G_objService.DB_ExecSelectSQL(strSQL)
                strSQL = "Select VoucherMainID From FinTsVoucherMain Where VoucherFinType=" & tmpVoucherMain.VoucherType & " and VCdtDbtType=" & tmpVoucherMain.VCdtDbtType
                Dim tmpRecS As Recordset
                tmpRecS = G_objService.DB_ExecSelectSQL(strSQL)
                If tmpRecS.EOF = False Then
                    strSQL = "Select VoucherItemID From FinTsVoucherItem Where VoucherMainID=" & tmpRecS.Fields("VoucherMainID").Value & "  Order  by ItemOrderIdx "
                    tmpRecS = G_objService.DB_ExecSelectSQL(strSQL)
                    Do While tmpRecS.EOF = False
                        Dim TmpTsItem As New FinTsVoucherItem
                        TmpTsItem.SetService(Me.G_objService)
                        If TmpTsItem.LoadFromDB(tmpRecS.Fields("VoucherItemID").Value) Then
                            OriCollection.Add(TmpTsItem)
                        End If
                        tmpRecS.MoveNext()
                    Loop
                    If SubMakeVoucherByAccountOver(tmpVoucherMain, OriCollection) Then
                        tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
                        Return True
                    End If

                    tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
                    strErrorMsg = strErrorMsg
                    Return False
                End If
            End If
        End If
        Return True
    End Function
#End Region

#Region "销帐凭证处理"
    ''' <summary>
    ''' Builds the lines of an account-over voucher in fixed sections: initial fee, bank fee,
    ''' prepayment, the SvcAccount rows logged in SysAccOverLog for this voucher, and then the
    ''' logged accounts without a bill. Each section asks SubMatchTsItem for a side 0 and a side 1
    ''' template item, and an overload of SubMakeVoucherFeeByAccountOver appends lines to
    ''' OriRecollection. The collected lines are inserted as one batch, the header's totals are set
    ''' and saved, and the stored sums are compared. A difference returns False after everything has
    ''' already been written.
    ''' </summary>
    Private Function SubMakeVoucherByAccountOver(oVoucher As FinVoucher, oTsItems As ArrayList) As Boolean
        Dim lMatchTsItemID As Integer
        Dim OriRecollection = New List(Of FinVoucherFee)

        Dim OriTsItem As FinTsVoucherItem

        ' Initial-fee section, gated by the voucher's bank number and VInitFeeAmount. Both sides
        ' look for ItemCacuType 0, which also requires ItemBankNo to equal the voucher's bank
        ' number.
        If Not oVoucher.VoucherBankNo = "" And Val(oVoucher.VInitFeeAmount) Then
            '处理初始费用相关的部份
            lMatchTsItemID = -1
            ' With an Integer as last argument this calls the parameter-matching overload, which
            ' compares ItemCacuType rather than AccInnerType.
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, 0)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                ' The three-argument overload turns the item into one line built from the
                ' voucher's initial fee fields.
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection)
            End If

            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, 0)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection)
            End If
        End If


        ' Bank-fee section: side 0 looks for an item with ItemCacuType 1, side 1 for an item with
        ' ItemCacuType 0 and the voucher's bank number.
        If Val(oVoucher.VBankFeeAmount) > 0 Then
            '处理外币折本位币后的费用
            lMatchTsItemID = -1
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, 1)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection)
            End If

            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, 0)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                ' The extra argument selects the overload that writes a line only when the item's
                ' ItemCacuType is 0, VCdtDbtType is 0 and VBankFeeCurrType is 1; in other cases
                ' this side adds nothing.
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection, 1)
            End If
        End If

        ' Prepayment section: both sides look for ItemCacuType 2 and build their lines from
        ' PrePayAmount.
        If Val(oVoucher.PrePayAmount) > 0 Then
            '处理预付金额的部份
            lMatchTsItemID = -1
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, 2)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection)
            End If

            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, 2)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, OriRecollection)
            End If

        End If
        '处理帐目费用,下一步需要优化为按实际平帐的帐目进行处理
        Dim strSubQuerySQL = ""
        ' Joins this voucher's SysAccOverLog entries to their account, bill and creating employee.
        ' The aliases AccHbillID, dep, employeeNC and OFeecount are the names the row-based
        ' builder reads. The employee join is an inner join, so an account whose makingPersonNo
        ' has no MTemployee row drops out.
        strSubQuerySQL = "select svcaccount.hbillID AccHbillID, svcaccount.DepartmentNo dep, MTemployee.employeeNamec employeeNC, sysaccoverlog.OverFee OFeecount,* from SysAccOverLog,SvcAccount,SVCHBILL,MTemployee where mtemployee.employeeNo=svcaccount.makingPersonNo and svcaccount.hbilliD=svchbill.hbillID and  SvcAccount.AccountID=SysAccOverLog.AccountID and SysAccOverLog.VoucherID=" & oVoucher.VoucherID
        Dim tmpTable As DataTable
        ' Only accounts tied to a bill (hbillID above 0) are handled in this loop; accounts with
        ' neither bill nor order bill take the separate pass below.
        tmpTable = G_objService.DB_ExecSelectSQLTable(strSubQuerySQL & " and (svcaccount.hbillID>0)")

        '找相关的费用
        For Each tmpRow As DataRow In tmpTable.Rows

            lMatchTsItemID = -1

            ' Row-based matching with lMatchType -1, so the extra AccInnerType test is off and
            ' only the item's own filters decide.
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, tmpRow, -1)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                ' The four-argument overload takes the amount from OFeecount, the value logged for
                ' this account, rather than from the account total.
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, tmpRow, OriRecollection)
            End If

            ' A row can produce two lines, one for the side 0 item and one for the side 1 item.
            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, tmpRow, -1)
            If lMatchTsItemID >= 0 Then
                OriTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeByAccountOver(OriTsItem, oVoucher, tmpRow, OriRecollection)
            End If

        Next

        ' The maker number falls back to ADMIN when parameter 101 is empty.
        Dim strMakingName As String
        strMakingName = G_objService.LG_GetParaStr(101)
        If strMakingName = "" Then
            strMakingName = "ADMIN"
        End If
        ' Stamps this voucher's logged accounts that have neither bill nor order bill and are
        ' still unposted. It runs before the select below, which does not filter on AccVoucherID,
        ' so the rows it stamps are still selected there.
        strSubQuerySQL = "Update SvcAccount set AccVoucherID=" & oVoucher.VoucherID & ",FinOverFlag=1,FinOverDate='" & Now() & "',FinOverPersonNo='" & strMakingName & "' from SysAccOverLog,SvcAccount where  SvcAccount.AccountID=SysAccOverLog.AccountID   and Svcaccount.AccVoucherID=-1 and (svcaccount.hbillID<=0 and svcaccount.orderbillID<=0) and SysAccOverLog.VoucherID=" & oVoucher.VoucherID
        G_objService.DB_ExecUpdateSQL(strSubQuerySQL)
        strSubQuerySQL = "select   * from SysAccOverLog,SvcAccount where SvcAccount.AccountID=SysAccOverLog.AccountID and SysAccOverLog.VoucherID=" & oVoucher.VoucherID
        Dim tmpTable1 As DataTable
        ' Same join as the UPDATE above, limited to accounts without bill or order bill and
        ' excluding AccountType 4.
        tmpTable1 = G_objService.DB_ExecSelectSQLTable(strSubQuerySQL & "  and SvcAccount.AccountType<>4  and (svcaccount.hbillID<=0 and svcaccount.orderbillID<=0)")
        ' The voucher fails with the not-found message when neither source offers anything. That
        ' happens with no bill-less table and a missing or empty bill table, or with no lines
        ' collected, no bill-less rows and a missing or empty bill table. The test runs before the
        ' bill-less rows are turned into lines.
        If tmpTable1 Is Nothing Then
            If tmpTable Is Nothing Then
                strErrorMsg = "当前销账凭证未查到相关费用!"
                Return False
            Else
                If tmpTable.Rows.Count = 0 Then
                    strErrorMsg = "当前销账凭证未查到相关费用!"
                    Return False
                End If
            End If
        Else
            If OriRecollection.Count <= 0 Then
                If tmpTable1.Rows.Count = 0 Then
                    If tmpTable Is Nothing Then
                        strErrorMsg = "当前销账凭证未查到相关费用!"
                        Return False
                    Else
                        If tmpTable.Rows.Count = 0 Then
                            strErrorMsg = "当前销账凭证未查到相关费用!"
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        ' Cleared before the bill-less rows are processed.
        feenotes = ""
        If tmpTable1 IsNot Nothing Then
            ' Each bill-less row becomes one debit line through the DataRow-only overload, which
            ' reads the account's Mgrcost columns.
            For Each tmpRow As DataRow In tmpTable1.Rows()

                SubMakeVoucherFeeByAccountOver(tmpRow, oVoucher, OriRecollection)
            Next
        End If
        ' Totals restart from zero and are summed from the collected lines, so values loaded with
        ' the voucher are replaced. Example: debit lines of 100 and 50 and a credit line of 150
        ' give VPayMakeAmount 150 and VPayMakeCreditAmount 150.
        oVoucher.VPayMakeAmount = 0
        oVoucher.VPayMakeCreditAmount = 0
        Dim strSQLs As StringBuilder = New StringBuilder
        For Each oCFee As FinVoucherFee In OriRecollection

            oVoucher.VPayMakeAmount += oCFee.VouDebitFee
            oVoucher.VPayMakeCreditAmount += oCFee.VouCreditFee
            ' All insert statements go into one script that a single DB_ExecUpdateSQL call runs.
            ' When that call fails the header is not saved.
            strSQLs.AppendLine(oCFee.GetInsertSQL)
        Next
        If Not G_objService.DB_ExecUpdateSQL(strSQLs.ToString) Then
            strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
            Return False
        End If


        ' The header is saved after the lines, so its totals and the inserted lines come from the
        ' same list.
        If Not oVoucher.SaveToDB Then
            Me.strErrorMsg = oVoucher.ErrorMessage
            Return False
        End If

        ' Checks balance in the database: commoney is the credit sum and goomoney the debit sum of
        ' every line of this voucher, including lines not created by this run.
        strSubQuerySQL = "select SUM( VouCreditFee) commoney,sum(VouDebitFee) goomoney from finvoucherfee where voucherID=" & oVoucher.VoucherID
        tmpTable = G_objService.DB_ExecSelectSQLTable(strSubQuerySQL)
        If tmpTable IsNot Nothing Then
            If tmpTable.Rows.Count > 0 Then
                ' Equal sums fall through to True.
                If (Val(tmpTable.Rows(0).Item("commoney").ToString()) = Val(tmpTable.Rows(0).Item("goomoney").ToString())) Then

                Else
                    ' Example: a credit sum of 300 against a debit sum of 290 returns False with
                    ' this message, although the lines and header are already saved.
                    strErrorMsg = "科目已生成，但是借贷金额存在差额"
                    Return False
                End If
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns one logged account row and its matched template item into a line. ItemCacuType 11
    ''' folds the row into an existing line on the same side when the fields required by the Sum
    ''' flags agree. ItemCacuType 2 and all other types build a new line for every row. Amounts use
    ''' OFeecount times the row's ExchangeRate, with 1 used when the rate is zero or negative.
    ''' </summary>
    Private Sub SubMakeVoucherFeeByAccountOver(oItem As FinTsVoucherItem, oVoucher As FinVoucher, oRow As DataRow, ByRef oList As List(Of FinVoucherFee))

        '明细处理规则
        If oItem.ItemCacuType = 11 Then
            '累加符合条件的金额
            Dim TmpVoucherFees = From q In oList Where (q.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo")) Or oItem.SumByBillTo = 0) And (q.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter")) Or oItem.SumByCostcenter = 0) And (q.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType")) Or oItem.SumByStdCurr = 0) And (q.VouExchRate = G_objService.SB_MyVal(oRow.Item("ExchangeRate")) Or oItem.SumByStdCurr = 1) And q.CreditDebitType = oItem.ItemCdtDbtType Select q

            ' The merge candidates are the lines on the item's side whose object, cost center,
            ' currency and rate agree as the Sum flags require. SumByStdCurr 0 skips the currency
            ' test and keeps the rate test; 1 does the reverse. The first match takes the row: its
            ' rate and currency become 1 and 0, and the converted amount is added to the side
            ' given by ItemCdtDbtType, with FeeAmount following that sum. Example: debit 200 plus
            ' OFeecount 30 at rate 6 ends at debit 380 and FeeAmount 380.
            If TmpVoucherFees.Count > 0 Then
                Dim TmpMakeFee = TmpVoucherFees.First
                TmpMakeFee.VouExchRate = 1
                TmpMakeFee.CurrencyType = 0

                If oItem.ItemCdtDbtType = 0 Then
                    TmpMakeFee.VouDebitFee = TmpMakeFee.VouDebitFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))
                    TmpMakeFee.FeeAmount = TmpMakeFee.VouDebitFee
                Else
                    TmpMakeFee.VouCreditFee = TmpMakeFee.VouCreditFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))
                    TmpMakeFee.FeeAmount = TmpMakeFee.VouCreditFee
                End If

                TmpMakeFee.FeeNote = TmpMakeFee.FeeNote
            Else
                ' No line to merge into: a new line is built with audit fields, the effective
                ' rate, dimensions from the financial item's flags and the amounts.
                Dim oFee As New FinVoucherFee
                oFee.SetService(Me.G_objService)
                oFee.VoucherID = oVoucher.VoucherID
                oFee.MakingDate = Now()
                oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFee.LatestDate = Now
                oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

                ' A rate of zero or less is replaced with 1, so the converted amount equals the
                ' raw amount instead of becoming zero.
                oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))

                Dim strSQL As String
                ' The MTFinItem flags of the item's number decide which dimensions the line
                ' carries. Each flag equal to 1 copies the matching row column (department,
                ' session, employee name, cost center, fee object); with no MTFinItem row the line
                ' carries none of them.
                strSQL = "select * from MTFinItem where FinItemNo='" & G_objService.SB_MyVal(oItem.ItemFeeTypeNo) & "' "
                Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
                If tmpTable.Rows.Count > 0 Then

                    If Val(tmpTable.Rows(0).Item("FinItemDepartmentFlag").ToString()) = 1 Then
                        oFee.VouDepartmentNo = G_objService.SB_MyTrim(oRow.Item("dep"))
                    End If

                    If Val(tmpTable.Rows(0).Item("FinItemSessionFlag").ToString()) = 1 Then
                        oFee.VouSessionNo = G_objService.SB_MyTrim(oRow.Item("OPSessionNo"))
                    End If

                    If Val(tmpTable.Rows(0).Item("FinItemUserFlag").ToString()) = 1 Then
                        oFee.VouUserNo = G_objService.SB_MyTrim(oRow.Item("employeeNC"))
                    End If

                    If Val(tmpTable.Rows(0).Item("FinItemCostCenterFlag").ToString()) = 1 Then
                        oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter"))
                    End If

                    If Val(tmpTable.Rows(0).Item("FinItemObjectFlag").ToString()) = 1 Then
                        oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo"))
                    End If


                End If

                ' In VB, And binds tighter than Or. Item 1134 therefore enters for any row, while
                ' 113302 enters only for rows whose CreditDebitType is 0.
                If oItem.ItemFeeTypeNo = 1134 Or (oItem.ItemFeeTypeNo = 113302) And Val(oRow.Item("CreditDebitType")) = 0 Then

                    ' Looks for accounts on the same bill with AccountType 4 and CreditDebitType
                    ' 1, from which the fee object is chosen.
                    Dim sql As String = "select * from SvcAccount where CreditDebitType =1 and  SvcAccount.AccountType =4   and hbillID=" & Val(oRow.Item("AccHbillID"))
                    Dim tmpTable1 As DataTable = G_objService.DB_ExecSelectSQLTable(sql)
                    If tmpTable1.Rows.Count > 0 Then
                        ' With one hit its FeeObjectNo is used. With several, the first whose
                        ' TotalFeeAmount equals the row's wins, and when none is equal the object
                        ' ends blank. Example: amounts 50, 80 and 120 against a row of 80 pick the
                        ' second.
                        If tmpTable1.Rows.Count = 1 Then
                            oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("FeeObjectNo").ToString())
                        Else
                            For i As Integer = 0 To tmpTable1.Rows.Count - 1
                                If Val(tmpTable1.Rows(i).Item("TotalFeeAmount").ToString()) = Val(oRow.Item("TotalFeeAmount")) Then
                                    oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(i).Item("FeeObjectNo").ToString())
                                    Exit For
                                Else
                                    oFee.VouObjectNo = ""
                                End If
                            Next
                        End If


                        ' For 113302 the cost center comes from the first returned account,
                        ' whichever account supplied the object.
                        If oItem.ItemFeeTypeNo = 113302 Then
                            oFee.VouCostCenterNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("Costcenter").ToString())
                        End If



                    Else
                        ' When no such account exists, the object and cost center set from the
                        ' flags above are both cleared.
                        oFee.VouObjectNo = ""
                        oFee.VouCostCenterNo = ""
                    End If

                End If

                ' FeeAmount starts as the raw OFeecount in the row currency, while the side amount
                ' is OFeecount times the rate. Example: 100 at rate 6.5 gives FeeAmount 100 and
                ' 650 on the item's side.
                oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")))
                oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
                oFee.CreditDebitType = oItem.ItemCdtDbtType '借贷方向
                oFee.VouFromType = 1 '凭证费用来源类别--系统生成

                If oItem.ItemCdtDbtType = 0 Then
                    oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
                Else
                    oFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
                End If

                ' Unless SumByStdCurr is 1, the line is restated at rate 1 in currency 0, the
                ' value GetCurrID returns for RMB. FeeAmount then equals the converted amount, 650
                ' in the example above.
                If oItem.SumByStdCurr = 1 Then
                Else
                    oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (Convert.ToDouble(oFee.VouExchRate)))
                    oFee.CurrencyType = 0
                    oFee.VouExchRate = 1

                End If
                ' When the item has a financial number, the line takes it and its name from
                ' MTFinItem.
                If oItem.ItemFeeTypeNo.Length > 0 Then
                    oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                    Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                    Dim lRec As ADODB.Recordset
                    lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                    If Not lRec.EOF Then
                        oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                    End If
                End If

                ' The note starts with AP- for a row with CreditDebitType 0 and AR- otherwise; the
                ' voucher object's name and text that depends on the item number follow.
                If oItem.ItemFeeNote.Length > 0 Then
                    If G_objService.SB_MyVal(oRow.Item("CreditDebitType")) = 0 Then
                        oFee.FeeNote = "AP-"
                    Else
                        oFee.FeeNote = "AR-"
                    End If

                    Dim oVoucherTS As New MTObject
                    oVoucherTS.SetService(G_objService)
                    oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                    oFee.FeeNote = oFee.FeeNote
                    ' For 113302 the fee type name of the row's FeeTypeNo is appended. Rows(0) is
                    ' read without a check, so the FeeTypeNo has to exist in mtfeetype.
                    If oItem.ItemFeeTypeNo = 113302 Then
                        Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtfeetype where FeeTypeNo='" & oRow.Item("FeeTypeNo") & "'")
                        oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & s.Rows(0).Item("FeeTypeNameC").ToString()
                    ElseIf oItem.ItemFeeTypeNo = 1134 Then
                        If Not oFee.VouObjectNo = "" Then

                            If oVoucher.VCdtDbtType = 0 Then
                                Dim ss = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                                oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC & " 收" & ss.Rows(0).Item("ObjectNameC").ToString()
                            Else
                                Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                                oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC
                            End If
                        End If

                    Else

                        oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC
                    End If

                End If

                ' The new line joins the shared list, where later rows can merge into it when
                ' their item is type 11.
                oList.Add(oFee)
            End If
        ElseIf oItem.ItemCacuType = 2 Then
            '2013-06-26增加付款类的费用,主要用于应付实际发票的生成金额处理
            Dim oFee As New FinVoucherFee
            ' Type 2 never looks for a line to merge into. It builds one line per row with the
            ' same rate, dimension, item-number, amount and note rules as an unmerged type-11
            ' line.
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

            oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))


            Dim strSQL As String
            strSQL = "select * from MTFinItem where FinItemNo='" & G_objService.SB_MyVal(oItem.ItemFeeTypeNo) & "' "
            Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
            If tmpTable.Rows.Count > 0 Then

                If Val(tmpTable.Rows(0).Item("FinItemDepartmentFlag").ToString()) = 1 Then
                    oFee.VouDepartmentNo = G_objService.SB_MyTrim(oRow.Item("dep"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemSessionFlag").ToString()) = 1 Then
                    oFee.VouSessionNo = G_objService.SB_MyTrim(oRow.Item("OPSessionNo"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemUserFlag").ToString()) = 1 Then
                    oFee.VouUserNo = G_objService.SB_MyTrim(oRow.Item("employeeNC"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemCostCenterFlag").ToString()) = 1 Then
                    oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemObjectFlag").ToString()) = 1 Then
                    oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo"))
                End If


            End If
            ' Same precedence as in the type-11 branch: 1134 for any row, 113302 only when
            ' CreditDebitType is 0.
            If oItem.ItemFeeTypeNo = 1134 Or (oItem.ItemFeeTypeNo = 113302) And Val(oRow.Item("CreditDebitType")) = 0 Then

                Dim sql As String = "select * from SvcAccount where CreditDebitType =1 and  SvcAccount.AccountType =4   and hbillID=" & Val(oRow.Item("AccHbillID"))
                Dim tmpTable1 As DataTable = G_objService.DB_ExecSelectSQLTable(sql)
                If tmpTable1.Rows.Count > 0 Then
                    If tmpTable1.Rows.Count = 1 Then
                        oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("FeeObjectNo").ToString())
                    Else
                        For i As Integer = 0 To tmpTable1.Rows.Count - 1
                            If Val(tmpTable1.Rows(i).Item("TotalFeeAmount").ToString()) = Val(oRow.Item("TotalFeeAmount")) Then
                                oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(i).Item("FeeObjectNo").ToString())
                                Exit For
                            Else
                                oFee.VouObjectNo = ""
                            End If
                        Next
                    End If

                    If oItem.ItemFeeTypeNo = 113302 Then
                        oFee.VouCostCenterNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("Costcenter").ToString())
                    End If

                Else
                    oFee.VouObjectNo = ""
                    oFee.VouCostCenterNo = ""
                End If

            End If

            ' Example as above: OFeecount 100 at 6.5 gives 650 on the side, and 650 as FeeAmount
            ' in currency 0 unless SumByStdCurr is 1.
            oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")))
            oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
            oFee.CreditDebitType = oItem.ItemCdtDbtType '借贷方向
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成

            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
            End If

            If oItem.SumByStdCurr = 1 Then
            Else
                oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (Convert.ToDouble(oFee.VouExchRate)))
                oFee.CurrencyType = 0
                oFee.VouExchRate = 1

            End If
            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                If G_objService.SB_MyVal(oRow.Item("CreditDebitType")) = 0 Then
                    oFee.FeeNote = "AP-"
                Else
                    oFee.FeeNote = "AR-"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote
                If oItem.ItemFeeTypeNo = 113302 Then
                    Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtfeetype where FeeTypeNo='" & oRow.Item("FeeTypeNo") & "'")
                    oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & s.Rows(0).Item("FeeTypeNameC").ToString()
                ElseIf oItem.ItemFeeTypeNo = 1134 Then
                    If Not oFee.VouObjectNo = "" Then

                        If oVoucher.VCdtDbtType = 0 Then
                            Dim ss = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                            oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC & " 收" & ss.Rows(0).Item("ObjectNameC").ToString()
                        Else
                            Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                            oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC
                        End If
                    End If

                Else

                    oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC
                End If

            End If

            oList.Add(oFee)


        Else
            ' Every other calculation type builds one line per row in the same way as type 2; its
            ' note is produced with the same AP-/AR- prefix and suffix rules.
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)

            oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))

            Dim strSQL As String
            strSQL = "select * from MTFinItem where FinItemNo='" & G_objService.SB_MyVal(oItem.ItemFeeTypeNo) & "' "
            Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
            If tmpTable.Rows.Count > 0 Then

                If Val(tmpTable.Rows(0).Item("FinItemDepartmentFlag").ToString()) = 1 Then
                    oFee.VouDepartmentNo = G_objService.SB_MyTrim(oRow.Item("dep"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemSessionFlag").ToString()) = 1 Then
                    oFee.VouSessionNo = G_objService.SB_MyTrim(oRow.Item("OPSessionNo"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemUserFlag").ToString()) = 1 Then
                    oFee.VouUserNo = G_objService.SB_MyTrim(oRow.Item("employeeNC"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemCostCenterFlag").ToString()) = 1 Then
                    oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter"))
                End If

                If Val(tmpTable.Rows(0).Item("FinItemObjectFlag").ToString()) = 1 Then
                    oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo"))
                End If


            End If
            If oItem.ItemFeeTypeNo = 1134 Or (oItem.ItemFeeTypeNo = 113302) And Val(oRow.Item("CreditDebitType")) = 0 Then

                Dim sql As String = "select * from SvcAccount where CreditDebitType =1 and  SvcAccount.AccountType =4   and hbillID=" & Val(oRow.Item("AccHbillID"))
                Dim tmpTable1 As DataTable = G_objService.DB_ExecSelectSQLTable(sql)
                If tmpTable1.Rows.Count > 0 Then
                    If tmpTable1.Rows.Count = 1 Then
                        oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("FeeObjectNo").ToString())
                    Else
                        For i As Integer = 0 To tmpTable1.Rows.Count - 1

                            If Val(tmpTable1.Rows(i).Item("TotalFeeAmount").ToString()) = Val(oRow.Item("TotalFeeAmount")) Then
                                oFee.VouObjectNo = G_objService.SB_MyTrim(tmpTable1.Rows(i).Item("FeeObjectNo").ToString())
                                Exit For
                            Else
                                oFee.VouObjectNo = ""
                            End If
                        Next
                    End If


                    If oItem.ItemFeeTypeNo = 113302 Then
                        oFee.VouCostCenterNo = G_objService.SB_MyTrim(tmpTable1.Rows(0).Item("Costcenter").ToString())
                    End If
                Else
                    oFee.VouObjectNo = ""
                    oFee.VouCostCenterNo = ""
                End If

            End If

            oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")))
            oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
            oFee.CreditDebitType = oItem.ItemCdtDbtType '借贷方向
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成

            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (oFee.VouExchRate))
            End If

            If oItem.SumByStdCurr = 1 Then
            Else
                oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("OFeecount")) * (Convert.ToDouble(oFee.VouExchRate)))
                oFee.CurrencyType = 0
                oFee.VouExchRate = 1

            End If
            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                oFee.FeeNote = GetZhaiYao(oItem, oVoucher, oFee)
                If G_objService.SB_MyVal(oRow.Item("CreditDebitType")) = 0 Then
                    oFee.FeeNote = "AP-"
                Else
                    oFee.FeeNote = "AR-"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote
                If oItem.ItemFeeTypeNo = 113302 Then
                    Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtfeetype where FeeTypeNo='" & oRow.Item("FeeTypeNo") & "'")
                    oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & s.Rows(0).Item("FeeTypeNameC").ToString()
                ElseIf oItem.ItemFeeTypeNo = 1134 Then
                    If Not oFee.VouObjectNo = "" Then

                        If oVoucher.VCdtDbtType = 0 Then
                            Dim ss = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                            oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC & " 收" & ss.Rows(0).Item("ObjectNameC").ToString()
                        Else
                            Dim s = G_objService.DB_ExecSelectSQLTable("select * from mtobject where ObjectNo='" & oFee.VouObjectNo & "'")
                            oFee.FeeNote = oFee.FeeNote & "-Tax" & oVoucherTS.ObjectNameC
                        End If
                    End If

                Else

                    oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC
                End If

            End If

            oList.Add(oFee)
        End If
    End Sub


    ''' <summary>
    ''' Builds one line from voucher-level amounts, chosen by ItemCacuType: 0 from VInitFeeAmount, 1
    ''' from VBankFeeAmount, 2 from PrePayAmount. Other types add nothing. Notes start with AP/AR
    ''' chosen by the voucher's VCdtDbtType and go on with the voucher object's name, a hyphen and
    ''' the voucher note.
    ''' </summary>
    Private Sub SubMakeVoucherFeeByAccountOver(oItem As FinTsVoucherItem, oVoucher As FinVoucher, ByRef oList As List(Of FinVoucherFee))

        '明细处理规则
        If oItem.ItemCacuType = 0 Then
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            ' Type 0 converts with USDExchangRate and keeps the initial currency. Example:
            ' VInitFeeAmount 100 at 7.1 puts 710 on the item's side and leaves FeeAmount at 100.
            oFee.VouExchRate = G_objService.SB_MyVal(oVoucher.USDExchangRate)
            oFee.FeeAmount = VoucherFormatMoney(oVoucher.VInitFeeAmount)
            oFee.CurrencyType = G_objService.SB_MyVal(oVoucher.VInitCurrType)
            oFee.CreditDebitType = oItem.ItemCdtDbtType
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成

            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(oVoucher.VInitFeeAmount * oFee.VouExchRate)
            Else
                oFee.VouCreditFee = VoucherFormatMoney(oVoucher.VInitFeeAmount * oFee.VouExchRate)
            End If

            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                If G_objService.SB_MyVal(oVoucher.VCdtDbtType) = 0 Then
                    oFee.FeeNote = "AP-"
                Else
                    oFee.FeeNote = "AR-"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & "-" & oVoucher.VoucherNote
            End If

            oList.Add(oFee)

        ElseIf oItem.ItemCacuType = 1 Then
            '2013-06-26 转移事业部处理,主栏号的单据类型对应的哪个事业部
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            ' Type 1 carries the voucher's department. With VBankFeeCurrType 0 it uses
            ' USDExchangRate and the initial currency; otherwise it uses rate 1 and currency 0, so
            ' the side amount equals the bank fee.
            oFee.FeeAmount = VoucherFormatMoney(oVoucher.VBankFeeAmount)
            oFee.CreditDebitType = oItem.ItemCdtDbtType
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成
            oFee.VouDepartmentNo = G_objService.SB_MyTrim(oVoucher.DepartmentNo)
            If oVoucher.VBankFeeCurrType = 0 Then
                oFee.VouExchRate = G_objService.SB_MyVal(oVoucher.USDExchangRate)
                oFee.CurrencyType = G_objService.SB_MyVal(oVoucher.VInitCurrType)
            Else
                oFee.VouExchRate = 1
                oFee.CurrencyType = 0
            End If

            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(oVoucher.VBankFeeAmount * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(oVoucher.VBankFeeAmount * (oFee.VouExchRate))
            End If

            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                If G_objService.SB_MyVal(oVoucher.VCdtDbtType) = 0 Then
                    oFee.FeeNote = "AP-"
                Else
                    oFee.FeeNote = "AR-"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & "-" & oVoucher.VoucherNote
            End If


            oList.Add(oFee)


        ElseIf oItem.ItemCacuType = 2 Then
            '2013-06-26增加付款类的费用,主要用于应付实际发票的生成金额处理
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            ' Type 2 takes the voucher's object as its object and, unless SumByStdCurr is 1, is
            ' restated at rate 1 in currency 0 with FeeAmount equal to the converted prepayment.
            oFee.VouObjectNo = G_objService.SB_MyTrim(oVoucher.VoucherObjNo)
            oFee.FeeAmount = VoucherFormatMoney(oVoucher.PrePayAmount)
            oFee.CreditDebitType = oItem.ItemCdtDbtType
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成
            oFee.VouExchRate = G_objService.SB_MyVal(oVoucher.USDExchangRate)
            oFee.CurrencyType = G_objService.SB_MyVal(oVoucher.VInitCurrType)
            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(oVoucher.PrePayAmount * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(oVoucher.PrePayAmount * (oFee.VouExchRate))
            End If
            If oItem.SumByStdCurr = 1 Then
            Else
                oFee.FeeAmount = VoucherFormatMoney(oVoucher.PrePayAmount * (oFee.VouExchRate))
                oFee.CurrencyType = 0
                oFee.VouExchRate = 1

            End If
            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                If G_objService.SB_MyVal(oVoucher.VCdtDbtType) = 0 Then
                    oFee.FeeNote = "AP"
                Else
                    oFee.FeeNote = "AR"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC & "-" & oVoucher.VoucherNote
            End If


            oList.Add(oFee)
        End If
    End Sub

    ''' <summary>
    ''' Writes a line only when the item's ItemCacuType is 0, the voucher's VCdtDbtType is 0 and
    ''' VBankFeeCurrType is 1. The bank fee is taken at rate 1, so FeeAmount and the side amount are
    ''' equal, and the department comes from the voucher.
    ''' </summary>
    Private Sub SubMakeVoucherFeeByAccountOver(oItem As FinTsVoucherItem, oVoucher As FinVoucher, ByRef oList As List(Of FinVoucherFee), ltype As Integer)

        '明细处理规则
        If oItem.ItemCacuType = 0 And oVoucher.VCdtDbtType = 0 And oVoucher.VBankFeeCurrType = 1 Then
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oFee.VouExchRate = 1
            oFee.FeeAmount = VoucherFormatMoney(oVoucher.VBankFeeAmount)
            oFee.CreditDebitType = oItem.ItemCdtDbtType
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成
            oFee.VouDepartmentNo = G_objService.SB_MyTrim(oVoucher.DepartmentNo)

            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(oVoucher.VBankFeeAmount * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(oVoucher.VBankFeeAmount * (oFee.VouExchRate))
            End If

            If oItem.SumByStdCurr = 1 Then
            Else
                oFee.FeeAmount = VoucherFormatMoney(oVoucher.VBankFeeAmount * (oFee.VouExchRate))
                oFee.CurrencyType = 0
                oFee.VouExchRate = 1
            End If

            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                If G_objService.SB_MyVal(oVoucher.VCdtDbtType) = 0 Then
                    oFee.FeeNote = "AP-"
                Else
                    oFee.FeeNote = "AR-"
                End If

                Dim oVoucherTS As New MTObject
                oVoucherTS.SetService(G_objService)
                oVoucherTS.LoadFromDB(oVoucher.VoucherObjNo)
                oFee.FeeNote = oFee.FeeNote & oVoucherTS.ObjectNameC
            End If


            oList.Add(oFee)
        End If
    End Sub

#Region "费用处理"
    ''' <summary>
    ''' Makes one line from a bill-less account row using its Mgrcost columns for item number, note,
    ''' dimensions and project type. CreditDebitType is fixed at 0, so only VouDebitFee is filled,
    ''' with TotalFeeAmount times the rate, and FeeAmount keeps the unconverted total. Example: 40
    ''' at rate 7 gives FeeAmount 40 and VouDebitFee 280.
    ''' </summary>
    Private Sub SubMakeVoucherFeeByAccountOver(oRow As DataRow, oVoucher As FinVoucher, ByRef oList As List(Of FinVoucherFee))
        Dim oFee As New FinVoucherFee
        oFee.SetService(Me.G_objService)
        oFee.VoucherID = oVoucher.VoucherID
        oFee.MakingDate = Now()
        oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oFee.LatestDate = Now
        oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        ' A rate of zero or less counts as 1, as in the other builders.
        oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))
        oFee.FeeAmount = VoucherFormatMoney(CType(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")), Decimal))
        oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
        oFee.FinFeeTypeNo = G_objService.SB_MyVal(oRow.Item("MgrcostFeeTypeNo"))  '费用类型
        oFee.FeeNote = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeRemark"))
        oFee.CreditDebitType = 0  '借贷方向
        oFee.VouFromType = 1 '凭证费用来源类别--系统生成

        Dim strSQL As String
        strSQL = "select * from MTFinItem where FinItemNo='" & G_objService.SB_MyVal(oRow.Item("MgrcostFeeTypeNo")) & "' "
        Dim tmpTable As DataTable
        tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        ' Each MTFinItem flag equal to 1 copies the matching Mgrcost column; FinItemProjectFlag
        ' also copies the row's project type.
        If tmpTable.Rows.Count > 0 Then
            If Val(tmpTable.Rows(0).Item("FinItemDepartmentFlag").ToString()) = 1 Then
                oFee.VouDepartmentNo = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeDepartmentNo"))
            End If

            If Val(tmpTable.Rows(0).Item("FinItemSessionFlag").ToString()) = 1 Then
                oFee.VouSessionNo = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeSessionNo"))
            End If

            If Val(tmpTable.Rows(0).Item("FinItemUserFlag").ToString()) = 1 Then
                oFee.VouUserNo = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeUserNo"))
            End If

            If Val(tmpTable.Rows(0).Item("FinItemCostCenterFlag").ToString()) = 1 Then
                oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeCostCenterNo"))
            End If

            If Val(tmpTable.Rows(0).Item("FinItemObjectFlag").ToString()) = 1 Then
                oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("MgrcostFeeObjectNo"))
            End If

            If Val(tmpTable.Rows(0).Item("FinItemProjectFlag").ToString()) = 1 Then
                oFee.FinItemProjectType = G_objService.SB_MyTrim(oRow.Item("FinItemProjectType"))
            End If


        End If
        If oFee.CreditDebitType = 0 Then
            oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * Convert.ToDouble(oFee.VouExchRate))
        End If
        ' The item name is looked up only when the row supplies a fee item number.
        If Not oFee.FinFeeTypeNo.Length = 0 Then
            Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
            Dim lRec As ADODB.Recordset
            lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
            If Not lRec.EOF Then
                oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
            End If
        End If

        oList.Add(oFee)


    End Sub
#End Region

#End Region

#Region "损益结转凭证处理"
    ''' <summary>
    ''' Builds the lines of a credit/debit voucher from every SvcAccount already stamped with its
    ''' VoucherID, so the stamping UPDATE has to run first. A missing table or zero rows returns
    ''' False with a message. Each row is matched once for side 0 and once for side 1 and can
    ''' therefore give two lines. The lines are then summed into the header, inserted as one batch,
    ''' and the header is saved.
    ''' </summary>
    Private Function SubMakeVoucherCreditDebit(oVoucher As FinVoucher, oTsItems As ArrayList) As Boolean

        Dim strSQL As String = ""
        strSQL = "" '费用查询语句
        strSQL = strSQL & " select SvcAccount.FeeObjectNo,FeeObjectNo.ObjectNameC as FeeObjectNo_NameC,"
        strSQL = strSQL & " SvcAccount.Costcenter, Costcenter.ProfitCenterNameC as Costcenter_NameC,"
        strSQL = strSQL & " SvcAccount.TotalFeeAmount ,SvcAccount.CurrencyType ,SvcAccount.InvoiceCode,svcaccount.FeeTypeNo,"
        ' A stored rate of 0 is turned into 1 in SQL before the builder sees it.
        strSQL = strSQL & " (case when SvcAccount.ExchangeRate=0 then 1 else SvcAccount.ExchangeRate end) as ExchangeRate,"
        strSQL = strSQL & " SvcAccount.TaxRate,SvcAccount.CreditDebitType,SvcAccount.AccountType,SvcAccount.InnerFeeType"
        strSQL = strSQL & " from SvcAccount"
        ' Left joins keep accounts whose object or cost center has no master row; only their name
        ' columns come back empty.
        strSQL = strSQL & " left join MTObject as FeeObjectNo on FeeObjectNo.ObjectNo =SvcAccount.FeeObjectNo"
        strSQL = strSQL & " left join MTProfitCenter as Costcenter on Costcenter.ProfitCenterNo=SvcAccount.Costcenter"
        strSQL = strSQL & " where SvcAccount.AccVoucherID =" & oVoucher.VoucherID
        Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If tmpTable Is Nothing Then
            strErrorMsg = "当前收入成本凭证未查到相关费用"
            Return False
        End If

        If tmpTable.Rows.Count = 0 Then
            strErrorMsg = "当前收入成本凭证未查到相关费用"
            Return False
        End If

        Dim lMatchTsItemID As Integer
        Dim TmpTsItem As FinTsVoucherItem

        ' Shared list that the line builder appends to and searches when merging type-11 items.
        Dim OriRecollection = New List(Of FinVoucherFee)


        For Each oTsRow As DataRow In tmpTable.Rows

            lMatchTsItemID = -1
            ' Row-based matching with no extra type filter; the item's own wildcards and filters
            ' decide.
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, oTsRow)
            If lMatchTsItemID >= 0 Then
                TmpTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeCreditDebit(TmpTsItem, oVoucher, oTsRow, OriRecollection)
            End If

            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, oTsRow)
            If lMatchTsItemID >= 0 Then
                TmpTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeCreditDebit(TmpTsItem, oVoucher, oTsRow, OriRecollection)
            End If

        Next
        ' Totals are rebuilt from the collected lines before the batch insert and the header save,
        ' in the same order as in the account-over builder.
        oVoucher.VPayMakeAmount = 0
        oVoucher.VPayMakeCreditAmount = 0
        Dim strSQLs As StringBuilder = New StringBuilder
        For Each oCFee As FinVoucherFee In OriRecollection

            oVoucher.VPayMakeAmount += oCFee.VouDebitFee
            oVoucher.VPayMakeCreditAmount += oCFee.VouCreditFee
            strSQLs.AppendLine(oCFee.GetInsertSQL)
        Next
        ' When the batch insert fails, the header keeps its previous saved state because SaveToDB
        ' is not reached.
        If Not G_objService.DB_ExecUpdateSQL(strSQLs.ToString) Then
            strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
            Return False
        End If
        If Not oVoucher.SaveToDB Then
            Me.strErrorMsg = oVoucher.ErrorMessage
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Turns one stamped account row and its matched item into a line, using TotalFeeAmount.
    ''' ItemCacuType 11 folds the row into an existing line with the same item number and side when
    ''' object, cost center, currency or rate agree as the Sum flags require. Rows with InnerFeeType
    ''' 2 are never merged. Every other type adds a new line for each row.
    ''' </summary>
    Private Sub SubMakeVoucherFeeCreditDebit(oItem As FinTsVoucherItem, oVoucher As FinVoucher, oRow As DataRow, ByRef oList As List(Of FinVoucherFee))
        '明细处理规则
        If oItem.ItemCacuType = 11 Then
            '累加符合条件的金额
            Dim TmpVoucherFees = From q In oList Where (q.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo")) Or oItem.SumByBillTo = 0) And (q.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter")) Or oItem.SumByCostcenter = 0) And (q.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType")) Or oItem.SumByStdCurr = 0) And (q.VouExchRate = G_objService.SB_MyVal(oRow.Item("ExchangeRate")) Or oItem.SumByStdCurr = 1) And q.FinFeeTypeNo = G_objService.SB_MyVal(oItem.ItemFeeTypeNo) And q.CreditDebitType = oItem.ItemCdtDbtType And Not G_objService.SB_MyVal(oRow.Item("InnerFeeType")) = 2 Select q

            ' The first match takes the row, and its rate and currency are overwritten with the
            ' row's. With a rate other than 1 the raw amount adds to FeeAmount and the converted
            ' one to the side; with rate 1 FeeAmount becomes the side total. Example: debit 650
            ' and FeeAmount 100, plus 50 at rate 6.5, end at debit 975 and FeeAmount 150.
            If TmpVoucherFees.Count > 0 Then
                Dim TmpMakeFee = TmpVoucherFees.First
                TmpMakeFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))
                TmpMakeFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
                If Not TmpMakeFee.VouExchRate = 1 Then
                    If oItem.ItemCdtDbtType = 0 Then
                        TmpMakeFee.VouDebitFee = TmpMakeFee.VouDebitFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1)))
                        TmpMakeFee.FeeAmount = TmpMakeFee.FeeAmount + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")))
                    Else
                        TmpMakeFee.VouCreditFee = TmpMakeFee.VouCreditFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1)))
                        TmpMakeFee.FeeAmount = TmpMakeFee.FeeAmount + VoucherFormatMoney(CType(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")), Decimal))
                    End If
                Else
                    If oItem.ItemCdtDbtType = 0 Then
                        TmpMakeFee.VouDebitFee = TmpMakeFee.VouDebitFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1)))
                        TmpMakeFee.FeeAmount = TmpMakeFee.VouDebitFee
                    Else
                        TmpMakeFee.VouCreditFee = TmpMakeFee.VouCreditFee + VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1)))
                        TmpMakeFee.FeeAmount = TmpMakeFee.VouCreditFee
                    End If
                End If
                ' The row's invoice code is appended with the 发票为： label unless the note already
                ' equals the code or the code is blank. Each merged row can append another one.
                If TmpMakeFee.FeeNote = G_objService.SB_MyTrim(oRow.Item("InvoiceCode")) Then
                    TmpMakeFee.FeeNote = TmpMakeFee.FeeNote
                Else
                    If Not G_objService.SB_MyTrim(oRow.Item("InvoiceCode")) = "" Then
                        TmpMakeFee.FeeNote = TmpMakeFee.FeeNote & "发票为：" & G_objService.SB_MyTrim(oRow.Item("InvoiceCode"))
                    End If

                End If
            Else
                Dim oFee As New FinVoucherFee
                oFee.SetService(Me.G_objService)
                oFee.VoucherID = oVoucher.VoucherID
                oFee.MakingDate = Now()
                oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oFee.LatestDate = Now
                oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                ' Object and cost center are stored only when the item sums by them; the merge
                ' filters above compare these same fields.
                If oItem.SumByBillTo = 1 Then
                    oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo"))
                End If
                If oItem.SumByCostcenter = 1 Then
                    oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter"))
                End If
                ' FeeAmount is first the raw total in the row currency and becomes the converted
                ' total when SumByStdCurr is not 1. Example: 200 at 7 gives 1400 on the side and,
                ' restated, FeeAmount 1400 in currency 0.
                oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")))
                oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
                oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))

                oFee.CreditDebitType = oItem.ItemCdtDbtType '借贷方向
                oFee.VouFromType = 1 '凭证费用来源类别--系统生成

                If oItem.ItemCdtDbtType = 0 Then
                    oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (oFee.VouExchRate))
                Else
                    oFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (oFee.VouExchRate))
                End If

                If oItem.SumByStdCurr = 1 Then
                Else
                    oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (Convert.ToDouble(oFee.VouExchRate)))
                    oFee.CurrencyType = 0
                    oFee.VouExchRate = 1

                End If
                If oItem.ItemFeeTypeNo.Length > 0 Then
                    oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                    Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                    Dim lRec As ADODB.Recordset
                    lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                    If Not lRec.EOF Then
                        oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                    End If
                End If

                ' The note template is expanded by GetZhaiYao with this line's object and cost
                ' center, then the invoice code is appended when present.
                If oItem.ItemFeeNote.Length > 0 Then
                    oFee.FeeNote = GetZhaiYao(oItem, oVoucher, oFee)
                    '发票号添加
                    If Not G_objService.SB_MyTrim(oRow.Item("InvoiceCode")) = "" Then
                        oFee.FeeNote = oFee.FeeNote & "发票为：" & G_objService.SB_MyTrim(oRow.Item("InvoiceCode"))
                    End If
                End If

                oList.Add(oFee)
            End If
        Else
            ' Non-11 types: a new line for every row, with the same dimension, conversion,
            ' restatement and note rules as a new type-11 line.
            Dim oFee As New FinVoucherFee
            oFee.SetService(Me.G_objService)
            oFee.VoucherID = oVoucher.VoucherID
            oFee.MakingDate = Now()
            oFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
            oFee.LatestDate = Now
            oFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            oFee.VouExchRate = CDec(IIf(G_objService.SB_MyVal(oRow.Item("ExchangeRate")) > 0, G_objService.SB_MyVal(oRow.Item("ExchangeRate")), 1))
            If oItem.SumByBillTo = 1 Then
                oFee.VouObjectNo = G_objService.SB_MyTrim(oRow.Item("FeeObjectNo"))
            End If
            If oItem.SumByCostcenter = 1 Then
                oFee.VouCostCenterNo = G_objService.SB_MyTrim(oRow.Item("Costcenter"))
            End If
            oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")))
            oFee.CurrencyType = G_objService.SB_MyVal(oRow.Item("CurrencyType"))  '币制
            oFee.CreditDebitType = oItem.ItemCdtDbtType '借贷方向
            oFee.VouFromType = 1 '凭证费用来源类别--系统生成
            If oItem.ItemCdtDbtType = 0 Then
                oFee.VouDebitFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (oFee.VouExchRate))
            Else
                oFee.VouCreditFee = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (oFee.VouExchRate))
            End If

            If oItem.SumByStdCurr = 1 Then
            Else
                oFee.FeeAmount = VoucherFormatMoney(G_objService.SB_MyVal(oRow.Item("TotalFeeAmount")) * (Convert.ToDouble(oFee.VouExchRate)))
                oFee.CurrencyType = 0
                oFee.VouExchRate = 1

            End If
            If oItem.ItemFeeTypeNo.Length > 0 Then
                oFee.FinFeeTypeNo = oItem.ItemFeeTypeNo '默认的费用类型

                Dim strQuerySQL = " Select  * from MTFinItem where FinItemNo='" & oFee.FinFeeTypeNo & "'"
                Dim lRec As ADODB.Recordset
                lRec = G_objService.DB_ExecSelectSQL(strQuerySQL)
                If Not lRec.EOF Then
                    oFee.FeeTypeName = Trim(lRec.Fields("FinItemNameC").Value)
                End If
            End If

            If oItem.ItemFeeNote.Length > 0 Then
                oFee.FeeNote = GetZhaiYao(oItem, oVoucher, oFee)
                '发票号添加
                If Not G_objService.SB_MyTrim(oRow.Item("InvoiceCode")) = "" Then
                    oFee.FeeNote = oFee.FeeNote & "发票为：" & G_objService.SB_MyTrim(oRow.Item("InvoiceCode"))
                End If
            End If

            oList.Add(oFee)
        End If
    End Sub

#End Region


#Region "通用函数"
    ''' <summary>
    ''' Returns the index of the first template item that fits a row, or -1. The item must be on
    ''' side iTemCDType, and an lMatchType other than -1 must equal its AccInnerType. Each item
    ''' filter then counts as a wildcard when unset (-1, also 99 for ItemAccType, or empty text) and
    ''' otherwise has to equal the row's AccountType, CurrencyType, CreditDebitType, InnerFeeType,
    ''' Costcenter or FeeTypeNo. Example: an item with ItemCurrency -1 and an empty CostCenterNo
    ''' accepts any currency and cost center.
    ''' </summary>
    Private Function SubMatchTsItem(oVoucher As FinVoucher, iTemCDType As Integer, oTsItems As ArrayList, oRow As DataRow, Optional lMatchType As Integer = -1) As Integer
        For lTsItemIdx As Integer = 0 To oTsItems.Count - 1
            Dim oTsItem As FinTsVoucherItem
            oTsItem = oTsItems(lTsItemIdx)
            Dim CheckResult As Boolean = True
            Dim strColumnName, strRowValue As String
            If Not oTsItem.ItemCdtDbtType = iTemCDType Then
                '借贷方向匹配
                CheckResult = False
            End If
            If Not lMatchType = -1 And Not oTsItem.AccInnerType = lMatchType Then
                '类别匹配
                CheckResult = False
            End If

            '账单匹配
            strColumnName = G_objService.SB_MyVal(oRow.Item("FeeObjectNo"))
            strColumnName = G_objService.SB_MyVal(oRow.Item("AccountType"))
            ' ItemAccType 99 acts like -1 and accepts every account type.
            If Not oTsItem.ItemAccType = -1 And Not oTsItem.ItemAccType = 99 And Not G_objService.SB_MyVal(oRow.Item("AccountType")) = oTsItem.ItemAccType Then
                CheckResult = False
            End If


            strRowValue = G_objService.SB_MyVal(oRow.Item("CurrencyType"))
            If Not oTsItem.ItemCurrency = -1 And Not G_objService.SB_MyVal(oRow.Item("CurrencyType")) = oTsItem.ItemCurrency Then
                CheckResult = False
            End If

            strRowValue = G_objService.SB_MyVal(oRow.Item("CreditDebitType"))
            If Not oTsItem.ItemAccCdtDbtType = -1 And Not G_objService.SB_MyVal(oRow.Item("CreditDebitType")) = oTsItem.ItemAccCdtDbtType Then
                CheckResult = False
            End If

            strRowValue = G_objService.SB_MyVal(oRow.Item("InnerFeeType"))
            If Not oTsItem.AccInnerType = -1 And Not G_objService.SB_MyVal(oRow.Item("InnerFeeType")) = oTsItem.AccInnerType Then
                CheckResult = False
            End If
            strColumnName = G_objService.SB_MyVal(oRow.Item("Costcenter"))
            ' Text filters compare the trimmed row value with the item value as stored.
            If Not oTsItem.CostCenterNo = "" And Not G_objService.SB_MyTrim(oRow.Item("Costcenter")) = oTsItem.CostCenterNo Then
                CheckResult = False
            End If
            If Not oTsItem.ItemACCFeeTypeNo = "" And Not G_objService.SB_MyTrim(oRow.Item("FeeTypeNo")) = oTsItem.ItemACCFeeTypeNo Then
                CheckResult = False
            End If


            ' The first item that passes every test is returned, so template order decides between
            ' overlapping items.
            If CheckResult Then
                Return lTsItemIdx
            End If

        Next
        Return -1
    End Function

    Private Function GetZhaiYao(oItem As FinTsVoucherItem, oVoucher As FinVoucher, oVoucherFee As FinVoucherFee) As String
        Dim iRecID As Integer
        Dim strNote As String
        Dim arNotes() As String
        Dim strKey As String
        Dim lTimeA As ADODB.Recordset
        Dim strResult = ""
        strNote = oItem.ItemFeeNote
        arNotes = strNote.Split(","c)
        For iRecID = 0 To arNotes.Length - 1

            ' A piece counts as a macro only when its very first character is @, so a leading
            ' space turns it into literal text.
            If Microsoft.VisualBasic.Left(arNotes(iRecID), 1) = "@" Then
                strKey = arNotes(iRecID)
                Select Case strKey
                    Case "@AT"
                        ' @AT reads SetIndex 950 from SystemSet as a date and appends its year and
                        ' month; without that row the current year and month are used.
                        lTimeA = G_objService.DB_ExecSelectSQL("select SetValue from SystemSet where SetIndex=950")
                        If Not lTimeA.EOF Then
                            strResult = strResult & Format(CType(lTimeA.Fields("SetValue").Value, DateTime), "yyyyMM")
                        Else
                            strResult = strResult & Format(Now(), "yyyyMM")
                        End If
                    Case "@PD"
                        ' @PD formats the voucher's MakingDate and @PRD its VoucherDate, both as
                        ' year, month and day digits.
                        strResult = strResult & Format(oVoucher.MakingDate, "yyyyMMdd")
                    Case "@PRD"
                        strResult = strResult & Format(oVoucher.VoucherDate, "yyyyMMdd")
                    Case "@DEP"
                        strResult = strResult + GetDepartmentNameC(oVoucher.DepartmentNo)
                    Case "@SET"
                        strResult = strResult + GetSectionNameC(oVoucher.SectionNo)
                    Case "@CUST"
                        ' @CUST uses the fee line's object, while @VCUST below uses the voucher's
                        ' object.
                        strResult = strResult + GetObjectNameC(oVoucherFee.VouObjectNo)
                    Case "@VNOTE"
                        ' @VNOTE falls back to the current year and month when the voucher note is
                        ' empty.
                        strResult += IIf(oVoucher.VoucherNote = "", Format(Now(), "yyyyMM"), oVoucher.VoucherNote)
                    Case "@VCUST"
                        strResult = strResult + GetObjectNameC(oVoucher.VoucherObjNo)
                    Case "@COSTCENTER"
                        strResult = strResult + GetCostCenterNameC(oVoucherFee.VouCostCenterNo)
                    Case "@@"
                        strResult = strResult & "@"
                End Select
            Else
                strResult = strResult & arNotes(iRecID)
            End If

        Next
        ' Commas never reach the output because they are the separators. Surrounding blanks are
        ' trimmed and inner spaces become underscores.
        Return strResult.Trim().Replace(" ", "_")
    End Function

    ''' <summary>
    ''' Looks up a section name with quotes in the key doubled. No row, or any exception, gives an
    ''' empty string, so a failed lookup simply adds nothing to the note.
    ''' </summary>
    Private Function GetSectionNameC(SectionNo As String) As String
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim strResult = ""
        strSQL = "select SectionNameC from MTSection Where SectionNo='" & Replace(SectionNo, "'", "''") & "'"
        Try
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsTmp.EOF Then
                strResult = rsTmp.Fields("SectionNameC").Value
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Department name lookup with the same quoting and the same empty result on a missing row or
    ''' an error.
    ''' </summary>
    Private Function GetDepartmentNameC(DepartmentNo As String) As String
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim strResult = ""
        strSQL = "Select DepartmentNameC from MTDepartment where DepartmentNo='" & Replace(DepartmentNo, "'", "''") & "'"
        Try
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsTmp.EOF Then
                strResult = rsTmp.Fields("DepartmentNameC").Value
            End If
        Catch ex As Exception
        End Try


        Return strResult
    End Function

    Private Function GetObjectNameC(ObjectNo As String) As String
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim strResult = ""
        strSQL = "Select ObjectNameC from MTObject where ObjectNo='" & Replace(ObjectNo, "'", "''") & "'"
        Try
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsTmp.EOF Then
                strResult = rsTmp.Fields("ObjectNameC").Value
            End If
        Catch ex As Exception
        End Try
        Return strResult
    End Function

    ''' <summary>
    ''' Cost center names are read from MTProfitCenter, the same table the credit/debit query joins
    ''' for Costcenter_NameC.
    ''' </summary>
    Private Function GetCostCenterNameC(CostCenterNo As String) As String
        Dim strSQL As String
        Dim rsTmp As ADODB.Recordset
        Dim strResult = ""
        strSQL = "select ProfitCenterNameC from MTProfitCenter where MTProfitCenter.ProfitCenterNo='" & Replace(CostCenterNo, "'", "''") & "'"
        Try
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL)
            If Not rsTmp.EOF Then
                strResult = rsTmp.Fields("ProfitCenterNameC").Value
            End If
        Catch ex As Exception
        End Try

        Return strResult
    End Function

    '参数化匹配
    Private Function SubMatchTsItem(oVoucher As FinVoucher, iTemCDType As Integer, oTsItems As ArrayList, lMatchType As Integer) As Integer
        ' Voucher-level matcher: lMatchType is compared with ItemCacuType here, not AccInnerType,
        ' and type 0 also requires ItemBankNo to equal the voucher's bank number. The first item
        ' that passes is returned, -1 when none does.
        For lTsItemIdx As Integer = 0 To oTsItems.Count - 1
            Dim oTsItem As FinTsVoucherItem
            oTsItem = oTsItems(lTsItemIdx)
            Dim CheckResult As Boolean = True
            If Not (oTsItem.ItemCdtDbtType = iTemCDType) Then
                '借贷方向匹配
                CheckResult = False
            End If
            If Not lMatchType = -1 And Not oTsItem.ItemCacuType = lMatchType Then
                '类别匹配
                CheckResult = False
            End If

            If lMatchType = 0 Then
                If Not oTsItem.ItemBankNo = oVoucher.VoucherBankNo Then
                    CheckResult = False
                End If
            End If

            If CheckResult Then
                Return lTsItemIdx
            End If

        Next
        Return -1
    End Function
#End Region

#Region "2019.12.12 删除字表上已经生成的费用"
    ''' <summary>
    ''' Deletes one fee line. The checks run in order and stop at the first failure: the line must
    ''' load, its voucher must load, the voucher must not be finished (VOverFlag 1), and the line
    ''' must not have VouFromType 1, the origin MakeVoucher deletes and rebuilds. Each check leaves
    ''' its own message.
    ''' </summary>
    Public Function DeleteFin(lfinvoucherFeeID As Integer) As Boolean
        Dim finvoucherfee = New FinVoucherFee()
        Dim voucher1 = New FinVoucher()
        voucher1.SetService(Me.G_objService)
        finvoucherfee.SetService(Me.G_objService)
        If Not finvoucherfee.LoadFromDB(lfinvoucherFeeID) Then
            strErrorMsg = "数据读取失败"
            Return False
        End If
        If Not voucher1.LoadFromDB(finvoucherfee.VoucherID) Then
            strErrorMsg = "凭证验证失败"
            Return False
        End If

        If voucher1.VOverFlag = 1 Then
            strErrorMsg = "凭证已完成，无法生成！"
            Return False
        End If
        If finvoucherfee.VouFromType = 1 Then
            strErrorMsg = "系统生成无法删除"
            Return False
        End If
        ' Delete receives the same ID that was loaded; its failure is reported with a generic
        ' message.
        If Not finvoucherfee.Delete(lfinvoucherFeeID) Then
            strErrorMsg = "删除失败，请检查"
            Return False
        End If
        Return True
    End Function
#End Region
#Region "自定义账期维护帐单（内部）"
    ''' <summary>
    ''' Builds one finished balancing voucher for the period strzhangqi from accounts that already
    ''' have a voucher and InnerFeeType 2. Earlier vouchers whose note contains the period followed
    ''' by 平帐凭证 are deleted with their lines first. The note written below contains that text, so a
    ''' rerun replaces the previous result. The voucher is dated at month end and marked finished,
    ''' and MakeVouchers fills its lines using strAttSQL.
    ''' </summary>
    Public Function MakeACCToVoucherOVer(ByVal strzhangqi As String, ByVal dtMyDate As DateTime, ByVal strAttSQL As String) As Boolean
        Dim tmpVoucherMain As New FinVoucher
        tmpVoucherMain.SetService(Me.G_objService)
        Dim strSQL As String
        strSQL = ""
        strSQL = strSQL & " select SvcAccount.AccountID, SvcAccount.TotalFeeAmount,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,"
        strSQL = strSQL & " SvcAccount.ExchangeRate,SvcAccount.HBillID,SvcAccount.AccountType,SvcAccount.InnerFeeType,svchbill.mastercode  from SvcAccount "
        ' Joining finvoucher lets strAttSQL filter on columns of the account's existing voucher.
        strSQL = strSQL & " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID inner join finvoucher on finvoucher.voucherID= svcaccount.accvoucherID where "
        strSQL = strSQL & "   SvcAccount.AccVoucherID>0 "
        strSQL = strSQL & " and SvcAccount.InnerFeeType=2 "
        strSQL = strSQL & strAttSQL
        Dim TmpTables As DataTable
        Dim strSQLA = ""
        ' Concatenates the MasterCode values with ';' through STUFF and FOR XML PATH, removing the
        ' leading separator; TmpTables is loaded again from strSQL further down.
        strSQLA = " select top 1 stuff((select ';'+MasterCode from SvcAccount inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID inner join finvoucher on finvoucher.voucherID= svcaccount.accvoucherID where "
        strSQLA = strSQLA & "  SvcAccount.AccVoucherID>0  and SvcAccount.InnerFeeType=2 " & strAttSQL
        strSQLA = strSQLA + " for xml path('')),1,1,'') as name "
        TmpTables = G_objService.DB_ExecSelectSQLTable(strSQLA)

        ' The LIKE pattern doubles quotes in the period text and matches any note containing it,
        ' wherever it appears.
        Dim strSQLrow = " Select VoucherID from finvoucher where VoucherNote like '%" & Replace(strzhangqi, "'", "''") & "平帐凭证%'"
        Dim TmpTablerow As DataTable
        TmpTablerow = G_objService.DB_ExecSelectSQLTable(strSQLrow)
        If TmpTablerow.Rows.Count > 0 Then
            For i As Integer = 0 To TmpTablerow.Rows.Count - 1

                ' Lines are deleted before their voucher.
                G_objService.DB_ExecSelectSQL("delete FinVoucherFee where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))
                G_objService.DB_ExecSelectSQL("delete FinVoucher where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))

            Next
        End If
        Dim aa As String
        Dim bb As String

        ' The first four characters are used as the year and the last two as the month, so the
        ' period is expected in a yyyyMM-style form.
        aa = Microsoft.VisualBasic.Left(strzhangqi, 4)
        bb = Microsoft.VisualBasic.Right(strzhangqi, 2)
        Dim enddate As String = ""
        ' Months 1, 3, 5, 7, 8, 10 and 12 end on 31 and months 4, 6, 9 and 11 on 30. Any other
        ' value, including 2, ends on 29 when the year part is divisible by 4 and on 28 otherwise.
        ' Example: month 02 with a year part divisible by 4 gives day 29.
        If Val(bb) = 1 Or Val(bb) = 3 Or Val(bb) = 5 Or Val(bb) = 7 Or Val(bb) = 8 Or Val(bb) = 10 Or Val(bb) = 12 Then
            enddate = aa + "-" + bb + "-31 23:59:59.999"
        ElseIf Val(bb) = 4 Or Val(bb) = 6 Or Val(bb) = 9 Or Val(bb) = 11 Then
            enddate = aa + "-" + bb + "-30 23:59:59.999"
        Else
            If Val(aa) Mod 4 = 0 Then
                enddate = aa + "-" + bb + "-29 23:59:59.999"
            Else
                enddate = aa + "-" + bb + "-28 23:59:59.999"
            End If
        End If

        ' Only whether rows exist matters here; SubMakeVoucherCreditDebitNNB selects the accounts
        ' again.
        TmpTables = G_objService.DB_ExecSelectSQLTable(strSQL)
        If Not TmpTables Is Nothing Then
            If TmpTables.Rows.Count > 0 Then
                tmpVoucherMain.ClearData()
                tmpVoucherMain.ObjStatus = SysObjStatusConstants.SOS_NORMAL
                tmpVoucherMain.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
                tmpVoucherMain.VoucherFinType = 1
                tmpVoucherMain.VoucherDate = enddate '凭证日期
                tmpVoucherMain.MakingDate = Now() '制作日期
                tmpVoucherMain.VCdtDbtType = 0 '收入 成本
                ' VoucherFinType 1 with VoucherType 2 marks the period vouchers built in this
                ' class; MakeVoucher handles VoucherType 0 and 1 only, so this voucher is filled
                ' by MakeVouchers.
                tmpVoucherMain.VoucherType = 2
                tmpVoucherMain.MakingPersonNo = G_objService.LG_GetParaStr(101) '制作人
                ' FlowNo receives the month-end string as its date.
                tmpVoucherMain.VoucherCode = tmpVoucherMain.FlowNo(tmpVoucherMain.VoucherFinType, enddate) '流水号
                tmpVoucherMain.VoucherNote = strzhangqi + "拟内部平帐凭证"
                ' Marked finished when created, so DeleteFin refuses to delete lines of this
                ' voucher.
                tmpVoucherMain.VOverFlag = 1
                tmpVoucherMain.VOverPersonNo = G_objService.LG_GetParaStr(101)
                tmpVoucherMain.VOverDate = Now

                If tmpVoucherMain.SaveToDB = True Then
                    strSQLA = ""
                    ' Lines are built only after the save has given the voucher its ID. The result
                    ' of MakeVouchers is not checked, and the method returns True.
                    MakeVouchers(tmpVoucherMain.VoucherID, strAttSQL)
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Regenerates the lines of a balancing voucher. After deleting its system lines it gathers the
    ''' items of every template whose VoucherMainName contains 拟内部平账 and passes them with strArrSQL
    ''' to SubMakeVoucherCreditDebitNNB. Header totals are refreshed whether that succeeds or not,
    ''' and a voucher that fails to load returns True.
    ''' </summary>
    Public Function MakeVouchers(ByVal lMyVoucherID As Integer, strArrSQL As String) As Boolean
        Dim tmpVoucherMain As New FinVoucher
        Dim OriCollection = New ArrayList
        tmpVoucherMain.SetService(Me.G_objService)
        Dim strSQL As String = ""

        If tmpVoucherMain.LoadFromDB(lMyVoucherID) = True Then
            '清除凭证的费用信息
            strSQL = "delete FinVoucherFee where VouFromType=1 and VoucherID=" & lMyVoucherID
            G_objService.DB_ExecSelectSQL(strSQL)
            ' The query has no ORDER BY, so which of several overlapping items matches first
            ' follows the order in which the database returns them.
            strSQL = "Select VoucherItemID From FinTsVoucherItem,FinTsVoucherMain Where FinTsVoucherItem.VoucherMainID=FinTsVoucherMain.VoucherMainID and VoucherMainName like '%拟内部平账%'"
            Dim tmpRecS As Recordset
            tmpRecS = G_objService.DB_ExecSelectSQL(strSQL)
            Do While tmpRecS.EOF = False
                Dim TmpTsItem As New FinTsVoucherItem
                TmpTsItem.SetService(Me.G_objService)
                If TmpTsItem.LoadFromDB(tmpRecS.Fields("VoucherItemID").Value) Then
                    OriCollection.Add(TmpTsItem)
                End If
                tmpRecS.MoveNext()
            Loop
            If SubMakeVoucherCreditDebitNNB(tmpVoucherMain, OriCollection, strArrSQL) Then
                tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
                Return True
            End If

            tmpVoucherMain.SetVoucherCreditDebitAmount(lMyVoucherID)
            strErrorMsg = strErrorMsg
            Return False
        Else
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same flow as SubMakeVoucherCreditDebit, but the rows are all accounts that have a voucher
    ''' and InnerFeeType 2, narrowed by strArrSQL, rather than those stamped with this voucher.
    ''' Every row has InnerFeeType 2, so type-11 items never merge here and each row gives its own
    ''' line.
    ''' </summary>
    Private Function SubMakeVoucherCreditDebitNNB(oVoucher As FinVoucher, oTsItems As ArrayList, strArrSQL As String) As Boolean

        Dim strSQL As String = ""
        strSQL = "" '费用查询语句
        strSQL = strSQL & " select SvcAccount.FeeObjectNo,FeeObjectNo.ObjectNameC as FeeObjectNo_NameC,"
        strSQL = strSQL & " SvcAccount.Costcenter, Costcenter.ProfitCenterNameC as Costcenter_NameC,"
        strSQL = strSQL & " SvcAccount.TotalFeeAmount ,SvcAccount.CurrencyType ,SvcAccount.InvoiceCode,svcaccount.FeeTypeNo,"
        strSQL = strSQL & " (case when SvcAccount.ExchangeRate=0 then 1 else SvcAccount.ExchangeRate end) as ExchangeRate,"
        strSQL = strSQL & " SvcAccount.TaxRate,SvcAccount.CreditDebitType,SvcAccount.AccountType,SvcAccount.InnerFeeType"
        ' The inner join drops accounts whose voucher row no longer exists and lets strArrSQL use
        ' finvoucher columns.
        strSQL = strSQL & " from SvcAccount inner join finvoucher on finvoucher.voucherID= svcaccount.accvoucherID"
        strSQL = strSQL & " left join MTObject as FeeObjectNo on FeeObjectNo.ObjectNo =SvcAccount.FeeObjectNo"
        strSQL = strSQL & " left join MTProfitCenter as Costcenter on Costcenter.ProfitCenterNo=SvcAccount.Costcenter"
        strSQL = strSQL & " where    SvcAccount.AccVoucherID>0 and SvcAccount.InnerFeeType=2 "
        strSQL = strSQL & strArrSQL
        ' A missing table or zero rows returns the same message as the ordinary credit/debit
        ' builder.
        Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)
        If tmpTable Is Nothing Then
            strErrorMsg = "当前收入成本凭证未查到相关费用"
            Return False
        End If

        If tmpTable.Rows.Count = 0 Then
            strErrorMsg = "当前收入成本凭证未查到相关费用"
            Return False
        End If

        Dim lMatchTsItemID As Integer
        Dim TmpTsItem As FinTsVoucherItem

        Dim OriRecollection = New List(Of FinVoucherFee)


        For Each oTsRow As DataRow In tmpTable.Rows

            lMatchTsItemID = -1
            lMatchTsItemID = SubMatchTsItem(oVoucher, 0, oTsItems, oTsRow)
            If lMatchTsItemID >= 0 Then
                TmpTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeCreditDebit(TmpTsItem, oVoucher, oTsRow, OriRecollection)
            End If

            lMatchTsItemID = SubMatchTsItem(oVoucher, 1, oTsItems, oTsRow)
            If lMatchTsItemID >= 0 Then
                TmpTsItem = oTsItems(lMatchTsItemID)
                SubMakeVoucherFeeCreditDebit(TmpTsItem, oVoucher, oTsRow, OriRecollection)
            End If

        Next
        oVoucher.VPayMakeAmount = 0
        oVoucher.VPayMakeCreditAmount = 0
        Dim strSQLs As StringBuilder = New StringBuilder
        For Each oCFee As FinVoucherFee In OriRecollection

            oVoucher.VPayMakeAmount += oCFee.VouDebitFee
            oVoucher.VPayMakeCreditAmount += oCFee.VouCreditFee
            strSQLs.AppendLine(oCFee.GetInsertSQL)
        Next
        If Not G_objService.DB_ExecUpdateSQL(strSQLs.ToString) Then
            strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
            Return False
        End If
        If Not oVoucher.SaveToDB Then
            Me.strErrorMsg = oVoucher.ErrorMessage
            Return False
        End If
        Return True
    End Function
#End Region
#Region "获取汇率并计算（内部）"
    ''' <summary>
    ''' Returns the ExchRate of the first MTAccountingRate row whose exchDate year equals the first
    ''' four characters of StrZhangQi, whose month equals its last two and whose CurrTo equals
    ''' currucy. No table or no row gives 1, leaving amounts unchanged when multiplied.
    ''' </summary>
    Public Function GetAccountingRate(ByVal StrZhangQi As String, ByVal currucy As Integer) As Decimal
        Dim aa As String
        Dim bb As String

        aa = Microsoft.VisualBasic.Left(StrZhangQi, 4)
        bb = Microsoft.VisualBasic.Right(StrZhangQi, 2)
        Dim strQuerySQL = " select *  from MTAccountingRate where year(exchDate)='" & Replace(aa, "'", "''") & "' and month='" & Replace(bb, "'", "''") & "' and CurrTo='" & currucy & "'"
        Dim tmpTable As DataTable
        tmpTable = G_objService.DB_ExecSelectSQLTable(strQuerySQL)
        If Not tmpTable Is Nothing Then
            If tmpTable.Rows.Count > 0 Then
                Dim bl As Decimal
                ' Val reads the rate from its text form, so a non-numeric value becomes 0 instead
                ' of raising an error.
                bl = CType(Val(tmpTable.Rows(0).Item("ExchRate").ToString()), Decimal)
                Return bl

            End If
        End If
        Return 1
    End Function
#Region "汇兑损益凭证生成(内部)"
    ''' <summary>
    ''' Builds the period's revaluation voucher. It deletes earlier vouchers whose note contains the
    ''' period and 汇兑损益凭证 and saves a new finished voucher. It reads item balances from
    ''' FunJournaling.getYEdetail and, for each item flagged in MTFinItem with a non-RMB balance,
    ''' books the difference between the revalued and the booked amount. A final line on a fixed
    ''' item balances the two sides.
    ''' </summary>
    Public Function Getexchange(ByVal strZhangQi As String) As Boolean
        Dim strSQLrow = " Select VoucherID from finvoucher where VoucherNote like '%" & Replace(strZhangQi, "'", "''") & "汇兑损益凭证%'"
        Dim TmpTablerow As DataTable
        TmpTablerow = G_objService.DB_ExecSelectSQLTable(strSQLrow)
        If TmpTablerow.Rows.Count > 0 Then
            For i As Integer = 0 To TmpTablerow.Rows.Count - 1

                G_objService.DB_ExecSelectSQL("delete FinVoucherFee where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))
                G_objService.DB_ExecSelectSQL("delete FinVoucher where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))

            Next
        End If
        Dim yearMonth As String
        Dim aa As String
        Dim bb As String

        aa = Microsoft.VisualBasic.Left(strZhangQi, 4)
        bb = Microsoft.VisualBasic.Right(strZhangQi, 2)
        Dim cc As String
        ' Previous month of the period: month 01 gives 12 of the year before, month 06 gives 05 of
        ' the same year. Single digits are padded to two characters.
        cc = CStr(Val(aa) - 1)
        yearMonth = CStr(Val(bb) - 1)
        If Val(yearMonth) = 0 Then
            yearMonth = "12"
            cc = CType(Val(aa) - 1, String)
        Else
            cc = aa
        End If
        If Val(yearMonth) < 10 Then
            yearMonth = "0" + yearMonth
        End If

        ' attSQL selects the closing balances of that previous month and is passed to getYEdetail.
        Dim attSQL As String = " and CloseYear='" + cc + "' and CloseMonth ='" + yearMonth + "' "
        ' The voucher-date range runs from the first day of the previous month to the end of the
        ' period month, computed as in MakeACCToVoucherOVer.
        Dim Begindate As String = "" + cc + "-" + yearMonth + "-01 00:00:00.000"
        Dim enddate As String = ""
        If Val(bb) = 1 Or Val(bb) = 3 Or Val(bb) = 5 Or Val(bb) = 7 Or Val(bb) = 8 Or Val(bb) = 10 Or Val(bb) = 12 Then
            enddate = aa + "-" + bb + "-31 23:59:59.999"
        ElseIf Val(bb) = 4 Or Val(bb) = 6 Or Val(bb) = 9 Or Val(bb) = 11 Then
            enddate = aa + "-" + bb + "-30 23:59:59.999"
        Else
            If Val(aa) Mod 4 = 0 Then
                enddate = aa + "-" + bb + "-29 23:59:59.999"
            Else
                enddate = aa + "-" + bb + "-28 23:59:59.999"
            End If
        End If
        Dim attSQL1 As String = " and finvoucher.voucherdate>='" & Begindate & "'  and finvoucher.voucherdate<='" & CType(enddate, Date) & "' "

        Dim voucher1 = New FinVoucher()

        voucher1.SetService(Me.G_objService)
        voucher1.ClearData()
        voucher1.ObjStatus = SysObjStatusConstants.SOS_NORMAL
        voucher1.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
        voucher1.VoucherFinType = 1
        voucher1.VoucherDate = enddate '凭证日期
        voucher1.MakingDate = Now() '制作日期
        voucher1.VCdtDbtType = 0 '收入 成本
        voucher1.VoucherType = 2
        voucher1.MakingPersonNo = G_objService.LG_GetParaStr(101) '制作人
        ' FlowNo is called with the fin type only here.
        voucher1.VoucherCode = voucher1.FlowNo(voucher1.VoucherFinType) '流水号
        voucher1.VoucherNote = strZhangQi + "汇兑损益凭证"
        voucher1.VOverFlag = 1
        voucher1.VOverPersonNo = G_objService.LG_GetParaStr(101)
        voucher1.VOverDate = Now
        Dim iVoucherID As Integer = -1
        ' The voucher is saved before any line exists so the lines can carry its ID; a failed save
        ' stops with a message.
        If voucher1.SaveToDB Then
            iVoucherID = voucher1.VoucherID
        Else
            strErrorMsg = "汇兑损益添加凭证失败！"
            Return False
        End If

        Dim fundJournaling As New FunJournaling()
        fundJournaling.SetService(Me.G_objService)

        ' getYEdetail receives the close filter and the voucher-date filter; the loop reads its
        ' columns FinFeeTypeNo, CurrencyType, kmqmyb, kmqmbwb and FeTypeNoName.
        Dim dtbles As DataTable = fundJournaling.getYEdetail(attSQL, attSQL1)
        Dim strSQL As String = "select  finitemNo,Finitemexchangeflag from MTFinItem "
        Dim tmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)

        Dim moum As Decimal
        Dim moumjffss As Decimal
        moum = 0
        moumjffss = 0
        Dim CollectionxodVoucherFee = New List(Of FinVoucherFee)
        For Each r As DataRow In tmpTable.Rows
            ' Only the first detail row per item is used, and rows whose CurrencyType is RMB are
            ' skipped.
            Dim ss = From q In dtbles Where Trim(r.Item("finitemNo")) = q.Field(Of String)("FinFeeTypeNo") And Val(r.Item("Finitemexchangeflag")) = 1 And q.Field(Of String)("CurrencyType") <> "RMB" Select q

            '条件是所选费用项是币制

            If ss.Count > 0 Then

                Dim rowFee As DataRow = ss.First
                Dim finfee = New FinVoucherFee()
                finfee.SetService(Me.G_objService)
                Dim rate As Decimal = 0
                Dim finFeeAmount As Decimal = 0
                Dim aggregateFee As Decimal = 0
                Dim aggregateFeebzb As Decimal = 0
                Dim exchangeMoney As Decimal = 0
                ' kmqmyb is multiplied by the period rate and kmqmbwb is subtracted from the
                ' product.
                finFeeAmount = rowFee.Field(Of Decimal)("kmqmyb")
                aggregateFee = rowFee.Field(Of Decimal)("kmqmbwb")
                ' The text currency code is mapped to its number by GetCurrID before the rate
                ' lookup, and an unmapped code looks up currency 0.
                rate = GetAccountingRate(strZhangQi, GetCurrID(rowFee.Item("CurrencyType")))
                ' Example: kmqmyb 100 at rate 7 with kmqmbwb 690 gives 700 − 690 = 10, a debit of
                ' 10 added to moum. kmqmbwb 710 gives −10, booked as a credit of 10 added to
                ' moumjffss, and a zero difference takes the credit branch with 0.
                aggregateFeebzb = rate * finFeeAmount
                exchangeMoney = aggregateFeebzb - aggregateFee
                If exchangeMoney > 0 Then
                    finfee.CreditDebitType = 0
                    finfee.VouDebitFee = exchangeMoney
                    finfee.VouCreditFee = 0
                    moum = moum + exchangeMoney
                Else
                    exchangeMoney = 0 - exchangeMoney
                    finfee.CreditDebitType = 1
                    finfee.VouDebitFee = 0
                    finfee.VouCreditFee = exchangeMoney
                    moumjffss = moumjffss + exchangeMoney
                End If
                finfee.VoucherID = iVoucherID
                finfee.FinFeeTypeNo = rowFee.Item("FinFeeTypeNo")
                finfee.FeeTypeName = rowFee.Item("FeTypeNoName")
                finfee.FeeNote = "汇兑损益结转"
                finfee.CurrencyType = GetCurrID(rowFee.Item("CurrencyType"))
                finfee.VouFeeAmount = finFeeAmount
                finfee.MakingDate = Now()
                finfee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                CollectionxodVoucherFee.Add(finfee)

            End If

        Next
        If CollectionxodVoucherFee.Count > 0 Then
            Dim finfee1 = New FinVoucherFee()
            finfee1.SetService(Me.G_objService)
            ' Balancing line: a positive moum − moumjffss becomes a credit of that amount,
            ' otherwise a debit of the reverse difference. Example: moum 10 and moumjffss 4 give a
            ' credit of 6, making both sides 10.
            If moum - moumjffss > 0 Then
                finfee1.CreditDebitType = 1
                finfee1.VouDebitFee = 0
                finfee1.VouCreditFee = moum - moumjffss
            Else
                finfee1.CreditDebitType = 0
                finfee1.VouDebitFee = moumjffss - moum
                finfee1.VouCreditFee = 0
            End If
            finfee1.VoucherID = iVoucherID
            ' The balancing line uses the fixed item number and name written here and the
            ' department from parameter 100.
            finfee1.FinFeeTypeNo = "550302"
            finfee1.FeeTypeName = "汇兑损益"
            finfee1.FeeNote = "汇兑损益结转"
            finfee1.MakingDate = Now()
            finfee1.MakingPersonNo = G_objService.LG_GetParaStr(101)
            finfee1.VouDepartmentNo = G_objService.LG_GetParaStr(100)
            CollectionxodVoucherFee.Add(finfee1)
            ' Totals are rebuilt from all lines, the balancing one included, before the batch
            ' insert and the second save.
            voucher1.VPayMakeAmount = 0
            voucher1.VPayMakeCreditAmount = 0
            Dim strSQLs As StringBuilder = New StringBuilder
            For Each oCFee As FinVoucherFee In CollectionxodVoucherFee

                voucher1.VPayMakeAmount += oCFee.VouDebitFee
                voucher1.VPayMakeCreditAmount += oCFee.VouCreditFee
                strSQLs.AppendLine(oCFee.GetInsertSQL)
            Next
            If Not G_objService.DB_ExecUpdateSQL(strSQLs.ToString) Then
                strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
                Return False
            End If
            If Not voucher1.SaveToDB Then
                Me.strErrorMsg = voucher1.ErrorMessage
                Return False
            End If
        Else
            ' With no revaluation lines the vouchers noted with this period are deleted. The
            ' pattern also matches the voucher saved above, so it is removed too, and True is
            ' still returned.
            Dim strSQLrow1 = " Select VoucherID from finvoucher where VoucherNote like '%" & Replace(strZhangQi, "'", "''") & "汇兑损益凭证%'"
            Dim TmpTablerow1 As DataTable
            TmpTablerow1 = G_objService.DB_ExecSelectSQLTable(strSQLrow1)
            If TmpTablerow1.Rows.Count > 0 Then
                For i As Integer = 0 To TmpTablerow1.Rows.Count - 1

                    G_objService.DB_ExecSelectSQL("delete FinVoucherFee where  VoucherID=" & Val(TmpTablerow1(i)(0).ToString()))
                    G_objService.DB_ExecSelectSQL("delete FinVoucher where  VoucherID=" & Val(TmpTablerow1(i)(0).ToString()))

                Next
            End If

        End If

        Return True
    End Function
#End Region
#Region "损益结转凭证生成(内部)"
    ''' <summary>
    ''' Builds the period's carry-over voucher. It deletes earlier vouchers noted with the period
    ''' and 损益结转凭证 and saves a new finished voucher. It then totals the lines of finished vouchers
    ''' in the date range whose item has FinItemType 4, writes a reversing line for each group, and
    ''' adds one balancing line on a fixed item.
    ''' </summary>
    Public Function GetUP(ByVal strZhangQi As String) As Boolean
        Dim strSQLrow = " Select VoucherID from finvoucher where VoucherNote like '%" & Replace(strZhangQi, "'", "''") & "损益结转凭证%'"
        Dim TmpTablerow As DataTable
        TmpTablerow = G_objService.DB_ExecSelectSQLTable(strSQLrow)
        If TmpTablerow.Rows.Count > 0 Then
            For i As Integer = 0 To TmpTablerow.Rows.Count - 1

                G_objService.DB_ExecSelectSQL("delete FinVoucherFee where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))
                G_objService.DB_ExecSelectSQL("delete FinVoucher where  VoucherID=" & Val(TmpTablerow(i)(0).ToString()))

            Next
        End If
        Dim yearMonth As String
        Dim aa As String
        Dim bb As String

        aa = Microsoft.VisualBasic.Left(strZhangQi, 4)
        bb = Microsoft.VisualBasic.Right(strZhangQi, 2)
        Dim cc As String
        ' Previous-month and month-end arithmetic is the same as in Getexchange; attSQL is built
        ' but only attSQL1 reaches the query below.
        cc = CStr(Val(aa) - 1)
        yearMonth = CStr(Val(bb) - 1)
        If Val(yearMonth) = 0 Then
            yearMonth = "12"
            cc = CType(Val(aa) - 1, String)
        Else
            cc = aa
        End If
        If Val(yearMonth) < 10 Then
            yearMonth = "0" + yearMonth
        End If

        Dim attSQL As String = " and CloseYear='" + cc + "' and CloseMonth ='" + yearMonth + "' "
        Dim Begindate As String = "" + cc + "-" + yearMonth + "-01 00:00:00.000"
        Dim enddate As String = ""
        If Val(bb) = 1 Or Val(bb) = 3 Or Val(bb) = 5 Or Val(bb) = 7 Or Val(bb) = 8 Or Val(bb) = 10 Or Val(bb) = 12 Then
            enddate = aa + "-" + bb + "-31 23:59:59.999"
        ElseIf Val(bb) = 4 Or Val(bb) = 6 Or Val(bb) = 9 Or Val(bb) = 11 Then
            enddate = aa + "-" + bb + "-30 23:59:59.999"
        Else
            If Val(aa) Mod 4 = 0 Then
                enddate = aa + "-" + bb + "-29 23:59:59.999"
            Else
                enddate = aa + "-" + bb + "-28 23:59:59.999"
            End If
        End If
        ' Here Begindate is converted with CType before it is embedded, while Getexchange embeds
        ' the string as it is.
        Dim attSQL1 As String = " and finvoucher.voucherdate>='" & CType(Begindate, Date) & "'  and finvoucher.voucherdate<='" & CType(enddate, Date) & "' "

        Dim voucher1 = New FinVoucher()
        voucher1.SetService(Me.G_objService)
        voucher1.ClearData()
        voucher1.ObjStatus = SysObjStatusConstants.SOS_NORMAL
        voucher1.DepartmentNo = G_objService.LG_GetParaStr(100) '部门编号
        voucher1.VoucherFinType = 1
        voucher1.VoucherDate = enddate '凭证日期
        voucher1.MakingDate = Now() '制作日期
        voucher1.VCdtDbtType = 0 '收入 成本
        voucher1.VoucherType = 2
        voucher1.MakingPersonNo = G_objService.LG_GetParaStr(101) '制作人
        voucher1.VoucherCode = voucher1.FlowNo(voucher1.VoucherFinType) '流水号
        voucher1.VoucherNote = strZhangQi + "损益结转凭证"
        voucher1.VOverFlag = 1
        voucher1.VOverPersonNo = G_objService.LG_GetParaStr(101)
        voucher1.VOverDate = Now
        Dim iVoucherID As Integer = -1
        If voucher1.SaveToDB Then
            iVoucherID = voucher1.VoucherID
        Else
            strErrorMsg = "损益结转添加凭证失败！"
            Return False
        End If
        Dim strSQL As String
        Dim Mtnum As Decimal
        Dim Mtnum1 As Decimal
        Dim finfee As FinVoucherFee

        ' Groups by item, currency and every dimension. a1 is the credit sum and a2 the debit sum;
        ' a3 is the FeeAmount of CreditDebitType 0 lines and a4 that of CreditDebitType 1 lines.
        ' Only vouchers with Voverflag 1 count, which includes the voucher saved above, though it
        ' has no lines yet.
        strSQL = "select    FinFeeTypeNo,FeeTypeName,MTFinItem.FinItemCDType,CurrencyType,VouDepartmentNo,VouSessionNo,VouUserNo,VouCostCenterNo,VouObjectNo,FinItemProjectType ,sum(VouCreditFee) a1,sum(VouDebitFee) a2,SUM((case when CreditDebitType=0 then  FeeAmount else 0 end)) a3 ,SUM((case when CreditDebitType=1 then  FeeAmount else 0 end)) a4 "
        strSQL = strSQL & " from FinVoucherFee,MTFinItem,finvoucher where finvoucher.voucherID=finvoucherfee.voucherID and finvoucher.Voverflag=1 and MTFinItem.FinItemNo =FinVoucherFee.FinFeeTypeNo and MTFinItem.FinItemType=4  " + attSQL1 + ""
        strSQL = strSQL + "group by FinFeeTypeNo,CurrencyType,VouDepartmentNo,VouSessionNo,VouUserNo,VouCostCenterNo,VouObjectNo,FinItemProjectType,FeeTypeName,FinItemCDType"
        Dim TmpTable = G_objService.DB_ExecSelectSQLTable(strSQL)

        Dim Collectionxod = New List(Of FinVoucherFee)
        Mtnum1 = 0
        Mtnum = 0
        ' iVoucherID is positive only after the save above succeeded.
        If iVoucherID > 0 Then
            If Not TmpTable Is Nothing Then
                If TmpTable.Rows.Count > 0 Then
                    For i As Integer = 0 To TmpTable.Rows.Count - 1
                        finfee = New FinVoucherFee()
                        finfee.SetService(Me.G_objService)
                        finfee.VoucherID = iVoucherID
                        finfee.MakingDate = Now()
                        finfee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        finfee.LatestDate = Now
                        finfee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                        finfee.FinFeeTypeNo = TmpTable.Rows(i).Item("FinFeeTypeNo").ToString()
                        finfee.FeeTypeName = TmpTable.Rows(i).Item("FeeTypeName").ToString()
                        finfee.CurrencyType = CInt(TmpTable.Rows(i).Item("CurrencyType").ToString())
                        finfee.VouDepartmentNo = TmpTable.Rows(i).Item("VouDepartmentNo").ToString()
                        finfee.VouSessionNo = TmpTable.Rows(i).Item("VouSessionNo").ToString()
                        finfee.VouUserNo = TmpTable.Rows(i).Item("VouUserNo").ToString()
                        finfee.VouCostCenterNo = TmpTable.Rows(i).Item("VouCostCenterNo").ToString()
                        finfee.VouObjectNo = TmpTable.Rows(i).Item("VouObjectNo").ToString()
                        ' CInt on the text expects numeric CurrencyType and FinItemProjectType; a
                        ' null becomes an empty string and that conversion raises an error.
                        finfee.FinItemProjectType = CInt(TmpTable.Rows(i).Item("FinItemProjectType").ToString())
                        ' Each group is reversed: more credit than debit gives a debit of the
                        ' difference, anything else a credit. Example: a1 500 and a2 200 give a
                        ' debit of 300 with FeeAmount a4 − a3; equal sums give a credit of 0.
                        If Val(TmpTable.Rows(i).Item("a1").ToString()) > Val(TmpTable.Rows(i).Item("a2").ToString()) Then
                            finfee.CreditDebitType = 0
                            finfee.VouDebitFee = Val(TmpTable.Rows(i).Item("a1").ToString()) - Val(TmpTable.Rows(i).Item("a2").ToString())
                            finfee.VouCreditFee = 0
                            finfee.FeeAmount = Val(TmpTable.Rows(i).Item("a4").ToString()) - Val(TmpTable.Rows(i).Item("a3").ToString())
                            Mtnum1 = Mtnum1 + finfee.VouDebitFee
                        Else
                            finfee.CreditDebitType = 1
                            finfee.VouDebitFee = 0
                            finfee.VouCreditFee = Val(TmpTable.Rows(i).Item("a2").ToString()) - Val(TmpTable.Rows(i).Item("a1").ToString())
                            finfee.FeeAmount = Val(TmpTable.Rows(i).Item("a3").ToString()) - Val(TmpTable.Rows(i).Item("a4").ToString())
                            Mtnum = finfee.VouCreditFee + Mtnum
                        End If
                        finfee.FeeNote = "损益结转"
                        Collectionxod.Add(finfee)
                    Next
                Else
                    ' An empty result returns False with a message after the voucher has been
                    ' saved; a table that is Nothing skips this block and returns True without
                    ' lines.
                    strErrorMsg = "无损益类费用！"
                    Return False
                End If
            End If
        Else
            strErrorMsg = "加载错误！"
            Return False
        End If
        If Collectionxod.Count > 0 Then
            Dim finfee1 = New FinVoucherFee()
            finfee1.SetService(Me.G_objService)
            ' Balancing line: Mtnum1 totals the reversing debits and Mtnum the reversing credits.
            ' Example: 300 and 120 give a credit of 180, so both sides reach 300.
            If Mtnum1 - Mtnum > 0 Then
                finfee1.CreditDebitType = 1
                finfee1.VouDebitFee = 0
                finfee1.VouCreditFee = Mtnum1 - Mtnum
            Else
                finfee1.CreditDebitType = 0
                finfee1.VouDebitFee = Mtnum - Mtnum1
                finfee1.VouCreditFee = 0
            End If
            finfee1.VoucherID = iVoucherID
            ' The fixed item number and name, the carry-over note and the department from
            ' parameter 100 identify the balancing line.
            finfee1.FinFeeTypeNo = "3131"
            finfee1.FeeTypeName = "本年利润"
            finfee1.FeeNote = "损益结转"
            finfee1.MakingDate = Now()
            finfee1.MakingPersonNo = G_objService.LG_GetParaStr(101)
            finfee1.VouDepartmentNo = G_objService.LG_GetParaStr(100)
            Collectionxod.Add(finfee1)
            voucher1.VPayMakeAmount = 0
            voucher1.VPayMakeCreditAmount = 0
            Dim strSQLs As StringBuilder = New StringBuilder
            For Each oCFee As FinVoucherFee In Collectionxod

                voucher1.VPayMakeAmount += oCFee.VouDebitFee
                voucher1.VPayMakeCreditAmount += oCFee.VouCreditFee
                strSQLs.AppendLine(oCFee.GetInsertSQL)
            Next
            ' As in the other builders, a failed batch insert returns before the header is saved
            ' again.
            If Not G_objService.DB_ExecUpdateSQL(strSQLs.ToString) Then
                strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
                Return False
            End If
            If Not voucher1.SaveToDB Then
                Me.strErrorMsg = voucher1.ErrorMessage
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Maps a three-letter currency code to the number stored in CurrencyType. RMB and any code not
    ''' listed both give 0. Example: EUR gives 3 and NOK 15.
    ''' </summary>
    Public Function GetCurrID(ByVal lnum As String) As Integer
        Dim intCurrID As Integer = 0
        Select Case lnum
            Case "RMB"
                intCurrID = 0
            Case "USD"
                intCurrID = 1
            Case "HKD"
                intCurrID = 2
            Case "EUR"
                intCurrID = 3
            Case "JPY"
                intCurrID = 4
            Case "GBP"
                intCurrID = 5
            Case "AUD"
                intCurrID = 6
            Case "SGD"
                intCurrID = 7
            Case "TWD"
                intCurrID = 8
            Case "CHF"
                intCurrID = 9
            Case "SEK"
                intCurrID = 10
            Case "DKK"
                intCurrID = 11
            Case "CAD"
                intCurrID = 12
            Case "ZAR"
                intCurrID = 13
            Case "NZD"
                intCurrID = 14
            Case "NOK"
                intCurrID = 15
        End Select
        Return intCurrID
    End Function
#End Region

#End Region


End Class
