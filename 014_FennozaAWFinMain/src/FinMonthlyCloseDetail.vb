' Builds month-end close rows for accounting items from sums over voucher fee lines, on top of the
' inherited detail record. FinMonthlyClose rebuilds one period in three SQL passes, saving each
' row through this instance as soon as it is filled. FinMonthlyClosenewchange joins this month's
' posted voucher groups with the previous month's close rows in memory and collects new objects in
' a list. It then deletes the period's stored rows and inserts the whole list in one batch.
' FinMonthlyClosenew updates the current period's rows with this month's movements and closing
' amounts, and inserts next-period opening rows in one batch, using GetExchRate for currency
' rates. All database work goes through G_objService, and ErrorMessage keeps the text of a failed
' batch insert.
Imports System.Text
Imports CalvoBex
Imports LanleTec
''' <summary>
''' Month-end close rows keyed by item, item name, DR type, currency, cost centre, object,
''' department and session. The two newer close methods add user and project type to the key.
''' </summary>
Public Class FinMonthlyCloseDetail
    Inherits LanleTec.FinMonthlyCloseDetail
    ''' <summary>
    ''' Kept per instance, so a message from an earlier failed call on the same object is still
    ''' returned after a later successful one.
    ''' </summary>
    Private strErrorMsg As String
#Region "属性部份"
    ''' <summary>
    ''' 错误信息
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Set only when the batch insert of a newer close method fails, and never cleared, so
            ' read it only after a False return.
            Return strErrorMsg
        End Get
    End Property
#End Region
#Region "方法"
    ''' <summary>
    ''' Rebuilds the close rows of one period from voucher sums in three passes, saving each row as
    ''' soon as it is filled.
    ''' </summary>
    Public Function FinMonthlyClose(ByVal strZhangQi As String) As Boolean
        ' objRst is used only to test whether the period already has rows; objres is refilled by
        ' each of the three passes and read only inside its own loop.
        Dim objRst, objres As DataTable
        ' Shared loop counter for the three passes, each of which walks its own result table from
        ' zero.
        Dim iCount As Integer
        ' ZhangYue holds the two-character month taken from the period text, used beside
        ' strZhangNian in every period filter below.
        Dim strZhangNian, ZhangYue, strSql As String
        ' Year is the first four characters and month the last two, so "202405" and "2024-05" both
        ' give "2024" and "05". Single quotes are doubled because both values are spliced into SQL
        ' string literals.
        strZhangNian = Microsoft.VisualBasic.Left(strZhangQi, 4).Replace("'", "''")
        ' A period shorter than six characters makes the year and month overlap, so the filters
        ' would match nothing; callers pass the full year and month text.
        ZhangYue = Microsoft.VisualBasic.Right(strZhangQi, 2).Replace("'", "''")
        ' Only the row count of this query is used; its columns are never read.
        strSql = "select *from FinMonthlyCloseDetail where  CloseYear='" & strZhangNian & "' and CloseMonth='" & ZhangYue & "'"
        ' A Nothing result would throw on Rows here, so the service is expected to return a table
        ' even when it is empty.
        objRst = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' Existing rows for the period are deleted first, so running this close again rebuilds
        ' them instead of adding to them.
        If objRst.Rows.Count > 0 Then
            ''删除现有的数据
            G_objService.DB_ExecUpdateSQL("delete FinMonthlyCloseDetail where  CloseYear='" & strZhangNian & "' and CloseMonth='" & ZhangYue & "'", False)
        End If
        ' First pass: voucher groups of the period that match an existing detail row on all eight
        ' key columns.
        strSql = "select FinMonthlyCloseDetail.CloseFinOrgAmt,FinMonthlyCloseDetail.CloseFinRate,FinMonthlyCloseDetail.CloseFinAmt"
        ' The join has no year or month condition on FinMonthlyCloseDetail, so a voucher group
        ' matches stored rows of any period; since this period's rows were deleted just above, the
        ' opening amounts come from other periods' closing columns.
        strSql &= ", a.* from FinMonthlyCloseDetail inner join (select  FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,SUM(VouDebitFee) borrow,"
        ' FeeAmount is split by CreditDebitType, with 0 going into lastborrow and 1 into lastloan.
        ' VouDebitFee and VouCreditFee are summed whole into borrow and loan.
        strSql &= "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,FinVoucher where FinVoucher.VoucherID=FinVoucherFee.VoucherID  and year(FinVoucher.VoucherDate)='" & strZhangNian & "' and month(FinVoucher.VoucherDate)='" & ZhangYue & "'"
        ' The derived table is named a, and the eight grouping columns are the same eight used in
        ' the join condition that follows.
        strSql &= "group by FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo)a on FinMonthlyCloseDetail.CloseFinItem=a.FinFeeTypeNo"
        strSql &= " and FinMonthlyCloseDetail.CloseFinItemName=a.FeeTypeName and FinMonthlyCloseDetail.CloseFinItemDRType=a.CreditDebitType and FinMonthlyCloseDetail.CloseCurrency=a.CurrencyType"
        ' Cost centre, object and department must all be equal for a match; one differing column
        ' turns the group into a second-pass case.
        strSql &= " and FinMonthlyCloseDetail.CloseCostCenter=a.VouCostCenterNo and FinMonthlyCloseDetail.CloseObject=a.VouObjectNo and FinMonthlyCloseDetail.closeDepartment=a.VouDepartmentNo"
        ' Each matched pair of detail row and voucher group yields one result row, so a group that
        ' matches rows of several periods is saved once for each of them.
        strSql &= " and FinMonthlyCloseDetail.CloseSession=a.VouSessionNo "
        ' objres holds the stored closing columns first, followed by every column of the derived
        ' table a.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' Both checks guard the loop: no table or no rows means this pass saves nothing and the
        ' method goes on to the next pass.
        If Not objres Is Nothing Then
            If objres.Rows.Count > 0 Then
                '驱动所有存在的项目
                For iCount = 0 To objres.Rows.Count - 1
                    ' Me is the buffer for every row saved in these loops, so service and data are
                    ' reset on each pass before the fields are filled.
                    Call Me.SetService(G_objService)
                    ' Clearing before filling keeps values of the previous row from leaking into a
                    ' field this loop does not set.
                    Call Me.ClearData(False)
                    ' Every saved row is stamped with the period being closed, whatever period the
                    ' matched detail row came from.
                    Me.CloseYear = strZhangNian
                    Me.CloseMonth = ZhangYue
                    ' Key values come from the voucher side of the join, so the saved row carries
                    ' the voucher group's key text.
                    Me.CloseFinItem = objres.Rows(iCount).Item("FinFeeTypeNo").ToString
                    Me.CloseFinItemName = objres.Rows(iCount).Item("FeeTypeName").ToString
                    Me.CloseFinItemDRType = objres.Rows(iCount).Item("CreditDebitType").ToString
                    ' Val reads the leading number of the text, so an empty currency gives 0.
                    Me.CloseCurrency = Val(objres.Rows(iCount).Item("CurrencyType").ToString)
                    ' The matched row's closing amounts become this row's opening amounts; they
                    ' are assigned as text and left to the property's type conversion.
                    Me.CloseInitOrgAmt = objres.Rows(iCount).Item("CloseFinOrgAmt").ToString
                    Me.CloseInitRate = objres.Rows(iCount).Item("CloseFinRate").ToString
                    Me.CloseInitAmt = objres.Rows(iCount).Item("CloseFinAmt").ToString
                    ' The debit-type FeeAmount sum feeds the DR original-currency amount; the
                    ' plain VouDebitFee sum feeds the DR amount on the next line.
                    Me.CloseDRGenOrgAmt = Val(objres.Rows(iCount).Item("lastborrow").ToString)
                    Me.CloseDRGenAmt = Val(objres.Rows(iCount).Item("borrow").ToString)
                    Me.CloseCRGenOrgAmt = Val(objres.Rows(iCount).Item("lastloan").ToString)
                    Me.CloseCRGenAmt = Val(objres.Rows(iCount).Item("loan").ToString)
                    ' Closing here is only this month's two FeeAmount sums added, without the
                    ' opening. Example: lastborrow 100 and lastloan 40 give 140 whatever the
                    ' opening was.
                    Me.CloseFinOrgAmt = Val(objres.Rows(iCount).Item("lastborrow").ToString) + Val(objres.Rows(iCount).Item("lastloan").ToString)
                    ' Example: borrow 300 and loan 120 give a closing amount of 420.
                    Me.CloseFinAmt = Val(objres.Rows(iCount).Item("borrow").ToString) + Val(objres.Rows(iCount).Item("loan").ToString)
                    Me.CloseDepartment = objres.Rows(iCount).Item("VouDepartmentNo").ToString
                    Me.CloseSession = objres.Rows(iCount).Item("VouSessionNo").ToString
                    ' CloseUser takes the department number here, because the grouping of this
                    ' pass carries no user column.
                    Me.CloseUser = objres.Rows(iCount).Item("VouDepartmentNo").ToString
                    ' Cost centre and object are copied from the voucher group too, keeping the
                    ' saved row aligned with the join key.
                    Me.CloseCostCenter = objres.Rows(iCount).Item("VouCostCenterNo").ToString
                    Me.CloseObject = objres.Rows(iCount).Item("VouObjectNo").ToString
                    ' Each row is written before the next pass of the loop, so rows saved earlier
                    ' stay in the database if a later row fails.
                    Call Me.SaveToDB()

                Next
            End If
        End If

        ' Second pass: voucher groups with no detail row at all, found by the right join where the
        ' detail ID is null. They open at 0 with rate 1.
        strSql = "select FinMonthlyCloseDetail.*,"
        ' The right join keeps every voucher group of the month; the null-ID filter below keeps
        ' only groups that match no stored detail row in any period.
        strSql &= " a.* from FinMonthlyCloseDetail right join (select  FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,SUM(VouDebitFee) borrow,"
        strSql &= "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan from FinVoucherFee,FinVoucher where FinVoucher.VoucherID=FinVoucherFee.VoucherID  and year(FinVoucher.VoucherDate)='" & strZhangNian & "' and month(FinVoucher.VoucherDate)='" & ZhangYue & "'"
        ' Uses the same eight-column grouping and join condition as the first pass, so a group
        ' lands in exactly one of the two passes.
        strSql &= " group by FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo)a on FinMonthlyCloseDetail.CloseFinItem=a.FinFeeTypeNo"
        strSql &= " and FinMonthlyCloseDetail.CloseFinItemName=a.FeeTypeName and FinMonthlyCloseDetail.CloseFinItemDRType=a.CreditDebitType and FinMonthlyCloseDetail.CloseCurrency=a.CurrencyType"
        strSql &= " and FinMonthlyCloseDetail.CloseCostCenter=a.VouCostCenterNo and FinMonthlyCloseDetail.CloseObject=a.VouObjectNo and FinMonthlyCloseDetail.closeDepartment=a.VouDepartmentNo"
        ' The 1=1 term lets the null-ID condition be appended with a plain "and".
        strSql &= " and FinMonthlyCloseDetail.CloseSession=a.VouSessionNo where 1=1 and  FinMonthlyCloseDetail.MonthlyCloseDetailID is null"
        ' With FinMonthlyCloseDetail.* in the select list, the detail-side columns of these rows
        ' are all null, so the loop reads only the voucher-side names.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If Not objres Is Nothing Then
            If objres.Rows.Count > 0 Then
                '驱动所有存在的项目
                For iCount = 0 To objres.Rows.Count - 1
                    ' The same instance buffer is reused; service and data are reset before each
                    ' row exactly as in the first pass.
                    Call Me.SetService(G_objService)
                    Call Me.ClearData(False)
                    Me.CloseYear = strZhangNian
                    Me.CloseMonth = ZhangYue
                    ' The item key, name and DR type come from the voucher group, since no detail
                    ' row exists for it.
                    Me.CloseFinItem = objres.Rows(iCount).Item("FinFeeTypeNo").ToString
                    Me.CloseFinItemName = objres.Rows(iCount).Item("FeeTypeName").ToString
                    Me.CloseFinItemDRType = objres.Rows(iCount).Item("CreditDebitType").ToString
                    ' As in the first pass, Val turns an empty currency into 0.
                    Me.CloseCurrency = Val(objres.Rows(iCount).Item("CurrencyType").ToString)
                    ' No earlier row exists, so opening amounts start at zero.
                    Me.CloseInitOrgAmt = 0
                    ' Rate 1 stands for the opening when there is no earlier row to copy a rate
                    ' from.
                    Me.CloseInitRate = 1
                    Me.CloseInitAmt = 0
                    ' Movements are filled exactly as in the first pass, from the FeeAmount split
                    ' and the plain debit and credit sums.
                    Me.CloseDRGenOrgAmt = Val(objres.Rows(iCount).Item("lastborrow").ToString)
                    Me.CloseDRGenAmt = Val(objres.Rows(iCount).Item("borrow").ToString)
                    Me.CloseCRGenOrgAmt = Val(objres.Rows(iCount).Item("lastloan").ToString)
                    Me.CloseCRGenAmt = Val(objres.Rows(iCount).Item("loan").ToString)
                    ' Example: lastborrow 250 and lastloan 0 give a closing original amount of 250
                    ' on top of an opening of zero.
                    Me.CloseFinOrgAmt = Val(objres.Rows(iCount).Item("lastborrow").ToString) + Val(objres.Rows(iCount).Item("lastloan").ToString)
                    Me.CloseFinAmt = Val(objres.Rows(iCount).Item("borrow").ToString) + Val(objres.Rows(iCount).Item("loan").ToString)
                    Me.CloseDepartment = objres.Rows(iCount).Item("VouDepartmentNo").ToString
                    Me.CloseSession = objres.Rows(iCount).Item("VouSessionNo").ToString
                    Me.CloseUser = objres.Rows(iCount).Item("VouDepartmentNo").ToString
                    Me.CloseCostCenter = objres.Rows(iCount).Item("VouCostCenterNo").ToString
                    Me.CloseObject = objres.Rows(iCount).Item("VouObjectNo").ToString
                    Call Me.SaveToDB()
                Next
            End If
        End If
        ''把上期末余内容带入本期期初余额
        strSql = "select FinMonthlyCloseDetail.*,"
        ' The left join starts from the stored detail rows, and the filter below keeps only this
        ' period's rows whose key has no voucher group this month.
        strSql &= " a.* from FinMonthlyCloseDetail left join (select  FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,SUM(VouDebitFee) borrow,"
        strSql &= "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher where FinVoucher.VoucherID=FinVoucherFee.VoucherID  and year(FinVoucher.VoucherDate)='" & strZhangNian & "' and month(FinVoucher.VoucherDate)='" & ZhangYue & "'"
        ' Same eight-column grouping as the first two passes, so "no match" means no voucher group
        ' with that exact key.
        strSql &= "group by FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo)a on FinMonthlyCloseDetail.CloseFinItem=a.FinFeeTypeNo"
        strSql &= " and FinMonthlyCloseDetail.CloseFinItemName=a.FeeTypeName and FinMonthlyCloseDetail.CloseFinItemDRType=a.CreditDebitType and FinMonthlyCloseDetail.CloseCurrency=a.CurrencyType"
        strSql &= " and FinMonthlyCloseDetail.CloseCostCenter=a.VouCostCenterNo and FinMonthlyCloseDetail.CloseObject=a.VouObjectNo and FinMonthlyCloseDetail.closeDepartment=a.VouDepartmentNo"
        ' CloseYear and CloseMonth stay unqualified, which works because the derived table a has
        ' no columns of those names.
        strSql &= " and FinMonthlyCloseDetail.CloseSession=a.VouSessionNo where 1=1 and  a.FinFeeTypeNo is null and CloseYear='" & strZhangNian & "' and CloseMonth='" & ZhangYue & "'"
        ' The rows found here are already stored for this period, and each one is saved again
        ' through the buffer as a row with zero movements.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If Not objres Is Nothing Then
            If objres.Rows.Count > 0 Then
                '驱动所有存在的项目
                For iCount = 0 To objres.Rows.Count - 1
                    Call Me.SetService(G_objService)
                    Call Me.ClearData(False)
                    Me.CloseYear = strZhangNian
                    Me.CloseMonth = ZhangYue
                    ' The voucher columns are all null for these rows, so every field is read from
                    ' the stored detail columns.
                    Me.CloseFinItem = objres.Rows(iCount).Item("CloseFinItem").ToString
                    Me.CloseFinItemName = objres.Rows(iCount).Item("CloseFinItemName").ToString
                    Me.CloseFinItemDRType = objres.Rows(iCount).Item("CloseFinItemDRType").ToString
                    Me.CloseCurrency = Val(objres.Rows(iCount).Item("CloseCurrency").ToString)
                    ' The stored closing amounts become the opening amounts.
                    Me.CloseInitOrgAmt = Val(objres.Rows(iCount).Item("CloseFinOrgAmt").ToString)
                    Me.CloseInitRate = Val(objres.Rows(iCount).Item("CloseFinRate").ToString)
                    ' Val turns a null or empty amount into 0.
                    Me.CloseInitAmt = Val(objres.Rows(iCount).Item("CloseFinAmt").ToString)
                    ' No vouchers matched this key this month, so all four movement fields are
                    ' zero.
                    Me.CloseDRGenOrgAmt = 0
                    Me.CloseDRGenAmt = 0
                    Me.CloseCRGenOrgAmt = 0
                    Me.CloseCRGenAmt = 0
                    ' With no movements the closing equals the opening. Example: a stored closing
                    ' of 800 gives opening 800 and closing 800.
                    Me.CloseFinOrgAmt = Val(objres.Rows(iCount).Item("CloseFinOrgAmt").ToString)
                    Me.CloseFinAmt = Val(objres.Rows(iCount).Item("CloseFinAmt").ToString)
                    Me.CloseDepartment = objres.Rows(iCount).Item("CloseDepartment").ToString
                    Me.CloseSession = objres.Rows(iCount).Item("CloseSession").ToString
                    ' Here CloseUser is copied from the stored row, unlike the first two passes,
                    ' which fill it from the department number.
                    Me.CloseUser = objres.Rows(iCount).Item("CloseUser").ToString
                    Me.CloseCostCenter = objres.Rows(iCount).Item("CloseCostCenter").ToString
                    Me.CloseObject = objres.Rows(iCount).Item("CloseObject").ToString
                    ' Written right away, like the rows of the first two passes.
                    Call Me.SaveToDB()
                Next
            End If
        End If

        ' This method always returns True and never sets ErrorMessage.
        Return True
    End Function

    '新增月结方法
    Public Function FinMonthlyClosenewchange(ByVal strZhangQi As String) As Boolean
        ' strFYear ends up holding the previous month as two characters and strFPrevYear its year;
        ' strFMonth holds the month number as text.
        Dim strZhangNian, strZhangYue, strFYear, strFMonth As String

        '月结所需字符串
        Dim strSql As String
        ' strfsql selects the previous month's close rows, which the matching loop below reads in
        ' memory.
        Dim strfsql As String
        '月结所需的数据源
        Dim objres, objres1 As DataTable
        ' item walks the voucher groups of the month being closed, one DataRow at a time.
        Dim item As DataRow
        '查询结果
        Dim query As EnumerableRowCollection(Of DataRow)
        ' list is filled again after the loop with the previous-month rows still marked 0.
        Dim list As List(Of DataRow)
        ' strAList holds every detail object to be inserted; nothing is written until the loop and
        ' the leftover pass are done.
        Dim strAList As ArrayList

        '新建一个月结明细表
        Dim objCloseDetail As FinMonthlyCloseDetail
        ' Quotes are doubled as in FinMonthlyClose because year and month are spliced into SQL
        ' literals.
        strZhangNian = Microsoft.VisualBasic.Left(strZhangQi, 4).Replace("'", "''")
        ' strZhangYue holds the last two characters of the period text, used both in the filter
        ' and as the stored month.
        strZhangYue = Microsoft.VisualBasic.Right(strZhangQi, 2).Replace("'", "''")
        '拼接查询月结需要的源数据
        strFMonth = Val(strZhangYue)
        ' Starts as the current year and changes only when January rolls back into the previous
        ' December.
        Dim strFPrevYear As String = strZhangNian
        ' The subtraction converts the text back to a number, and the result is stored as text
        ' again.
        strFMonth = strFMonth - 1
        ' Month 0 only comes from January, which closes against December of the year before.
        If strFMonth = 0 Then
            strFMonth = "12"
            ' Val of the year text minus one is stored as text, for example "2024" becomes "2023".
            strFPrevYear = Val(strZhangNian) - 1
        End If
        ' Pads the month to two characters so it matches the stored CloseMonth text: 12 stays "12"
        ' and 4 becomes "04".
        If strFMonth >= 10 Then
            ' Months 10 to 12 already have two digits, so the number text is used as it is.
            strFYear = strFMonth
        Else
            ' Months 1 to 9 get a leading zero.
            strFYear = "0" & strFMonth
        End If
        ' Groups the month's voucher fee lines by ten columns; VouUserNo and FinItemProjectType
        ' are added to the eight used in FinMonthlyClose.
        strSql = " select  FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouUserNo,FinItemProjectType,VouDepartmentNo,VouSessionNo,SUM(VouDebitFee) borrow,"
        ' Only vouchers with VOverFlag=1 count. User and project type are part of the grouping
        ' key, so the match below compares ten columns.
        strSql &= "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher where FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1"
        ' Year and month are compared against the voucher date, so only vouchers dated inside the
        ' month being closed are summed.
        strSql &= " and year(FinVoucher.VoucherDate)='" & strZhangNian & "' and month(FinVoucher.VoucherDate)='" & strZhangYue & "'"
        ' This grouping list must keep the same ten columns that the in-memory match compares, or
        ' a group could match several rows or none.
        strSql &= "group by FinFeeTypeNo,FeeTypeName,CreditDebitType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectType"

        ' One row per group, carrying the sums borrow, lastborrow, loan and lastloan.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' The constant ltype column marks prior-month rows. It is set to 1 once a voucher group
        ' matches, and rows still at 0 are carried over afterwards.
        strfsql = "select *,0 as ltype from FinMonthlyCloseDetail where closeYear='" & strFPrevYear & "' and CloseMonth='" & strFYear & "'"

        ' Rows of objres1 are changed in memory only, by setting ltype; the table is never written
        ' back.
        objres1 = G_objService.DB_ExecSelectSQLTable(strfsql, False)
        '新建一个月结明细实例列表
        strAList = New ArrayList
        '获取所有符合条件的月结明细数据
        For Each item In objres.Rows

            ' The filter is deferred, so each Count and First call runs it again over objres1.
            ' Field(Of Integer) throws on DBNull, so CloseFinItemDRType and CloseCurrency must be
            ' filled in every prior-month row.
            query = From c1 As DataRow In objres1
             Where _
             G_objService.SB_MyTrim(c1.Field(Of String)("CloseFinItem")) = G_objService.SB_MyTrim(item("FinFeeTypeNo")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("CloseFinItemName")) = G_objService.SB_MyTrim(item("FeeTypeName")) _
            And G_objService.SB_MyVal(c1.Field(Of Integer)("CloseFinItemDRType")) = G_objService.SB_MyVal(item("CreditDebitType")) _
            And G_objService.SB_MyVal(c1.Field(Of Integer)("CloseCurrency")) = G_objService.SB_MyVal(item("CurrencyType")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("CloseCostCenter")) = G_objService.SB_MyTrim(item("VouCostCenterNo")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("CloseObject")) = G_objService.SB_MyTrim(item("VouObjectNo")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("closeDepartment")) = G_objService.SB_MyTrim(item("VouDepartmentNo")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("CloseSession")) = G_objService.SB_MyTrim(item("VouSessionNo")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("CloseUser")) = G_objService.SB_MyTrim(item("VouUserNo")) _
            And G_objService.SB_MyTrim(c1.Field(Of String)("FinItemProjectType")) = G_objService.SB_MyTrim(item("FinItemProjectType")) _
             Select c1

            ' ToList runs the deferred filter once here; the Count and First calls below run it
            ' again.
            list = query.ToList

            '对存在月结明细表数据行进行修改操作
            If query.Count > 0 Then
                ' A fresh object per group keeps each entry of strAList independent of the others.
                objCloseDetail = New FinMonthlyCloseDetail
                ' Every new object needs the service before its statement can be built.
                Call objCloseDetail.SetService(G_objService)
                objCloseDetail.CloseYear = strZhangNian
                objCloseDetail.CloseMonth = strZhangYue
                ' Key fields come from the voucher group; for a matched row they are equal to the
                ' prior row's after trimming.
                objCloseDetail.CloseFinItem = item("FinFeeTypeNo").ToString
                objCloseDetail.CloseFinItemName = item("FeeTypeName").ToString
                ' DR type and currency here are the voucher group's values, which matched the
                ' prior row by SB_MyVal.
                objCloseDetail.CloseFinItemDRType = item("CreditDebitType").ToString
                ' Val reads the currency text as a number, so an empty value gives 0.
                objCloseDetail.CloseCurrency = Val(item("CurrencyType").ToString)
                ' Only the first match feeds the opening amounts. Further matches keep ltype 0 and
                ' are carried over as separate rows by the leftover pass.
                objCloseDetail.CloseInitOrgAmt = query.First.Field(Of Decimal)("CloseFinOrgAmt")
                ' The opening rate is copied from the prior month's closing rate, while this row's
                ' own closing rate is set to 1 below.
                objCloseDetail.CloseInitRate = query.First.Field(Of Decimal)("CloseFinRate")
                objCloseDetail.CloseInitAmt = query.First.Field(Of Decimal)("CloseFinAmt")
                ' Movement fields come from this month's sums, as in FinMonthlyClose.
                objCloseDetail.CloseDRGenOrgAmt = Val(item("lastborrow").ToString)
                objCloseDetail.CloseDRGenAmt = Val(item("borrow").ToString)
                objCloseDetail.CloseCRGenOrgAmt = Val(item("lastloan").ToString)
                objCloseDetail.CloseCRGenAmt = Val(item("loan").ToString)
                ' Opening and both movements are added together here. Example: lastborrow 100,
                ' lastloan 40 and opening 500 give 640.
                objCloseDetail.CloseFinOrgAmt = Val(item("lastborrow").ToString) + Val(item("lastloan").ToString) + CType(objCloseDetail.CloseInitOrgAmt, Double)
                ' The closing rate is fixed at 1 whatever the opening rate was.
                objCloseDetail.CloseFinRate = 1
                ' Example: borrow 300, loan 120 and an opening amount of 5000 give a closing
                ' amount of 5420.
                objCloseDetail.CloseFinAmt = Val(item("borrow").ToString) + Val(item("loan").ToString) + CType(objCloseDetail.CloseInitAmt, Double)
                objCloseDetail.CloseDepartment = item("VouDepartmentNo").ToString
                objCloseDetail.CloseSession = item("VouSessionNo").ToString
                ' Unlike FinMonthlyClose, user and project type have their own voucher columns and
                ' are stored on the row.
                objCloseDetail.CloseUser = item("VouUserNo").ToString
                objCloseDetail.CloseCostCenter = item("VouCostCenterNo").ToString
                objCloseDetail.CloseObject = item("VouObjectNo").ToString
                ' Project type is the tenth key column and is stored as text.
                objCloseDetail.FinItemProjectType = item("FinItemProjectType").ToString
                strAList.Add(objCloseDetail)
                ' Writing to the DataRow changes objres1 itself, which is what the ltype filter
                ' after the loop reads.
                query.First().Item("ltype") = 1
            Else
                '新建月结明细数据行
                objCloseDetail = New FinMonthlyCloseDetail
                Call objCloseDetail.SetService(G_objService)
                objCloseDetail.CloseYear = strZhangNian
                objCloseDetail.CloseMonth = strZhangYue
                objCloseDetail.CloseFinItem = item("FinFeeTypeNo").ToString
                objCloseDetail.CloseFinItemName = item("FeeTypeName").ToString
                objCloseDetail.CloseFinItemDRType = item("CreditDebitType").ToString
                objCloseDetail.CloseCurrency = Val(item("CurrencyType").ToString)
                ' Opening original amount, opening rate and opening amount start at 0, 1 and 0, as
                ' in the second pass of FinMonthlyClose.
                objCloseDetail.CloseInitOrgAmt = 0
                ' Rate 1 again stands in as the opening rate when there is no prior row.
                objCloseDetail.CloseInitRate = 1
                objCloseDetail.CloseInitAmt = 0
                objCloseDetail.CloseDRGenOrgAmt = Val(item("lastborrow").ToString)
                objCloseDetail.CloseDRGenAmt = Val(item("borrow").ToString)
                objCloseDetail.CloseCRGenOrgAmt = Val(item("lastloan").ToString)
                objCloseDetail.CloseCRGenAmt = Val(item("loan").ToString)
                ' With a zero opening the closing is just the month's sums. Example: lastborrow 60
                ' and lastloan 15 give 75.
                objCloseDetail.CloseFinOrgAmt = Val(item("lastborrow").ToString) + Val(item("lastloan").ToString)
                objCloseDetail.CloseFinRate = 1
                ' Example: borrow 60 and loan 15 give a closing amount of 75.
                objCloseDetail.CloseFinAmt = Val(item("borrow").ToString) + Val(item("loan").ToString)
                objCloseDetail.CloseDepartment = item("VouDepartmentNo").ToString
                objCloseDetail.CloseSession = item("VouSessionNo").ToString
                objCloseDetail.CloseUser = item("VouUserNo").ToString
                objCloseDetail.CloseCostCenter = item("VouCostCenterNo").ToString
                objCloseDetail.CloseObject = item("VouObjectNo").ToString
                ' Project type is copied from the group, as in the matched branch.
                objCloseDetail.FinItemProjectType = item("FinItemProjectType").ToString
                ' Added to the same list as the matched rows, in the order the groups arrive.
                strAList.Add(objCloseDetail)
            End If

        Next
        'objres1剩下的数据加入
        list = (From c1 As DataRow In objres1 Where c1.Field(Of Integer)("ltype") = 0 Select c1).ToList

        ' Each previous-month row that no voucher group marked with ltype 1 is carried into this
        ' period: its closing amounts become both the opening and the closing, with zero
        ' movements.
        list.ForEach(Sub(oRow)

                         ' A new object per leftover row; the lambda adds to the strAList of the
                         ' outer method.
                         Dim oCloseDetail As New FinMonthlyCloseDetail
                         Call oCloseDetail.SetService(G_objService)
                         oCloseDetail.CloseYear = strZhangNian
                         oCloseDetail.CloseMonth = strZhangYue
                         ' Key fields come from the prior-month row, since no voucher group
                         ' supplied them.
                         oCloseDetail.CloseFinItem = oRow("CloseFinItem").ToString
                         oCloseDetail.CloseFinItemName = oRow("CloseFinItemName").ToString
                         oCloseDetail.CloseFinItemDRType = oRow("CloseFinItemDRType").ToString
                         oCloseDetail.CloseCurrency = Val(oRow("CloseCurrency").ToString)
                         ' Opening values are assigned as text from the prior row's closing
                         ' columns and left to the property's type conversion.
                         oCloseDetail.CloseInitOrgAmt = oRow("CloseFinOrgAmt").ToString
                         ' The prior closing rate becomes the opening rate, while the closing rate
                         ' below is set to 1.
                         oCloseDetail.CloseInitRate = oRow("CloseFinRate").ToString
                         oCloseDetail.CloseInitAmt = oRow("CloseFinAmt").ToString
                         ' No vouchers for this key this month, so all four movement fields are
                         ' zero.
                         oCloseDetail.CloseDRGenOrgAmt = 0
                         oCloseDetail.CloseDRGenAmt = 0
                         oCloseDetail.CloseCRGenOrgAmt = 0
                         oCloseDetail.CloseCRGenAmt = 0
                         ' Example: a prior closing of 900 gives an opening of 900 and a closing
                         ' of 900.
                         oCloseDetail.CloseFinOrgAmt = Val(oRow("CloseFinOrgAmt").ToString)
                         ' As in the matched branch, the closing rate is 1.
                         oCloseDetail.CloseFinRate = 1
                         oCloseDetail.CloseFinAmt = Val(oRow("CloseFinAmt").ToString)
                         oCloseDetail.CloseDepartment = oRow("CloseDepartment").ToString
                         oCloseDetail.CloseSession = oRow("CloseSession").ToString
                         oCloseDetail.CloseUser = oRow("CloseUser").ToString
                         oCloseDetail.CloseCostCenter = oRow("CloseCostCenter").ToString
                         oCloseDetail.CloseObject = oRow("CloseObject").ToString
                         oCloseDetail.FinItemProjectType = oRow("FinItemProjectType").ToString
                         ' The leftover rows are added after every voucher-group row, so they come
                         ' last in the batch.
                         strAList.Add(oCloseDetail)

                     End Sub)
        '将月结明细数据写回数据库
        Dim sbSql As New StringBuilder
        ' Every row is inserted in one batch of statements built here. Rows already stored for the
        ' period are deleted just before it, so a second run replaces them.
        Dim cmdDel As New ADODB.Command
        ' The delete runs on its own command before the batch below, so a failed batch leaves the
        ' period with no rows.
        cmdDel.ActiveConnection = G_objService.DBConnection
        ' ADODB binds the question marks by position, so the year parameter must be appended
        ' before the month.
        cmdDel.CommandText = "delete FinMonthlyCloseDetail where CloseYear=? and CloseMonth=?"
        ' Both values are sent as wide-character text of up to 200 characters, matching the text
        ' used in the SQL filters above.
        cmdDel.Parameters.Append(cmdDel.CreateParameter("CloseYear", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 200, strZhangNian))
        cmdDel.Parameters.Append(cmdDel.CreateParameter("CloseMonth", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 200, strZhangYue))
        ' Execute runs the delete at once; its row count is not read.
        cmdDel.Execute()
        ' Each object is cast from the ArrayList element, so the list must hold only
        ' FinMonthlyCloseDetail instances.
        For Each oMonthlyCloseDetail As FinMonthlyCloseDetail In strAList
            ' AppendLine puts each statement on its own line, so the whole batch is one text.
            sbSql.AppendLine(oMonthlyCloseDetail.GetInsertSQL())
        Next
        If Not G_objService.DB_ExecUpdateSQL(sbSql.ToString, False) Then
            ' The message tells the user to ask the system administrator to check the database
            ' error log.
            strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
            Return False
        End If
        ' True is returned only after the delete and the batch have both run.
        Return True
    End Function

    '月结方法
    Public Function FinMonthlyClosenew(ByVal strZhangQi As String) As Boolean
        ' strhqcloseYear and strCloseMonth name the period after the one being closed; every
        ' inserted row carries them.
        Dim strZhangNian, strZhangYue, strFMonth, strCloseMonth, strhqcloseYear As String
        '月结所需字符串
        Dim strSql, strfsql As String
        '月结所需的数据源
        Dim objres, objres1 As DataTable
        '本期查询结果
        Dim query As EnumerableRowCollection(Of DataRow)
        '余额结果
        Dim strAList As ArrayList
        Dim list As List(Of DataRow)
        Dim lastobjRst As FinMonthlyCloseDetail
        Dim objCloseDetail As FinMonthlyCloseDetail
        '月结的年月
        strZhangNian = Microsoft.VisualBasic.Left(strZhangQi, 4).Replace("'", "''")
        ' The month is the last two characters of the period text, with quotes doubled for the SQL
        ' literals.
        strZhangYue = Microsoft.VisualBasic.Right(strZhangQi, 2).Replace("'", "''")
        ' Val turns the month text into a number, stored as text in strFMonth.
        strFMonth = Val(strZhangYue)
        ' Both next-period values start empty and are always set by one of the two branches below.
        strCloseMonth = ""
        strhqcloseYear = ""
        ' Next period: "202412" gives year 2025 and month "01", and "202405" gives "2024" and
        ' "06". The rows inserted at the end carry this year and month.
        If (strFMonth = 12) Then
            ' December rolls over, so the year grows by one and the month becomes "01".
            strhqcloseYear = Val(strZhangNian) + 1
            ' The next month after December is fixed as the text "01".
            strCloseMonth = "01"
        Else

            ' The text is converted to a number and increased by one; for example "05" gives 6.
            strFMonth = strFMonth + 1
            ' strCloseMonth first holds the plain number text, then is padded below.
            strCloseMonth = strFMonth
            ' Months 10 to 12 keep two digits as they are.
            If strCloseMonth >= 10 Then
                strCloseMonth = strFMonth
            Else
                ' Months 1 to 9 get a leading zero, so 6 becomes "06".
                strCloseMonth = "0" & strCloseMonth
            End If
            ' Outside December the next period is in the same year.
            strhqcloseYear = strZhangNian
        End If

        ''通过类中方法查询 并控制金额
        strSql = " select  FinFeeTypeNo,FinItemNameC,FinItemCDType,CurrencyType,VouCostCenterNo,VouObjectNo,VouUserNo,FinItemProjectType,VouDepartmentNo,VouSessionNo,SUM(VouDebitFee) borrow,"
        ' The inner join to mtfinitem leaves out fee lines whose fee type has no item record.
        strSql &= "SUM((case when CreditDebitType=0 then FeeAmount else 0 end)) lastborrow,SUM(VouCreditFee) loan ,SUM((case when CreditDebitType=1 then FeeAmount else 0 end)) lastloan  from FinVoucherFee,FinVoucher ,mtfinitem where mtfinitem.finitemno=finvoucherfee.FinFeeTypeNo and "
        ' Only posted vouchers (VOverFlag=1) dated in the month being closed are summed.
        strSql &= " FinVoucher.VoucherID=FinVoucherFee.VoucherID and finvoucher.VOverFlag=1 and year(FinVoucher.VoucherDate)='" & strZhangNian & "' and month(FinVoucher.VoucherDate)='" & strZhangYue & "' " _
            & " group by FinFeeTypeNo,FinItemNameC,FinItemCDType,CurrencyType,VouCostCenterNo,VouObjectNo,VouDepartmentNo,VouSessionNo,VouUserNo,FinItemProjectType"

        ' One row per group, with FinItemCDType setting the balance direction used below.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)

        ' These are the rows of the period being closed, not of the previous one; their stored
        ' opening amounts are used as they are.
        strfsql = "select *,0 as ltype from FinMonthlyCloseDetail where closeYear='" & strZhangNian & "' and CloseMonth='" & strZhangYue & "'    " _
            & ""

        ' ltype starts at 0 on every current-period row and is set to 1 once a voucher group
        ' updates it.
        objres1 = G_objService.DB_ExecSelectSQLTable(strfsql, False)

        '新建一个月结明细实例列表
        strAList = New ArrayList
        '获取所有符合条件的月结明细数据
        For Each item As DataRow In objres.Rows

            ' Item name and DR type are not part of this match. FinItemProjectType is read as
            ' Int32 and throws on DBNull.
            query = From c1 As DataRow In objres1
             Where _
             G_objService.SB_MyTrim(c1.Field(Of String)("CloseFinItem")) = G_objService.SB_MyTrim(item("FinFeeTypeNo")) _
             And G_objService.SB_MyVal(c1.Field(Of Integer)("CloseCurrency")) = G_objService.SB_MyVal(item("CurrencyType")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("CloseCostCenter")) = G_objService.SB_MyTrim(item("VouCostCenterNo")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("CloseObject")) = G_objService.SB_MyTrim(item("VouObjectNo")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("closeDepartment")) = G_objService.SB_MyTrim(item("VouDepartmentNo")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("CloseSession")) = G_objService.SB_MyTrim(item("VouSessionNo")) _
             And G_objService.SB_MyTrim(c1.Field(Of String)("CloseUser")) = G_objService.SB_MyTrim(item("VouUserNo")) _
             And G_objService.SB_MyVal(c1.Field(Of Int32)("FinItemProjectType")) = G_objService.SB_MyVal(item("FinItemProjectType")) _
             Select c1

            ' A match means this period already has a row for the key, so that row is reloaded,
            ' updated and saved.
            If query.Count > 0 Then
                '月结明细实例
                lastobjRst = New FinMonthlyCloseDetail
                ' The row is reloaded by its MonthlyCloseDetailID, taken from the first match, so
                ' the update works on the stored values rather than the in-memory copy.
                Call lastobjRst.SetService(G_objService)
                '对于本期数据更新数据库操作
                Dim iMonthlyCloseDetailID As Int32 = Val(query.First.Field(Of Int32)("MonthlyCloseDetailID"))
                ' When the load fails, the row keeps ltype 0, so it is handled again in the
                ' leftover pass below.
                If lastobjRst.LoadFromDB(iMonthlyCloseDetailID) Then
                    ' This month's sums replace whatever movements were stored on the row.
                    lastobjRst.CloseDRGenOrgAmt = Val(item("lastborrow").ToString)
                    ' As in the other close methods, borrow is the plain debit sum and lastborrow
                    ' the debit-type FeeAmount sum.
                    lastobjRst.CloseDRGenAmt = Val(item("borrow").ToString)
                    lastobjRst.CloseCRGenOrgAmt = Val(item("lastloan").ToString)
                    lastobjRst.CloseCRGenAmt = Val(item("loan").ToString)
                    ' FinItemCDType from mtfinitem sets the balance direction. With 0, debits are
                    ' added and credits subtracted; any other value does the reverse. Example:
                    ' opening 1000, borrow 300 and loan 120 close at 1180 for 0 and at 820
                    ' otherwise.
                    If Val(item("FinItemCDType")) = 0 Then
                        ' CType converts the loaded Decimal opening so it can be added to the Val
                        ' results.
                        lastobjRst.CloseFinOrgAmt = Val(item("lastborrow").ToString) - Val(item("lastloan").ToString) + CType(lastobjRst.CloseInitOrgAmt, Double)
                        lastobjRst.CloseFinAmt = Val(item("borrow").ToString) - Val(item("loan").ToString) + CType(lastobjRst.CloseInitAmt, Double)
                    Else
                        ' Reverse direction: credits raise the balance and debits lower it.
                        lastobjRst.CloseFinOrgAmt = Val(item("lastloan").ToString) - Val(item("lastborrow").ToString) + CType(lastobjRst.CloseInitOrgAmt, Double)
                        lastobjRst.CloseFinAmt = Val(item("loan").ToString) - Val(item("borrow").ToString) + CType(lastobjRst.CloseInitAmt, Double)
                    End If
                    '获取相应汇率
                    lastobjRst.CloseFinRate = GetExchRate(G_objService, 0, Val(item("CurrencyType").ToString), Now, "")
                    ' This update is written at once, ahead of the batch insert at the end, so it
                    ' stays in the database even when that insert fails.
                    lastobjRst.SaveToDB()
                    ' The first match is marked, so the leftover pass skips the row that was just
                    ' updated.
                    query.First().Item("ltype") = 1
                End If


                '新建月结明细数据行
                objCloseDetail = lastobjRst

                ' objCloseDetail refers to the same object as lastobjRst, so from here the fields
                ' of the saved row are overwritten to form the next-period row.
                objCloseDetail.CloseYear = strhqcloseYear
                objCloseDetail.CloseMonth = strCloseMonth
                ' Key fields come from the voucher group, with the item name and CD type taken
                ' from mtfinitem.
                objCloseDetail.CloseFinItem = item("FinFeeTypeNo").ToString
                ' FinItemNameC from mtfinitem becomes the stored item name.
                objCloseDetail.CloseFinItemName = item("FinItemNameC").ToString
                ' The CD type from mtfinitem becomes the stored DR type of the next-period row.
                objCloseDetail.CloseFinItemDRType = item("FinItemCDType").ToString
                objCloseDetail.CloseCurrency = Val(item("CurrencyType").ToString)
                ' The opening rate of the next period is the rate on the day the close runs, not a
                ' rate tied to the period.
                objCloseDetail.CloseInitRate = GetExchRate(G_objService, 0, Val(item("CurrencyType").ToString), Now, "")
                ' The same direction rule as the closing computation above, applied to the opening
                ' of the next period.
                If Val(item("FinItemCDType")) = 0 Then
                    ' The right side still reads this period's opening, because the fields set
                    ' just above leave CloseInitOrgAmt and CloseInitAmt untouched. So the next
                    ' period's opening equals this period's closing. Example: opening 1000,
                    ' lastborrow 300 and lastloan 120 with FinItemCDType 0 give 1180.
                    objCloseDetail.CloseInitOrgAmt = Val(item("lastborrow").ToString) - Val(item("lastloan").ToString) + CType(objCloseDetail.CloseInitOrgAmt, Double)
                    ' Example: opening 1000, borrow 300 and loan 120 with FinItemCDType 0 give an
                    ' opening amount of 1180.
                    objCloseDetail.CloseInitAmt = Val(item("borrow").ToString) - Val(item("loan").ToString) + CType(objCloseDetail.CloseInitAmt, Double)
                Else
                    ' Example: opening 1000, lastborrow 300 and lastloan 120 with any other
                    ' FinItemCDType give 820.
                    objCloseDetail.CloseInitOrgAmt = Val(item("lastloan").ToString) - Val(item("lastborrow").ToString) + CType(objCloseDetail.CloseInitOrgAmt, Double)
                    objCloseDetail.CloseInitAmt = Val(item("loan").ToString) - Val(item("borrow").ToString) + CType(objCloseDetail.CloseInitAmt, Double)
                End If

                ' The next-period row starts with no movements, zero closing and rate 1 until its
                ' own close fills them.
                objCloseDetail.CloseDRGenOrgAmt = 0
                ' All four movement fields are reset because this object still held this month's
                ' values.
                objCloseDetail.CloseDRGenAmt = 0
                objCloseDetail.CloseCRGenOrgAmt = 0
                objCloseDetail.CloseCRGenAmt = 0
                ' Closing amounts are cleared as well, since they still held this period's
                ' closing.
                objCloseDetail.CloseFinOrgAmt = 0
                ' The closing rate is reset to 1, replacing the rate fetched for this period.
                objCloseDetail.CloseFinRate = 1
                objCloseDetail.CloseFinAmt = 0
                ' Department, session, user, cost centre and object come from the voucher group.
                objCloseDetail.CloseDepartment = item("VouDepartmentNo").ToString
                objCloseDetail.CloseSession = item("VouSessionNo").ToString
                objCloseDetail.CloseUser = item("VouUserNo").ToString
                objCloseDetail.CloseCostCenter = item("VouCostCenterNo").ToString
                objCloseDetail.CloseObject = item("VouObjectNo").ToString
                objCloseDetail.FinItemProjectType = item("FinItemProjectType").ToString
                ' Added to the insert batch as a next-period row.
                strAList.Add(objCloseDetail)
            Else
                '直接新建月结明细数据行
                objCloseDetail = New FinMonthlyCloseDetail
                ' A new object per unmatched group, with the service set before any statement is
                ' built.
                Call objCloseDetail.SetService(G_objService)
                ' Clears the new object before filling it, like the buffer resets in
                ' FinMonthlyClose.
                objCloseDetail.ClearData(False)
                ' The next-period year and month from the top of the method.
                objCloseDetail.CloseYear = strhqcloseYear
                objCloseDetail.CloseMonth = strCloseMonth
                objCloseDetail.CloseFinItem = item("FinFeeTypeNo").ToString
                objCloseDetail.CloseFinItemName = item("FinItemNameC").ToString
                ' The DR type again comes from mtfinitem's CD type.
                objCloseDetail.CloseFinItemDRType = item("FinItemCDType").ToString

                ' Val turns an empty currency into 0, which GetExchRate then uses as the target
                ' currency.
                objCloseDetail.CloseCurrency = Val(item("CurrencyType").ToString)
                ' With no current-period row, the opening is only this month's net movement, at
                ' today's rate.
                objCloseDetail.CloseInitRate = GetExchRate(G_objService, 0, Val(item("CurrencyType").ToString), Now, "")
                ' The same direction rule, with no earlier opening to add.
                If Val(item("FinItemCDType")) = 0 Then
                    ' Example: lastborrow 300 and lastloan 120 give 180 for FinItemCDType 0, and
                    ' -180 for any other value on the next branch.
                    objCloseDetail.CloseInitOrgAmt = Val(item("lastborrow").ToString) - Val(item("lastloan").ToString)
                    objCloseDetail.CloseInitAmt = Val(item("borrow").ToString) - Val(item("loan").ToString)
                Else
                    ' Credits minus debits, so a debit-heavy month gives a negative opening.
                    objCloseDetail.CloseInitOrgAmt = Val(item("lastloan").ToString) - Val(item("lastborrow").ToString)
                    objCloseDetail.CloseInitAmt = Val(item("loan").ToString) - Val(item("borrow").ToString)

                End If
                ' The next-period row starts with no movements.
                objCloseDetail.CloseDRGenOrgAmt = 0
                objCloseDetail.CloseDRGenAmt = 0
                objCloseDetail.CloseCRGenOrgAmt = 0
                objCloseDetail.CloseCRGenAmt = 0
                ' Zero closing and rate 1, as for the matched branch.
                objCloseDetail.CloseFinOrgAmt = 0
                objCloseDetail.CloseFinRate = 1
                objCloseDetail.CloseFinAmt = 0
                ' Department, session, user, cost centre, object and project type come from the
                ' voucher group, giving the ten key columns.
                objCloseDetail.CloseDepartment = item("VouDepartmentNo").ToString
                objCloseDetail.CloseSession = item("VouSessionNo").ToString
                objCloseDetail.CloseUser = item("VouUserNo").ToString
                objCloseDetail.CloseCostCenter = item("VouCostCenterNo").ToString
                objCloseDetail.CloseObject = item("VouObjectNo").ToString
                objCloseDetail.FinItemProjectType = item("FinItemProjectType").ToString
                ' Added to the batch with the matched rows.
                strAList.Add(objCloseDetail)
            End If

        Next
        'objres1剩下的数据加入
        list = (From c1 As DataRow In objres1 Where c1.Field(Of Integer)("ltype") = 0 Select c1).ToList

        ' Current-period rows with no vouchers this month get a closing equal to their opening and
        ' are updated at once. The same object is then rebuilt as the next-period row with the
        ' same opening.
        list.ForEach(Sub(oRow)
                         ' One object per leftover current-period row, reloaded by the ID stored
                         ' in objres1.
                         Dim oCloseDetail As New FinMonthlyCloseDetail
                         Call oCloseDetail.SetService(G_objService)
                         ' A failed load skips the update and goes straight to the next-period row
                         ' in the other branch.
                         If oCloseDetail.LoadFromDB(Val(oRow("MonthlyCloseDetailID"))) Then
                             ' No voucher group matched, so the stored movements are set to zero.
                             oCloseDetail.CloseDRGenOrgAmt = 0
                             oCloseDetail.CloseDRGenAmt = 0
                             oCloseDetail.CloseCRGenOrgAmt = 0
                             oCloseDetail.CloseCRGenAmt = 0
                             ''继续将发生数额累计
                             oCloseDetail.CloseFinOrgAmt = oCloseDetail.CloseInitOrgAmt
                             ' The closing rate copies the opening rate rather than fetching
                             ' today's rate.
                             oCloseDetail.CloseFinRate = oCloseDetail.CloseInitRate
                             oCloseDetail.CloseFinAmt = oCloseDetail.CloseInitAmt
                             ' The update is written at once, before the batch insert at the end.
                             oCloseDetail.SaveToDB()

                             ' Clearing comes after SaveToDB so the update keeps the loaded
                             ' values; the object is then reused as an insert row.
                             oCloseDetail.ClearData(False)
                             ' From here the object describes the next period.
                             oCloseDetail.CloseYear = strhqcloseYear
                             oCloseDetail.CloseMonth = strCloseMonth
                             ' Key fields are read from the objres1 row, which holds the values
                             ' loaded before this close started.
                             oCloseDetail.CloseFinItem = oRow("CloseFinItem").ToString
                             oCloseDetail.CloseFinItemName = oRow("CloseFinItemName").ToString
                             oCloseDetail.CloseFinItemDRType = oRow("CloseFinItemDRType").ToString
                             oCloseDetail.CloseCurrency = Val(oRow("CloseCurrency").ToString)
                             ' The stored opening of this period becomes the next opening, which
                             ' equals the closing just saved.
                             oCloseDetail.CloseInitOrgAmt = Val(oRow("CloseInitOrgAmt").ToString)
                             oCloseDetail.CloseInitRate = Val(oRow("CloseInitRate").ToString)
                             oCloseDetail.CloseInitAmt = Val(oRow("CloseInitAmt").ToString)

                             ' The next-period row starts with no movements; its closing fields
                             ' stay as ClearData left them.
                             oCloseDetail.CloseDRGenOrgAmt = 0
                             oCloseDetail.CloseDRGenAmt = 0
                             oCloseDetail.CloseCRGenOrgAmt = 0
                             oCloseDetail.CloseCRGenAmt = 0
                             oCloseDetail.CloseDepartment = oRow("CloseDepartment").ToString
                             oCloseDetail.CloseSession = oRow("CloseSession").ToString
                             oCloseDetail.CloseUser = oRow("CloseUser").ToString
                             oCloseDetail.CloseCostCenter = oRow("CloseCostCenter").ToString
                             oCloseDetail.CloseObject = oRow("CloseObject").ToString
                             oCloseDetail.FinItemProjectType = oRow("FinItemProjectType").ToString()
                             strAList.Add(oCloseDetail)
                         Else
                             ' The load failed, so nothing is updated and the object is only
                             ' cleared and built as a next-period row.
                             oCloseDetail.ClearData(False)

                             ' Same next-period year and month as the successful branch.
                             oCloseDetail.CloseYear = strhqcloseYear
                             oCloseDetail.CloseMonth = strCloseMonth
                             oCloseDetail.CloseFinItem = oRow("CloseFinItem").ToString
                             oCloseDetail.CloseFinItemName = oRow("CloseFinItemName").ToString
                             oCloseDetail.CloseFinItemDRType = oRow("CloseFinItemDRType").ToString
                             oCloseDetail.CloseCurrency = Val(oRow("CloseCurrency").ToString)
                             ' Opening values again come from the objres1 row, so both branches
                             ' produce the same next-period row.
                             oCloseDetail.CloseInitOrgAmt = Val(oRow("CloseInitOrgAmt").ToString)
                             oCloseDetail.CloseInitRate = Val(oRow("CloseInitRate").ToString)
                             oCloseDetail.CloseInitAmt = Val(oRow("CloseInitAmt").ToString)

                             ' No movements on the next-period row.
                             oCloseDetail.CloseDRGenOrgAmt = 0
                             oCloseDetail.CloseDRGenAmt = 0
                             oCloseDetail.CloseCRGenOrgAmt = 0
                             oCloseDetail.CloseCRGenAmt = 0
                             oCloseDetail.CloseDepartment = oRow("CloseDepartment").ToString
                             oCloseDetail.CloseSession = oRow("CloseSession").ToString
                             oCloseDetail.CloseUser = oRow("CloseUser").ToString
                             oCloseDetail.CloseCostCenter = oRow("CloseCostCenter").ToString
                             oCloseDetail.CloseObject = oRow("CloseObject").ToString
                             oCloseDetail.FinItemProjectType = oRow("FinItemProjectType").ToString
                             ' Added whether or not the reload worked.
                             strAList.Add(oCloseDetail)
                         End If

                     End Sub)
        '将月结明细数据写回数据库
        Dim sbSql As New StringBuilder
        ' The list holds the next-period rows from both the voucher groups and the leftover pass.
        For Each oMonthlyCloseDetail As FinMonthlyCloseDetail In strAList
            ' Each statement goes on its own line of the batch text.
            sbSql.AppendLine(oMonthlyCloseDetail.GetInsertSQL())
        Next
        ' Only the next-period rows go through this batch; the current-period rows were already
        ' saved one by one above.
        If Not G_objService.DB_ExecUpdateSQL(sbSql.ToString, False) Then
            ' Same message as in FinMonthlyClosenewchange.
            strErrorMsg = "科目明细保存操作失败,请联系系统管理员查看后台数据库执行错误日志"
            ' False means the batch failed after the current-period updates had already been
            ' written.
            Return False
        End If
        ' True after every update and the batch insert have run.
        Return True
    End Function

    ''' <summary>
    ''' 获取汇率
    ''' </summary>
    Public Shared Function GetExchRate(ByVal G_objService As SysServer, ByVal lMyCurrFrom As Integer, ByVal lMyCurrTo As Integer, ByVal dtMyDate As Date, Optional ByVal strMyDepartmentNo As String = "") As Decimal
        ' Holds the lookup result; a Nothing table leaves the default rate in place.
        Dim objres As DataTable
        ' Stays empty unless the department check below builds the query.
        Dim strSql As String = ""
        ' 1 is the default, returned when no rate row is found.
        Dim dMyRate As Decimal = 1
        ' Only a blank department number builds the rate query; a non-blank one leaves strSql
        ' empty.
        If strMyDepartmentNo.Trim.Length = 0 Then
            ' Takes the latest rate dated on or before the end of the given day. Example: with
            ' rates dated 1 May and 20 May, a date of 15 May gives the 1 May rate.
            strSql = "select top 1 isnull(AccountingRate,1) as Rate from MTAccountingRate   where StandardCurrency =" & lMyCurrFrom & " and AccountingCurrency =" & lMyCurrTo & " and AccountingRateDate<='" & Format(dtMyDate, "yyyy-MM-dd 23:59:59") & "' order by AccountingRateDate desc"
        End If
        ' The lookup runs on whatever text strSql holds at this point.
        objres = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' Both checks must pass before the rate is read; otherwise the default 1 stays.
        If Not objres Is Nothing Then
            If objres.Rows.Count > 0 Then
                ' SB_MyVal converts the rate column; the isnull in the query has already turned a
                ' NULL rate into 1.
                dMyRate = G_objService.SB_MyVal(objres.Rows(0).Item("Rate"))
            End If
        End If
        ' A missing rate row, a NULL rate and a zero rate all give 1, so callers never receive 0.
        dMyRate = IIf(dMyRate = 0, 1, dMyRate)
        ' Returned as Decimal; GetExchRate is also assigned to rate fields such as CloseInitRate.
        Return dMyRate
    End Function
#End Region
End Class
