' Builds the data for two ledger reports on the partial FunReport class, using DataTable rows and
' LINQ grouping. For the subject balance table, a recursive method groups pre-summed rows by
' item-number prefix, one level at a time. For each group it writes a subtotal row, then optional
' per-dimension detail rows, then indented child levels. For the subject detail report, the public
' entry calls a line builder. That builder queries opening balances and voucher entries in one
' UNION ALL and groups them by item, currency and whichever dimensions the caller switches on. It
' then computes opening balances and walks each group's months in order. Tables returned on this
' path have the 22 string columns defined by the structure method, and failures in the public
' entry yield that empty structure rather than an exception.
Imports System.Data.SqlClient
Imports CalvoBex

Partial Public Class FunReport

#Region "科目余额表"


    ''' <summary>
    ''' 递归【科目汇总表】所有的明细行记录
    ''' 
    ''' </summary>
    ''' <param name="dataSource_Result"></param>
    ''' <param name="dataSource"></param>
    ''' <param name="lStartLevel"></param>
    ''' <param name="lEndLevel"></param>
    ''' <param name="bIsExpand"></param>
    ''' <param name="strPrefix"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _GETReport_BMS_SubjectBalance_Line_Full(dataSource_Result As DataTable,
                                                             ByVal dataSource() As Object,
                                                             ByVal lStartLevel As Integer,
                                                             ByVal lEndLevel As Integer,
                                                             ByVal bIsExpand As Boolean,
                                                             ByVal strPrefix As String,
                                                             ByVal bForcedFolding As Boolean) As Boolean
        If dataSource_Result Is Nothing Then Return False
        ' An empty row set or an exhausted level range ends the branch normally with True, so the
        ' caller keeps going.
        If dataSource.Length = 0 Then Return True
        If lStartLevel > lEndLevel Then Return True

        ' The prefix length for the current level decides how coarse the grouping is. It is
        ' declared String but converts implicitly when Substring takes it. Every C_FinItemNo must
        ' be at least this long, or Substring throws.
        Dim strPrefixLen As String = GET_FinItemNoLen(lStartLevel)
        ' Groups by item-number prefix, currency and debit/credit flag, summing all twelve amounts
        ' and keeping the deepest hierarchy value seen. For example, with a prefix length of 4,
        ' rows 100101 and 100102 in the same currency and flag collapse into one group 1001.
        ' Ordering by prefix then currency puts the output rows in code order.
        Dim dataSource_ = From row In dataSource
                          Group By FinItemNo = CStr(row("C_FinItemNo")).Substring(0, strPrefixLen),
                                   Currency = CInt(row("C_Currency")),
                                   DebitCreditFlag = CInt(row("C_DebitCreditFlag"))
                                   Into Group,
                                   LastLevel = Max(CInt(row("C_FinItemHierarchy"))),
                                   Original_Debit_Begin = Sum(CDbl(row("C_Original_Debit_Begin"))),
                                   Original_Debit_Current = Sum(CDbl(row("C_Original_Debit_Current"))),
                                   Original_Debit_End = Sum(CDbl(row("C_Original_Debit_End"))),
                                   Original_Credit_Begin = Sum(CDbl(row("C_Original_Credit_Begin"))),
                                   Original_Credit_Current = Sum(CDbl(row("C_Original_Credit_Current"))),
                                   Original_Credit_End = Sum(CDbl(row("C_Original_Credit_End"))),
                                   Local_Debit_Begin = Sum(CDbl(row("C_Local_Debit_Begin"))),
                                   Local_Debit_Current = Sum(CDbl(row("C_Local_Debit_Current"))),
                                   Local_Debit_End = Sum(CDbl(row("C_Local_Debit_End"))),
                                   Local_Credit_Begin = Sum(CDbl(row("C_Local_Credit_Begin"))),
                                   Local_Credit_Current = Sum(CDbl(row("C_Local_Credit_Current"))),
                                   Local_Credit_End = Sum(CDbl(row("C_Local_Credit_End")))
                          Order By FinItemNo, Currency

        For Each dataItem In dataSource_
            ' Starts from the caller's end level on every group and is only narrowed below, so one
            ' group's clamp never affects its siblings.
            Dim LastLevel As Integer = lEndLevel

            Dim CurItemName As String = strPrefix

            ' The subtotal row is added before the detail rows and the recursion, which keeps each
            ' subtotal directly above its own content in table order.
            Dim newRow = dataSource_Result.NewRow
            dataSource_Result.Rows.Add(newRow)
            newRow("FinItemNo") = dataItem.FinItemNo
            newRow("Currency") = dataItem.Currency
            ' The name column receives only the indentation string built by the callers, e.g.
            ' empty at the first level and a bar plus full-width spaces below it.
            newRow("FinItemName") = CurItemName
            newRow("DebitCreditFlag") = dataItem.DebitCreditFlag
            newRow("Original_Debit_Begin") = dataItem.Original_Debit_Begin
            newRow("Original_Debit_Current") = dataItem.Original_Debit_Current
            newRow("Original_Debit_End") = dataItem.Original_Debit_End
            newRow("Original_Credit_Begin") = dataItem.Original_Credit_Begin
            newRow("Original_Credit_Current") = dataItem.Original_Credit_Current
            newRow("Original_Credit_End") = dataItem.Original_Credit_End
            newRow("Local_Debit_Begin") = dataItem.Local_Debit_Begin
            newRow("Local_Debit_Current") = dataItem.Local_Debit_Current
            newRow("Local_Debit_End") = dataItem.Local_Debit_End
            newRow("Local_Credit_Begin") = dataItem.Local_Credit_Begin
            newRow("Local_Credit_Current") = dataItem.Local_Credit_Current
            newRow("Local_Credit_End") = dataItem.Local_Credit_End

            ' Clamps LastLevel to the smaller of the caller's bound and the level derived from
            ' this group's deepest hierarchy. For example, with lEndLevel 4 and a derived level of
            ' 2, this group's recursion stops at level 2.
            Dim lFinItemLevel As Integer = GET_FinItemLevel(dataItem.LastLevel)
            If LastLevel > lFinItemLevel Then
                LastLevel = lFinItemLevel
            End If

            Dim iFlag As Integer = 0
            ' Detail rows are written only when folding is not forced and either expansion is on
            ' or this is the group's final level. Forced folding overrides both. For example, with
            ' bIsExpand False, level 1 of 3 gives 0, while the level-3 call gives 1.
            If (bIsExpand = False AndAlso lStartLevel <> LastLevel) OrElse bForcedFolding = True Then
                iFlag = 0
            Else
                iFlag = 1
            End If

            '第一级展示所有
            If iFlag = 1 Then
                ' Splits this group's rows by the six voucher dimensions and sums the amounts per
                ' combination. CInt on C_VouProject throws for values that cannot convert, such as
                ' DBNull.
                For Each item_tr In (From row In dataItem.Group
                                     Group By VouDepartment = row("C_VouDepartment").ToString,
                                              VouSession = row("C_VouSession").ToString,
                                              VouUser = row("C_VouUser").ToString,
                                              VouCostObject = row("C_VouCostObject").ToString,
                                              VouObject = row("C_VouObject").ToString,
                                              VouProject = CInt(row("C_VouProject"))
                                              Into Original_Debit_Begin = Sum(CDbl(row("C_Original_Debit_Begin"))),
                                              Original_Debit_Current = Sum(CDbl(row("C_Original_Debit_Current"))),
                                              Original_Debit_End = Sum(CDbl(row("C_Original_Debit_End"))),
                                              Original_Credit_Begin = Sum(CDbl(row("C_Original_Credit_Begin"))),
                                              Original_Credit_Current = Sum(CDbl(row("C_Original_Credit_Current"))),
                                              Original_Credit_End = Sum(CDbl(row("C_Original_Credit_End"))),
                                              Local_Debit_Begin = Sum(CDbl(row("C_Local_Debit_Begin"))),
                                              Local_Debit_Current = Sum(CDbl(row("C_Local_Debit_Current"))),
                                              Local_Debit_End = Sum(CDbl(row("C_Local_Debit_End"))),
                                              Local_Credit_Begin = Sum(CDbl(row("C_Local_Credit_Begin"))),
                                              Local_Credit_Current = Sum(CDbl(row("C_Local_Credit_Current"))),
                                              Local_Credit_End = Sum(CDbl(row("C_Local_Credit_End"))))


                    ' Each dimension combination becomes its own row after the subtotal, repeating
                    ' the subtotal's item number, currency and indentation.
                    newRow = dataSource_Result.NewRow
                    dataSource_Result.Rows.Add(newRow)
                    newRow("FinItemNo") = dataItem.FinItemNo
                    newRow("Currency") = dataItem.Currency
                    newRow("FinItemName") = CurItemName
                    ' Detail rows get -1 only at the final level when that level comes from the
                    ' item itself rather than from the lEndLevel clamp. Otherwise they copy the
                    ' group's flag, so -1 separates true leaf detail rows from truncated ones.
                    newRow("DebitCreditFlag") = If(lStartLevel = LastLevel, If(LastLevel = lFinItemLevel, -1, dataItem.DebitCreditFlag), dataItem.DebitCreditFlag)


                    newRow("Original_Debit_Begin") = item_tr.Original_Debit_Begin
                    newRow("Original_Debit_Current") = item_tr.Original_Debit_Current
                    newRow("Original_Debit_End") = item_tr.Original_Debit_End
                    newRow("Original_Credit_Begin") = item_tr.Original_Credit_Begin
                    newRow("Original_Credit_Current") = item_tr.Original_Credit_Current
                    newRow("Original_Credit_End") = item_tr.Original_Credit_End
                    newRow("Local_Debit_Begin") = item_tr.Local_Debit_Begin
                    newRow("Local_Debit_Current") = item_tr.Local_Debit_Current
                    newRow("Local_Debit_End") = item_tr.Local_Debit_End
                    newRow("Local_Credit_Begin") = item_tr.Local_Credit_Begin
                    newRow("Local_Credit_Current") = item_tr.Local_Credit_Current
                    newRow("Local_Credit_End") = item_tr.Local_Credit_End

                    ' Only detail rows carry dimension values; subtotal rows leave these columns
                    ' at the table's defaults.
                    newRow("VouDepartment") = item_tr.VouDepartment
                    newRow("VouSession") = item_tr.VouSession
                    newRow("VouUser") = item_tr.VouUser
                    newRow("VouCostObject") = item_tr.VouCostObject
                    newRow("VouObject") = item_tr.VouObject
                    newRow("VouProject") = item_tr.VouProject

                Next
            End If

            ' Recurses only while levels remain. The children see just this group's rows, so their
            ' totals add up to this subtotal.
            If Not lStartLevel = LastLevel Then
                If CurItemName = "" Then
                    CurItemName = "|　　"
                Else
                    CurItemName += "　　"
                End If

                ' Passes this group's clamped LastLevel as the new end bound, so descendants never
                ' go deeper than this group allows.
                If Not _GETReport_BMS_SubjectBalance_Line_Full(dataSource_Result,
                                                      dataItem.Group.ToArray,
                                                      lStartLevel + 1,
                                                      LastLevel,
                                                      bIsExpand,
                                                      CurItemName,
                                                      bForcedFolding) Then Return False
            End If

        Next
        ' Reached only when every group and every nested call succeeded.
        Return True
    End Function





    ''' <summary>
    ''' 获取报表数据-【科目余额表】;
    ''' (分录表)+(累计统计)
    ''' (期初余额表)
    ''' </summary>
    ''' <param name="strAttSQL_Before"></param>
    ''' <param name="strAttSQL_Current"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _GETReport_BMS_DataBasic_SubjectDetail(ByVal strAttSQL_Before As String,
                                                            ByVal strAttSQL_Current As String) As DataTable
        ' Both halves of the UNION ALL must list the same number of columns in the same order. The
        ' result takes its column names from the first SELECT, so any new column goes into both
        ' halves at the same position.
        Dim strSQL As String = ""
        '查期初分录信息
        strSQL += vbNewLine & "Select"
        strSQL += vbNewLine & vbTab & "1 As BeginFlag"
        ' Opening rows build YM from the close year and month fields. Only voucher rows are
        ' grouped by YM later, so this format never affects month grouping.
        strSQL += vbNewLine & vbTab & ",RTRIM(CloseYear) + '-' + RTRIM(CloseMonth) As YM"
        strSQL += vbNewLine & vbTab & ",CloseFinItem As FinItemNo"
        strSQL += vbNewLine & "    ,CloseCurrency As Currency"
        strSQL += vbNewLine & "    ,CloseDepartment As VouDepartment"
        strSQL += vbNewLine & "    ,CloseSession As VouSession"
        strSQL += vbNewLine & "    ,CloseUser As VouUser"
        strSQL += vbNewLine & "    ,CloseCostCenter As VouCostObject"
        strSQL += vbNewLine & "    ,CloseObject As VouObject"
        strSQL += vbNewLine & "    ,FinItemProjectType As VouProject"
        ' CloseFinItemDRType 0 sends the amount to the debit columns and 1 to the credit columns;
        ' any other value gives 0 on both sides. For example, CloseInitOrgAmt 800 with type 1
        ' yields Original_Debit 0 and Original_Credit 800.
        strSQL += vbNewLine & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END AS Original_Debit"
        strSQL += vbNewLine & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitOrgAmt Else 0 END AS Original_Credit"
        strSQL += vbNewLine & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 0 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END As Local_Debit"
        strSQL += vbNewLine & "    ,CASE FinMonthlyCloseDetail.CloseFinItemDRType WHEN 1 THEN FinMonthlyCloseDetail.CloseInitAmt Else 0 END AS Local_Credit "
        ' Opening rows have no voucher, so these fields are filled with empty strings and -1,
        ' keeping the column list aligned with the voucher half.
        strSQL += vbNewLine & "    ,'' As VoucherDate"
        strSQL += vbNewLine & "    ,'' As VoucherCode"
        strSQL += vbNewLine & "    ,'' As VoucherNote"
        strSQL += vbNewLine & "    ,'' As VouExchRate"
        strSQL += vbNewLine & "    ,-1 As VouFeeCDType"
        strSQL += vbNewLine & "    ,MTFinItem.FinItemCDType"
        strSQL += vbNewLine & "    ,MTFinItem.FinItemType"
        strSQL += vbNewLine & "    ,MTFinItem.DebitCreditFlag"
        strSQL += vbNewLine & "From"
        strSQL += vbNewLine & vbTab & "FinMonthlyCloseDetail Inner Join MTFinItem"
        strSQL += vbNewLine & vbTab & "On FinMonthlyCloseDetail.CloseFinItem = MTFinItem.FinItemNo"
        strSQL += vbNewLine & "Where "
        strSQL += vbNewLine & vbTab & "1 = 1 "
        ' strAttSQL_Before is applied only to the opening-balance half. The 1 = 1 gives the Where
        ' a condition even when no filter is added.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL_Before)
        strSQL += vbNewLine & vbTab & ""
        '查发生额信息
        strSQL += vbNewLine & "Union All"
        strSQL += vbNewLine & "Select"
        ' BeginFlag 0 marks voucher-entry rows.
        strSQL += vbNewLine & vbTab & "0 As BeginFlag"
        strSQL += vbNewLine & vbTab & ",CONVERT(varchar(7),FinVoucher.VoucherDate,120) As YM"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.FinFeeTypeNo As FinItemNo"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.CurrencyType As Currency"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouDepartmentNo As VouDepartment"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouSessionNo As VouSession"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouUserNo As VouUser"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouCostCenterNo As VouCostObject"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouObjectNo As VouObject"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.FinItemProjectType As VouProject"
        ' Original amounts are split by CreditDebitType as in the opening half, while local
        ' amounts come directly from the voucher's own debit and credit fee fields.
        strSQL += vbNewLine & vbTab & ",CASE FinVoucherFee.CreditDebitType WHEN 0 THEN FinVoucherFee.FeeAmount Else 0 END AS Original_Debit"
        strSQL += vbNewLine & vbTab & ",CASE FinVoucherFee.CreditDebitType WHEN 1 THEN FinVoucherFee.FeeAmount Else 0 END AS Original_Credit"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouDebitFee As Local_Debit"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.VouCreditFee AS Local_Credit"
        ' ISNULL turns a missing date or exchange rate into an empty string, matching the opening
        ' half's placeholders.
        strSQL += vbNewLine & vbTab & ",ISNULL(CONVERT(varchar(10),FinVoucher.VoucherDate,120),'') As VoucherDate"
        strSQL += vbNewLine & vbTab & ",FinVoucher.VoucherCode"
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.FeeNote"
        strSQL += vbNewLine & vbTab & ",ISNULL(CAST(FinVoucherFee.VouExchRate As varchar),'') As VouExchRate"
        ' In the combined result this value appears under the first half's column name,
        ' VouFeeCDType.
        strSQL += vbNewLine & vbTab & ",FinVoucherFee.CreditDebitType As VovFeeCDType"
        strSQL += vbNewLine & vbTab & ",MTFinItem.FinItemCDType"
        strSQL += vbNewLine & vbTab & ",MTFinItem.FinItemType"
        strSQL += vbNewLine & "    ,MTFinItem.DebitCreditFlag"
        strSQL += vbNewLine & "From"
        strSQL += vbNewLine & vbTab & "FinVoucherFee INNER JOIN FinVoucher"
        strSQL += vbNewLine & vbTab & "On FinVoucherFee.VoucherID = FinVoucher.VoucherID"
        strSQL += vbNewLine & vbTab & "Inner Join MTFinItem"
        strSQL += vbNewLine & vbTab & "On FinVoucherFee.FinFeeTypeNo = MTFinItem.FinItemNo"
        strSQL += vbNewLine & "Where "
        strSQL += vbNewLine & vbTab & "1 = 1 "
        ' strAttSQL_Current is applied only to the voucher half.
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL_Current)
        Return G_objService.DB_ExecSelectSQLTable(strSQL, False)
    End Function


    ''' <summary>
    ''' 构造【科目余额表】数据结构 
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _GETReport_BMS_ShowDataStructure_SubjectDetail() As DataTable
        ' Every column is a String defaulting to "". Numeric values assigned later are therefore
        ' stored as text, and columns never set read as "" rather than DBNull.
        Dim dataSource As New DataTable()
        ' Upper bound 21 gives 22 slots. Adding a column means enlarging this array and assigning
        ' the next index.
        Dim dataColumn(21) As DataColumn
        Dim dataColumn_FinItemNo As DataColumn = Nothing
        Dim dataColumn_Currency As DataColumn = Nothing
        Dim dataColumn_VouDepartment As DataColumn = Nothing
        Dim dataColumn_VouSession As DataColumn = Nothing
        Dim dataColumn_VouUser As DataColumn = Nothing
        Dim dataColumn_VouCostObject As DataColumn = Nothing
        Dim dataColumn_VouObject As DataColumn = Nothing
        Dim dataColumn_VouProject As DataColumn = Nothing
        Dim dataColumn_Original_Debit As DataColumn = Nothing
        Dim dataColumn_Original_Credit As DataColumn = Nothing
        Dim dataColumn_Local_Debit As DataColumn = Nothing
        Dim dataColumn_Local_Credit As DataColumn = Nothing
        Dim dataColumn_Original_Debit_Balance As DataColumn = Nothing
        Dim dataColumn_Original_Credit_Balance As DataColumn = Nothing
        Dim dataColumn_Local_Debit_Balance As DataColumn = Nothing
        Dim dataColumn_Local_Credit_Balance As DataColumn = Nothing
        Dim dataColumn_VoucherDate As DataColumn = Nothing
        Dim dataColumn_VoucherCode As DataColumn = Nothing
        Dim dataColumn_VoucherNote As DataColumn = Nothing
        Dim dataColumn_VouExchRate As DataColumn = Nothing
        Dim dataColumn_FinItemName_Opposite As DataColumn = Nothing
        Dim dataColumn_VouFeeCDType As DataColumn = Nothing


        dataColumn_FinItemNo = New DataColumn()
        dataColumn_FinItemNo.ColumnName = "FinItemNo"
        dataColumn_FinItemNo.DataType = GetType(String)
        dataColumn_FinItemNo.DefaultValue = ""
        dataColumn(0) = dataColumn_FinItemNo

        dataColumn_Currency = New DataColumn()
        dataColumn_Currency.ColumnName = "Currency"
        dataColumn_Currency.DataType = GetType(String)
        dataColumn_Currency.DefaultValue = ""
        dataColumn(1) = dataColumn_Currency

        dataColumn_VouDepartment = New DataColumn()
        dataColumn_VouDepartment.ColumnName = "VouDepartment"
        dataColumn_VouDepartment.DataType = GetType(String)
        dataColumn_VouDepartment.DefaultValue = ""
        dataColumn(2) = dataColumn_VouDepartment

        dataColumn_VouSession = New DataColumn()
        dataColumn_VouSession.ColumnName = "VouSession"
        dataColumn_VouSession.DataType = GetType(String)
        dataColumn_VouSession.DefaultValue = ""
        dataColumn(3) = dataColumn_VouSession

        dataColumn_VouUser = New DataColumn()
        dataColumn_VouUser.ColumnName = "VouUser"
        dataColumn_VouUser.DataType = GetType(String)
        dataColumn_VouUser.DefaultValue = ""
        dataColumn(4) = dataColumn_VouUser

        dataColumn_VouCostObject = New DataColumn()
        dataColumn_VouCostObject.ColumnName = "VouCostObject"
        dataColumn_VouCostObject.DataType = GetType(String)
        dataColumn_VouCostObject.DefaultValue = ""
        dataColumn(5) = dataColumn_VouCostObject

        dataColumn_VouObject = New DataColumn()
        dataColumn_VouObject.ColumnName = "VouObject"
        dataColumn_VouObject.DataType = GetType(String)
        dataColumn_VouObject.DefaultValue = ""
        dataColumn(6) = dataColumn_VouObject

        dataColumn_VouProject = New DataColumn()
        dataColumn_VouProject.ColumnName = "VouProject"
        dataColumn_VouProject.DataType = GetType(String)
        dataColumn_VouProject.DefaultValue = ""
        dataColumn(7) = dataColumn_VouProject

        dataColumn_Original_Debit = New DataColumn()
        dataColumn_Original_Debit.ColumnName = "Original_Debit"
        dataColumn_Original_Debit.DataType = GetType(String)
        dataColumn_Original_Debit.DefaultValue = ""
        dataColumn(8) = dataColumn_Original_Debit

        dataColumn_Original_Credit = New DataColumn()
        dataColumn_Original_Credit.ColumnName = "Original_Credit"
        dataColumn_Original_Credit.DataType = GetType(String)
        dataColumn_Original_Credit.DefaultValue = ""
        dataColumn(9) = dataColumn_Original_Credit

        dataColumn_Local_Debit = New DataColumn()
        dataColumn_Local_Debit.ColumnName = "Local_Debit"
        dataColumn_Local_Debit.DataType = GetType(String)
        dataColumn_Local_Debit.DefaultValue = ""
        dataColumn(10) = dataColumn_Local_Debit

        dataColumn_Local_Credit = New DataColumn()
        dataColumn_Local_Credit.ColumnName = "Local_Credit"
        dataColumn_Local_Credit.DataType = GetType(String)
        dataColumn_Local_Credit.DefaultValue = ""
        dataColumn(11) = dataColumn_Local_Credit

        dataColumn_Original_Debit_Balance = New DataColumn()
        dataColumn_Original_Debit_Balance.ColumnName = "Original_Debit_Balance"
        dataColumn_Original_Debit_Balance.DataType = GetType(String)
        dataColumn_Original_Debit_Balance.DefaultValue = ""
        dataColumn(12) = dataColumn_Original_Debit_Balance

        dataColumn_Original_Credit_Balance = New DataColumn()
        dataColumn_Original_Credit_Balance.ColumnName = "Original_Credit_Balance"
        dataColumn_Original_Credit_Balance.DataType = GetType(String)
        dataColumn_Original_Credit_Balance.DefaultValue = ""
        dataColumn(13) = dataColumn_Original_Credit_Balance

        dataColumn_Local_Debit_Balance = New DataColumn()
        dataColumn_Local_Debit_Balance.ColumnName = "Local_Debit_Balance"
        dataColumn_Local_Debit_Balance.DataType = GetType(String)
        dataColumn_Local_Debit_Balance.DefaultValue = ""
        dataColumn(14) = dataColumn_Local_Debit_Balance

        dataColumn_Local_Credit_Balance = New DataColumn()
        dataColumn_Local_Credit_Balance.ColumnName = "Local_Credit_Balance"
        dataColumn_Local_Credit_Balance.DataType = GetType(String)
        dataColumn_Local_Credit_Balance.DefaultValue = ""
        dataColumn(15) = dataColumn_Local_Credit_Balance

        dataColumn_VoucherDate = New DataColumn()
        dataColumn_VoucherDate.ColumnName = "VoucherDate"
        dataColumn_VoucherDate.DataType = GetType(String)
        dataColumn_VoucherDate.DefaultValue = ""
        dataColumn(16) = dataColumn_VoucherDate

        dataColumn_VoucherCode = New DataColumn()
        dataColumn_VoucherCode.ColumnName = "VoucherCode"
        dataColumn_VoucherCode.DataType = GetType(String)
        dataColumn_VoucherCode.DefaultValue = ""
        dataColumn(17) = dataColumn_VoucherCode

        dataColumn_VoucherNote = New DataColumn()
        dataColumn_VoucherNote.ColumnName = "VoucherNote"
        dataColumn_VoucherNote.DataType = GetType(String)
        dataColumn_VoucherNote.DefaultValue = ""
        dataColumn(18) = dataColumn_VoucherNote

        dataColumn_VouExchRate = New DataColumn()
        dataColumn_VouExchRate.ColumnName = "VouExchRate"
        dataColumn_VouExchRate.DataType = GetType(String)
        dataColumn_VouExchRate.DefaultValue = ""
        dataColumn(19) = dataColumn_VouExchRate

        dataColumn_FinItemName_Opposite = New DataColumn()
        dataColumn_FinItemName_Opposite.ColumnName = "FinItemName_Opposite"
        dataColumn_FinItemName_Opposite.DataType = GetType(String)
        dataColumn_FinItemName_Opposite.DefaultValue = ""
        dataColumn(20) = dataColumn_FinItemName_Opposite

        dataColumn_VouFeeCDType = New DataColumn()
        dataColumn_VouFeeCDType.ColumnName = "VouFeeCDType"
        dataColumn_VouFeeCDType.DataType = GetType(String)
        dataColumn_VouFeeCDType.DefaultValue = ""
        dataColumn(21) = dataColumn_VouFeeCDType

        ' Columns are added in array index order, which fixes the column order of every table
        ' built here.
        dataSource.Columns.AddRange(dataColumn)

        dataSource.AcceptChanges()

        ' A fresh, empty table is returned on each call. It serves as the report result, as both
        ' intermediate tables, and as the error fallback.
        Return dataSource
    End Function

    ''' <summary>
    ''' 获取报表数据-【科目余额表】
    ''' </summary>
    ''' <param name="strAttSQL_Before"></param>
    ''' <param name="strAttSQL_Current"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GETReport_BMS_SubjectDetail(ByVal strAttSQL_Before As String,
                                                 ByVal strAttSQL_Current As String,
                                                 ByVal bIsForeignCurrency As Boolean,
                                                 ByVal bIsVouDepartment As Boolean,
                                                 ByVal bIsVouSession As Boolean,
                                                 ByVal bIsVouUser As Boolean,
                                                 ByVal bIsVouCostObject As Boolean,
                                                 ByVal bIsVouObject As Boolean,
                                                 ByVal bIsVouProject As Boolean) As DataTable
        Dim dataSource As DataTable
        Try
            ' All work is delegated to the line builder; this wrapper only adds the error
            ' handling.
            dataSource = _GETReport_BMS_SubjectDetail_Line(strAttSQL_Before,
                                                strAttSQL_Current,
                                                bIsForeignCurrency,
                                                bIsVouDepartment,
                                                bIsVouSession,
                                                bIsVouUser,
                                                bIsVouCostObject,
                                                bIsVouObject,
                                                bIsVouProject)
        Catch ex As Exception
            ' Any exception is logged under this method's name. The caller then receives the empty
            ' 22-column structure instead of the exception.
            G_objService.Sys_WriteDebug("GETReport_BMS_SubjectDetail", ex.Message)
            dataSource = _GETReport_BMS_ShowDataStructure_SubjectDetail()
        End Try
        Return dataSource
    End Function

    ''' <summary>
    ''' 获取报表数据-【科目余额表】
    ''' </summary>
    ''' <param name="strAttSQL_Before"></param>
    ''' <param name="strAttSQL_Current"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function _GETReport_BMS_SubjectDetail_Line(ByVal strAttSQL_Before As String,
                                                 ByVal strAttSQL_Current As String,
                                                 ByVal bIsForeignCurrency As Boolean,
                                                 ByVal bIsVouDepartment As Boolean,
                                                 ByVal bIsVouSession As Boolean,
                                                 ByVal bIsVouUser As Boolean,
                                                 ByVal bIsVouCostObject As Boolean,
                                                 ByVal bIsVouObject As Boolean,
                                                 ByVal bIsVouProject As Boolean) As DataTable
        '构造表结构
        Dim dataSource As DataTable = _GETReport_BMS_ShowDataStructure_SubjectDetail()

        '查询数据源
        Dim dataSource_Data = _GETReport_BMS_DataBasic_SubjectDetail(strAttSQL_Before, strAttSQL_Current)

        ' A Nothing result means the query failed. This is logged, and the empty structure is
        ' returned.
        If dataSource_Data Is Nothing Then
            G_objService.Sys_WriteDebug("读取科目明细行数据(分录表)异常", "")
            Return dataSource
        End If

        ' No matching opening or voucher rows simply yields an empty report.
        If dataSource_Data.Rows.Count = 0 Then
            Return dataSource
        End If

        ' Two working tables share the report's columns. The balance table collects the output
        ' rows, while dataSource_Bef exists only so each accumulated row has those columns.
        Dim dataSource_Bef_Balance As DataTable = _GETReport_BMS_ShowDataStructure_SubjectDetail()
        Dim dataSource_Bef As DataTable = _GETReport_BMS_ShowDataStructure_SubjectDetail()

        ' Each switch that is off collapses its key to "" or 0, merging those rows. For example,
        ' with bIsVouDepartment False, all departments of one item share a group; with
        ' bIsForeignCurrency False, all currencies merge under 0. CDbl on the two flags throws for
        ' DBNull.
        Dim data_Group = From row As DataRow In DirectCast(dataSource_Data.Rows, IEnumerable)
                         Group By FinItemNo = row("FinItemNo").ToString,
                                  Currency = If(bIsForeignCurrency, Val(row("Currency").ToString), 0),
                                  DebitCreditFliag = CDbl(row("DebitCreditFlag")),
                                  FinItemCDType = CDbl(row("FinItemCDType")),
                                  VouDepartment = If(bIsVouDepartment, row("VouDepartment").ToString, ""),
                                  VouSession = If(bIsVouSession, row("VouSession").ToString, ""),
                                  VouUser = If(bIsVouUser, row("VouUser").ToString, ""),
                                  VouCostObject = If(bIsVouCostObject, row("VouCostObject").ToString, ""),
                                  VouObject = If(bIsVouObject, row("VouObject").ToString, ""),
                                  VouProject = If(bIsVouProject, Val(row("VouProject").ToString), 0)
                                  Into Group
                         Order By FinItemNo


        For Each dataItem In data_Group
            ' One accumulated row per group, labelled in its date column. It carries the item and
            ' currency but none of the dimension values.
            Dim newROW_Bef = dataSource_Bef.NewRow
            Dim newROW_Bef_Balance As DataRow = Nothing
            dataSource_Bef.Rows.Add(newROW_Bef)
            newROW_Bef("VoucherDate") = "累计"
            newROW_Bef("FinItemNo") = dataItem.FinItemNo
            newROW_Bef("Currency") = dataItem.Currency
            ' Selects the opening-balance rows of this group. Count enumerates them once to decide
            ' whether an opening row is written.
            Dim dataGroup_Original_Js = dataItem.Group.Where(Function(row) row("BeginFlag") = 1)
            ' Without opening rows, no opening-statistics row is created, and the accumulated row
            ' keeps "" in all its amount and balance columns.
            If dataGroup_Original_Js.Count > 0 Then
                newROW_Bef_Balance = dataSource_Bef_Balance.NewRow
                dataSource_Bef_Balance.Rows.Add(newROW_Bef_Balance)
                newROW_Bef_Balance("VoucherDate") = "期初统计"
                newROW_Bef_Balance("FinItemNo") = dataItem.FinItemNo
                newROW_Bef_Balance("Currency") = dataItem.Currency
                newROW_Bef_Balance("VouDepartment") = dataItem.VouDepartment
                newROW_Bef_Balance("VouSession") = dataItem.VouSession
                newROW_Bef_Balance("VouUser") = dataItem.VouUser
                newROW_Bef_Balance("VouCostObject") = dataItem.VouCostObject
                newROW_Bef_Balance("VouObject") = dataItem.VouObject
                newROW_Bef_Balance("VouProject") = dataItem.VouProject

                ' Sums the four amounts over this group's opening rows in one Aggregate pass.
                Dim data_Original_Js = Aggregate row In dataGroup_Original_Js
                                       Into Original_Debit = Sum(CDbl(row("Original_Debit"))),
                                            Original_Credit = Sum(CDbl(row("Original_Credit"))),
                                            Local_Debit = Sum(CDbl(row("Local_Debit"))),
                                            Local_Credit = Sum(CDbl(row("Local_Credit")))
                newROW_Bef_Balance("Original_Debit") = data_Original_Js.Original_Debit
                newROW_Bef_Balance("Original_Credit") = data_Original_Js.Original_Credit
                newROW_Bef_Balance("Local_Debit") = data_Original_Js.Local_Debit
                newROW_Bef_Balance("Local_Credit") = data_Original_Js.Local_Credit

                ' With DebitCreditFlag 1, the balance side is fixed by FinItemCDType: 0 gives
                ' debit minus credit on the debit side, 1 gives credit minus debit on the credit
                ' side, and the other side is 0. The result may be negative, e.g. debit 500,
                ' credit 200, type 1 gives a credit balance of -300.
                If dataItem.DebitCreditFliag = 1 Then
                    newROW_Bef_Balance("Original_Debit_Balance") = If(dataItem.FinItemCDType = 0, data_Original_Js.Original_Debit - data_Original_Js.Original_Credit, 0)
                    newROW_Bef_Balance("Original_Credit_Balance") = If(dataItem.FinItemCDType = 1, data_Original_Js.Original_Credit - data_Original_Js.Original_Debit, 0)

                    newROW_Bef_Balance("Local_Debit_Balance") = If(dataItem.FinItemCDType = 0, data_Original_Js.Local_Debit - data_Original_Js.Local_Credit, 0)
                    newROW_Bef_Balance("Local_Credit_Balance") = If(dataItem.FinItemCDType = 1, data_Original_Js.Local_Credit - data_Original_Js.Local_Debit, 0)

                Else
                    ' Otherwise the balance goes to whichever side is larger, as an absolute
                    ' difference. For example, debit 500 and credit 200 give a debit balance of
                    ' 300 and a credit balance of 0; equal sides give 0 on both.
                    newROW_Bef_Balance("Original_Debit_Balance") = If(data_Original_Js.Original_Debit > data_Original_Js.Original_Credit, Math.Abs(data_Original_Js.Original_Debit - data_Original_Js.Original_Credit), 0)
                    newROW_Bef_Balance("Original_Credit_Balance") = If(data_Original_Js.Original_Debit < data_Original_Js.Original_Credit, Math.Abs(data_Original_Js.Original_Debit - data_Original_Js.Original_Credit), 0)

                    newROW_Bef_Balance("Local_Debit_Balance") = If(data_Original_Js.Local_Debit > data_Original_Js.Local_Credit, Math.Abs(data_Original_Js.Local_Debit - data_Original_Js.Local_Credit), 0)
                    newROW_Bef_Balance("Local_Credit_Balance") = If(data_Original_Js.Local_Debit < data_Original_Js.Local_Credit, Math.Abs(data_Original_Js.Local_Debit - data_Original_Js.Local_Credit), 0)
                End If

                ' The accumulated row starts from the opening figures and balances, so later
                ' months begin from the opening position.
                newROW_Bef("Original_Debit") = data_Original_Js.Original_Debit
                newROW_Bef("Original_Credit") = data_Original_Js.Original_Credit
                newROW_Bef("Local_Debit") = data_Original_Js.Local_Debit
                newROW_Bef("Local_Credit") = data_Original_Js.Local_Credit
                newROW_Bef("Original_Debit_Balance") = newROW_Bef_Balance("Original_Debit_Balance")
                newROW_Bef("Original_Credit_Balance") = newROW_Bef_Balance("Original_Credit_Balance")
                newROW_Bef("Local_Debit_Balance") = newROW_Bef_Balance("Local_Debit_Balance")
                newROW_Bef("Local_Credit_Balance") = newROW_Bef_Balance("Local_Credit_Balance")
            End If

            ' Takes only voucher rows, grouped per yyyy-mm and in ascending month order, so months
            ' are processed chronologically.
            Dim data_Day = From row In dataItem.Group
                           Where row("BeginFlag") = 0
                           Group By YM = row("YM").ToString
                           Into Group
                           Order By YM

            For Each dataItem_Day In data_Day
                ' Each month's rows go to _GETReport_BMS_SubjectDetail_Line_Full together with the
                ' output table and the group's accumulated row.
                _GETReport_BMS_SubjectDetail_Line_Full(dataSource_Bef_Balance,
                                                       newROW_Bef,
                                                       dataItem_Day.Group.ToArray)
                ' ImportRow appends a copy of the accumulated row's values as they stand after
                ' that month's call, one per month. Later changes to newROW_Bef do not alter rows
                ' already appended.
                dataSource_Bef_Balance.ImportRow(newROW_Bef)
            Next
        Next
        ' The helper table is dropped here; only copies of its rows survive, in the balance table.
        dataSource_Bef = Nothing

        ' dataSource is still the empty structure at this point, so the returned rows are whatever
        ' _GETReport_BMS_MatchMT_SubjectDetail places into it from the collected balance rows.
        _GETReport_BMS_MatchMT_SubjectDetail(dataSource, dataSource_Bef_Balance)

        Return dataSource
    End Function

#End Region


End Class
