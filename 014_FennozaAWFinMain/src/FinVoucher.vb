' Extends the inherited voucher entity with voucher numbering, write-off of service-account
' charges against a voucher, financial period closing, and the finish, confirm and void state
' changes of a voucher. Most Boolean methods load a voucher into the inherited fields with
' LoadFromDB, check its flags, change fields and call SaveToDB, and they leave the reason for any
' False result in strErrorMsg. Write-offs go from MakeAccountOver or DeleteOverItem into
' RecalculateAccountOver and then RecalculateFinVoucher, and each of these rebuilds its total from
' all SysAccOverLog rows instead of adjusting it. Period closing writes SvcOrderProfitMonth rows
' per HBillID before it flags SvcAccount rows, and CancelGuanZhang undoes what MakeGuanZhang
' tagged. Because these methods reload Me, calling one replaces whatever voucher the instance
' held.
Option Explicit On
Imports ADODB
Imports CalvoBex.SysConst
Public Class FinVoucher

    Inherits LanleTec.FinVoucher

    ''' <summary>
    ''' Every False return of the Boolean methods sets this, either directly or through a method
    ''' they call. Nothing clears it, so after a True result it can still hold an older message.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Several methods copy MyBase.ErrorMessage into strErrorMsg after a failed SaveToDB, so
    ''' callers of this class read every failure here rather than from the base property.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Builds a 13-character voucher code from "VOU", six digits of today's date as yyMMdd, and a
    ''' four-digit sequence. SB_GetNextIndex is called with FinVoucher, VoucherCode, a filter on
    ''' codes whose first nine characters equal that prefix and whose length is 13, and "0001". Any
    ''' exception is written to the debug log and rethrown, so callers must handle it, and no text
    ''' is put in strErrorMsg.
    ''' </summary>
    Public Function FlowNo(ByVal lMyVoucherType As Integer) As String
        Dim strMyIndex As String
        FlowNo = "VOU"
        Try
            ' The date comes from the local clock, so a voucher created just after midnight starts
            ' a new day's sequence.
            FlowNo &= Format(Now(), "yyMMdd")
            strMyIndex = G_objService.SB_GetNextIndex("FinVoucher", "VoucherCode", "substring(VoucherCode,1,9)='" & FlowNo & "'and len(VoucherCode)=13", "0001")
            ' A result longer than four characters is taken as a whole code and replaces the
            ' prefix. A shorter one is appended: "VOU" plus six date digits plus "0001" gives 13
            ' characters, which matches the length filter in the query.
            If strMyIndex.Length > 4 Then
                FlowNo = strMyIndex
            Else
                FlowNo &= strMyIndex
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("FlowNo", ex.Message)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Uses the same numbering as the other overload, but the date part comes from the given date,
    ''' so a voucher is numbered within the sequence of that date instead of today's.
    ''' </summary>
    Public Function FlowNo(ByVal lMyVoucherType As Integer, ByVal times As Date) As String
        Dim strMyIndex As String
        FlowNo = "VOU"
        Try
            FlowNo &= Format(times, "yyMMdd")
            strMyIndex = G_objService.SB_GetNextIndex("FinVoucher", "VoucherCode", "substring(VoucherCode,1,9)='" & FlowNo & "'and len(VoucherCode)=13", "0001")
            If strMyIndex.Length > 4 Then
                FlowNo = strMyIndex
            Else
                FlowNo &= strMyIndex
            End If
        Catch ex As Exception
            G_objService.Sys_WriteDebug("FlowNo", ex.Message)
            Throw ex
        End Try

    End Function
    ''' <summary>
    ''' Returns the net outstanding amount (TotalFeeAmount minus OverFeeAmount) of the listed
    ''' accounts, in currency lMyCurrType and signed from side lMyCreditDebitType. Four filtered
    ''' sums are combined. Same currency and same side add, and same currency with the other side
    ''' subtract. The two other-currency groups do the same after each row is multiplied by its
    ''' ExchangeRate and the group sum is divided by dMyExchRate. Example: 100 same-side with 30
    ''' written off gives +70, and 50 foreign same-side at rate 7 with dMyExchRate 7 gives +50.
    ''' Adding 20 on the other side in the same currency gives -20, for a result of 100.
    ''' </summary>
    Public Function CheckAccTotalWithoutOver(ByVal strMyAccIDs As String, ByVal lMyCurrType As Integer, ByVal dMyExchRate As Decimal, ByVal lMyCreditDebitType As Integer) As Decimal
        Dim strMySql As String
        Dim datMy As DataTable
        Dim strMyIDList As String
        CheckAccTotalWithoutOver = 0
        ' IDs are reparsed as integers before they go into the IN list. If none survive, the
        ' method returns 0 without querying.
        strMyIDList = JoinAccountIDs(strMyAccIDs)
        If strMyIDList = "" Then Return CheckAccTotalWithoutOver
        strMySql = "Select SvcAccount.CreditDebitType,SvcAccount.TotalFeeAmount,SvcAccount.OverFeeAmount,SvcAccount.CurrencyType," _
                 & "SvcAccount.ExchangeRate,SvcAccount.AccountType from SvcAccount where SvcAccount.AccountID in (" & strMyIDList & ")"
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        ' No table gives 0, and an empty table also gives 0 because each Sum over no rows is 0.
        If datMy Is Nothing Then Return CheckAccTotalWithoutOver
        ' Field(Of Integer) and Field(Of Decimal) throw on a NULL value. CurrencyType,
        ' CreditDebitType, TotalFeeAmount and OverFeeAmount must therefore be filled on every
        ' selected account, and ExchangeRate on the foreign ones.
        CheckAccTotalWithoutOver = datMy.AsEnumerable.Where(
                    Function(r) r.Field(Of Integer)("CurrencyType") = lMyCurrType And r.Field(Of Integer)("CreditDebitType") = lMyCreditDebitType).Sum(
                    Function(r) r.Field(Of Decimal)("TotalFeeAmount") - r.Field(Of Decimal)("OverFeeAmount"))
        CheckAccTotalWithoutOver = CheckAccTotalWithoutOver - datMy.AsEnumerable.Where(
                        Function(r) r.Field(Of Integer)("CurrencyType") = lMyCurrType And
                        (Not r.Field(Of Integer)("CreditDebitType") = lMyCreditDebitType)).Sum(
                        Function(r) r.Field(Of Decimal)("TotalFeeAmount") - r.Field(Of Decimal)("OverFeeAmount"))
        ' Only the group sum is divided by the target rate. A zero target rate is replaced by 1,
        ' so the rate-multiplied amounts are then returned undivided.
        CheckAccTotalWithoutOver = CheckAccTotalWithoutOver + datMy.AsEnumerable.Where(
                    Function(r) Not (r.Field(Of Integer)("CurrencyType") = lMyCurrType) And
                    r.Field(Of Integer)("CreditDebitType") = lMyCreditDebitType).Sum(
                    Function(r) r.Field(Of Decimal)("TotalFeeAmount") * r.Field(Of Decimal)("ExchangeRate") - r.Field(Of Decimal)("OverFeeAmount") * r.Field(Of Decimal)("ExchangeRate")) / IIf(dMyExchRate = 0, 1, dMyExchRate)
        CheckAccTotalWithoutOver = CheckAccTotalWithoutOver - datMy.AsEnumerable.Where(
                    Function(r) Not (r.Field(Of Integer)("CurrencyType") = lMyCurrType) And
                    (Not r.Field(Of Integer)("CreditDebitType") = lMyCreditDebitType)).Sum(
                    Function(r) r.Field(Of Decimal)("TotalFeeAmount") * r.Field(Of Decimal)("ExchangeRate") - r.Field(Of Decimal)("OverFeeAmount") * r.Field(Of Decimal)("ExchangeRate")) / IIf(dMyExchRate = 0, 1, dMyExchRate)
        Return CheckAccTotalWithoutOver
    End Function

    ''' <summary>
    ''' Turns a comma-separated string into a comma-separated list of integers. Spaces and single
    ''' quotes are trimmed from the ends of each part, the part is kept only if Integer.TryParse
    ''' accepts it, and it is rendered in the invariant culture. Example: "12, '7',x" gives "12,7".
    ''' Nothing, or a list with no numbers, gives "". Duplicates are kept and order is preserved.
    ''' </summary>
    Private Function JoinAccountIDs(ByVal strMyAccIDs As String) As String
        Dim lstIDs As New System.Collections.Generic.List(Of String)
        If strMyAccIDs Is Nothing Then Return ""
        For Each strPart As String In strMyAccIDs.Split(","c)
            Dim lID As Integer
            If Integer.TryParse(strPart.Trim(" "c, "'"c), lID) Then
                lstIDs.Add(lID.ToString(System.Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        Return String.Join(",", lstIDs)
    End Function

    ''' <summary>
    ''' Writes off dMyOverAmount of one account against a voucher. It validates the voucher, the
    ''' account and the amount, inserts one SysAccOverLog row and logs the account, then rebuilds
    ''' the written-off totals of the account and the voucher. The log row is saved before the two
    ''' recalculations, so if either fails the row stays. Running RecalculateAccountOver and
    ''' RecalculateFinVoucher again recomputes both totals from the stored rows.
    ''' </summary>
    Public Function MakeAccountOver(ByVal lMyVoucherID As Integer, ByVal lMyAccountID As Integer, ByVal dMyOverAmount As Decimal, ByVal dtoberdate As Date) As Boolean
        '销账主函数
        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "信息加载失败！"
            Return False
        End If

        Dim LoadAcc = _
        New SvcAccount
        LoadAcc.SetService(G_objService)
        If Not LoadAcc.LoadFromDB(lMyAccountID) Then
            strErrorMsg = LoadAcc.ErrorMessage
            Return False
        End If

        ' A zero amount is rejected, but the sign of the amount is not compared with the sign of
        ' the total here.
        If dMyOverAmount = 0 Then
            strErrorMsg = "当前销账金额错误,不能够进行当前操作！"
            Return False
        End If

        ' For a positive total the remaining balance must cover the amount. A total of 100 with 60
        ' written off leaves 40, so 50 is refused and 40 is accepted.
        If LoadAcc.TotalFeeAmount > 0 And LoadAcc.TotalFeeAmount - LoadAcc.OverFeeAmount < dMyOverAmount Then
            strErrorMsg = "剩余未销金额小于当前销账金额,不能够进行当前操作！"
            Return False
        End If

        ' Negative totals follow the mirrored rule. A total of -100 with -60 written off leaves
        ' -40, so -50 is refused and -40 is accepted. A total of exactly zero passes both checks
        ' for any non-zero amount.
        If LoadAcc.TotalFeeAmount < 0 And LoadAcc.TotalFeeAmount - LoadAcc.OverFeeAmount > dMyOverAmount Then
            strErrorMsg = "剩余未销金额小于当前销账金额,不能够进行当前操作！"
            Return False
        End If

        Dim SysAccOverLog1 = _
         New SysAccOverLog
        SysAccOverLog1.SetService(G_objService)
        ' The new log object is cleared and marked Added so SaveToDB stores it as a new row.
        ' AccOverType is set to 0 for entries made here.
        SysAccOverLog1.ClearData(False)
        SysAccOverLog1.ObjStatus = SysObjStatusConstants.Added
        SysAccOverLog1.AccountID = lMyAccountID
        SysAccOverLog1.VoucherID = lMyVoucherID
        SysAccOverLog1.AccOverType = 0
        SysAccOverLog1.OPOverDate = dtoberdate
        SysAccOverLog1.OverFee = dMyOverAmount
        SysAccOverLog1.OverCurrType = LoadAcc.CurrencyType
        SysAccOverLog1.OverPayType = LoadAcc.AccountPayType
        ' The payment amount and currency copy the write-off amount and the account's own
        ' currency, so each row records a payment with no conversion.
        SysAccOverLog1.PayAmount = SysAccOverLog1.OverFee
        SysAccOverLog1.PayCurrencyType = SysAccOverLog1.OverCurrType
        SysAccOverLog1.MakingDate = Now()
        ' LG_GetParaStr(101) supplies the value stored in every person-number field in this class.
        ' It is also matched against EmployeeNo in the permission checks.
        SysAccOverLog1.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Not SysAccOverLog1.SaveToDB Then
            strErrorMsg = SysAccOverLog1.ErrorMessage
            Return False
        End If
        Call SysAccLog.AccountLog(G_objService, lMyAccountID, "本次销账金额为：" & dMyOverAmount)

        ' The voucher total is rebuilt from log rows and account attributes that the account
        ' recalculation does not change. The order therefore only decides which save is skipped
        ' when the first one fails.
        If Not RecalculateAccountOver(lMyAccountID) Then
            Return False
        End If

        If Not RecalculateFinVoucher(lMyVoucherID) Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Rebuilds an account's OverFeeAmount as the sum of OverFee over all its SysAccOverLog rows,
    ''' then derives OverFlag from it: 0 when the sum is zero, 1 when it equals TotalFeeAmount, and
    ''' 2 otherwise. Example with a total of 100: rows of 30 and 20 give 50 and flag 2, adding 50
    ''' gives 100 and flag 1, and deleting every row gives 0 and flag 0. A sum above the total, such
    ''' as 120, also gets flag 2, since only equality is tested. The method recomputes from scratch,
    ''' so calling it twice gives the same result.
    ''' </summary>
    Public Function RecalculateAccountOver(ByVal lMyAccountID As Integer) As Boolean
        Dim strMySql As String
        Dim datMy As DataTable
        Dim dOverFeeAmount_XJ As Decimal
        Dim LoadAcc As New SvcAccount
        LoadAcc.SetService(G_objService)
        If Not LoadAcc.LoadFromDB(lMyAccountID) Then
            strErrorMsg = LoadAcc.ErrorMessage
            Return False
        End If

        strMySql = "select SysAccOverLog.AccountID,SysAccOverLog.VoucherID ,SysAccOverLog.OverFee " _
                 & " from SysAccOverLog where SysAccOverLog.AccountID=" & lMyAccountID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)

        dOverFeeAmount_XJ = 0
        ' A missing table leaves the sum at 0, which resets the account as if nothing were written
        ' off.
        If datMy IsNot Nothing Then
            dOverFeeAmount_XJ = datMy.AsEnumerable.Sum(Function(r) r.Field(Of Decimal)("OverFee"))
        End If

        LoadAcc.OverFeeAmount = dOverFeeAmount_XJ
        If LoadAcc.OverFeeAmount = 0 Then
            LoadAcc.OverFlag = 0
            LoadAcc.OverPersonNo = ""
            ' With nothing written off, the write-off person is blanked and the date reset to the
            ' placeholder. AccVoucherID is cleared to -1 only when the account is linked to
            ' neither an HBill nor an order bill, that is, when both IDs are -1.
            LoadAcc.OverDate = "1900-01-01"
            If LoadAcc.HBillID = -1 And LoadAcc.OrderBillID = -1 Then LoadAcc.AccVoucherID = -1
        Else
            If LoadAcc.OverFeeAmount <> LoadAcc.TotalFeeAmount Then
                LoadAcc.OverFlag = 2
            Else
                LoadAcc.OverFlag = 1
            End If
            ' A partial or full write-off stamps the current user and time, replacing the values
            ' from any earlier write-off.
            LoadAcc.OverPersonNo = G_objService.LG_GetParaStr(101)
            LoadAcc.OverDate = Now()
        End If
        If Not LoadAcc.SaveToDB Then
            strErrorMsg = LoadAcc.ErrorMessage
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Removes one write-off log row and rebuilds the totals it fed. The account and voucher IDs
    ''' are read from the row before Delete, because they cannot be read once it is gone. The
    ''' recalculations then run in the same order as in MakeAccountOver.
    ''' </summary>
    Public Function DeleteOverItem(ByVal lMyAccOverLogID As Integer) As Boolean
        Dim lMyAccountID As Integer
        Dim lMyVoucherID As Integer
        Dim SysAccOverLog1 = _
             New SysAccOverLog
        SysAccOverLog1.SetService(G_objService)

        If Not SysAccOverLog1.LoadFromDB(lMyAccOverLogID) Then
            strErrorMsg = SysAccOverLog1.ErrorMessage
            Return False
        End If

        lMyAccountID = SysAccOverLog1.AccountID
        lMyVoucherID = SysAccOverLog1.VoucherID

        If Not SysAccOverLog1.Delete(lMyAccOverLogID) Then
            strErrorMsg = SysAccOverLog1.ErrorMessage
            Return False
        End If

        If Not Me.RecalculateAccountOver(lMyAccountID) Then
            Return False
        End If

        If Not Me.RecalculateFinVoucher(lMyVoucherID) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the voucher's VOverFeeAmount from every SysAccOverLog row of the voucher, joined to
    ''' SvcAccount for side, currency and rate. Rows in VInitCurrType add when their CreditDebitType
    ''' equals VCdtDbtType and subtract otherwise. Rows in other currencies do the same after
    ''' OverFee is multiplied by ExchangeRate and the sum is divided by USDExchangRate, or by 1 when
    ''' that is zero. Example: 200 same-currency same-side, 50 same-currency other-side, and 10
    ''' foreign same-side at rate 7 with USDExchangRate 7 give 200 - 50 + 10 = 160. Log rows whose
    ''' account no longer exists drop out through the inner join.
    ''' </summary>
    Public Function RecalculateFinVoucher(ByVal lMyVoucherID As Integer) As Boolean
        Dim dOverAmount As Decimal
        Dim strMySql As String
        Dim datMy As DataTable
        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "数据加载出错！"
            Return False
        End If

        dOverAmount = 0
        strMySql = ""
        strMySql &= " select SysAccOverLog.OverFee,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,SvcAccount.ExchangeRate,SvcAccount.AccountType  "
        strMySql &= " from SysAccOverLog "
        strMySql &= " inner join SvcAccount on SvcAccount.AccountID = SysAccOverLog .AccountID "
        strMySql &= "   where SysAccOverLog.VoucherID = " & lMyVoucherID


        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        ' With no table, the voucher is saved with VOverFeeAmount 0.
        If datMy IsNot Nothing Then
            dOverAmount = datMy.AsEnumerable.Where(
                        Function(r) r.Field(Of Integer)("CurrencyType") = Me.VInitCurrType And r.Field(Of Integer)("CreditDebitType") = Me.VCdtDbtType).Sum(
                        Function(r) r.Field(Of Decimal)("OverFee"))

            dOverAmount = dOverAmount - datMy.AsEnumerable.Where(
                                Function(r) r.Field(Of Integer)("CurrencyType") = Me.VInitCurrType And
                                (Not r.Field(Of Integer)("CreditDebitType") = Me.VCdtDbtType)).Sum(
                                Function(r) r.Field(Of Decimal)("OverFee"))

            dOverAmount = dOverAmount + datMy.AsEnumerable.Where(
                                    Function(r) Not (r.Field(Of Integer)("CurrencyType") = Me.VInitCurrType) And
                                    r.Field(Of Integer)("CreditDebitType") = Me.VCdtDbtType).Sum(
                                    Function(r) r.Field(Of Decimal)("OverFee") * r.Field(Of Decimal)("ExchangeRate")) / IIf(Me.USDExchangRate = 0, 1, Me.USDExchangRate)


            dOverAmount = dOverAmount - datMy.AsEnumerable.Where(
                              Function(r) Not (r.Field(Of Integer)("CurrencyType") = Me.VInitCurrType) And
                              (Not r.Field(Of Integer)("CreditDebitType") = Me.VCdtDbtType)).Sum(
                              Function(r) r.Field(Of Decimal)("OverFee") * r.Field(Of Decimal)("ExchangeRate")) / IIf(Me.USDExchangRate = 0, 1, Me.USDExchangRate)


        End If

        Me.VOverFeeAmount = dOverAmount
        If Not Me.SaveToDB Then
            strErrorMsg = "数据保存失败！"
            Return False
        End If

        Return True

    End Function


    Public Function CheckOverItem(ByVal lMyVoucherID As Integer) As Boolean

        Return True
    End Function

    ''' <summary>
    ''' Closes the finance side of each service account whose HBill has HBLCloseFlag 1 and an
    ''' HBLCloseDate on or before the given date, provided the account is not yet finance-closed and
    ''' has a non-zero total. It first writes one SvcOrderProfitMonth row per distinct HBillID, with
    ''' income and cost converted by ExchangeRate, and then flags the same accounts closed. The
    ''' profits must come first, because once FinCloseFlag is 1 the accounts no longer match the
    ''' filter.
    ''' </summary>
    Public Function GuanZhang(ByVal dtMyCloseDate As Date) As Boolean
        Dim strMySql As String
        Dim strMySql1 As String
        Dim datMy As DataTable
        Dim rsMy As ADODB.Recordset
        strMySql = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' "
        rsMy = G_objService.DB_ExecSelectSQL(strMySql, False)
        ' Only the user's first group row is checked. If that row has UserGroupNo 38, the user is
        ' refused before anything is read or written.
        If Not rsMy.EOF Then
            If G_objService.SB_MyVal(rsMy.Fields("UserGroupNo").Value) = 38 Then
                strErrorMsg = "对不起，你的权限只读无法操作哦，喵~"
                Return False
            End If
        End If
        strMySql = ""
        strMySql &= " select SvcAccount.TotalFeeAmount,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,SvcAccount.AccountID,SvcAccount.VoucherID,"
        strMySql &= " SvcAccount.ExchangeRate,SvcAccount.HBillID  from SvcAccount "
        strMySql &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID and SvcHBill.HBLCloseFlag =1"
        strMySql &= " and SvcAccount.FinCloseFlag =0 and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0"
        strMySql &= " and SvcHBill.HBLCloseDate<='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "'"

        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If Not datMy Is Nothing Then
            ' Each distinct HBillID among the selected accounts gets exactly one profit row per
            ' call.
            Dim HBills As IEnumerable(Of Integer) = From q In datMy Select q.Field(Of Integer)("HBillID") Distinct
            For Each HBillID As Integer In HBills.ToList
                Dim SvcOrderProfitMonth1 As New SvcOrderProfitMonth
                SvcOrderProfitMonth1.SetService(G_objService)
                SvcOrderProfitMonth1.ClearData(False)
                SvcOrderProfitMonth1.HBillID = HBillID
                SvcOrderProfitMonth1.MakingDate = Now()
                SvcOrderProfitMonth1.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ' ProfitDate is the current time here, whereas MakeGuanZhang uses the close date.
                SvcOrderProfitMonth1.ProfitDate = Now()
                ' Income sums rows with CreditDebitType 1 and cost sums rows with 0, each as
                ' TotalFeeAmount times ExchangeRate. Example: an account of type 1 with 100 at
                ' rate 7 and one of type 0 with 50 at rate 1 give IncomeRMB 700 and CostRMB 50.
                ' Rows with any other type count in neither.
                SvcOrderProfitMonth1.IncomeRMB = datMy.AsEnumerable.Where(
                        Function(x) x.Field(Of Integer)("HBillID") = HBillID And x.Field(Of Integer)("CreditDebitType") = 1).Sum(
                        Function(x) x.Field(Of Decimal)("TotalFeeAmount") * x.Field(Of Decimal)("ExchangeRate"))
                SvcOrderProfitMonth1.CostRMB = datMy.AsEnumerable.Where(
                        Function(x) x.Field(Of Integer)("HBillID") = HBillID And x.Field(Of Integer)("CreditDebitType") = 0).Sum(
                        Function(x) x.Field(Of Decimal)("TotalFeeAmount") * x.Field(Of Decimal)("ExchangeRate"))
                If Not SvcOrderProfitMonth1.SaveToDB() Then
                    strErrorMsg = "利润数据保存失败,请联系管理员 "
                    Return False
                End If
            Next
        End If

        ' The update repeats the select's join and filters so it flags the accounts just summed.
        ' FinCloseDate comes from the database server clock through GETDATE(). If a profit save
        ' fails earlier, the method returns before this update and the accounts stay open.
        strMySql1 = "update SvcAccount set FinCloseDate = GETDATE() , FinCloseFlag =1 , FinClosePersonNo ='" & G_objService.LG_GetParaStr(101) & "'"
        strMySql1 &= " from SvcAccount "
        strMySql1 &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID and SvcHBill.HBLCloseFlag =1"
        strMySql1 &= " and SvcAccount.FinCloseFlag =0 and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0"
        strMySql1 &= " and SvcHBill.HBLCloseDate<='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "'"
        If Not G_objService.DB_ExecUpdateSQL(strMySql1, False) Then
            strErrorMsg = "费用更新关帐信息失败,请联系管理员 "
            Return False
        End If

        Return True
    End Function

    '审批通过时调用，账期信息进入实操表
    Public Function MakeGuanZhang(ByVal dtMyCloseDate As Date, ByVal strMyZhangQi As String) As Boolean
        ' Closes a period the same way as GuanZhang, but keyed on MBLCloseFlag and MBLCloseDate.
        ' ProfitDate is set to the close date, and strMyZhangQi is stored on each profit row and
        ' each closed account so CancelGuanZhang can find them. After flagging the accounts, it
        ' writes the close date to the SystemSet row with SetIndex 10800 and strMyZhangQi to the
        ' row with SetIndex 10801. Each step returns False on failure without undoing the earlier
        ' ones.
        Dim strMySql As String
        Dim strMySql1 As String
        Dim strMySql2 As String
        Dim datMy As DataTable
        strMySql = ""
        strMySql &= " select SvcAccount.TotalFeeAmount,SvcAccount.CreditDebitType,SvcAccount.CurrencyType,SvcAccount.AccountID,SvcAccount.AccVoucherID,"
        strMySql &= " SvcAccount.ExchangeRate,SvcAccount.HBillID,SvcAccount.AccountType,SvcAccount.InnerFeeType  from SvcAccount "
        strMySql &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID and SvcHBill.MBLCloseFlag =1"
        strMySql &= " and SvcAccount.FinCloseFlag =0 and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0 "
        strMySql &= " and SvcHBill.MBLCloseDate<='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "'"

        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If Not datMy Is Nothing Then
            Dim HBills As IEnumerable(Of Integer) = From q In datMy Select q.Field(Of Integer)("HBillID") Distinct
            For Each HBillID As Integer In HBills.ToList
                Dim SvcOrderProfitMonth1 As New SvcOrderProfitMonth
                SvcOrderProfitMonth1.SetService(G_objService)
                SvcOrderProfitMonth1.ClearData(False)
                SvcOrderProfitMonth1.HBillID = HBillID
                SvcOrderProfitMonth1.MakingDate = Now()
                SvcOrderProfitMonth1.MakingPersonNo = G_objService.LG_GetParaStr(101)
                SvcOrderProfitMonth1.ProfitDate = dtMyCloseDate
                SvcOrderProfitMonth1.Zhangqi = strMyZhangQi
                ' Accounts with AccountType 4 or InnerFeeType 2 are left out of income and cost.
                ' The update below still closes them, because its filter does not test those
                ' columns.
                SvcOrderProfitMonth1.IncomeRMB = datMy.AsEnumerable.Where(
                        Function(x) x.Field(Of Integer)("HBillID") = HBillID And x.Field(Of Integer)("CreditDebitType") = 1 And x.Field(Of Integer)("AccountType") <> 4 And x.Field(Of Integer)("InnerFeeType") <> 2).Sum(
                        Function(x) x.Field(Of Decimal)("TotalFeeAmount") * x.Field(Of Decimal)("ExchangeRate"))
                SvcOrderProfitMonth1.CostRMB = datMy.AsEnumerable.Where(
                        Function(x) x.Field(Of Integer)("HBillID") = HBillID And x.Field(Of Integer)("CreditDebitType") = 0 And x.Field(Of Integer)("AccountType") <> 4 And x.Field(Of Integer)("InnerFeeType") <> 2).Sum(
                        Function(x) x.Field(Of Decimal)("TotalFeeAmount") * x.Field(Of Decimal)("ExchangeRate"))
                If Not SvcOrderProfitMonth1.SaveToDB() Then
                    strErrorMsg = "利润数据保存失败,请联系管理员 "
                    Return False
                End If
            Next
        End If

        ' Single quotes in strMyZhangQi are doubled so the value can sit inside the SQL literal.
        ' FinCloseDate is the given close date, not the server time used by GuanZhang.
        strMySql1 = "update SvcAccount set Zhangqi='" & Replace(strMyZhangQi, "'", "''") & "', FinCloseDate ='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "' , FinCloseFlag =1 , FinClosePersonNo ='" & G_objService.LG_GetParaStr(101) & "'"
        strMySql1 &= " from SvcAccount "
        strMySql1 &= " inner join SvcHBill on SvcHBill.HBillID =SvcAccount.HBillID and SvcHBill.MBLCloseFlag =1"
        strMySql1 &= " and SvcAccount.FinCloseFlag =0 and SvcAccount.TotalFeeAmount<>0 and SvcHBill.HBillID >0"
        strMySql1 &= " and SvcHBill.MBLCloseDate<='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "'"
        If Not G_objService.DB_ExecUpdateSQL(strMySql1, False) Then
            strErrorMsg = "费用更新关帐信息失败,请联系管理员 "
            G_objService.Sys_WriteDebug("费用更新关帐信息失败:账期" & strMyZhangQi, strMySql1)
            Return False
        End If

        strMySql2 = ""
        ' Both SystemSet updates go in one batch, separated by a line break, through a single
        ' DB_ExecUpdateSQL call.
        strMySql2 = "Update SystemSet set SetValue='" & Format(dtMyCloseDate, "yyyy-MM-dd HH:mm:ss") & "' where SetIndex=10800"
        strMySql2 &= vbCrLf & "Update SystemSet set SetValue='" & Replace(strMyZhangQi, "'", "''") & "' where SetIndex=10801"

        If Not G_objService.DB_ExecUpdateSQL(strMySql2, False) Then
            strErrorMsg = "费用更新关帐设置信息失败,请联系管理员 "
            G_objService.Sys_WriteDebug("费用更新关帐设置信息失败:账期" & strMyZhangQi, strMySql2)
            Return False
        End If

        Return True
    End Function
    '审批撤销时调用，回到未审批状态
    Public Function CancelGuanZhang(ByVal strMyZhangQi As String) As Boolean
        ' Reverses MakeGuanZhang for one period. It deletes that period's profit rows, reopens the
        ' accounts that carry its Zhangqi (blank Zhangqi and person, placeholder close date, flag
        ' 0), and moves SetIndex 10801 back one month, leaving SetIndex 10800 unchanged. The first
        ' four characters of strMyZhangQi must read as a year and the last two as a month, as in
        ' yyyyMM. Otherwise CDate throws after the first two updates have already run.
        Dim strMySql As String
        Dim strMySql1 As String
        Dim strMySql2 As String
        Dim dtMyCloseDate As Date
        strMySql = ""
        strMySql = "Delete SvcOrderProfitMonth where Zhangqi='" & Replace(strMyZhangQi, "'", "''") & "'"
        If Not G_objService.DB_ExecUpdateSQL(strMySql, False) Then
            strErrorMsg = "取消关帐失败,请联系管理员"
            G_objService.Sys_WriteDebug("取消关帐失败:账期" & strMyZhangQi, strMySql)
            Return False
        End If

        strMySql1 = ""
        strMySql1 &= "update SvcAccount set Zhangqi='', FinCloseDate ='1900-01-01' , FinCloseFlag =0 , FinClosePersonNo =''"
        strMySql1 &= " from SvcAccount where Zhangqi='" & Replace(strMyZhangQi, "'", "''") & "'"
        If Not G_objService.DB_ExecUpdateSQL(strMySql1, False) Then
            strErrorMsg = "取消关帐失败,请联系管理员"
            G_objService.Sys_WriteDebug("取消关帐失败:账期" & strMyZhangQi, strMySql1)
            Return False
        End If
        strMySql2 = ""
        strMySql2 = "Update SystemSet set SetValue='"
        ' Takes day 01 of the parsed month and subtracts one month, so month 01 gives month 12 of
        ' the previous year. The result is formatted as yyyyMM.
        dtMyCloseDate = DateAdd(DateInterval.Month, -1, CDate(Left(strMyZhangQi, 4) & "-" & Right(strMyZhangQi, 2) & "-01"))
        ' strMySql1 is reused to hold the final statement, built from the prefix in strMySql2.
        strMySql1 = strMySql2 & dtMyCloseDate.ToString("yyyyMM") & "' where SetIndex=10801"
        If Not G_objService.DB_ExecUpdateSQL(strMySql1, False) Then
            strErrorMsg = "费用更新关帐设置信息失败,请联系管理员 "
            G_objService.Sys_WriteDebug("费用更新关帐设置信息失败:账期" & strMyZhangQi, strMySql1)
            Return False
        End If

        Return True
    End Function
    '有修改时调用，重新生成该账期的SvcOrderProfitMonth、Svcaccount表信息
    Public Function ResetGuanZhang(ByVal dtMyCloseDate As Date, ByVal strMyZhangQi As String) As Boolean
        ' Rebuilds one period by cancelling it and closing it again with the given date. If
        ' MakeGuanZhang fails after a successful cancel, the period is left cancelled.
        If Not Me.CancelGuanZhang(strMyZhangQi) Then
            Return False
        End If
        If Not Me.MakeGuanZhang(dtMyCloseDate, strMyZhangQi) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets VPayMakeAmount to the sum of VouDebitFee and VPayMakeCreditAmount to the sum of
    ''' VouCreditFee over the voucher's FinVoucherFee rows, reading each value through SB_MyVal.
    ''' Example: rows with debits of 300 and 200 and a credit of 500 give 500 and 500. When no rows
    ''' come back, both amounts are saved as 0 and the method still returns False, so False does not
    ''' mean nothing was written.
    ''' </summary>
    Public Function SetVoucherCreditDebitAmount(ByVal lMyVoucherID As Integer) As Boolean
        Dim datMy As DataTable
        Dim strMySql As String
        Dim dVouCreditFee As Decimal
        Dim dVouDebitFee As Decimal
        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If

        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If

        strMySql = "Select VouCreditFee,VouDebitFee from FinVoucherFee where VoucherID=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If datMy Is Nothing Then
            Me.VPayMakeAmount = 0
            Me.VPayMakeCreditAmount = 0
            If Not Me.SaveToDB Then
                strErrorMsg = MyBase.ErrorMessage
                Return False
            End If
            strErrorMsg = "未能查到明细科目"
            Return False
        End If

        If datMy.Rows.Count <= 0 Then
            Me.VPayMakeAmount = 0
            Me.VPayMakeCreditAmount = 0

            If Not Me.SaveToDB Then
                strErrorMsg = MyBase.ErrorMessage
                Return False
            End If
            strErrorMsg = "未能查到明细科目"
            Return False
        End If

        dVouCreditFee = datMy.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r("VouCreditFee")))
        dVouDebitFee = datMy.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r("VouDebitFee")))

        Me.VPayMakeAmount = dVouDebitFee
        Me.VPayMakeCreditAmount = dVouCreditFee
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Computes the same totals as SetVoucherCreditDebitAmount, but both amounts are zeroed and
    ''' saved before the fee rows are checked. A failure at any later step therefore leaves the
    ''' voucher saved with zero amounts.
    ''' </summary>
    Public Function SetVoucherCreditDebitAmountchange(ByVal lMyVoucherID As Integer) As Boolean
        Dim datMy As DataTable
        Dim strMySql As String
        Dim dVouCreditFee As Decimal
        Dim dVouDebitFee As Decimal

        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If

        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If

        strMySql = "Select VouCreditFee,VouDebitFee from FinVoucherFee where VoucherID=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        Me.VPayMakeAmount = 0
        Me.VPayMakeCreditAmount = 0
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        If datMy Is Nothing Then
            strErrorMsg = "未能查到明细科目"
            Return False
        End If

        If datMy.Rows.Count <= 0 Then
            strErrorMsg = "未能查到明细科目"
            Return False
        End If

        dVouCreditFee = datMy.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r("VouCreditFee")))
        dVouDebitFee = datMy.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r("VouDebitFee")))
        Me.VPayMakeAmount = dVouDebitFee
        Me.VPayMakeCreditAmount = dVouCreditFee
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Sets or clears the confirm flag; only 0 and 1 are accepted. Confirming a voided voucher
    ''' (TransFlag 1) is refused, but clearing the flag is allowed. Both directions require
    ''' VOverFlag 1, and asking for the current value is reported as a failure. On success the
    ''' current time and user are stored, and a Y or N entry is logged through FinVouLog.
    ''' </summary>
    Public Function SetVoucherConfirm(ByVal lMyVoucherID As Integer, Optional ByVal lMyVConfirmFlag As Integer = 1) As Boolean

        Dim datMy As DataTable
        Dim strMySql As String

        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If

        If lMyVConfirmFlag <> 1 And lMyVConfirmFlag <> 0 Then
            strErrorMsg = "记账标志的值为无效值"
            Return False
        End If

        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If

        If Me.TransFlag = 1 And lMyVConfirmFlag = 1 Then
            strErrorMsg = "凭证已作废,不能修改记账标志"
            Return False
        End If

        If Not Me.VOverFlag = 1 Then
            strErrorMsg = "凭证处于未完成状态,不能修改记账标志"
            Return False
        End If
        If Me.VConfirmFlag = lMyVConfirmFlag Then
            strErrorMsg = "已处于当前状态,无需修改"
            Return False
        End If
        strMySql = "select SetValue from SystemSet where SetIndex=10801"
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        Me.VConfirmDate = DateTime.Now
        Me.VConfirmPersonNo = G_objService.LG_GetParaStr(101)
        Me.VConfirmFlag = lMyVConfirmFlag
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Call FinVouLog(G_objService, lMyVoucherID, "该凭证记账标志改为" & IIf(lMyVConfirmFlag = 0, "N", "Y") & "！")
        Return True
    End Function

    ''' <summary>
    ''' Marks a voucher finished. The header must not already be finished or voided, and
    ''' VPayMakeAmount must equal VPayMakeCreditAmount. Each FinVoucherFee row is summed with Val
    ''' and checked against its MTFinItem row: for each of the five flags set to 1, the matching
    ''' entry field must not be blank. The first blank field aborts with a message that starts with
    ''' the entry's FinFeeTypeNo. The entry sums must then match as well, so a 500/500 header whose
    ''' entries total 500 debit and 400 credit is refused.
    ''' </summary>
    Public Function SetVoucherFinish(ByVal lMyVoucherID As Integer) As Boolean
        Dim datMy As DataTable
        Dim strMySql As String
        Dim dVouCreditFee As Decimal
        Dim dVouDebitFee As Decimal

        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If
        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If
        If Me.VOverFlag = 1 Then
            strErrorMsg = "已处于当前状态,无需修改"
            Return False
        End If
        If Me.TransFlag = 1 Then
            strErrorMsg = "凭证已作废,不能修改记账标志"
            Return False
        End If
        If Me.VPayMakeAmount <> Me.VPayMakeCreditAmount Then
            strErrorMsg = "当前凭证的借方金额和贷方金额不平,无法修改完成状态"
            Return False
        End If
        dVouCreditFee = 0
        dVouDebitFee = 0
        Dim dtFinItem As DataTable '科目
        Dim drFinItem As DataRow
        Dim strSql As String
        strMySql = "select  * from finvoucherfee where voucherid=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        For i = 0 To datMy.Rows.Count - 1

            dVouCreditFee = dVouCreditFee + Val(datMy.Rows(i)("VouCreditFee").ToString) '凭证分录贷金额
            dVouDebitFee = dVouDebitFee + Val(datMy.Rows(i)("VouDebitFee").ToString) '凭证分录借金额

            ' The item number passes through SB_MyVal before it is quoted, so FinFeeTypeNo is
            ' matched in its numeric form. Entries with no MTFinItem row skip the field checks but
            ' still count in the sums.
            strSql = "select * from MTFinItem where FinItemNo='" & G_objService.SB_MyVal(datMy.Rows(i)("FinFeeTypeNo").ToString) & "' "
            dtFinItem = G_objService.DB_ExecSelectSQLTable(strSql, False)

            If dtFinItem.Rows.Count > 0 Then
                drFinItem = dtFinItem.Rows(0)

                If Val(drFinItem("FinItemDepartmentFlag").ToString) = 1 Then '源是否需要分公司辅助项
                    If Trim(datMy.Rows(i)("VouDepartmentNo")) = "" Then
                        strErrorMsg = datMy.Rows(i)("FinFeeTypeNo").ToString & "辅助分公司未填,无法修改完成状态"
                        Return False
                    End If
                End If
                If Val(drFinItem("FinItemSessionFlag").ToString) = 1 Then '源是否需要部门辅助项
                    If Trim(datMy.Rows(i)("VouSessionNo")) = "" Then
                        strErrorMsg = datMy.Rows(i)("FinFeeTypeNo").ToString & "辅助部门未填,无法修改完成状态"
                        Return False
                    End If
                End If
                If Val(drFinItem("FinItemUserFlag").ToString) = 1 Then '是否需要人员辅助项
                    If Trim(datMy.Rows(i)("VouUserNo")) = "" Then
                        strErrorMsg = datMy.Rows(i)("FinFeeTypeNo").ToString & "辅助人员未填,无法修改完成状态"
                        Return False
                    End If
                End If
                If Val(drFinItem("FinItemCostCenterFlag").ToString) = 1 Then '是否需要利润中心辅助项
                    If Trim(datMy.Rows(i)("VouCostCenterNo")) = "" Then
                        strErrorMsg = datMy.Rows(i)("FinFeeTypeNo").ToString & "辅助利润中心未填,无法修改完成状态"
                        Return False
                    End If
                End If
                If Val(drFinItem("FinItemObjectFlag").ToString) = 1 Then '是否需要往来单位辅助项
                    If Trim(datMy.Rows(i)("VouObjectNo")) = "" Then
                        strErrorMsg = datMy.Rows(i)("FinFeeTypeNo").ToString & "辅助往来未填,无法修改完成状态"
                        Return False
                    End If
                End If
            End If

        Next i

        ' This check runs after all entries, so a missing field is reported before an imbalance.
        If dVouCreditFee <> dVouDebitFee Then
            strErrorMsg = "当前凭证的分录借方金额和贷方金额不平,无法修改完成状态"
            Return False
        End If

        strMySql = "select SetValue from SystemSet where SetIndex=10801"
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        Me.VOverDate = DateTime.Now
        Me.VOverPersonNo = G_objService.LG_GetParaStr(101)
        Me.VOverFlag = 1
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Call FinVouLog(G_objService, lMyVoucherID, "该凭证完成状态改为Y！")
        Return True
    End Function
    ''' <summary>
    ''' Returns a finished voucher to unfinished. The header amounts must balance and the voucher
    ''' must not be confirmed, which keeps SetVoucherConfirm's rule that only finished vouchers
    ''' carry a confirm flag. VOverDate and VOverPersonNo are overwritten with the time and user of
    ''' the reversal. TransFlag is not examined.
    ''' </summary>
    Public Function SetUNVoucherFinish(ByVal lMyVoucherID As Integer) As Boolean

        Dim datMy As DataTable
        Dim strMySql As String

        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If

        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If

        If Me.VOverFlag = 0 Then
            strErrorMsg = "已处于当前状态,无需修改"
            Return False
        End If

        If Me.VPayMakeAmount <> Me.VPayMakeCreditAmount Then
            strErrorMsg = "当前凭证的借方金额和贷方金额不平,无法修改完成状态"
            Return False
        End If

        strMySql = "select SetValue from SystemSet where SetIndex=10801"
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If Me.VConfirmFlag = 1 Then
            strErrorMsg = "当前凭证已记账，请取消记账后再修改完成状态！"
            Return False
        End If

        Me.VOverDate = DateTime.Now
        Me.VOverPersonNo = G_objService.LG_GetParaStr(101)
        Me.VOverFlag = 0
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If
        Call FinVouLog(G_objService, lMyVoucherID, "该凭证完成状态改为N！")
        Return True
    End Function
    ''' <summary>
    ''' Appends one SysAccLog row keyed by VoucherID with the current time, user and message. The
    ''' G_objService parameter hides the global of the same name inside this method. SaveToDB's
    ''' result is not checked, so a logging failure never changes the caller's result.
    ''' </summary>
    Public Sub FinVouLog(ByVal G_objService As CalvoBex.SysServer, ByVal lMyFinVoucherID As Integer, ByVal strMyLogMsg As String)
        Dim SysAccLog1 As New LanleTec.SysAccLog
        SysAccLog1.SetService(G_objService)
        SysAccLog1.ClearData(False)
        SysAccLog1.ObjStatus = SysObjStatusConstants.Added
        SysAccLog1.VoucherID = lMyFinVoucherID
        SysAccLog1.OperateDate = Now()
        SysAccLog1.OperatePersonNo = G_objService.LG_GetParaStr(101)
        SysAccLog1.OperateNote = strMyLogMsg
        SysAccLog1.SaveToDB()
    End Sub
    ''' <summary>
    ''' Builds a balance table for the voucher's VoucherObjNo on items 2140 and 1136. Each row holds
    ''' the item, the object, a currency code, a side label from Getcdt and a non-negative amount in
    ''' YBJE. The previous month's FinMonthlyCloseDetail amounts are a1 (side 0) and a2 (side 1).
    ''' The voucher month's finished entries give lastborrow (CreditDebitType 0 FeeAmount) and
    ''' lastloan (type 1). The columns are added without types, so every value, YBJE included, is
    ''' stored as a string.
    ''' </summary>
    Public Function getAPAR(ByVal lMyVoucherID As Integer) As DataTable
        SetService(G_objService)
        LoadFromDB(lMyVoucherID)

        Dim yean As String = Year(VoucherDate)
        Dim strMonth As String = Month(VoucherDate)
        ' The month is padded to two digits for the SQL, so 3 becomes "03".
        If strMonth >= 10 Then : strMonth = strMonth : Else : strMonth = "0" & strMonth : End If

        Dim lastMonth As String = Val(strMonth)
        Dim lastYear As String = Val(yean)
        ' The previous month wraps across the year: month 01 gives CloseMonth "12" of the previous
        ' year, and month 10 gives "09".
        If lastMonth = 1 And Val(lastMonth) < 10 Then
            lastMonth = 12
            lastYear = Val(yean) - 1
        Else
            lastMonth = lastMonth - 1
        End If
        If lastMonth >= 10 Then
            lastMonth = lastMonth
        Else
            lastMonth = "0" & lastMonth
        End If

        Dim dtnow As DataTable = New DataTable
        dtnow.Columns.Add("closeFinitem")
        dtnow.Columns.Add("CloseObject")
        dtnow.Columns.Add("CloseCurrency")
        dtnow.Columns.Add("closefinitemdrtype")
        dtnow.Columns.Add("YBJE")
        Dim substr As String = "select  * from(select  closeFinitem,CloseObject,CloseCurrency, sum(case when CloseFinItemDRType=0 then CloseFinOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=1 then CloseFinOrgAmt else 0 end) a2 from FinMonthlyCloseDetail where CloseObject='" & VoucherObjNo & "' " &
                    " and closeFinitem=2140  and CloseYear='" & lastYear & "' and CloseMonth='" & lastMonth & "'   group by CloseObject,CloseCurrency,CloseFinItem)a left join " &
                    " (select  VouObjectNo,FinFeeTypeNo,CurrencyType,SUM(VouDebitFee) borrow, SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
                    "  SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher  where FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1 " &
                    "  and year(VoucherDate)='" & yean & "' and MONTH(VoucherDate)='" & strMonth & "'  and FinFeeTypeNo=2140   and FinVoucherFee.VouObjectNo='" & VoucherObjNo & "' group by FinFeeTypeNo,CurrencyType,VouObjectNo)b on a.closeFinitem =b.FinFeeTypeNo and  a.CloseObject =b.VouObjectNo  and  a.CloseCurrency =b.CurrencyType "
        ' These are rows with both a prior close and current-month activity, and item 2140 is
        ' signed credit-positive as lastloan - lastborrow + a2 - a1. Example: a2 300, a1 0,
        ' lastloan 100 and lastborrow 150 give 250, labelled Getcdt(1). A result of -40 is
        ' labelled Getcdt(0) and stored as 40.
        Dim datdn As DataTable = G_objService.DB_ExecSelectSQLTable(substr & " where b.FinFeeTypeNo is not null", False)
        If datdn.Rows.Count > 0 Then
            For v As Integer = 0 To datdn.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn.Rows(v).Item("closeFinitem")
                drnew.Item("CloseObject") = datdn.Rows(v).Item("CloseObject")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn.Rows(v).Item("CloseCurrency")))
                Dim YBJE As Decimal = 0
                YBJE = Val(datdn.Rows(v).Item("lastloan")) - Val(datdn.Rows(v).Item("lastborrow")) + (Val(datdn.Rows(v).Item("a2")) - Val(datdn.Rows(v).Item("a1")))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(1) : Else : drnew.Item("closefinitemdrtype") = Getcdt(0) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If
        ' Prior-close rows with no current-month activity keep only the carried balance, a2 - a1.
        datdn = G_objService.DB_ExecSelectSQLTable(substr & " where b.FinFeeTypeNo is  null", False)
        If datdn.Rows.Count > 0 Then
            For v As Integer = 0 To datdn.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn.Rows(v).Item("closeFinitem")
                drnew.Item("CloseObject") = datdn.Rows(v).Item("CloseObject")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn.Rows(v).Item("CloseCurrency")))
                Dim YBJE As Decimal = 0
                YBJE = (Val(datdn.Rows(v).Item("a2")) - Val(datdn.Rows(v).Item("a1")))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(1) : Else : drnew.Item("closefinitemdrtype") = Getcdt(0) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If

        '第二种情况
        substr = "select  * from(select  closeFinitem,CloseObject,CloseCurrency,closefinitemdrtype, sum(case when CloseFinItemDRType=0 then CloseFinOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=1 then CloseFinOrgAmt else 0 end) a2 from FinMonthlyCloseDetail where CloseObject='" & VoucherObjNo & "' " &
                    " and closeFinitem=2140  and CloseYear='" & lastYear & "' and CloseMonth='" & lastMonth & "'   group by CloseObject,CloseCurrency,CloseFinItem,closefinitemdrtype)a right join " &
                    " (select  VouObjectNo,FinFeeTypeNo,CreditDebitType,CurrencyType,SUM(VouDebitFee) borrow, SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
                    "  SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher  where FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1 " &
                    "  and year(VoucherDate)='" & yean & "' and MONTH(VoucherDate)='" & strMonth & "'  and FinFeeTypeNo=2140   and FinVoucherFee.VouObjectNo='" & VoucherObjNo & "' group by FinFeeTypeNo,CreditDebitType,CurrencyType,VouObjectNo)b on a.closeFinitem =b.FinFeeTypeNo and  a.CloseObject =b.VouObjectNo  and  a.CloseCurrency =b.CurrencyType " & _
                 " and b.CreditDebitType =a.closefinitemdrtype"
        ' The current-month side is grouped by CreditDebitType and right-joined, also matching
        ' closefinitemdrtype. Rows with no matching prior close give lastloan - lastborrow.
        datdn = G_objService.DB_ExecSelectSQLTable(substr & " where a.closeFinitem is  null", False)
        If datdn.Rows.Count > 0 Then
            For v As Integer = 0 To datdn.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn.Rows(v).Item("FinFeeTypeNo")
                drnew.Item("CloseObject") = datdn.Rows(v).Item("VouObjectNo")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn.Rows(v).Item("CurrencyType")))
                Dim YBJE As Decimal = 0
                YBJE = Val(datdn.Rows(v).Item("lastloan")) - Val(datdn.Rows(v).Item("lastborrow"))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(1) : Else : drnew.Item("closefinitemdrtype") = Getcdt(0) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If

        '1136
        Dim substr2 As String = "select  * from(select  closeFinitem,CloseObject,CloseCurrency,closefinitemdrtype, sum(case when CloseFinItemDRType=0 then CloseFinOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=1 then CloseFinOrgAmt else 0 end) a2 from FinMonthlyCloseDetail where CloseObject='" & VoucherObjNo & "' " &
                    " and closeFinitem=1136  and CloseYear='" & lastYear & "' and CloseMonth='" & lastMonth & "'   group by CloseObject,CloseCurrency,CloseFinItem,closefinitemdrtype)a left join " &
                    " (select  VouObjectNo,FinFeeTypeNo,CreditDebitType,CurrencyType,SUM(VouDebitFee) borrow, SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
                    "  SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher  where FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1 " &
                    "  and year(VoucherDate)='" & yean & "' and MONTH(VoucherDate)='" & strMonth & "'  and FinFeeTypeNo=1136   and FinVoucherFee.VouObjectNo='" & VoucherObjNo & "' group by FinFeeTypeNo,CreditDebitType,CurrencyType,VouObjectNo)b on a.closeFinitem =b.FinFeeTypeNo and  a.CloseObject =b.VouObjectNo  and  a.CloseCurrency =b.CurrencyType " & _
                    " and b.CreditDebitType =a.closefinitemdrtype"

        ' Item 1136 uses the opposite sign, lastborrow - lastloan + a1 - a2, and a positive result
        ' is labelled Getcdt(0). Example: a1 200, a2 0, lastborrow 0 and lastloan 50 give 150 on
        ' side 0.
        Dim datdn1 As DataTable = G_objService.DB_ExecSelectSQLTable(substr2 & " where b.FinFeeTypeNo is not null", False)
        If datdn1.Rows.Count > 0 Then
            For v As Integer = 0 To datdn1.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn1.Rows(v).Item("closeFinitem")
                drnew.Item("CloseObject") = datdn1.Rows(v).Item("CloseObject")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn1.Rows(v).Item("CloseCurrency")))
                Dim YBJE As Decimal = 0
                YBJE = Val(datdn1.Rows(v).Item("lastborrow")) - Val(datdn1.Rows(v).Item("lastloan")) + (Val(datdn1.Rows(v).Item("a1")) - Val(datdn1.Rows(v).Item("a2")))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(0) : Else : drnew.Item("closefinitemdrtype") = Getcdt(1) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If
        ' Prior-close rows for item 1136 with no current-month activity keep only a1 - a2.
        datdn1 = G_objService.DB_ExecSelectSQLTable(substr2 & " where b.FinFeeTypeNo is  null", False)
        If datdn1.Rows.Count > 0 Then
            For v As Integer = 0 To datdn1.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn1.Rows(v).Item("closeFinitem")
                drnew.Item("CloseObject") = datdn1.Rows(v).Item("CloseObject")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn1.Rows(v).Item("CloseCurrency")))
                Dim YBJE As Decimal = 0
                YBJE = (Val(datdn1.Rows(v).Item("a1")) - Val(datdn1.Rows(v).Item("a2")))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(0) : Else : drnew.Item("closefinitemdrtype") = Getcdt(1) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If

        '第二种情况
        substr2 = "select  * from(select  closeFinitem,CloseObject,CloseCurrency,closefinitemdrtype, sum(case when CloseFinItemDRType=0 then CloseFinOrgAmt else 0 end) a1,sum(case when CloseFinItemDRType=1 then CloseFinOrgAmt else 0 end) a2 from FinMonthlyCloseDetail where CloseObject='" & VoucherObjNo & "' " &
                    " and closeFinitem=1136  and CloseYear='" & lastYear & "' and CloseMonth='" & lastMonth & "'   group by CloseObject,CloseCurrency,CloseFinItem,closefinitemdrtype)a right join " &
                    " (select  VouObjectNo,FinFeeTypeNo,CreditDebitType,CurrencyType,SUM(VouDebitFee) borrow, SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ," &
                    "  SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher  where FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1 " &
                    "  and year(VoucherDate)='" & yean & "' and MONTH(VoucherDate)='" & strMonth & "'  and FinFeeTypeNo=1136   and FinVoucherFee.VouObjectNo='" & VoucherObjNo & "' group by FinFeeTypeNo,CreditDebitType,CurrencyType,VouObjectNo)b on a.closeFinitem =b.FinFeeTypeNo and  a.CloseObject =b.VouObjectNo  and  a.CloseCurrency =b.CurrencyType " &
                 " and b.CreditDebitType =a.closefinitemdrtype"

        ' Rows for item 1136 with current-month activity and no matching prior close give
        ' lastborrow - lastloan.
        datdn1 = G_objService.DB_ExecSelectSQLTable(substr2 & " where a.closeFinitem is  null", False)
        If datdn1.Rows.Count > 0 Then
            For v As Integer = 0 To datdn1.Rows.Count - 1
                Dim drnew As DataRow = dtnow.NewRow()
                drnew.Item("closeFinitem") = datdn1.Rows(v).Item("FinFeeTypeNo")
                drnew.Item("CloseObject") = datdn1.Rows(v).Item("VouObjectNo")
                drnew.Item("CloseCurrency") = GetCurr(Val(datdn1.Rows(v).Item("CurrencyType")))
                Dim YBJE As Decimal = 0
                YBJE = Val(datdn1.Rows(v).Item("lastborrow")) - Val(datdn1.Rows(v).Item("lastloan"))
                If YBJE > 0 Then : drnew.Item("closefinitemdrtype") = Getcdt(0) : Else : drnew.Item("closefinitemdrtype") = Getcdt(1) : YBJE = 0 - YBJE : End If
                drnew.Item("YBJE") = YBJE
                dtnow.Rows.Add(drnew)
            Next
        End If
        Return dtnow
    End Function
    ''' <summary>
    ''' Maps currency indexes 0 to 15 to three-letter codes. Any other value gives "".
    ''' </summary>
    Public Function GetCurr(ByVal lnum As Integer) As String
        GetCurr = ""
        Select Case lnum
            Case 0 : GetCurr = "RMB"
            Case 1 : GetCurr = "USD"
            Case 2 : GetCurr = "HKD"
            Case 3 : GetCurr = "EUR"
            Case 4 : GetCurr = "JPY"
            Case 5 : GetCurr = "GBP"
            Case 6 : GetCurr = "AUD"
            Case 7 : GetCurr = "SGD"
            Case 8 : GetCurr = "TWD"
            Case 9 : GetCurr = "CHF"
            Case 10 : GetCurr = "SEK"
            Case 11 : GetCurr = "DKK"
            Case 12 : GetCurr = "CAD"
            Case 13 : GetCurr = "ZAR"
            Case 14 : GetCurr = "NZD"
            Case 15 : GetCurr = "NOK"
        End Select

    End Function
    ''' <summary>
    ''' Maps sides 0 and 1 to the two labels used in getAPAR. Any other value gives "".
    ''' </summary>
    Public Function Getcdt(ByVal lnum As Integer) As String
        Getcdt = ""
        Select Case lnum
            Case 0 : Getcdt = "借"
            Case 1 : Getcdt = "贷"
        End Select
    End Function
    ''' <summary>
    ''' Returns False when any voucher of type ltype is dated after LMyVouDate. Both dates are
    ''' compared as yyyy-MM-dd text, so vouchers on the same day pass. The message quotes the latest
    ''' such date, because the query orders descending and takes the top row. The SQL is written to
    ''' the debug log on every call.
    ''' </summary>
    Public Function GetVouDate(ByVal LMyVouDate As Date, ByVal ltype As Integer) As Boolean
        Dim strSql As String
        Dim datMy As DataTable
        strSql = "select  top 1 Voucherdate  vdate from Finvoucher where VoucherType='" & ltype & "' and convert(varchar,Voucherdate,23) >'" & Format(LMyVouDate, "yyyy-MM-dd") & "' order by VoucherDate desc"
        datMy = G_objService.DB_ExecSelectSQLTable(strSql, False)
        G_objService.Sys_WriteDebug("bug", strSql)
        If datMy IsNot Nothing Then
            If datMy.Rows.Count > 0 Then
                strErrorMsg = "录入时间小于系统之前的凭证时间，请录入时间不得小于" & Format(CDate(datMy.Rows(0).Item("vdate").ToString), "yyyy-MM-dd")
                Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Copies a voucher and its entries into a new voucher of type 2. The header is loaded into Me,
    ''' marked Added, given new making info, cleared of its code, date, finish and confirm data, and
    ''' saved. Me.VoucherID after the save is taken as the new ID. Fields not reset here, such as
    ''' TransFlag and the amount totals, keep the source's values. If an entry fails to copy, the
    ''' new voucher keeps the entries copied so far and lNewVoucherID is left unchanged.
    ''' </summary>
    Public Function CopyFin(ByVal lMyVoucherID As Integer, ByRef lNewVoucherID As Integer) As Boolean
        Dim datMy As DataTable
        Dim strMySql As String
        Dim lnew As Integer = -1
        Me.SetService(G_objService)
        Me.LoadFromDB(lMyVoucherID)
        Me.ObjStatus = SysObjStatusConstants.Added
        Me.MakingDate = Now()
        Me.MakingPersonNo = G_objService.LG_GetParaStr(101)
        Me.VoucherType = 2
        Me.VoucherDate = "1900-01-01"
        Me.VoucherCode = ""
        Me.VOverFlag = 0
        Me.VOverDate = "1900-01-01"
        Me.VOverPersonNo = ""
        Me.VConfirmFlag = 0
        Me.VConfirmDate = "1900-01-01"
        Me.VConfirmPersonNo = ""
        If Not Me.SaveToDB Then
            strErrorMsg = "复制数据加载失败"
            Return False
        End If
        lnew = Me.VoucherID

        ' One FinVoucherFee object is reused for every entry; loading each entry refills it before
        ' it is saved as a new row.
        Dim FinVoucherFee1 = _
        New FinVoucherFee
        FinVoucherFee1.SetService(G_objService)

        Dim feead As Integer

        strMySql = "select VoucherFeeID from finvoucherfee where voucherID=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If Not datMy Is Nothing Then
            If datMy.Rows.Count > 0 Then
                For i = 0 To datMy.Rows.Count - 1
                    feead = Val(datMy.Rows(i)("VoucherFeeID").ToString)
                    If Not FinVoucherFee1.LoadFromDB(feead) Then
                        strErrorMsg = "复制分录加载失败"
                        Return False
                    End If
                    FinVoucherFee1.ObjStatus = SysObjStatusConstants.Added
                    FinVoucherFee1.VoucherID = lnew
                    FinVoucherFee1.MakingDate = Now
                    FinVoucherFee1.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    If Not FinVoucherFee1.SaveToDB() Then
                        strErrorMsg = "复制分录保存失败"
                        Return False
                    End If
                Next
            End If
        End If
        lNewVoucherID = lnew
        Return True
    End Function
    ''' <summary>
    ''' Returns True only when the voucher loads and is neither confirmed nor finished.
    ''' </summary>
    Public Function ISChange(ByVal lMyvoucherID As Integer) As Boolean
        SetService(G_objService)
        If Not Me.LoadFromDB(lMyvoucherID) Then
            strErrorMsg = "加载凭证错误！"
            Return False
        End If
        If Me.VConfirmFlag = 1 Then
            strErrorMsg = "凭证已记账，无法新增或修改！"
            Return False
        End If

        If Me.VOverFlag = 1 Then
            strErrorMsg = "凭证已完成，无法新增或修改！！"
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' Sets or clears the void flag. The change is refused for confirmed or finished vouchers, for
    ''' users without a qualifying group, for vouchers that still have entries, and when the flag
    ''' already has the requested value. After saving the flag, it deletes every write-off log row
    ''' of the voucher through DeleteOverItem and detaches the voucher from bank cash, whether
    ''' voiding or un-voiding. These steps run after the flag is saved, so a failure there leaves
    ''' the flag changed.
    ''' </summary>
    Public Function ToVoild(ByVal lMyVoucherID As Integer, Optional ByVal lTransFlag As Integer = 1) As Boolean
        Dim datMy As DataTable
        Dim strMySql As String
        Dim lbankid As Integer
        Dim FinBank1 As FinBank
        Dim i As Integer

        If lMyVoucherID <= 0 Then
            strErrorMsg = "非有效凭证记录"
            Return False
        End If

        If lTransFlag <> 1 And lTransFlag <> 0 Then
            strErrorMsg = "作废标志的值为无效值"
            Return False
        End If

        If Not Me.LoadFromDB(lMyVoucherID) Then
            strErrorMsg = "凭证数据加载出错"
            Return False
        End If

        If Me.VConfirmFlag = 1 Then
            strErrorMsg = "凭证处于审核状态,不能作废"
            Return False
        End If

        If Me.VOverFlag = 1 Then
            strErrorMsg = "凭证处于完成状态,不能作废"
            Return False
        End If

        '判断用户权限
        strMySql = " select UserGroupNo from SysSetUserGroup where EmployeeNo ='" & G_objService.LG_GetParaStr(101) & "' and (UserGroupNo='001' or  UserGroupNo like '%BMS%' )"
        ' Any group row of the user with UserGroupNo '001' or containing 'BMS' grants permission.
        ' No such row means refusal.
        Dim rs = G_objService.DB_ExecSelectSQL(strMySql, False)
        If rs.EOF Then
            strErrorMsg = "对不起，你的权限不足无法作废，请联系财务作废！"
            Return False
        End If

        '判断是否有分录存在
        strMySql = "select * from finvoucherfee where voucherID=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False)
        If datMy.Rows.Count > 0 Then
            strErrorMsg = "凭证已经存在分录,不能直接作废，请删除分录后再点击作废"
            Return False
        End If

        ' The state check comes after the permission and entry checks, so those errors take
        ' precedence.
        If Me.TransFlag = lTransFlag Then
            strErrorMsg = "已处于当前状态,无需修改"
            Return False
        End If

        Me.TransDate = DateTime.Now
        Me.TransPersonNo = G_objService.LG_GetParaStr(101)
        Me.TransFlag = lTransFlag
        If Not Me.SaveToDB Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If


        '作废时释放销账金额
        strMySql = "select SysAccOverLog.AccOverLogID  from SysAccOverLog where SysAccOverLog.VoucherID=" & lMyVoucherID
        datMy = G_objService.DB_ExecSelectSQLTable(strMySql, False) '取假销账的ID，
        If datMy.Rows.Count > 0 Then
            For i = 0 To datMy.Rows.Count - 1
                ' Each DeleteOverItem call recalculates the account and this voucher and reloads
                ' Me, so Me still holds this voucher afterwards. The ID string is converted to
                ' Integer for the call.
                If Not DeleteOverItem(datMy.Rows(i).Item("AccOverLogID").ToString) Then '假销账ID
                    Return False
                End If
            Next
        End If

        '删除银行现金存在的
        lbankid = 0
        ' Only the first FinBankCashDtl row's BankCashID is used. The delete below runs even when
        ' no row was found, with BankCashID 0.
        datMy = G_objService.DB_ExecSelectSQLTable("select  BankCashID from  FinBankCashDtl where VoucherID=" & lMyVoucherID, False)
        If datMy.Rows.Count > 0 Then
            lbankid = Val(datMy.Rows(0)(0).ToString)
        End If
        G_objService.DB_ExecUpdateSQL("delete FinBankCashDtl where BankCashID=" & lbankid & " and  voucherID=" & lMyVoucherID, False)

        ' The bank cash record is recalculated, its occupancy updated and a log entry added only
        ' when a record was linked. VoucherCode in the message is this voucher's code.
        If lbankid > 0 Then
            FinBank1 = New FinBank
            FinBank1.SetService(G_objService)
            '更新账户
            FinBank1.RecalculateBankCash(lbankid)

            '更新占用状态
            FinBank1.ChangeOccany(lbankid)

            '销账单作废，明细清空，增加流水
            FinBank1.FinBancashLog(G_objService, lbankid, "销账单作废，明细清空！作废销账流水：" & VoucherCode & "！")
        End If


        Call FinVouLog(G_objService, lMyVoucherID, "该凭证作废标志改为" & IIf(lTransFlag = 0, "N", "Y") & "！")

        Return True
    End Function
End Class
