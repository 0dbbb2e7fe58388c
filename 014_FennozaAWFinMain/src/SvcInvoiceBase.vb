''' <summary>
''' Validates, recalculates, splits, deletes and marks service invoices and the fee-to-invoice links
''' behind them, working on the invoice state that SvcInvoice loads and saves through MyBase. Fee,
''' check-note and invoice IDs arrive as comma-separated strings; methods that put such a list into
''' an SQL IN clause pass it through NormalizeIdList first and stop when it returns Nothing.
''' Failures are reported by filling m_LastError and returning False. RecalculateVerfiyInvoice must
''' load the invoice before it rebuilds the totals from linked SvcAccount rows and saves them.
''' SplitAcc and SplitAccount cut one account into pieces through a single reused FinFee object, and
''' after each piece they call makechekNoteID with flags 0 and 1 and then makeInvPreID with the
''' parent and piece IDs.
''' </summary>
Public Class SvcInvoiceBase
    Inherits SvcInvoice

    '检查于转发票的费用是否符合
    Public Function ChkFeeToInvoBase(ByVal strFeeIDs As String, ByVal lAccountType As Integer, ByVal lCurrtype As Integer, ByVal ExchRate As Decimal) As Boolean
        ' Runs five separate queries over the normalized fee IDs and appends every rule that fails
        ' to m_LastError, each followed by "<BR>", so one call reports all problems at once rather
        ' than only the first.
        Dim adoTemp As ADODB.Recordset
        Dim strSQL As String
        ' An empty list is refused here. NormalizeIdList would also return Nothing for it, because
        ' the single empty part does not parse.
        If strFeeIDs.Length <= 0 Then
            m_LastError = "无有效费用，不能开票"
            Return False
        End If
        ' Normalizing turns " 12, 7" into "12,7" and returns Nothing if any part is not an
        ' integer, so only digits and signs reach the IN clauses below.
        strFeeIDs = NormalizeIdList(strFeeIDs)
        If strFeeIDs Is Nothing Then
            m_LastError = "无有效费用，不能开票"
            Return False
        End If

        strSQL = ""
        ' m_LastError is cleared here and only appended to afterwards. A zero exchange rate is
        ' recorded, but the remaining checks still run.
        m_LastError = ""
        If ExchRate = 0 Then
            m_LastError = m_LastError & "汇率不能为0" & "<BR>"
        End If

        '检查是否都确认
        strSQL = "select  SvcAccount.ConfirmFlag from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " And SvcOrderFee.AccountID>-1 "
        strSQL += " and SvcAccount.ConfirmFlag=0 "
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        ' Any returned row means at least one selected fee sits on an account with ConfirmFlag 0.
        ' Fees with an AccountID of -1 or below are left out of this and the later checks.
        adoTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoTemp.RecordCount > 0 Then
            m_LastError = m_LastError & "费用未确认" & "<BR>"
        End If

        '检查是否都同一币制
        strSQL = "select SvcAccount.CurrencyType from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " And SvcOrderFee.AccountID>-1 "
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        strSQL += " Group By SvcAccount.CurrencyType "
        ' Grouping by CurrencyType yields one row per distinct currency. For example, fees in two
        ' currencies give RecordCount 2 and fail the check, while a single currency gives 1 and
        ' passes.
        adoTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoTemp.RecordCount > 1 Then
            m_LastError = m_LastError & "费用币制不一致" & "<BR>"
        End If

        '检查是否都同一一个对象
        strSQL = "select SvcAccount.FeeObjectNo from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " And SvcOrderFee.AccountID>-1 "
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        strSQL += " Group By SvcAccount.FeeObjectNo "
        ' Uses the same grouping on FeeObjectNo, so every selected fee must belong to one fee
        ' object.
        adoTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoTemp.RecordCount > 1 Then
            m_LastError = m_LastError & "费用对象未统一" & "<BR>"
        End If

        '检查是否是外部结算费用
        strSQL = "select SvcAccount.InnerFeeType from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " And SvcOrderFee.AccountID>-1 And SvcAccount.InnerFeeType<>0 "
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        ' Only accounts with InnerFeeType 0 pass. Any nonzero value on any selected fee adds the
        ' not-external-settlement message.
        adoTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoTemp.RecordCount > 0 Then
            m_LastError = m_LastError & "费用不是外部结算类型" & "<BR>"
        End If

        '增加判断，所选收入或费用是否已经入了预票或实票
        strSQL = "select SvcAccInvReal.InvoiceId from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID"
        strSQL += " inner join SvcAccInvReal on SvcAccInvReal.AccountId=SvcAccount.AccountID"
        strSQL += " And SvcOrderFee.AccountID>-1  and SvcAccInvReal.InvoiceId>0"
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        ' The extra join finds accounts that already have a SvcAccInvReal row with a positive
        ' InvoiceId. Such fees are refused, so a fee enters an invoice only once through this
        ' path.
        adoTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoTemp.RecordCount > 0 Then
            m_LastError = m_LastError & "费用入预票，请进入预票后根据对账单号查找！" & "<BR>"
        End If
        ' The header line is added only when something failed. A True return therefore always
        ' leaves m_LastError empty.
        If m_LastError.Length > 0 Then
            m_LastError = "请检查所选费用！" & "<BR>" & m_LastError
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds TotalFeeAmount, TotalTaxAmount and OverFeeAmount of one invoice from the accounts
    ''' currently linked to it, then saves the invoice.
    ''' </summary>
    Public Function RecalculateVerfiyInvoice(ByVal lMyInvoiceID As Integer, Optional ByVal lChangeDirectFlag As Integer = 0) As Boolean
        Dim adoTemp As DataTable
        Dim strSQL As String
        '类型170:发票销账单
        If MyBase.LoadFromDB(lMyInvoiceID) = False Then
            m_LastError = "发票数据加载失败！"
            Return False
        End If
        strSQL = ""
        ' For inner type 170, the accounts are found through svcorderfee rows carrying this
        ' InvoiceID. Every other type goes through the SvcAccInvReal link table.
        If MyBase.InnerType = 170 Then
            strSQL = "select SvcAccount.* from SvcAccount inner join svcorderfee on svcorderfee.accountid=svcaccount.accountID where  InvoiceID=" & lMyInvoiceID
        Else
            strSQL = "select SvcAccount.* from SvcAccount inner join SvcAccInvReal on SvcAccInvReal.AccountId =SvcAccount.AccountID where SvcAccInvReal.InvoiceId=" & lMyInvoiceID
        End If
        adoTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        ' Selects rows whose CreditDebitType matches the invoice's own type. rr is a deferred LINQ
        ' query, so it is evaluated again by each Count and ToList call.
        Dim rr =
                From p In adoTemp Where p.Field(Of Integer)("CreditDebitType") = MyBase.CreditDebitType Select p


        '计算正常收入的金额
        MyBase.TotalFeeAmount = 0
        MyBase.TotalTaxAmount = 0
        MyBase.OverFeeAmount = 0    '选择费用减免的时候使用

        ' The two branches differ only in tax. When InvoiceType is 2, TaxAmount is summed as
        ' stored; otherwise it is multiplied by the row's ExchangeRate. In both branches,
        ' OverFeeAmount converts TotalFeeAmount by ExchangeRate, using 1 when the rate is zero or
        ' negative, and rounds to two decimals after each row. For example, same-side rows of 100
        ' at rate 6.5 and 40 at rate 0 give 650 + 40 = 690.
        If MyBase.InvoiceType = 2 Then

            If rr.Count > 0 Then
                rr.ToList.ForEach(Sub(x)
                                      MyBase.TotalFeeAmount = MyBase.TotalFeeAmount + x.Field(Of Decimal)("TotalFeeAmount")
                                      MyBase.TotalTaxAmount = MyBase.TotalTaxAmount + x.Field(Of Decimal)("TaxAmount")
                                      '2014.8.6 增加本币
                                      MyBase.OverFeeAmount = Math.Round(MyBase.OverFeeAmount + x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1), 2)
                                  End Sub)
            End If
            ' Rows of the opposite CreditDebitType are subtracted. For example, same-side fees of
            ' 1,000 and opposite-side fees of 200 leave TotalFeeAmount at 800.
            Dim tr = From p In adoTemp Where p.Field(Of Integer)("CreditDebitType") <> MyBase.CreditDebitType Select p
            If tr.Count > 0 Then
                tr.ToList.ForEach(Sub(x)
                                      MyBase.TotalFeeAmount = MyBase.TotalFeeAmount - x.Field(Of Decimal)("TotalFeeAmount")
                                      MyBase.TotalTaxAmount = MyBase.TotalTaxAmount - x.Field(Of Decimal)("TaxAmount")
                                      MyBase.OverFeeAmount = Math.Round(MyBase.OverFeeAmount - x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1), 2)
                                  End Sub)
            End If
        Else

            If rr.Count > 0 Then
                rr.ToList.ForEach(Sub(x)
                                      MyBase.TotalFeeAmount = MyBase.TotalFeeAmount + x.Field(Of Decimal)("TotalFeeAmount")
                                      MyBase.TotalTaxAmount = MyBase.TotalTaxAmount + x.Field(Of Decimal)("TaxAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)
                                      MyBase.OverFeeAmount = Math.Round(MyBase.OverFeeAmount + x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1), 2)
                                  End Sub)
            End If

            Dim tr = From p In adoTemp Where p.Field(Of Integer)("CreditDebitType") <> MyBase.CreditDebitType Select p

            If tr.Count > 0 Then
                tr.ToList.ForEach(Sub(x)
                                      MyBase.TotalFeeAmount = MyBase.TotalFeeAmount - x.Field(Of Decimal)("TotalFeeAmount")
                                      MyBase.TotalTaxAmount = MyBase.TotalTaxAmount - x.Field(Of Decimal)("TaxAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1)
                                      MyBase.OverFeeAmount = Math.Round(MyBase.OverFeeAmount - x.Field(Of Decimal)("TotalFeeAmount") * IIf(x.Field(Of Decimal)("ExchangeRate") > 0, x.Field(Of Decimal)("ExchangeRate"), 1), 2)
                                  End Sub)
            End If

        End If

        ' If the save fails, the object still holds the new totals in memory while the method
        ' returns False.
        If MyBase.SaveToDB() = False Then
            m_LastError = "计算保存出错！"
            Return False
        End If
        Return True
    End Function

    '通过费用原发票在产生接下去费用发票
    Public Function MakVerfiyInvoice(ByVal strFeeIDs As String, ByVal lMyInvoID As Integer, ByVal lDBType As Integer) As Boolean
        ' Adds the account behind each given fee to invoice lMyInvoID through
        ' AddAccItemToVerfiyInvoice. It returns True whenever the ID list parses, whatever the
        ' individual adds do.
        Dim adoTemp As DataTable
        Dim strSQL As String
        strFeeIDs = NormalizeIdList(strFeeIDs)
        If strFeeIDs Is Nothing Then
            m_LastError = "无有效费用，不能开票"
            Return False
        End If
        strSQL = "select  SvcAccount.accountID  from SvcOrderFee "
        strSQL += " inner join SvcAccount on SvcOrderFee.AccountID =SvcAccount.AccountID "
        strSQL += " And  SvcOrderFee.OrderFeeID in (" & strFeeIDs & ")"
        ' The query returns one row per matching fee, so an account shared by several selected
        ' fees is passed once for each of them.
        adoTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        Dim lMyAccountID As Integer
        For i As Integer = 0 To adoTemp.Rows.Count - 1
            ' Val followed by CInt turns a non-numeric value into 0 instead of throwing.
            lMyAccountID = CInt(Val(adoTemp.Rows(i)("accountID").ToString()))

            Call AddAccItemToVerfiyInvoice(lMyInvoID, lMyAccountID)
        Next
        Return True
    End Function

    Public Function SplitAcc(ByVal accId As String, ByVal amountList As List(Of Decimal)) As Boolean
        ' Splits one account into as many pieces as amountList has items, giving each piece one
        ' list item as its TotalFeeAmount. The same FinFee object is reused for every piece. Each
        ' non-final piece is saved with SaveToDB; the last piece is reloaded from the parent and
        ' saved with SaveToDBNew.
        Dim newAccId As Integer = -1
        If String.IsNullOrEmpty(accId) Then
            m_LastError = "未指定费用"
            Return False
        End If
        If IsNothing(amountList) OrElse amountList.Count = 0 Then
            m_LastError = "未指定拆分方式"
            Return False
        End If
        ' A single amount would leave the account as it is, so at least two amounts are required.
        If amountList.Count = 1 Then
            m_LastError = "只有一条拆分记录，猜测未拆分"
            Return False
        End If
        Dim newFinFee As FinFee
        '找到要拆分的费用
        newFinFee = New FinFee
        newFinFee.SetService(G_objService)
        If Not newFinFee.LoadFromDB(accId) Then
            m_LastError = "未指定费用"
            Return False
        Else
            newAccId = newFinFee.Obj_Acc.AccountID '找到了父费用
            ' An account with any OverFeeAmount above zero counts as written off and cannot be
            ' split.
            If newFinFee.Obj_Acc.OverFeeAmount > 0 Then
                m_LastError = "操作错误，已经销账不允许拆分"
                Return False
            End If

            '开始拆分处理
            Dim addAmout As Decimal = newFinFee.Obj_Acc.TotalFeeAmount
            Dim addunit As Decimal = newFinFee.Obj_Acc.Unit
            Dim fAmoutTotal As Decimal = 0
            Dim unit As Decimal = -1

            For i As Integer = 0 To amountList.Count - 1
                unit = -1

                If i = amountList.Count - 1 Then
                    '最后一笔多退少补
                    newFinFee.SetService(G_objService)
                    ' Reloading the parent here makes the last piece start from the parent row's
                    ' stored fields rather than from those of the previous piece.
                    newFinFee.LoadFromDB(accId)
                    unit = addunit - fAmoutTotal
                    newFinFee.Obj_Acc.TotalFeeAmount = amountList(i)
                    newFinFee.Obj_Acc.Unit = unit
                    newFinFee.Obj_Acc.ProfitID = accId
                    ' TotalTaxAmount is TotalFeeAmount divided by TaxRateType/1000, and TaxAmount
                    ' is the difference. For example, TotalFeeAmount 1,060 with TaxRateType 1060
                    ' gives 1,000 and 60.
                    newFinFee.Obj_Acc.TotalTaxAmount = newFinFee.Obj_Acc.TotalFeeAmount / (newFinFee.Obj_Acc.TaxRateType / 1000)
                    newFinFee.Obj_Acc.TaxAmount = newFinFee.Obj_Acc.TotalFeeAmount - newFinFee.Obj_Acc.TotalTaxAmount
                    newFinFee.SaveToDBNew()
                Else
                    newFinFee.ObjStatus = 0
                    ' Format returns a string, and assigning it to the Decimal unit converts it
                    ' back. As a result, fAmoutTotal sums the values already rounded to four
                    ' places, and the last piece absorbs the rounding error.
                    unit = Format(amountList(i) / addAmout * addunit, "0.0000")

                    fAmoutTotal = fAmoutTotal + unit
                    newFinFee.Obj_Acc.TotalFeeAmount = amountList(i)
                    newFinFee.Obj_Acc.Unit = unit
                    newFinFee.Obj_Acc.ProfitID = accId
                    newFinFee.Obj_Acc.TotalTaxAmount = newFinFee.Obj_Acc.TotalFeeAmount / (newFinFee.Obj_Acc.TaxRateType / 1000)
                    newFinFee.Obj_Acc.TaxAmount = newFinFee.Obj_Acc.TotalFeeAmount - newFinFee.Obj_Acc.TotalTaxAmount
                    newFinFee.SaveToDB()
                End If

                '生成对账单费用明细
                If makechekNoteID(newAccId, newFinFee.Obj_Acc.AccountID, 0) = False Then
                    Return False
                End If

                If makechekNoteID(newAccId, newFinFee.Obj_Acc.AccountID, 1) = False Then
                    Return False
                End If

                ' The result is not checked. When the parent account has an invoice link, the
                ' piece gets one to the same invoice.
                makeInvPreID(newAccId, newFinFee.Obj_Acc.AccountID)

            Next
            Return True
        End If
    End Function

    '传入实费用ID，自动拆分成10万一笔，主要用于代理，空运费用可能有上百万甚至千万，
    '需要每十万一笔将20美元/千克的东西拆分开（为了分摊到分单上）
    Public Function SplitAccount(ByVal accId As Integer) As Boolean
        ' Splits an account of more than 100,000 into pieces of 100,000 plus one remainder piece.
        ' Unit is shared the same way as in SplitAcc, but rounded to two decimals instead of four.
        Dim newAccId As Integer = -1
        Dim cnt As Integer
        Dim lastAmd As Decimal
        If String.IsNullOrEmpty(accId) Then
            m_LastError = "未指定费用"
            Return False
        End If
        Dim newFinFee = New FinFee
        newFinFee.SetService(G_objService)
        '找到要拆分的费用
        If Not newFinFee.LoadFromDB(accId) Then
            m_LastError = "未指定费用"
            Return False
        Else

            newAccId = newFinFee.Obj_Acc.AccountID '找到了父费用

            If newFinFee.Obj_Acc.OverFeeAmount > 0 Then
                m_LastError = "操作错误，已经销账不允许拆分"
                Return False
            End If

            If newFinFee.Obj_Acc.OverFeeAmount > 0 Then
                m_LastError = "操作错误，已经销账不允许拆分！"
                Return False
            End If
            '判断是要拆分，只有拆开的费用大于十万以上才允许自动拆分
            If newFinFee.Obj_Acc.TotalFeeAmount <= 100000 Then
                m_LastError = "拆开的费用低于等于十万，不允许自动拆分！"
                Return False
            End If

            '开始拆分处理
            Dim addAmout As Decimal = newFinFee.Obj_Acc.TotalFeeAmount
            Dim addunit As Decimal = newFinFee.Obj_Acc.Unit
            ' cnt counts the full 100,000 blocks plus one for the remainder, while cnt2 counts
            ' only the full blocks. For example, 340,000 gives cnt 4, cnt2 3 and lastAmd 40,000.
            cnt = CType(Math.Truncate(newFinFee.Obj_Acc.TotalFeeAmount / 100000) + 1, Integer)
            Dim cnt2 As Integer = CType(Math.Truncate(newFinFee.Obj_Acc.TotalFeeAmount / 100000), Integer)

            Dim fAmoutTotal As Decimal = 0
            Dim unit As Decimal = -1

            '判断哪一笔分摊差额
            lastAmd = Val(newFinFee.Obj_Acc.TotalFeeAmount) - (cnt2 * 100000)
            ' For an exact multiple the remainder would be 0. The piece count therefore drops to
            ' cnt2, and the last piece becomes a full block.
            If lastAmd = 0 Then
                cnt = cnt2
                lastAmd = 100000
            End If

            ' Each pass except the last writes a 100,000 piece from the same object. The last pass
            ' reloads the parent and gets the remainder. For 250,000 with Unit 2,500: two pieces
            ' of 100,000 at unit 1000.00, then 50,000 at unit 2500 - 2000 = 500. For an exact
            ' multiple such as 300,000, cnt is 3 and the last pass gets 100,000.
            For i As Integer = 0 To cnt - 1
                unit = -1
                If i = cnt - 1 Then
                    '最后一笔多退少补
                    newFinFee.SetService(G_objService)
                    newFinFee.LoadFromDB(accId)
                    unit = addunit - fAmoutTotal
                    newFinFee.Obj_Acc.TotalFeeAmount = lastAmd
                    newFinFee.Obj_Acc.Unit = unit
                    newFinFee.Obj_Acc.ProfitID = accId
                    newFinFee.Obj_Acc.TotalTaxAmount = newFinFee.Obj_Acc.TotalFeeAmount / (newFinFee.Obj_Acc.TaxRateType / 1000)
                    newFinFee.Obj_Acc.TaxAmount = newFinFee.Obj_Acc.TotalFeeAmount - newFinFee.Obj_Acc.TotalTaxAmount
                    newFinFee.SaveToDBNew()
                Else
                    newFinFee.ObjStatus = 0

                    unit = Format((100000 / addAmout * addunit), "0.00")
                    '分摊差额
                    fAmoutTotal = fAmoutTotal + unit
                    newFinFee.Obj_Acc.TotalFeeAmount = 100000
                    newFinFee.Obj_Acc.Unit = unit
                    newFinFee.Obj_Acc.ProfitID = accId
                    newFinFee.Obj_Acc.TotalTaxAmount = newFinFee.Obj_Acc.TotalFeeAmount / (newFinFee.Obj_Acc.TaxRateType / 1000)
                    newFinFee.Obj_Acc.TaxAmount = newFinFee.Obj_Acc.TotalFeeAmount - newFinFee.Obj_Acc.TotalTaxAmount
                    newFinFee.SaveToDB()

                End If

                '生成对账单费用明细
                If makechekNoteID(newAccId, newFinFee.Obj_Acc.AccountID, 0) = False Then
                    Return False
                End If

                If makechekNoteID(newAccId, newFinFee.Obj_Acc.AccountID, 1) = False Then
                    Return False
                End If

                makeInvPreID(newAccId, newFinFee.Obj_Acc.AccountID)
            Next

            Return True

        End If
    End Function

    '2015.1.26 在进行费用拆分时，如果被拆分的费用已进预票（待开票），拆分后的费用也需要入预票
    Private Function makeInvPreID(lMyaccID As Integer, lmyNewaccID As Integer) As Boolean
        ' Copies the parent's invoice link to a new piece. If the parent account has any
        ' SvcAccInvReal row, a new row is saved that pairs the first row's InvoiceId with the new
        ' account ID, stamped with Now() and LG_GetParaStr(101).
        Dim strSQL As String
        Dim adoTemp As DataTable
        ' Equal IDs mean the piece is the parent row itself, which already has its own link.
        If (lMyaccID = lmyNewaccID) Then
            Return True
        End If


        strSQL = ""
        strSQL = strSQL & vbCrLf & "    select  SvcAccInvReal.InvoiceId from SvcAccInvReal"
        strSQL = strSQL & vbCrLf & "  where   AccountID='" & lMyaccID & "'"

        adoTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)


        ' A Nothing table returns False. An empty table returns True with nothing written.
        If Not adoTemp Is Nothing Then
            If adoTemp.Rows.Count > 0 Then
                Dim SVR = New SvcAccInvReal
                SVR.SetService(Me.G_objService)
                SVR.InvoiceId = Val(adoTemp.Rows(0)("InvoiceId").ToString())
                SVR.AccountId = lmyNewaccID
                SVR.MakingDate = Now()
                SVR.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                SVR.SaveToDB()
            End If
        Else
            Return False
        End If

        Return True
    End Function

    Public Function ChangecheckInvo(ByVal strChecknoteID As String, ByVal CreditDebitType As Integer, ByRef lInvoiceID As Integer) As Boolean
        ' Looks for the single invoice reached through the given check notes: via
        ' SvcAccount.InvoID when CreditDebitType is 0, otherwise via SvcAccInvReal.InvoiceId. It
        ' returns True with lInvoiceID -1 only when no invoice is linked. It returns False on a
        ' query failure, on more than one invoice, and also when exactly one invoice is found, in
        ' which case lInvoiceID holds its ID; callers must read lInvoiceID to tell these outcomes
        ' apart.
        Dim adoRecord As DataTable
        Dim strSQL As String
        ' The function-name assignment is the result only on the Nothing branch, which reaches End
        ' Function without a Return.
        ChangecheckInvo = True
        lInvoiceID = -1
        strChecknoteID = NormalizeIdList(strChecknoteID)
        If strChecknoteID Is Nothing Then
            m_LastError = "发票查询错误，请联系管理员！"
            Return False
        End If
        strSQL = ""
        If CreditDebitType = 0 Then
            ' distinct collapses several accounts on the same invoice into one row, so Rows.Count
            ' below counts invoices, not accounts.
            strSQL += "select  distinct  SvcAccount.InvoID InvoID"
        Else
            strSQL += "select  distinct SvcAccInvReal.InvoiceId InvoID"
        End If
        strSQL = strSQL & vbCrLf & " from  SvcCheckNote "
        strSQL = strSQL & vbCrLf & " inner join SvcCheckNoteDetail on SvcCheckNote.CheckNoteID=SvcCheckNoteDetail.CheckNoteID"
        If CreditDebitType = 0 Then
            strSQL = strSQL & "  inner join SvcAccount on SvcAccount.AccountID=SvcCheckNoteDetail.AccountID "
        Else
            strSQL = strSQL & vbCrLf & " inner join  SvcAccInvReal on SvcAccInvReal.AccountId=SvcCheckNoteDetail.AccountID"
        End If
        If CreditDebitType = 0 Then
            strSQL = strSQL & vbCrLf & "  where   SvcAccount.InvoID >0 and  SvcCheckNote.CheckNoteID in(" & strChecknoteID & ")"
        Else
            strSQL = strSQL & vbCrLf & "  where   SvcAccInvReal.InvoiceId >0 and  SvcCheckNote.CheckNoteID in(" & strChecknoteID & ")"
        End If

        adoRecord = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If adoRecord Is Nothing Then
            m_LastError = "发票查询错误，请联系管理员！"
            ChangecheckInvo = False
        Else
            If adoRecord.Rows.Count > 1 Then
                m_LastError = "所选对账单已经存在多个发票，不可跳转，请自行找寻相关发票！"
                Return False
            End If
            If adoRecord.Rows.Count = 0 Then
                Return True
            End If
            lInvoiceID = Val(adoRecord.Rows(0)("InvoID").ToString)
            Return False
        End If
    End Function


    Public Function DeleteInv(ByVal lMyInvoiceID As Integer) As Boolean
        ' Deletes an invoice only when it passes every status gate and none of its accounts is
        ' written off or on a real invoice. It then clears ProInvoceID on the linked accounts and
        ' removes the SvcAccInvReal links, the SvcInvoiceFee rows and the SvcInvoice row, in that
        ' order.
        Dim strSQLNew As String
        Dim adoRecord As DataTable
        Dim strSQLupdate As String
        If MyBase.LoadFromDB(lMyInvoiceID) = False Then
            m_LastError = "发票信息加载失败！"
            Return False
        End If
        '发票已传输
        If MyBase.TransFlag >= 1 Then
            m_LastError = "发票已传输,不可操作！"
            Return False
        End If
        '发票已审核
        If MyBase.FirstSHFlag = 1 Then
            m_LastError = "发票已审核,不可直接删除处理！"
            Return False
        End If
        '发票已拒绝
        If MyBase.RefFlag >= 1 Then
            m_LastError = "发票已拒绝,不可操作！"
            Return False
        End If
        '发票已提交
        If MyBase.ApplyFlag = 1 Then
            m_LastError = "发票已提交,不能直接删除处理！"
            Return False
        End If

        '发票已红冲
        If MyBase.RedFlag = 1 Then
            m_LastError = "发票已红冲，不可直接删除！"
            Return False
        End If

        Dim strSQLcheck As String
        ' OverFlag of 1 or more, or InvoID above 0, on any linked account blocks deletion. If the
        ' query returns Nothing, this gate is skipped.
        strSQLcheck = "select  SvcAccInvReal.AccountID from SvcAccount inner join SvcAccInvReal on SvcAccount.AccountID=SvcAccInvReal.AccountID where (OverFlag>=1 or InvoID>0 ) And SvcAccInvReal.InvoiceID =" & lMyInvoiceID
        Dim adoinv As DataTable
        adoinv = G_objService.DB_ExecSelectSQLTable(strSQLcheck, False)
        If adoinv Is Nothing = False Then
            If adoinv.Rows.Count > 0 Then
                m_LastError = "所选中单子包含已销账或已经转实票的费用，不允许删除，如数据问题，请联系管理员进行处理！"
                Return False
            End If
        End If

        ' This update finds the accounts by joining on SvcAccInvReal, so it has to run before
        ' those link rows are deleted below.
        strSQLupdate = "update SvcAccount set ProInvoceID=''from svcaccount  inner join SvcAccInvReal on SvcAccInvReal.AccountId=SvcAccount.AccountID where SvcAccInvReal.InvoiceID =" & lMyInvoiceID
        G_objService.DB_ExecUpdateSQL(strSQLupdate, False)

        strSQLNew = "Delete from  SvcAccInvReal where InvoiceID =" & lMyInvoiceID
        adoRecord = G_objService.DB_ExecSelectSQLTable(strSQLNew, False)

        Dim strSQLDeleteInvoiceFee As String
        strSQLDeleteInvoiceFee = "Delete from  SvcInvoiceFee where InvoiceID=" & lMyInvoiceID
        ' SvcInvoiceFee rows for the invoice are deleted before the SvcInvoice row itself.
        G_objService.DB_ExecUpdateSQL(strSQLDeleteInvoiceFee, False)

        strSQLDeleteInvoiceFee = " Delete from  SvcInvoice   where InvoiceID=" & lMyInvoiceID
        G_objService.DB_ExecUpdateSQL(strSQLDeleteInvoiceFee, False)
        Return True     '删除虚票
    End Function

    '传入预票ID 用于将预票转为正式 
    Public Sub MakeProInvo(ByVal strProInvID As String)
        ' For each listed invoice with InteriorInvoiceType 0, counts the linked accounts (Count)
        ' and those with InvoID above 0 (InvCount). It sets PrintFlag 1 when every account has
        ' InvoID above 0 and 2 when only some do, stamping PrintDate and PrintPersonNo. For
        ' example, 5 accounts with 3 on real invoices give PrintFlag 2, while an invoice with
        ' InvCount 0 is left untouched.
        Dim adoTemp As DataTable
        strProInvID = NormalizeIdList(strProInvID)
        ' A list with any non-numeric part makes the method do nothing, without setting
        ' m_LastError.
        If strProInvID Is Nothing Then
            Exit Sub
        End If

        Dim strSQL As String
        strSQL = ""
        strSQL = strSQL & vbCrLf & "       select  SvcInvoice.InvoiceID,count(SvcInvoice.InvoiceID) Count,sum(case when SvcAccount.InvoID>0 then 1 else 0 end) InvCount,sum(case when SvcAccount.InvoID>0 then 0 else 1 end)ProCount from SvcInvoice"
        strSQL = strSQL & vbCrLf & "  inner join SvcAccInvReal on SvcAccInvReal.InvoiceId=SvcInvoice.InvoiceID"
        strSQL = strSQL & vbCrLf & "  inner join SvcAccount on SvcAccount.AccountID=SvcAccInvReal.AccountId"
        strSQL = strSQL & vbCrLf & "          where InteriorInvoiceType = 0"
        strSQL = strSQL & vbCrLf & "   and  SvcAccInvReal.InvoiceId in(" & strProInvID & ")"
        strSQL = strSQL & vbCrLf & "    group by SvcInvoice.InvoiceID"

        adoTemp = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If adoTemp.Rows.Count > 0 Then
            For i As Integer = 0 To adoTemp.Rows.Count - 1
                If Val(adoTemp.Rows(i)("InvCount").ToString) > 0 Then
                    '费用都入了实票
                    If Val(adoTemp.Rows(i)("InvCount").ToString) = Val(adoTemp.Rows(i)("Count").ToString) Then
                        G_objService.DB_ExecUpdateSQL("UPdate SvcInvoice set PrintFlag=1,PrintDate='" & Now() & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "' where InvoiceID=" & Val(adoTemp.Rows(i)("InvoiceID").ToString), False)
                    Else ' 费用部分入了实票
                        G_objService.DB_ExecUpdateSQL("UPdate SvcInvoice set PrintFlag=2,PrintDate='" & Now() & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "' where InvoiceID=" & Val(adoTemp.Rows(i)("InvoiceID").ToString), False)
                    End If
                End If
            Next
        End If

    End Sub

    '将逗号分隔的ID串整理为数字列表，含非数字项时返回Nothing
    Private Function NormalizeIdList(ByVal strIDs As String) As String
        ' Each part is trimmed and must parse as a 64-bit integer in the invariant culture, with
        ' only a leading sign allowed. So "1,-2, 3" becomes "1,-2,3", while "1,,2", "1.5", "1;2"
        ' or an out-of-range number give Nothing. Leading zeros are dropped, turning "007" into
        ' "7", and duplicates are kept.
        If strIDs Is Nothing Then
            Return Nothing
        End If
        Dim ids As New List(Of String)
        For Each part As String In strIDs.Split(","c)
            Dim id As Long
            If Not Long.TryParse(part.Trim(), System.Globalization.NumberStyles.AllowLeadingSign, System.Globalization.CultureInfo.InvariantCulture, id) Then
                Return Nothing
            End If
            ' Rebuilding each item from the parsed value means that only digits and a minus sign
            ' reach the SQL text built by the callers.
            ids.Add(id.ToString(System.Globalization.CultureInfo.InvariantCulture))
        Next
        Return String.Join(",", ids)
    End Function


End Class
