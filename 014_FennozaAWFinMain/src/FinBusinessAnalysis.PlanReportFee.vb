' Builds a monthly expense report that compares booked voucher fees with planned fees and with the
' same months of the previous year. PlanReportfee first checks the requested period and turns it
' into date and plan filters. It then runs eight SQL queries through G_objService: a
' selected-months query and a year-to-date query for each of four expense groups. The rows of each
' group are folded into an untyped DataTable with one row per month. That table is returned
' through dt.
Imports System.Data.SqlClient
Imports CalvoBex
Imports System.Xml.XPath
Imports DorneZo

Imports AWSysPrevlige
Imports System.Timers
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Collections.Generic
Imports LanleTec
Imports System.Net.Mail
Partial Public Class FinBusinessAnalysis
    Inherits SvcHBill

    ''' <summary>
    ''' Returns True and fills dt with one row per month from the start month to the end month of a
    ''' single year. On a bad period it returns False, sets Eorr to a message and leaves dt
    ''' untouched. Begintime and Overtime are read as a year in their first four characters and a
    ''' month in their last two, for example "2023-03". StrAddsqls is appended as raw SQL to each
    ''' voucher date filter and to the plan filter, so it must be valid against every query built
    ''' below.
    ''' </summary>
    Public Function PlanReportfee(ltype As Integer, Begintime As String, Overtime As String, StrAddsql As String, ByRef dt As DataTable, Optional ByRef Eorr As String = "", Optional StrAddsqls As String = "") As Boolean
        '获取总金额,StrAddsqls为额外查询条件
        Dim i As Integer
        Dim Syear As String
        Dim Eyear As String

        Dim Smonth As String
        Dim Emonth As String
        Dim mount As Integer
        Dim Sqlwordsmoneys As String
        Dim Sqlwordsmonesprior As String

        Dim Sqlwordss As String
        Dim SqlwordssB As String
        Dim SqlwordsSecbonus As String

        Dim declareTime As String
        Dim StrPla As String

        Dim Dtfee As System.Data.DataTable
        Dim Dtmanagent As System.Data.DataTable
        Dim Dtbusinese As System.Data.DataTable
        Dim Dtbusinprior As System.Data.DataTable
        Dim Dtsecbonus As System.Data.DataTable

        Dim DtManag As System.Data.DataTable
        Dim Dtprior As System.Data.DataTable
        Dim Dtall As System.Data.DataTable
        Dim Dtreport As System.Data.DataTable
        Dim Dtprilist As List(Of System.Data.DataRow)
        Dim Dtseclist As List(Of System.Data.DataRow)
        Dim Dtmanaglist As List(Of System.Data.DataRow)
        Dim Dtbusinlist As List(Of System.Data.DataRow)
        Dim i1 As Integer
        Dim t1 As Integer
        Dim t2 As Integer
        Dim t3 As Integer
        Dim month2 As String

        Dim year2 As String

        ' Val drops anything after the digits and Format pads to four places, so "2023-03" gives
        ' "2023".
        Syear = Format(Val(Microsoft.VisualBasic.Left(Begintime, 4)), "0000")
        Eyear = Format(Val(Microsoft.VisualBasic.Left(Overtime, 4)), "0000")
        ' Every filter below takes its year from Syear alone, so a period that crosses a year
        ' boundary is refused.
        If Val(Syear) <> Val(Eyear) Then
            Eorr = "请检查检索条件，范围开始年份需要和范围结束年份相等"
            Return False
        End If
        ' Only Smonth is padded to two digits because it goes straight into a date literal. Emonth
        ' is used only through Val.
        Smonth = Format(Val(Microsoft.VisualBasic.Right(Begintime, 2)), "00")
        Emonth = Microsoft.VisualBasic.Right(Overtime, 2)
        If Val(Smonth) > Val(Emonth) Then
            Eorr = "请检查检索条件，开始月份不能小于结束月份"
            Return False
        End If
        ' This is the number of report rows. For example, months 03 to 05 give 5 - 3 + 1 = 3.
        mount = Val(Emonth) - Val(Smonth) + 1
        month2 = ""
        year2 = ""
        year2 = Eyear
        ' month2 and year2 name the first month after the range, which every voucher filter uses
        ' as an exclusive upper bound. For example, Emonth 5 gives "06", 9 gives "10" and 11 gives
        ' "12". Emonth 12 gives "01" of the next year, so December still ends at the first day of
        ' the following year.
        If Val(Emonth) < 9 Then
            month2 = "0" & Val(Emonth) + 1 & ""
        ElseIf Val(Emonth) = 9 Then
            month2 = "10"
        ElseIf Val(Emonth) < 12 Then
            month2 = "" & Val(Emonth) + 1 & ""
        Else
            month2 = "01"
            year2 = "" & Val(Eyear) + 1 & ""
        End If

        ' This is the selected-months window of the current year. For example, 2023-03 to 2023-05
        ' gives voucherdate >= 2023-03-01 and < 2023-06-01.
        Sqlwordsmoneys = " and finvoucher.voucherdate>='" & Syear & "-" & Smonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & year2 & "-" & month2 & "-01 00:00:00.000'" & StrAddsqls
        ' This is the year-to-date window. It starts on 1 January of Syear and ends at the same
        ' exclusive bound, so it covers January through the end month.
        Sqlwordss = " and finvoucher.voucherdate>='" & Syear & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & year2 & "-" & month2 & "-01 00:00:00.000'" & StrAddsqls
        ' This is the prior-year year-to-date window. Syear - 1 and year2 - 1 rely on late-bound
        ' conversion of the strings to numbers. When the range ends in December, year2 - 1 equals
        ' Eyear, so the bound becomes 1 January of Syear.
        SqlwordsSecbonus = " and finvoucher.voucherdate>='" & Syear - 1 & "-01-01 00:00:00.000' and finvoucher.voucherdate<'" & year2 - 1 & "-" & month2 & "-01 00:00:00.000'" & StrAddsqls
        ' This is the prior-year copy of the selected-months window. For the 03 to 05 example it
        ' covers 2022-03-01 up to 2022-06-01.
        Sqlwordsmonesprior = " and finvoucher.voucherdate>='" & Syear - 1 & "-" & Smonth & "-01 00:00:00.000' and finvoucher.voucherdate<'" & year2 - 1 & "-" & month2 & "-01 00:00:00.000'" & StrAddsqls
        ' The plan filter always spans months 1 to Emonth of Syear, even in the selected-months
        ' queries. There, only plan months that also have a row in the current-period subquery
        ' survive the join.
        SqlwordssB = " and FeePlanYear='" & Syear & "' and FeePlanMonth>='1' and  FeePlanMonth<='" & Val(Emonth) & "'" & StrAddsqls

        '-----------------所有费用计划----------------

        declareTime = ""
        ' The query has three parts. Subquery a sums current debit fees per year and month and
        ' drives the result. Subquery b holds the prior-year sums and joins on the same month one
        ' year earlier. Plans sums planned amounts per year, month and item number. Because Plans
        ' keeps the item number, one month of a can come back as several rows, one per plan item.
        ' A month with no current vouchers produces no row at all. m1, m2 and m3 are the three
        ' sums with NULL turned into 0.
        declareTime = "   select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' "
        ' The general group takes fee types starting with 5501 or 5502 but leaves out four codes.
        ' Three of those codes are queried on their own further down. The same filter is repeated
        ' on FeeFinItemNo for the plan side.
        declareTime = declareTime & vbCrLf & " and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299' and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')  "
        declareTime = declareTime & vbCrLf & Sqlwordsmoneys
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate))a "
        declareTime = declareTime & vbCrLf & " left join (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,"
        declareTime = declareTime & vbCrLf & " SUM( VouDebitFee) moneyss from FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299' "
        declareTime = declareTime & vbCrLf & " and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502') "
        declareTime = declareTime & vbCrLf & Sqlwordsmonesprior
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate))b "
        declareTime = declareTime & vbCrLf & " on a.d1=b.d1+1 and a.d2=b.d2 "
        declareTime = declareTime & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        declareTime = declareTime & vbCrLf & "left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo"
        declareTime = declareTime & vbCrLf & "  where FeeFinItemNo <>'55020102' and FeeFinItemNo <>'550221' and FeeFinItemNo <>'550222' and FeeFinItemNo <>'550299' and (left(FeeFinItemNo,4)='5501' or left(FeeFinItemNo,4)='5502')  "
        declareTime = declareTime & vbCrLf & SqlwordssB
        declareTime = declareTime & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on  a.d1=Plans.d1 and a.d2=Plans.d2 "
        ' Dtfee holds the general group for the selected months and is matched to report rows by
        ' month number.
        Dtfee = G_objService.DB_ExecSelectSQLTable(declareTime, False)


        StrPla = ""
        ' This has the same shape as the previous query but uses the year-to-date windows for a
        ' and b. Its rows are summed into the Total columns rather than matched per month.
        StrPla = vbCrLf & "   select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneys "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' "
        StrPla = StrPla & vbCrLf & " and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299' and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502')  "
        StrPla = StrPla & vbCrLf & Sqlwordss
        StrPla = StrPla & vbCrLf & " group by  year(finvoucher.voucherdate) ,month(finvoucher.voucherdate))a "
        StrPla = StrPla & vbCrLf & " left join (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,"
        StrPla = StrPla & vbCrLf & " SUM( VouDebitFee) moneyss from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where   FinFeeTypeNo <>'55020102' and FinFeeTypeNo <>'550221' and FinFeeTypeNo <>'550222' and FinFeeTypeNo <>'550299' "
        StrPla = StrPla & vbCrLf & " and (left(FinFeeTypeNo,4)='5501' or left(FinFeeTypeNo,4)='5502') "
        StrPla = StrPla & vbCrLf & SqlwordsSecbonus
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate))b "
        StrPla = StrPla & vbCrLf & " on  a.d1=b.d1+1 and a.d2=b.d2 "
        StrPla = StrPla & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        StrPla = StrPla & vbCrLf & "left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo"
        StrPla = StrPla & vbCrLf & "  where FeeFinItemNo <>'55020102' and FeeFinItemNo <>'550221' and FeeFinItemNo <>'550222' and FeeFinItemNo <>'550299' and (left(FeeFinItemNo,4)='5501' or left(FeeFinItemNo,4)='5502')  "
        StrPla = StrPla & vbCrLf & SqlwordssB
        StrPla = StrPla & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on  a.d1=Plans.d1 and a.d2=Plans.d2"
        ' Dtprior holds year-to-date rows for the general group. Months can repeat here because of
        ' the per-item plan join.
        Dtprior = G_objService.DB_ExecSelectSQLTable(StrPla, False)
        '------------------------

        '----------------管理人员费用--------------------------------------------
        '------筛选出当月数据-----------当月数据在找出费用计划

        '-----------end----------------
        declareTime = "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneys "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221' "
        declareTime = declareTime & vbCrLf & Sqlwordsmoneys
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        declareTime = declareTime & vbCrLf & " left join (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneyss "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221' "
        declareTime = declareTime & vbCrLf & Sqlwordsmonesprior
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        declareTime = declareTime & vbCrLf & " on a.d1=b.d1+1 and a.d2=b.d2 "
        declareTime = declareTime & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        declareTime = declareTime & vbCrLf & " left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo  "
        declareTime = declareTime & vbCrLf & "  where  FeeFinItemNo ='550221' "
        declareTime = declareTime & vbCrLf & SqlwordssB
        declareTime = declareTime & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on a.d1=Plans.d1 and a.d2=Plans.d2  "
        ' Dtmanagent feeds the Management columns of the matching month.
        Dtmanagent = G_objService.DB_ExecSelectSQLTable(declareTime, False)

        ' This is the year-to-date version for '550221'. Its rows are summed into the
        ' TotalManagement columns.
        StrPla = "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneys "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        StrPla = StrPla & vbCrLf & "left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221' "
        StrPla = StrPla & vbCrLf & Sqlwordss
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        StrPla = StrPla & vbCrLf & " left join (select  year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2, SUM( VouDebitFee) moneyss "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        StrPla = StrPla & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550221' "
        StrPla = StrPla & vbCrLf & SqlwordsSecbonus
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        StrPla = StrPla & vbCrLf & " on a.d1=b.d1+1 and a.d2=b.d2 "
        StrPla = StrPla & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        StrPla = StrPla & vbCrLf & " left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo  "
        StrPla = StrPla & vbCrLf & "  where  FeeFinItemNo ='550221' "
        StrPla = StrPla & vbCrLf & SqlwordssB
        StrPla = StrPla & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on  a.d1=Plans.d1 and a.d2=Plans.d2 "
        DtManag = G_objService.DB_ExecSelectSQLTable(StrPla, False)
        '------------------------------------------------------------------

        '---------------------------------------
        '----------------业务人员费用--------------------------------------------
        '------筛选出当月数据-----------当月数据在找出费用计划
        '-----------end----------------
        declareTime = "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneys "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & "  left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550222' "
        declareTime = declareTime & vbCrLf & Sqlwordsmoneys
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        declareTime = declareTime & vbCrLf & " left join (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneyss "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID "
        declareTime = declareTime & vbCrLf & " left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo "
        declareTime = declareTime & vbCrLf & " where  FinFeeTypeNo ='550222' "
        declareTime = declareTime & vbCrLf & Sqlwordsmonesprior
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        declareTime = declareTime & vbCrLf & " on  a.d1=b.d1+1 and a.d2=b.d2 "
        declareTime = declareTime & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        declareTime = declareTime & vbCrLf & " left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo  "
        declareTime = declareTime & vbCrLf & " where  FeeFinItemNo ='550222' "
        declareTime = declareTime & vbCrLf & SqlwordssB
        declareTime = declareTime & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on  a.d1=Plans.d1 and a.d2=Plans.d2  "
        ' Dtbusinese feeds the Operation columns of the matching month.
        Dtbusinese = G_objService.DB_ExecSelectSQLTable(declareTime, False)

        ' This is the year-to-date version for '550222'. It is summed into the TotalOperation
        ' columns.
        StrPla = vbCrLf & "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2,isnull(moneysss,0) m3 from (select  year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2, SUM( VouDebitFee) moneys "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        StrPla = StrPla & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550222' "
        StrPla = StrPla & vbCrLf & Sqlwordss
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        StrPla = StrPla & vbCrLf & " left join (select   year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,SUM( VouDebitFee) moneyss "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        StrPla = StrPla & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='550222' "
        StrPla = StrPla & vbCrLf & SqlwordsSecbonus
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        StrPla = StrPla & vbCrLf & " on  a.d1=b.d1+1 and a.d2=b.d2 "
        StrPla = StrPla & vbCrLf & " left join (select FeePlanYear d1,FeeFinItemNo,FeePlanMonth d2,SUM(FeePlanAmount) moneysss from FinFeePlan "
        StrPla = StrPla & vbCrLf & " left join MTSection on FinFeePlan.SessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo "
        StrPla = StrPla & vbCrLf & "   where   FeeFinItemNo ='550222'  "
        StrPla = StrPla & vbCrLf & SqlwordssB
        StrPla = StrPla & vbCrLf & " group by FeePlanYear,FeePlanMonth,FeeFinItemNo)Plans on  a.d1=Plans.d1 and a.d2=Plans.d2  "
        Dtbusinprior = G_objService.DB_ExecSelectSQLTable(StrPla, False)

        ' The bonus group, code '55020102', has no plan subquery. Only the current and prior-year
        ' sums m1 and m2 exist, and the report has no plan column for bonus.
        declareTime = vbCrLf & "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2  from (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneys "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='55020102' "
        declareTime = declareTime & vbCrLf & Sqlwordsmoneys
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        declareTime = declareTime & vbCrLf & " left join (select year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,  SUM( VouDebitFee) moneyss "
        declareTime = declareTime & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo "
        declareTime = declareTime & vbCrLf & " left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='55020102' "
        declareTime = declareTime & vbCrLf & Sqlwordsmonesprior
        declareTime = declareTime & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        declareTime = declareTime & vbCrLf & " on  a.d1=b.d1+1 and a.d2=b.d2 "
        Dtall = G_objService.DB_ExecSelectSQLTable(declareTime, False)

        ' This is the year-to-date bonus query. The isnull inside b does not help months that b
        ' lacks, because the outer left join still yields NULL there. The loop's Val(...ToString)
        ' turns that NULL into 0.
        StrPla = vbCrLf & "  select *,isnull(moneys,0) m1,isnull(moneyss,0) m2 from (select  year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2, SUM( VouDebitFee) moneys "
        StrPla = StrPla & vbCrLf & " from FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='55020102' "
        StrPla = StrPla & vbCrLf & Sqlwordss
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )a "
        StrPla = StrPla & vbCrLf & " left join (select   year(finvoucher.voucherdate) d1,month(finvoucher.voucherdate) d2,isnull(SUM( VouDebitFee),0) moneyss "
        StrPla = StrPla & vbCrLf & " from  FinVoucherFee  inner join FinVoucher on FinVoucherFee.VoucherID=FinVoucher.VoucherID left join MTSection on FinVoucherFee.VouSessionNo=MTSection.SectionNo left join MTProfitCenter on MTSection.ProfitCenterNo=MTProfitCenter.ProfitCenterNo where  FinFeeTypeNo ='55020102' "
        StrPla = StrPla & vbCrLf & SqlwordsSecbonus
        StrPla = StrPla & vbCrLf & " group by year(finvoucher.voucherdate) ,month(finvoucher.voucherdate)  )b "
        StrPla = StrPla & vbCrLf & " on  a.d1=b.d1+1 and a.d2=b.d2 "
        Dtsecbonus = G_objService.DB_ExecSelectSQLTable(StrPla, False)

        '------------------------------------------------------------------------


        Dtreport = New DataTable()
        ' The columns are added without a type, so they hold strings. The += lines below rely on
        ' late-bound conversion to add numbers and store the result back as text.
        Dtreport.Columns.Add("Year")
        Dtreport.Columns.Add("Month")


        ' Each group uses the same naming scheme. The plain name holds the actual amount for the
        ' month and the Plan prefix holds the plan. The "on" prefix holds the same month of the
        ' prior year. The Total names hold the matching year-to-date figures.
        Dtreport.Columns.Add("FeeTaxMoney")
        Dtreport.Columns.Add("PlanFeeTaxMoney")
        Dtreport.Columns.Add("onFeeTaxMoney")

        Dtreport.Columns.Add("TotalFeeTaxMoney")
        Dtreport.Columns.Add("TotalPlanFeeTaxMoney")
        Dtreport.Columns.Add("onTotalFeeTaxMoney")

        Dtreport.Columns.Add("ManagementMoney")
        Dtreport.Columns.Add("PlanManagementMoney")
        Dtreport.Columns.Add("onManagementMoney")

        Dtreport.Columns.Add("TotalManagementMoney")
        Dtreport.Columns.Add("TotalPlanManagementMoney")
        Dtreport.Columns.Add("onTotalManagementMoney")

        Dtreport.Columns.Add("OperationMoney")
        Dtreport.Columns.Add("PlanOperationMoney")
        Dtreport.Columns.Add("onOperationMoney")

        Dtreport.Columns.Add("TotalOperationMoney")
        Dtreport.Columns.Add("TotalPlanOperationMoney")
        Dtreport.Columns.Add("onTotalOperationMoney")
        Dtreport.Columns.Add("BonusMoney")
        Dtreport.Columns.Add("onBonusMoney")

        Dtreport.Columns.Add("TotalBonusMoney")
        Dtreport.Columns.Add("onTotalBonusMoney")
        ' The loop builds one report row for each month of the range, in order. Each row is added
        ' at the end of its iteration.
        For i = 0 To mount - 1
            Dim dr = Dtreport.NewRow

            dr("Year") = Syear
            ' For start month 03 and i = 0, 1, 2, the rows get months 3, 4 and 5. This value is
            ' also the key matched against each query's d2 column.
            dr("Month") = Val(Smonth) + i
            dr("FeeTaxMoney") = 0
            dr("PlanFeeTaxMoney") = 0
            dr("onFeeTaxMoney") = 0
            ' Matching on month alone is enough because every current-period query is restricted
            ' to Syear.
            Dtprilist = (From s In Dtfee.AsEnumerable Where s.Field(Of Integer)("d2") = dr("Month")).ToList

            If Dtprilist.Count > 0 Then
                ' Several rows can share a month, one per plan item, and they repeat the same m1
                ' and m2. Those two are assigned, so duplicates do not inflate them, while m3
                ' differs per item and is added. For example, two plan rows of 100 and 50 give
                ' PlanFeeTaxMoney 150.
                Dtprilist.ForEach(Sub(itms)
                                      dr("FeeTaxMoney") = Val(itms("m1").ToString)
                                      dr("PlanFeeTaxMoney") += Val(itms("m3").ToString)
                                      dr("onFeeTaxMoney") = Val(itms("m2").ToString)
                                  End Sub)


            Else
                ' A month with no current vouchers has no row, so all three values stay 0,
                ' including its plan.
                dr("FeeTaxMoney") = 0
                dr("PlanFeeTaxMoney") = 0
                dr("onFeeTaxMoney") = 0

            End If

            ' The year-to-date totals do not depend on i. Every report row gets the same totals,
            ' covering January through the end month.
            dr("TotalFeeTaxMoney") = 0
            dr("TotalPlanFeeTaxMoney") = 0
            dr("onTotalFeeTaxMoney") = 0
            ' This keeps only the first row seen for each month. For example, if month 1 appears
            ' twice with moneys 200, only 200 is added to TotalFeeTaxMoney and onTotalFeeTaxMoney.
            Dim lSeenMonths As New HashSet(Of Integer)
            For t1 = 0 To Dtprior.Rows.Count - 1
                If lSeenMonths.Add(Dtprior.Rows(t1).Field(Of Integer)("d2")) Then
                    dr("TotalFeeTaxMoney") += Val(Dtprior.Rows(t1)("moneys").ToString)
                    dr("onTotalFeeTaxMoney") += Val(Dtprior.Rows(t1)("moneyss").ToString)
                End If
                ' Plan amounts differ per item row, so this one is added for every row without the
                ' month check. Val of a NULL's empty text adds 0.
                dr("TotalPlanFeeTaxMoney") += Val(Dtprior.Rows(t1)("moneysss").ToString)

            Next
            '----
            dr("ManagementMoney") = 0
            dr("PlanManagementMoney") = 0
            dr("onManagementMoney") = 0
            ' Management rows are matched the same way. Each month has at most one row, so plain
            ' assignment gives the month's values.
            Dtmanaglist = (From s In Dtmanagent.AsEnumerable Where s.Field(Of Integer)("d2") = dr("Month")).ToList

            If Dtmanaglist.Count > 0 Then
                Dtmanaglist.ForEach(Sub(itms)
                                        dr("ManagementMoney") = Val(itms("m1").ToString)
                                        dr("PlanManagementMoney") = Val(itms("m3").ToString)
                                        dr("onManagementMoney") = Val(itms("m2").ToString)
                                    End Sub)


            Else
                dr("ManagementMoney") = 0
                dr("PlanManagementMoney") = 0
                dr("onManagementMoney") = 0

            End If
            dr("TotalManagementMoney") = 0
            dr("TotalPlanManagementMoney") = 0
            dr("onTotalManagementMoney") = 0
            ' No month de-duplication is needed here because the single-code plan join yields one
            ' row per month.
            For t2 = 0 To DtManag.Rows.Count - 1
                dr("TotalManagementMoney") += Val(DtManag.Rows(t2)("moneys").ToString)
                dr("TotalPlanManagementMoney") += Val(DtManag.Rows(t2)("moneysss").ToString)
                dr("onTotalManagementMoney") += Val(DtManag.Rows(t2)("moneyss").ToString)

            Next
            '----
            Dtseclist = (From s In Dtbusinese.AsEnumerable Where s.Field(Of Integer)("d2") = dr("Month")).ToList

            If Dtseclist.Count > 0 Then
                Dtseclist.ForEach(Sub(itms)
                                      dr("OperationMoney") = Val(itms("m1").ToString)
                                      dr("PlanOperationMoney") = Val(itms("m3").ToString)
                                      dr("onOperationMoney") = Val(itms("m2").ToString)
                                  End Sub)


            Else
                dr("OperationMoney") = 0
                dr("PlanOperationMoney") = 0
                dr("onOperationMoney") = 0

            End If
            dr("TotalOperationMoney") = 0
            dr("TotalPlanOperationMoney") = 0
            dr("onTotalOperationMoney") = 0
            ' Like the management totals, these sums cover the whole year-to-date result and are
            ' identical on every report row.
            For i1 = 0 To Dtbusinprior.Rows.Count - 1
                dr("TotalOperationMoney") += Val(Dtbusinprior.Rows(i1)("moneys").ToString)
                dr("TotalPlanOperationMoney") += Val(Dtbusinprior.Rows(i1)("moneysss").ToString)
                dr("onTotalOperationMoney") += Val(Dtbusinprior.Rows(i1)("moneyss").ToString)

            Next

            ''---------------   奖金 ----------------------

            dr("BonusMoney") = 0
            dr("onBonusMoney") = 0
            ' Bonus rows are matched by month but carry only actual and prior-year values.
            Dtbusinlist = (From s In Dtall.AsEnumerable Where s.Field(Of Integer)("d2") = dr("Month")).ToList

            If Dtbusinlist.Count > 0 Then
                Dtbusinlist.ForEach(Sub(itms)
                                        dr("BonusMoney") = Val(itms("m1").ToString)
                                        dr("onBonusMoney") = Val(itms("m2").ToString)
                                    End Sub)


            Else
                dr("BonusMoney") = 0
                dr("onBonusMoney") = 0

            End If

            ''------------------
            dr("TotalBonusMoney") = 0
            dr("onTotalBonusMoney") = 0
            ' These bonus totals sum every year-to-date row. No plan total exists for bonus.
            For t3 = 0 To Dtsecbonus.Rows.Count - 1
                dr("TotalBonusMoney") += Val(Dtsecbonus.Rows(t3)("moneys").ToString)
                dr("onTotalBonusMoney") += Val(Dtsecbonus.Rows(t3)("moneyss").ToString)

            Next


            ' The row is added only after all four groups are filled, so a failure inside the loop
            ' leaves it out of the table.
            Dtreport.Rows.Add(dr)

        Next
        ' dt is assigned only here, after all months are built. The early False returns leave the
        ' caller's table as it was.
        dt = Dtreport

        ' True only means the period passed its checks and the table was built. Eorr keeps
        ' whatever the caller passed in.
        Return True

    End Function
End Class
