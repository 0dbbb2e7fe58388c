' Builds a cost table for a month range within one year from voucher fee lines. The range is
' checked and turned into a date filter from January 1 of that year to the first day after the end
' month, and five grouped queries run with it. Their results become one row per fee group, with a
' column per month plus totalamoney, followed by 小计, 不可分摊费用, two 管理费用分摊 rows and 合计, returned
' through dt. On a bad range Eorr gets the message, dt is untouched and the result is False.
Option Strict Off
Imports CalvoBex
Imports System.Data.SqlClient
Imports AWSysPrevlige
Imports System.Data
Imports LanleTec
Imports System.Data.OleDb
Partial Public Class FinBusinessAnalysis
    Inherits LanleTec.SvcHBill

#Region "指纹费主营业务成本项目"
    Public Function GetTaxesDues(ByVal ltype As Integer, ByVal Begintime As String, ByVal overtime As String, ByVal StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional ByVal StrAddsqls As String = "") As Boolean
        Dim strSql As String
        Dim strSqls As String

        Dim strSqls333 As String
        ' Begintime and overtime are read with the year in the first four characters and the month
        ' in the last two, e.g. "2023-03"; Val and formatting turn them into "2023" and "03".
        Dim V_Year As String = Microsoft.VisualBasic.Val(Microsoft.VisualBasic.Left(Begintime, 4)).ToString("0000")
        Dim mi As Integer
        Dim Strw As String
        Dim nr, nr1, nr11, nr12, nrtotal, newr As DataRow
        Dim dts, dt2, dt3, dt4, dt5, dt1 As DataTable
        Dim V_Year1 As String = Microsoft.VisualBasic.Val(Microsoft.VisualBasic.Left(overtime, 4)).ToString("0000")
        Dim StrSS As String
        Dim StrSS1 As String
        Dim im As Integer
        Dim m As Integer
        Dim i As Integer
        Dim rowsMatched As EnumerableRowCollection(Of DataRow)
        If Microsoft.VisualBasic.Val(V_Year) <> Microsoft.VisualBasic.Val(V_Year1) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return (False)
        End If
        Dim Months As String = Microsoft.VisualBasic.Val(Microsoft.VisualBasic.Right(Begintime, 2)).ToString("00")
        Dim Months1 As String = Microsoft.VisualBasic.Right(overtime, 2)
        If Microsoft.VisualBasic.Val(Months) > Microsoft.VisualBasic.Val(Months1) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return (False)
        End If
        ' Number of month columns: begin month 03 and end month 05 give 3.
        mi = CInt(Microsoft.VisualBasic.Val(Months1) - Microsoft.VisualBasic.Val(Months) + 1)
        Dim strwhere As String = ""
        Dim StrLastto As String = ""
        StrLastto = V_Year1
        ' strwhere is the month after the end month, in two digits, and StrLastto is its year. End
        ' month 05 gives 06 in the same year, and end month 12 gives 01 in the next year, so the
        ' filters can use an exclusive upper bound.
        If Microsoft.VisualBasic.Val(Months1) < 9 Then
            strwhere = "0" + (Microsoft.VisualBasic.Val(Months1) + 1).ToString + ""
        Else
            If Microsoft.VisualBasic.Val(Months1) = 9 Then
                strwhere = "10"
            Else
                If Microsoft.VisualBasic.Val(Months1) < 12 Then
                    strwhere = "" + (Microsoft.VisualBasic.Val(Months1) + 1).ToString + ""
                Else
                    strwhere = "01"
                    StrLastto = "" + (Microsoft.VisualBasic.Val(V_Year1) + 1).ToString + ""
                End If

            End If
        End If
        ' Strw covers the begin month to the end month, and StrSS covers the same months a year
        ' earlier. StrSS1 runs from January to the end month a year earlier, and strSqls333 holds
        ' the plan year with months 1 to the end month. Each appends the caller's condition text
        ' unchanged, so that text must start with its own " and".
        Strw = " and finvoucher.voucherdate>='" + V_Year + "-" + Months + "-01 00:00:00.000' and finvoucher.voucherdate<'" + StrLastto + "-" + strwhere + "-01 00:00:00.000'" + StrAddsql
        StrSS = " and finvoucher.voucherdate>='" + (CDbl(V_Year) - 1).ToString + "-" + Months + "-01 00:00:00.000' and finvoucher.voucherdate<'" + (CDbl(StrLastto) - 1).ToString + "-" + strwhere + "-01 00:00:00.000'" + StrAddsql
        ' Filter used by every query below. For 2023-03 to 2023-05 it selects voucherdate from
        ' 2023-01-01 up to but not including 2023-06-01, so months before the begin month are read
        ' too.
        strSql = " and finvoucher.voucherdate>='" + V_Year + "-01-01 00:00:00.000' and finvoucher.voucherdate<'" + StrLastto + "-" + strwhere + "-01 00:00:00.000'" + StrAddsql
        StrSS1 = " and finvoucher.voucherdate>='" + (CDbl(V_Year) - 1).ToString + "-01-01 00:00:00.000' and finvoucher.voucherdate<'" + (CDbl(StrLastto) - 1).ToString + "-" + strwhere + "-01 00:00:00.000'" + StrAddsql
        strSqls333 = " and FeePlanYear='" & V_Year & "' and FeePlanMonth>='1' and" & "  FeePlanMonth<='" & (Microsoft.VisualBasic.Val(Months1)).ToString & "'" & StrAddsqls
        strSqls = ""

        ' dt2 holds debit sums per fee group and month. Codes starting 5501 collapse into one
        ' four-character group, codes starting 5502 group by their first six characters, and the
        ' four listed codes are left out.
        strSqls = "  select (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end) FinFeeTypeNos,year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        strSqls = strSqls & vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSqls = strSqls & vbCrLf & "  left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299'"
        strSqls = strSqls & vbCrLf & "  and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')"
        strSqls = strSqls & vbCrLf & "" & strSql & ""
        strSqls = strSqls & vbCrLf & "   group by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end),year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        dt2 = G_objService.DB_ExecSelectSQLTable(strSqls, False)

        ' dt1 holds the same groups summed over the whole filter range, ordered by group; each of
        ' its rows becomes one output row, in this order.
        strSqls = "  select (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end) FinFeeTypeNos,SUM( VouDebitFee) moneys "
        strSqls = strSqls & vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSqls = strSqls & vbCrLf & "  left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299'"
        strSqls = strSqls & vbCrLf & "  and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')"
        strSqls = strSqls & vbCrLf & "" & strSql & ""
        strSqls = strSqls & vbCrLf & "   group by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end)"
        strSqls = strSqls & vbCrLf & "   order by (case when left(FinFeeTypeNo,4)='5501' then left(FinFeeTypeNo,4) else left(FinFeeTypeNo,6) end)"
        dt1 = G_objService.DB_ExecSelectSQLTable(strSqls, False)

        '不可分摊费用
        strSqls = "   select  year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) -sum(VouCreditFee) moneys "
        strSqls = strSqls & vbCrLf & "   from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSqls = strSqls & vbCrLf & "   left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   (FinFeeTypeNo  like '5301%' or FinFeeTypeNo like '5601%')"
        strSqls = strSqls & vbCrLf & "" & strSql & ""
        strSqls = strSqls & vbCrLf & "   group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        ' dts holds debit minus credit per month for codes starting 5301 or 5601.
        dts = G_objService.DB_ExecSelectSQLTable(strSqls, False)
        '管理费用分摊
        strSqls = " select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        strSqls = strSqls & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSqls = strSqls & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221'"
        strSqls = strSqls & vbCrLf & strSql & ""
        strSqls = strSqls & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        ' dt4 holds debit sums per month for code 550221 only; dt5 below does the same for 550222.
        dt4 = G_objService.DB_ExecSelectSQLTable(strSqls, False)
        '管理费用分摊
        strSqls = " select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        strSqls = strSqls & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        strSqls = strSqls & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550222'"
        strSqls = strSqls & vbCrLf & strSql & ""
        strSqls = strSqls & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)"
        dt5 = G_objService.DB_ExecSelectSQLTable(strSqls, False)

        dt3 = New DataTable
        ' All columns are added without a type, so they are String columns. The += steps further
        ' down rely on Option Strict Off to add their text as numbers and store each sum back as
        ' text.
        dt3.Columns.Add("FinFeeTypeName")
        For m = 0 To mi - 1
            ' Month columns use the month number without a leading zero, e.g. amoney3 for March,
            ' because Months goes through CDbl.
            dt3.Columns.Add("amoney" + (CDbl(Months) + m).ToString + "") '科目金额
        Next
        dt3.Columns.Add("totalamoney")
        For im = 0 To dt1.Rows.Count - 1
            newr = dt3.NewRow
            newr("FinFeeTypeName") = Trim(dt1.Rows(im)("FinFeeTypeNos"))
            ' totalamoney is the group's sum over the whole filter range, which starts in January.
            ' For a range starting after January it can therefore exceed the sum of the month
            ' columns shown.
            newr("totalamoney") = Microsoft.VisualBasic.Val(dt1.Rows(im)("moneys"))
            dt3.Rows.Add(newr)
        Next
        For m = 0 To mi - 1
            Dim dtMonth As DataTable = New DataTable
            ' Month cells are filled from the dt2 rows whose d2 matches. A group with no entry in
            ' a month keeps a null cell, which the 小计 step reads as 0.
            dt2.DefaultView.RowFilter = "  d2='" & (CDbl(Months) + m).ToString & "'"
            dtMonth = dt2.DefaultView.ToTable
            For glt As Integer = 0 To dtMonth.Rows.Count - 1
                ' Rows are still matched by fee-group code here, so the names must not be replaced
                ' until after this loop.
                rowsMatched = dt3.AsEnumerable.Where(Function(x) Trim(x("FinFeeTypeName").ToString) = Trim(dtMonth.Rows(glt)("FinFeeTypeNos").ToString))
                If rowsMatched.Count > 0 Then
                    rowsMatched.First.Item(("amoney" + (CDbl(Months) + m).ToString) + "") = Microsoft.VisualBasic.Val(dtMonth.Rows(glt)("moneys"))
                End If
            Next
        Next
        For i = 0 To dt3.Rows.Count - 1
            ' Replaces each code with its FinItemNewNameC. Val turns the code into a number, which
            ' is passed on as text. Every group code needs a matching MTFinItem row, since Rows(0)
            ' of the lookup is read.
            dt3.Rows(i).Item("FinFeeTypeName") = GET_MTFinItem(Microsoft.VisualBasic.Val(dt3.Rows(i)("FinFeeTypeName"))).Rows(0)("FinItemNewNameC")
        Next
        nr = dt3.NewRow
        nr("FinFeeTypeName") = "小计"
        For k As Integer = 0 To mi - 1
            ' Sums one month column over the group rows; Val of an empty cell's text gives 0.
            nr("amoney" + (CDbl(Months) + k).ToString + "") = dt3.AsEnumerable.Sum(Function(x) Microsoft.VisualBasic.Val(x("amoney" + (CDbl(Months) + k).ToString + "").ToString))
        Next
        nr("totalamoney") = dt3.AsEnumerable.Sum(Function(x) Microsoft.VisualBasic.Val(x("totalamoney").ToString))
        dt3.Rows.Add(nr)
        ' 合计 starts as a copy of 小计 and then gains the three rows built below; it is added last so
        ' that it ends the table.
        nr1 = dt3.NewRow
        nr1("FinFeeTypeName") = "合计"
        For m = 0 To mi - 1
            nr1("amoney" + (CDbl(Months) + m).ToString + "") = nr("amoney" + (CDbl(Months) + m).ToString + "")
        Next
        nr1("totalamoney") = nr("totalamoney")
        '不可分摊费用
        nr11 = dt3.NewRow
        nr11("FinFeeTypeName") = "不可分摊费用"
        nr11("totalamoney") = 0
        For i = 0 To dts.Rows.Count - 1
            For im = 0 To mi - 1
                ' A dts row is placed only when its month lies in the column range, but its amount
                ' is added to both totals either way. Months before the begin month therefore
                ' count in totalamoney only.
                If (CDbl(Months) + im) = Microsoft.VisualBasic.Val(dts.Rows(i)("d2")) Then
                    nr11("amoney" + (CDbl(Months) + im).ToString + "") = Microsoft.VisualBasic.Val(dts.Rows(i)("moneys"))
                    nr1("amoney" + (CDbl(Months) + im).ToString + "") += Microsoft.VisualBasic.Val(dts.Rows(i)("moneys"))
                End If
            Next
            nr11("totalamoney") += Microsoft.VisualBasic.Val(dts.Rows(i)("moneys"))
            nr1("totalamoney") += Microsoft.VisualBasic.Val(dts.Rows(i)("moneys"))
        Next
        dt3.Rows.Add(nr11)
        '管理费用分摊
        nr12 = dt3.NewRow
        nr12("FinFeeTypeName") = "管理费用分摊"
        nr12("totalamoney") = 0
        For i = 0 To dt4.Rows.Count - 1
            For im = 0 To mi - 1
                If (CDbl(Months) + im) = Microsoft.VisualBasic.Val(dt4.Rows(i)("d2")) Then
                    nr12("amoney" + (CDbl(Months) + im).ToString + "") = Microsoft.VisualBasic.Val(dt4.Rows(i)("moneys"))
                    nr1("amoney" + (CDbl(Months) + im).ToString + "") += Microsoft.VisualBasic.Val(dt4.Rows(i)("moneys"))
                End If
            Next
            nr12("totalamoney") += Microsoft.VisualBasic.Val(dt4.Rows(i)("moneys"))
            nr1("totalamoney") += Microsoft.VisualBasic.Val(dt4.Rows(i)("moneys"))
        Next
        dt3.Rows.Add(nr12)

        '管理费用分摊
        nrtotal = dt3.NewRow
        nrtotal("FinFeeTypeName") = "管理费用分摊(550222)"
        nrtotal("totalamoney") = 0
        For i = 0 To dt5.Rows.Count - 1
            For im = 0 To mi - 1
                If (CDbl(Months) + im) = Microsoft.VisualBasic.Val(dt5.Rows(i)("d2")) Then
                    nrtotal("amoney" + (CDbl(Months) + im).ToString + "") = Microsoft.VisualBasic.Val(dt5.Rows(i)("moneys"))
                    nr1("amoney" + (CDbl(Months) + im).ToString + "") += Microsoft.VisualBasic.Val(dt5.Rows(i)("moneys"))
                End If
            Next
            nrtotal("totalamoney") += Microsoft.VisualBasic.Val(dt5.Rows(i)("moneys"))
            nr1("totalamoney") += Microsoft.VisualBasic.Val(dt5.Rows(i)("moneys"))
        Next
        dt3.Rows.Add(nrtotal)
        dt3.Rows.Add(nr1)
        dt = dt3
        Return (True)
    End Function
#End Region
End Class
