' Builds the same month-by-fee-group cost table as GetTaxesDues, but its queries filter only from
' the first day of the begin month to the first day after the end month, so totalamoney covers
' just the chosen months. After the range checks, five grouped queries run with that filter. Their
' rows fill one row per fee group, then 小计, 不可分摊费用, two 管理费用分摊 rows and 合计, returned through dt.
' GET_MTFinItem is private to the shared partial class, is also called by GetTaxesDues, and
' supplies the display names.
Imports System.Data.SqlClient

Imports CalvoBex
Imports CalvoBex.AWDataShare
Imports CalvoBex.DataDeal

Imports DorneZo

Partial Public Class FinBusinessAnalysis
    Inherits LanleTec.SvcHBill


    Public Function GetTaxesDuesSession(ByVal ltype As Integer, ByVal Begintime As String, ByVal overtime As String, ByVal StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional ByVal StrAddsqls As String = "") As Boolean
        Dim strEndtime As String
        Dim strBegintimes As String
        Dim strEndtimes As String
        Dim strJion As String

        Dim strYesArows As String

        Dim strCurYear As String
        Dim strCurMonth As String

        Dim strPreMonth As String
        Dim strPreYear As String

        ' Year from the first four characters and month from the last two, both zero-padded:
        ' "2023-03" gives "2023" and "03".
        strCurYear = Format(Val(Left(Begintime, 4)), "0000")
        strCurMonth = Format(Val(Right(Begintime, 2)), "00")

        strPreYear = Format(Val(Left(overtime, 4)), "0000")
        strPreMonth = Format(Val(Right(overtime, 2)), "00")

        ' Both ends must be in the same year, and the begin month must not be after the end month.
        ' On failure Eorr is set, dt is left as it was and the result is False.
        If Val(strCurYear) <> Val(strPreYear) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If
        If Val(strCurMonth) > Val(strPreMonth) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        End If

        Dim aa As Integer
        ' Month column count: 03 to 05 gives 3.
        aa = Val(strPreMonth) - Val(strCurMonth) + 1


        Dim strNeedMonth As String = ""
        Dim strVlaYeatr As String = ""
        strVlaYeatr = strPreYear
        ' strNeedMonth is the month after the end month, zero-padded, and strVlaYeatr is its year.
        ' End month 12 gives 01 of the following year, so the filter can use an exclusive upper
        ' bound.
        If Val(strPreMonth) < 9 Then
            strNeedMonth = "0" & Val(strPreMonth) + 1 & ""
        ElseIf Val(strPreMonth) = 9 Then
            strNeedMonth = "10"

        ElseIf Val(strPreMonth) < 12 Then
            strNeedMonth = "" & Val(strPreMonth) + 1 & ""
        Else
            strNeedMonth = "01"
            strVlaYeatr = "" & Val(strPreYear) + 1 & ""
        End If


        ' Filter for every query below. For 2023-03 to 2023-05 it selects voucherdate from
        ' 2023-03-01 up to but not including 2023-06-01, followed by StrAddsql as given, which
        ' must therefore begin with its own " and".
        strJion = " and finvoucher.voucherdate>='" & strCurYear & "-" & strCurMonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & strVlaYeatr & "-" & strNeedMonth & "-01 00:00:00.000'" + StrAddsql

        ' strBegintimes covers the same months a year earlier, and strEndtime runs from January to
        ' the end month. strEndtimes covers that span a year earlier, and Strsqlcount below holds
        ' the plan year with months 1 to the end month, with StrAddsqls appended.
        strBegintimes = " and finvoucher.voucherdate>='" & (CDbl(strCurYear) - 1) & "-" & strCurMonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & (CDbl(strVlaYeatr) - 1) & "-" & strNeedMonth & "-01 00:00:00.000'" + StrAddsql

        strEndtime = " and finvoucher.voucherdate>='" & strCurYear & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & strVlaYeatr & "-" & strNeedMonth & "-01 00:00:00.000'" + StrAddsql

        strEndtimes = " and finvoucher.voucherdate>='" & (CDbl(strCurYear) - 1) & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & (CDbl(strVlaYeatr) - 1) & "-" & strNeedMonth & "-01 00:00:00.000'" + StrAddsql


        Dim Strsqlcount As String
        Strsqlcount = " and FeePlanYear='" & strCurYear & "' and FeePlanMonth>='1' and  FeePlanMonth<='" & Val(strPreMonth) & "'" + StrAddsqls

        '销售收入
        Dim strSessionSales As String
        ' Debit sums per fee group and month. Codes starting 5501 form one four-character group,
        ' codes starting 5502 group by their first six characters, and the four listed codes are
        ' left out.
        strSessionSales = "  select (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end) FinFeeTypeNos,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        strSessionSales += vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSessionSales += vbCrLf & "  left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299'"
        strSessionSales += vbCrLf & "  and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')"
        strSessionSales += vbCrLf & strJion
        strSessionSales += vbCrLf & "   group by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end),year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        Dim dtSessionSales As DataTable
        dtSessionSales = Me.G_objService.DB_ExecSelectSQLTable(strSessionSales, False)

        Dim strSessionSaless As String
        ' Same groups summed over the range and ordered by group. Each row becomes one output row,
        ' so the table's row order follows this query.
        strSessionSaless = "  select (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end) FinFeeTypeNos,SUM( VouDebitFee) moneys "
        strSessionSaless += vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSessionSaless += vbCrLf & "  left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299'"
        strSessionSaless += vbCrLf & "  and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')"
        strSessionSaless += vbCrLf & strJion
        strSessionSaless += vbCrLf & "   group by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end)"
        strSessionSaless += vbCrLf & "   order by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end)"
        Dim dtSessionSaless As DataTable
        dtSessionSaless = Me.G_objService.DB_ExecSelectSQLTable(strSessionSaless, False)

        '不可分摊费用
        Dim strNoTShare As String
        ' Debit minus credit per month for codes starting 5301 or 5601.
        strNoTShare = "   select  year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) -sum(VouCreditFee) moneys "
        strNoTShare += vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strNoTShare += vbCrLf & "   left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   (FinFeeTypeNo  like '5301%' or FinFeeTypeNo like '5601%')"
        strNoTShare += vbCrLf & strJion
        strNoTShare += vbCrLf & "   group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        Dim dtNoTShare As DataTable
        dtNoTShare = Me.G_objService.DB_ExecSelectSQLTable(strNoTShare, False)

        '分摊费用
        Dim strTShare As String
        ' Debit sums per month for code 550221; the next query does the same for 550222.
        strTShare = " select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        strTShare += vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strTShare += vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221'"
        strTShare += vbCrLf & strJion
        strTShare += vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        Dim dtTShare As DataTable
        dtTShare = Me.G_objService.DB_ExecSelectSQLTable(strTShare, False)
        Dim stra As String
        stra = " select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        stra += vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        stra += vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550222'"
        stra += vbCrLf & strJion
        stra += vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"

        Dim dtTShares As DataTable
        dtTShares = Me.G_objService.DB_ExecSelectSQLTable(stra, False)


        Dim dtnew As New DataTable
        ' Columns are added without a type, so they are String columns and numbers written into
        ' them are kept as text.
        dtnew.Columns.Add("FinFeeTypeName")

        For m As Integer = 0 To aa - 1
            ' Column names use the month without a leading zero, e.g. amoney3, since Val removes
            ' it.
            dtnew.Columns.Add("amoney" & Val(strCurMonth) + m & "")
        Next

        dtnew.Columns.Add("totalamoney")

        For m As Integer = 0 To dtSessionSaless.Rows.Count - 1
            Dim drnew As DataRow
            drnew = dtnew.NewRow
            drnew("FinFeeTypeName") = Trim(dtSessionSaless.Rows(m)("FinFeeTypeNos"))
            ' totalamoney is the group's sum over the selected months only, because the query used
            ' strJion.
            drnew("totalamoney") = Val(dtSessionSaless.Rows(m)("moneys"))
            dtnew.Rows.Add(drnew)
        Next


        For ii As Integer = 0 To aa - 1
            '根据月份取出对应的数据
            strYesArows = " d2='" & Val(strCurMonth) + ii & "'"
            Dim dtArows As DataTable
            dtArows = dtSessionSales.Copy
            ' Limits the view to one month; the filter stays set on dtSessionSales after the loop
            ' ends.
            dtSessionSales.DefaultView.RowFilter = strYesArows

            dtArows = dtSessionSales.DefaultView().ToTable()

            For ll As Integer = 0 To dtArows.Rows.Count - 1
                ' Matching is by fee-group code, so the codes must stay in FinFeeTypeName until
                ' the rename loop below. A group with no entry in a month keeps a null cell there.
                If dtnew.Select("FinFeeTypeName='" & dtArows.Rows(ll)("FinFeeTypeNos") & "'").Count > 0 Then
                    dtnew.Select("FinFeeTypeName='" & dtArows.Rows(ll)("FinFeeTypeNos") & "'")(0)("amoney" & Val(strCurMonth) + ii & "") = Val(dtArows.Rows(ll)("moneys"))
                End If
            Next

        Next


        For kk As Integer = 0 To dtnew.Rows.Count - 1
            ' Replaces each code with its FinItemNewNameC. Every group code needs a matching
            ' MTFinItem row, since Rows(0) of the lookup is read.
            dtnew.Rows(kk)("FinFeeTypeName") = GET_MTFinItem(Val(dtnew.Rows(kk)("FinFeeTypeName"))).Rows(0)("FinItemNewNameC")
        Next




        Dim drnewaa As DataRow
        drnewaa = dtnew.NewRow
        drnewaa("FinFeeTypeName") = "小计"

        For ll As Integer = 0 To aa - 1
            ' Sums one month column over the group rows; Val of an empty cell's text gives 0.
            drnewaa("amoney" & Val(strCurMonth) + ll & "") = dtnew.AsEnumerable().Sum(Function(r) Val(r("amoney" & Val(strCurMonth) + ll & "").ToString()))

        Next
        ' Sums totalamoney over the group rows added so far. The 小计 row itself is added only
        ' afterwards, so it is not counted.
        drnewaa("totalamoney") = dtnew.AsEnumerable().Sum(Function(r) r("totalamoney"))
        dtnew.Rows.Add(drnewaa)

        Dim drnewa As DataRow
        drnewa = dtnew.NewRow
        ' 合计 starts from the 小计 values and then gains the three rows built below.
        drnewa("FinFeeTypeName") = "合计"
        For mm As Integer = 0 To aa - 1
            drnewa("amoney" & Val(strCurMonth) + mm & "") = drnewaa("amoney" & Val(strCurMonth) + mm & "")
        Next
        drnewa("totalamoney") = drnewaa("totalamoney")



        Dim drnewaaa As DataRow
        drnewaaa = dtnew.NewRow
        drnewaaa("FinFeeTypeName") = "不可分摊费用"
        drnewaaa("totalamoney") = 0

        For l As Integer = 0 To dtNoTShare.Rows.Count - 1

            For k As Integer = 0 To aa - 1
                ' Each query row lands in the column of its month and is also added to 合计's month
                ' cell and to both totals. A month without a row leaves this row's cell null.
                If Val(strCurMonth) + k = Val(dtNoTShare.Rows(l)("d2")) Then
                    drnewaaa("amoney" & Val(strCurMonth) + k & "") = Val(dtNoTShare.Rows(l)("moneys"))
                    drnewa("amoney" & Val(strCurMonth) + k & "") += Val(dtNoTShare.Rows(l)("moneys"))
                End If
            Next
            drnewaaa("totalamoney") += Val(dtNoTShare.Rows(l)("moneys"))
            drnewa("totalamoney") += Val(dtNoTShare.Rows(l)("moneys"))

        Next
        dtnew.Rows.Add(drnewaaa)




        '各项费用
        '管理费用分摊
        Dim drnewaaaa As DataRow
        drnewaaaa = dtnew.NewRow
        drnewaaaa("FinFeeTypeName") = "管理费用分摊"
        drnewaaaa("totalamoney") = 0

        For l As Integer = 0 To dtTShare.Rows.Count - 1

            For k As Integer = 0 To aa - 1
                If Val(strCurMonth) + k = Val(dtTShare.Rows(l)("d2")) Then
                    drnewaaaa("amoney" & Val(strCurMonth) + k & "") = Val(dtTShare.Rows(l)("moneys"))
                    drnewa("amoney" & Val(strCurMonth) + k & "") += Val(dtTShare.Rows(l)("moneys"))
                End If
            Next
            drnewaaaa("totalamoney") += Val(dtTShare.Rows(l)("moneys"))
            drnewa("totalamoney") += Val(dtTShare.Rows(l)("moneys"))

        Next
        dtnew.Rows.Add(drnewaaaa)

        Dim drnewaaaaa As DataRow
        drnewaaaaa = dtnew.NewRow
        drnewaaaaa("FinFeeTypeName") = "管理费用分摊(550222)"
        drnewaaaaa("totalamoney") = 0

        For l As Integer = 0 To dtTShares.Rows.Count - 1

            For k As Integer = 0 To aa - 1
                If Val(strCurMonth) + k = Val(dtTShares.Rows(l)("d2")) Then
                    drnewaaaaa("amoney" & Val(strCurMonth) + k & "") = Val(dtTShares.Rows(l)("moneys"))
                    drnewa("amoney" & Val(strCurMonth) + k & "") += Val(dtTShares.Rows(l)("moneys"))

                End If
            Next
            drnewaaaaa("totalamoney") += Val(dtTShares.Rows(l)("moneys"))
            drnewa("totalamoney") += Val(dtTShares.Rows(l)("moneys"))
        Next


        dtnew.Rows.Add(drnewaaaaa)
        ' 合计 is the final row, after the group rows, 小计, 不可分摊费用 and the two 管理费用分摊 rows.
        dtnew.Rows.Add(drnewa)

        dt = dtnew
        Return True
    End Function


    ''' <summary>
    ''' Looks up finance items by number. With no argument it returns an empty table with the six
    ''' result columns, all strings defaulting to "". Otherwise it queries MTFinItem for rows
    ''' matching any of the given numbers. Callers read Rows(0) for a single number, so a number
    ''' with no row gives an empty result.
    ''' </summary>
    Private Function GET_MTFinItem(ByVal ParamArray arrFinItemNo() As String) As DataTable
        Dim tabResult As DataTable = Nothing
        Dim strSQL As String

        '如果不传入参数(特殊处理)
        If arrFinItemNo.Length = 0 Then
            '构造空表
            tabResult = New DataTable()
            tabResult.Columns.AddRange(New DataColumn() _
                                       {New DataColumn() With {.ColumnName = "FinItemNo", .DataType = GetType(String), .DefaultValue = ""},
                                       New DataColumn() With {.ColumnName = "FinItemNameC", .DataType = GetType(String), .DefaultValue = ""},
                                       New DataColumn() With {.ColumnName = "FinItemLevel", .DataType = GetType(String), .DefaultValue = ""},
                                       New DataColumn() With {.ColumnName = "FinItemCDType", .DataType = GetType(String), .DefaultValue = ""},
                                       New DataColumn() With {.ColumnName = "FinItemNewNameC", .DataType = GetType(String), .DefaultValue = ""},
                                       New DataColumn() With {.ColumnName = "DebitCreditFlag", .DataType = GetType(String), .DefaultValue = ""}})

            Return tabResult
        End If

        strSQL = ""

        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & vbTab & "MTFinItem.FinItemNo"
        strSQL = strSQL & vbCrLf & vbTab & ",ISNULL(MTFinItem.FinItemNameC,'') As 'FinItemNameC'"
        strSQL = strSQL & vbCrLf & vbTab & ",ISNULL(SysConst.Language1,'') As 'FinItemLevel'"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFinItem.FinItemCDType"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFinItem.FinItemNewNameC"
        strSQL = strSQL & vbCrLf & vbTab & ",MTFinItem.DebitCreditFlag"
        strSQL = strSQL & vbCrLf & "From"
        ' FinItemLevel text comes from the SysConst row with the fixed ConvertIdx whose ConstValue
        ' equals the item's level. The left join keeps items without such a row, and ISNULL turns
        ' the missing text into "".
        strSQL = strSQL & vbCrLf & vbTab & "MTFinItem Left Join SysConst"
        strSQL = strSQL & vbCrLf & vbTab & "On SysConst.ConvertIdx = 7000211"
        strSQL = strSQL & vbCrLf & vbTab & "And MTFinItem.FinItemLevel = SysConst.ConstValue"
        strSQL = strSQL & vbCrLf & "Where"
        strSQL = strSQL & vbCrLf & vbTab & "("

        ' Builds an Or list inside the parentheses, with each number passed through
        ' SB_FormatSQLString: two numbers a and b give FinItemNo = 'a' Or FinItemNo = 'b'.
        For intI As Integer = 0 To UBound(arrFinItemNo)
            If intI = 0 Then
                strSQL = strSQL & vbCrLf & vbTab & "MTFinItem.FinItemNo = '" & Me.G_objService.SB_FormatSQLString(arrFinItemNo(intI)) & "'"
            Else
                strSQL = strSQL & vbCrLf & vbTab & "Or MTFinItem.FinItemNo = '" & Me.G_objService.SB_FormatSQLString(arrFinItemNo(intI)) & "'"
            End If
        Next

        strSQL = strSQL & vbCrLf & vbTab & ")"

        tabResult = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        Return tabResult
    End Function
End Class
