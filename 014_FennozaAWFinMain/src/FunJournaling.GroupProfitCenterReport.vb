' Builds a profit-center report table of per-master-code fee totals by merging non-internal and
' internal fee amounts, optionally adding order-bill rows and then filtering to one profit center.
' The function runs two grouped SQL queries over SvcAccount joined to SvcHBill: one for
' non-internal fees (tcount), one for internal fees (dt). It then merges them into zz, which has
' tcount's schema. A matched internal row is subtracted from the non-internal row, and each
' internal row also adds a positive row (unmatched ones add a negated one too). When strsql1 is
' non-empty, two order-bill queries append rows as-is; the result is sorted by master code and, if
' a cost-center clause was found in strsql, filtered to that center's name.
Imports System.Linq
Imports System.Data
Imports CalvoBex.SysBaseCargo
Imports Fennoza.AWSvcMain.SvcMainCargo
Imports Fennoza.LanleTec.FMSMainBaseCargo
Partial Public Class FunJournaling
Inherits LanleTec.SvcHBill
#Region "运营数据--到账--数据量太大，时间长，被弃用了"
    '正式去掉运营分营业部的参数
    Public Function GetGroupprofitCenterNew(ByVal strsql As String, ByVal strsql1 As String) As DataTable

        ' Four trailing spaces keep the Substring calls below inside the string when the
        ' cost-center clause is the last thing in strsql.
        strsql = strsql & "    "

        Dim strsqlcolumn As String

        Dim costcenter As String
        ' The search is case-sensitive and needs this exact spacing. A clause starting at index 0
        ' counts as not found, because only i > 0 is handled.
        Dim i As Integer = strsql.IndexOf(" And SvcAccount.Costcenter")
        Dim newsql1 As String = ""
        Dim newsql As String = ""
        costcenter = ""
        If i > 0 Then
            newsql = strsql.Substring(0, i)
            ' The clause must be shaped as " And SvcAccount.Costcenter = 'xyz' " with a
            ' three-character code. For example, i = 10 becomes 39 after skipping the 26 searched
            ' characters and " = ". Substring(39, 5) is "'xyz'", and i + 6 = 45 resumes after the
            ' value and the one character that follows it.
            i = i + 29
            newsql1 = strsql.Substring(i, 5)
            newsql = newsql & strsql.Substring(i + 6, strsql.Length - (i + 6))
            ' costcenter keeps its quotes, so it can later be dropped straight into SQL as a
            ' literal.
            costcenter = newsql1
            ' The internal-fee query gets a wider filter: a row passes if either the account's
            ' cost center or the fee object's profit center equals the chosen value. The final
            ' RowFilter then decides which rows are kept.
            newsql1 = " and ( svcaccount.Costcenter = " & newsql1 & " or CUSTOMEROBJECT.profitCenterNo = " & newsql1 & ") "
        Else
            ' Without the clause, both queries see the same fragment, costcenter stays empty and
            ' no name filter is applied at the end.
            newsql = strsql
        End If
        Dim tcount As New DataTable
        ' The non-internal query's 27 columns fix zz's schema, and all later rows are written by
        ' position into that layout. The columns are master code (named MAs), a constant 1,
        ' transport and import/export labels, customer, section and department. They continue with
        ' amounts a6–a14, quantity, weight, volume and fee weight, then a19, dates, carrier code,
        ' profit center name, sales name and lock date.
        strsqlcolumn = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,"
        strsqlcolumn = strsqlcolumn & " (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ) a1,"
        strsqlcolumn = strsqlcolumn & " (case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end)a2,"
        strsqlcolumn = strsqlcolumn & " isnull(CUSTOMEROBJECT.OBJECTNAMEC,'')a3,isnull(OPSESSIONNO.SECTIONNAMEC,'')a4,isnull(OPDEPNO.DEPARTMENTNAMEC,'')a5,"
        ' a6–a11 sum TotalFeeAmount for currency types 3, 1 and 0, each split into credit/debit 1
        ' and 0. Account types 3 and 4 and internal fees (InnerFeeType 2) are excluded.
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a6,"
        strsqlcolumn = strsqlcolumn & " sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a7,"
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a8,"
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a9,"
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a10,"
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a11,"
        ' a12 and a13 multiply by the exchange rate, and a rate of zero or less counts as 1. For
        ' example, 100 at rate 6.5 adds 650, while 100 at rate 0 adds 100.
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a12,"
        strsqlcolumn = strsqlcolumn & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a13,"
        ' a14 is a12 minus a13 inside one Convert. With a12 = 650 and a13 = 200, a14 = 450.
        strsqlcolumn = strsqlcolumn & " Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) a14,"
        strsqlcolumn = strsqlcolumn & " Sum(Convert(decimal(18,0),SVCHBILL.PREQTY))a15,Sum(Convert(decimal(18,2),SVCHBILL.PREWT))a16,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL))a17,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) a18,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID)a19,"
        ' A date of 1900-01-01 is shown as an empty string. For export (ImExType 0) the ETD is
        ' used, otherwise the ETA.
        strsqlcolumn = strsqlcolumn & " ( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end)a20,"
        strsqlcolumn = strsqlcolumn & " (CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) a212,ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) a22,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01')  FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
        strsqlcolumn = strsqlcolumn & "      LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
        strsqlcolumn = strsqlcolumn & "    LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        strsqlcolumn = strsqlcolumn & "    LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        strsqlcolumn = strsqlcolumn & "    LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo "
        strsqlcolumn = strsqlcolumn & "     left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
        ' strsql is appended verbatim, including the original cost-center clause, so it must start
        ' with "and". Rows without a profit center name or customer name are dropped. SQL is built
        ' by concatenation, so callers control the full text of these fragments.
        strsqlcolumn = strsqlcolumn & "    WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SvcAccount.InnerFeeType <> 2 And SvcAccount.AccountType <> 4 and ProfitCenterNameC is not null and OBJECTNAMEC is not null  " & strsql

        ' Accounts with cost center '044' are kept only when the operation section is '025'. The
        ' internal query applies the same rule.
        strsqlcolumn = strsqlcolumn & " and (svchbill.OPSessionNo='025' or svcaccount.Costcenter<>'044') "
        ' Grouping includes HBillID and the lock date, so one master code can give several rows.
        strsqlcolumn = strsqlcolumn & "     GROUP BY SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECT.OBJECTNAMEC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),Costcenter.ProfitCenterNameC,HBLSalesNo.EmployeeNameC "
        Dim str As String

        ' The internal-fee query has one column more before the amounts (b3, fee object's profit
        ' center) and one extra at the end (bn, always 0). dt's positions are therefore shifted by
        ' one from position 4: b7 is at 8, Costcenter name at 25, bn at 28.
        str = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,(case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ) b1,(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end) b2,isnull(mtcenter.ProfitCenterNameC,'') b3,isnull(CUSTOMEROBJECTs.OBJECTNAMEC,'') b4,isnull(OPSESSIONNO.SECTIONNAMEC,'') b5,isnull(OPDEPNO.DEPARTMENTNAMEC,'') b6,"
        str = str & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b7,"
        str = str & "sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b8,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b9,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b10,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b11,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b12,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b13,"
        str = str & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b14,"
        str = str & "Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND "
        str = str & "ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) b15,"
        str = str & "Sum(Convert(decimal(18,0),SVCHBILL.PREQTY)) b16,Sum(Convert(decimal(18,2),SVCHBILL.PREWT)) b17,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL)) b18,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) b19,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID) b20,( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end) b21,(CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) b22,ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) b23,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01')"

        str = str & ",0 bn FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
        ' Two MTOBJECT joins serve different roles. CUSTOMEROBJECT follows the fee object and
        ' feeds mtcenter (b3), while CUSTOMEROBJECTs follows the order customer (b4).
        str = str & "    LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo = CUSTOMEROBJECT.OBJECTNO"
        str = str & "    LEFT JOIN MTOBJECT AS CUSTOMEROBJECTs ON SVCORDERCUSTOMER.CustomerNo = CUSTOMEROBJECTs.OBJECTNO"
        str = str & "     LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        str = str & "     LEFT JOIN MTProfitCenter AS mtcenter ON CUSTOMEROBJECT.profitCenterNo = mtcenter.ProfitCenterNo  "
        str = str & "     LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        str = str & "     LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo"
        str = str & "    left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID   left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
        ' Only CreditDebitType = 1 rows pass here, so the credit/debit 0 sums (b8, b10, b12, b14
        ' and the subtracted half of b15) come out as zero. newsql without the original clause is
        ' followed by the widened newsql1.
        str = str & "    WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SVCACCOUNT.INNERFEETYPE = 2 And SVCACCOUNT.ACCOUNTTYPE <> 4 And SvcAccount.CreditDebitType = 1  and mtcenter.ProfitCenterNameC is not null and CUSTOMEROBJECTs.OBJECTNAMEC is not null  " & newsql & newsql1
        str = str & " and (svchbill.OPSessionNo='025' or svcaccount.Costcenter<>'044') "
        str = str & "     GROUP BY Costcenter.ProfitCenterNameC,SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECTs.OBJECTNAMEC,mtcenter.ProfitCenterNameC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),HBLSalesNo.EmployeeNameC "


        ' dt must be a modifiable table, because its bn column is written in the merge loop and
        ' read in the next one.
        Dim dt As DataTable = G_objService.DB_ExecSelectSQLTable(str, False)
        tcount = G_objService.DB_ExecSelectSQLTable(strsqlcolumn, False)
        ' Clone copies the schema only, so zz starts empty with tcount's column names and types.
        Dim zz As DataTable = tcount.Clone
        For j As Integer = 0 To tcount.Rows.Count - 1
            ' The match is on master code alone, compared as text. Only the first internal row
            ' with that code is used and marked.
            Dim cun = From em In dt Where em(0) = tcount.Rows(j).Item(0).ToString Select em
            If cun.Count > 0 Then
                Dim iu As DataRow = cun.First
                Dim iyy As DataRow = zz.NewRow
                iyy(0) = tcount.Rows(j).Item(0).ToString
                iyy(1) = tcount.Rows(j).Item(1).ToString
                iyy(2) = tcount.Rows(j).Item(2).ToString
                iyy(3) = tcount.Rows(j).Item(3).ToString
                iyy(4) = tcount.Rows(j).Item(4).ToString
                iyy(5) = tcount.Rows(j).Item(5).ToString
                iyy(6) = tcount.Rows(j).Item(6).ToString
                ' Amount columns 7–15 become non-internal minus internal. For example, a6 = 500
                ' and b7 = 120 give 380. Val reads only a '.' decimal separator and stops at the
                ' first non-numeric character.
                iyy(7) = Val(tcount.Rows(j).Item(7).ToString) - Val(cun.First.Item("b7"))
                iyy(8) = Val(tcount.Rows(j).Item(8).ToString) - Val(cun.First.Item("b8"))
                iyy(9) = Val(tcount.Rows(j).Item(9).ToString) - Val(cun.First.Item("b9"))
                iyy(10) = Val(tcount.Rows(j).Item(10).ToString) - Val(cun.First.Item("b10"))
                iyy(11) = Val(tcount.Rows(j).Item(11).ToString) - Val(cun.First.Item("b11"))
                iyy(12) = Val(tcount.Rows(j).Item(12).ToString) - Val(cun.First.Item("b12"))
                iyy(13) = Val(tcount.Rows(j).Item(13).ToString) - Val(cun.First.Item("b13"))
                iyy(14) = Val(tcount.Rows(j).Item(14).ToString) - Val(cun.First.Item("b14"))
                ' Column 15 uses CDbl, which parses with the current culture, instead of Val.
                iyy(15) = CDbl(tcount.Rows(j).Item(15).ToString) - Val(cun.First.Item("b15"))
                iyy(16) = tcount.Rows(j).Item(16).ToString
                iyy(17) = tcount.Rows(j).Item(17).ToString
                iyy(18) = tcount.Rows(j).Item(18).ToString
                iyy(19) = tcount.Rows(j).Item(19).ToString
                iyy(20) = tcount.Rows(j).Item(20).ToString
                iyy(21) = tcount.Rows(j).Item(21).ToString
                iyy(22) = tcount.Rows(j).Item(22).ToString
                iyy(23) = tcount.Rows(j).Item(23).ToString
                iyy(24) = tcount.Rows(j).Item(24).ToString
                iyy(25) = tcount.Rows(j).Item(25).ToString
                iyy(26) = tcount.Rows(j).Item(26).ToString
                zz.Rows.Add(iyy)
                ' Setting bn to 1 tells the next loop this internal row was already subtracted, so
                ' it adds only the positive row for it.
                iu.Item("bn") = 1
            Else
                ' A master code with no internal row is copied unchanged.
                Dim iyy As DataRow = zz.NewRow
                iyy(0) = tcount.Rows(j).Item(0).ToString
                iyy(1) = tcount.Rows(j).Item(1).ToString
                iyy(2) = tcount.Rows(j).Item(2).ToString
                iyy(3) = tcount.Rows(j).Item(3).ToString
                iyy(4) = tcount.Rows(j).Item(4).ToString
                iyy(5) = tcount.Rows(j).Item(5).ToString
                iyy(6) = tcount.Rows(j).Item(6).ToString
                iyy(7) = tcount.Rows(j).Item(7).ToString
                iyy(8) = tcount.Rows(j).Item(8).ToString
                iyy(9) = tcount.Rows(j).Item(9).ToString
                iyy(10) = tcount.Rows(j).Item(10).ToString
                iyy(11) = tcount.Rows(j).Item(11).ToString
                iyy(12) = tcount.Rows(j).Item(12).ToString
                iyy(13) = tcount.Rows(j).Item(13).ToString
                iyy(14) = tcount.Rows(j).Item(14).ToString
                iyy(15) = tcount.Rows(j).Item(15).ToString
                iyy(16) = tcount.Rows(j).Item(16).ToString
                iyy(17) = tcount.Rows(j).Item(17).ToString
                iyy(18) = tcount.Rows(j).Item(18).ToString
                iyy(19) = tcount.Rows(j).Item(19).ToString
                iyy(20) = tcount.Rows(j).Item(20).ToString
                iyy(21) = tcount.Rows(j).Item(21).ToString
                iyy(22) = tcount.Rows(j).Item(22).ToString
                iyy(23) = tcount.Rows(j).Item(23).ToString
                iyy(24) = tcount.Rows(j).Item(24).ToString
                iyy(25) = tcount.Rows(j).Item(25).ToString
                iyy(26) = tcount.Rows(j).Item(26).ToString
                zz.Rows.Add(iyy)

            End If
        Next

        ' Each internal row now adds rows of its own, depending on whether the merge loop marked
        ' it.
        For Each row As DataRow In dt.Rows
            ' An unmatched internal row has no non-internal row to subtract from. It therefore
            ' adds a negated row and a positive row.
            If row("bn") = 0 Then
                Dim iyy As DataRow = zz.NewRow
                iyy(0) = row(0)
                iyy(1) = row(1)
                iyy(2) = row(2)
                iyy(3) = row(3)
                ' Because of dt's one-column shift, customer name b4 (row 5) lands in zz's
                ' customer column, and section and department follow.
                iyy(4) = row(5)
                iyy(5) = row(6)
                iyy(6) = row(7)
                ' Columns 7–16 are negated, so b7 = 120 gives −120. Column 16 also negates b16,
                ' the quantity.
                iyy(7) = 0 - row(8)
                iyy(8) = 0 - row(9)
                iyy(9) = 0 - row(10)
                iyy(10) = 0 - row(11)
                iyy(11) = 0 - row(12)
                iyy(12) = 0 - row(13)
                iyy(13) = 0 - row(14)
                iyy(14) = 0 - row(15)
                iyy(15) = 0 - row(16)
                iyy(16) = 0 - row(17)
                iyy(17) = row(18)
                iyy(18) = row(19)
                iyy(19) = row(20)
                iyy(20) = row(21)
                iyy(21) = row(22)
                iyy(22) = row(23)
                iyy(23) = row(24)
                ' The negated row's profit center column gets b3, the fee object's profit center.
                ' The final name filter therefore keeps it when that center is the one selected.
                iyy(24) = row(4)
                iyy(25) = row(26)
                iyy(26) = row(27)
                zz.Rows.Add(iyy)
                ' The positive row puts b3 in column 4 and the account's cost center name in
                ' column 24, with amounts copied as they are.
                Dim iyyc As DataRow = zz.NewRow
                iyyc(0) = row(0)
                iyyc(1) = row(1)
                iyyc(2) = row(2)
                iyyc(3) = row(3)
                iyyc(4) = row(4)
                iyyc(5) = row(6)
                iyyc(6) = row(7)
                iyyc(7) = row(8)
                iyyc(8) = row(9)
                iyyc(9) = row(10)
                iyyc(10) = row(11)
                iyyc(11) = row(12)
                iyyc(12) = row(13)
                iyyc(13) = row(14)
                iyyc(14) = row(15)
                iyyc(15) = row(16)
                iyyc(16) = row(17)
                iyyc(17) = row(18)
                iyyc(18) = row(19)
                iyyc(19) = row(20)
                iyyc(20) = row(21)
                iyyc(21) = row(22)
                iyyc(22) = row(23)
                iyyc(23) = row(24)
                iyyc(24) = row(25)
                iyyc(25) = row(26)
                iyyc(26) = row(27)
                zz.Rows.Add(iyyc)
            Else
                ' A matched row adds only this positive row, since its amounts were already taken
                ' off the non-internal row.
                Dim iyyc As DataRow = zz.NewRow
                iyyc(0) = row(0)
                iyyc(1) = row(1)
                iyyc(2) = row(2)
                iyyc(3) = row(3)
                iyyc(4) = row(4)
                iyyc(5) = row(6)
                iyyc(6) = row(7)
                iyyc(7) = row(8)
                iyyc(8) = row(9)
                iyyc(9) = row(10)
                iyyc(10) = row(11)
                iyyc(11) = row(12)
                iyyc(12) = row(13)
                iyyc(13) = row(14)
                iyyc(14) = row(15)
                iyyc(15) = row(16)
                iyyc(16) = row(17)
                iyyc(17) = row(18)
                iyyc(18) = row(19)
                iyyc(19) = row(20)
                iyyc(20) = row(21)
                iyyc(21) = row(22)
                iyyc(22) = row(23)
                iyyc(23) = row(24)
                iyyc(24) = row(25)
                iyyc(25) = row(26)
                iyyc(26) = row(27)
                zz.Rows.Add(iyyc)
            End If

        Next

        ' An empty strsql1 skips both order-bill queries.
        If strsql1 = "" Then
        Else
            ' strsql is reused for new SQL here, which is harmless because the queries that used
            ' it have already run.
            Dim dt1 As DataTable
            '实付/含税应付
            strsql = " SELECT SVCORDERBILL.ORDERBILLCODE,1,'',''," & "CUSTOMEROBJECT.OBJECTNAMEC,'',ODRDEPARTMENT.DEPARTMENTNAMEC," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 3 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 3 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 1 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 1 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)-isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
        " SVCORDERQUANTITY.QUANTITYCOUNT,SVCORDERQUANTITY.WEIGHTCOUNT,SVCORDERQUANTITY.VOLUMNCOUNT,0,0,SVCORDERBILL.MAKINGDATE,'','',COSTCENTER.PROFITCENTERNAMEC,'',SVCACCOUNT.LOCKFEEDATE "
            ' Tables are comma-joined, and the *= conditions in the WHERE are the legacy
            ' outer-join syntax that keeps rows of the left table.
            strsql = strsql & " FROM SVCACCOUNT,SvcOrderFee,SVCORDERBILL,MTOBJECT AS CUSTOMEROBJECT,MTDEPARTMENT AS ODRDEPARTMENT,SVCORDERQUANTITY,MTPROFITCENTER AS COSTCENTER,SvcOrderCustomer "
            strsql = strsql & " WHERE  SVCORDERCUSTOMER.CUSTOMERNO *= CUSTOMEROBJECT.OBJECTNO AND SVCORDERBILL.DEPARTMENTNO *= ODRDEPARTMENT.DEPARTMENTNO" & _
                      "  AND SVCACCOUNT.COSTCENTER *= COSTCENTER.PROFITCENTERNO and svcorderfee.AccountID=SvcAccount.AccountID  AND SvcOrderFee .ORDERBILLID=SVCORDERBILL.ORDERBILLID " & _
                      "   AND SVCACCOUNT.ACCOUNTID>0 and svcorderbill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
            ' strsql1 is appended raw after the fixed conditions, so it must start with "and".
            ' This query takes accounts with InnerType 200.
            strsql = strsql & " AND SVCORDERBILL.ORDERCUSTOMERID=SVCORDERCUSTOMER.ORDERCUSTOMERID AND SVCACCOUNT.INNERTYPE=200  " & strsql1
            ' The ORDER BY has no lasting effect, because zz is re-sorted by MAs before it is
            ' returned.
            strsql = strsql & " group by SVCORDERBILL.ORDERBILLCODE,CUSTOMEROBJECT.OBJECTNAMEC,ODRDEPARTMENT.DEPARTMENTNAMEC," & _
                       " SVCORDERQUANTITY.QUANTITYCOUNT,SVCORDERQUANTITY.WEIGHTCOUNT,SVCORDERQUANTITY.VOLUMNCOUNT,SVCORDERQUANTITY.FEEWEIGHTCOUNT," & _
                       " SVCORDERBILL.MAKINGDATE,COSTCENTER.PROFITCENTERNAMEC,SVCACCOUNT.LOCKFEEDATE"
            strsql = strsql & " order by OrderBillCode "
            dt1 = G_objService.DB_ExecSelectSQLTable(strsql, False)
            ' Rows go in with no subtraction. Columns 13 and 14 repeat the currency-type-0 sums
            ' without exchange-rate conversion, 15 is their difference, and unused positions hold
            ' '' or 0.
            For Each rowk As DataRow In dt1.Rows
                Dim irs As DataRow = zz.NewRow
                irs(0) = rowk(0)
                irs(1) = rowk(1)
                irs(2) = rowk(2)
                irs(3) = rowk(3)
                irs(4) = rowk(4)
                irs(5) = rowk(5)
                irs(6) = rowk(6)
                irs(7) = rowk(7)
                irs(8) = rowk(8)
                irs(9) = rowk(9)
                irs(10) = rowk(10)
                irs(11) = rowk(11)
                irs(12) = rowk(12)
                irs(13) = rowk(13)
                irs(14) = rowk(14)
                irs(15) = rowk(15)
                irs(16) = rowk(16)
                irs(17) = rowk(17)
                irs(18) = rowk(18)
                irs(19) = rowk(19)
                irs(20) = rowk(20)
                irs(21) = rowk(21)
                irs(22) = rowk(22)
                irs(23) = rowk(23)
                irs(24) = rowk(24)
                irs(25) = rowk(25)
                irs(26) = rowk(26)
                zz.Rows.Add(irs)
            Next
            ' This query has the same shape as the previous one but selects InnerType 100, and its
            ' rows are appended the same way.
            Dim strsqly As String
            Dim dt1y As DataTable
            strsqly = " SELECT SVCORDERBILL.ORDERBILLCODE,1,'',''," & "CUSTOMEROBJECT.OBJECTNAMEC,'',ODRDEPARTMENT.DEPARTMENTNAMEC," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 3 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 3 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 1 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 1 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 1 THEN SvcAccount.TOTALFEEAMOUNT END END),0)-isnull(sum(CASE SvcAccount.CURRENCYTYPE WHEN 0 THEN CASE SvcAccount.CREDITDEBITTYPE WHEN 0 THEN SvcAccount.TOTALFEEAMOUNT END END),0)," & _
       " SVCORDERQUANTITY.QUANTITYCOUNT,SVCORDERQUANTITY.WEIGHTCOUNT,SVCORDERQUANTITY.VOLUMNCOUNT,0,0,SVCORDERBILL.MAKINGDATE,'','',COSTCENTER.PROFITCENTERNAMEC,'',SVCACCOUNT.LOCKFEEDATE "
            strsqly = strsqly & " FROM SVCACCOUNT,SvcOrderFee,SVCORDERBILL,MTOBJECT AS CUSTOMEROBJECT,MTDEPARTMENT AS ODRDEPARTMENT,SVCORDERQUANTITY,MTPROFITCENTER AS COSTCENTER,SvcOrderCustomer "
            strsqly = strsqly & " WHERE  SVCORDERCUSTOMER.CUSTOMERNO *= CUSTOMEROBJECT.OBJECTNO AND SVCORDERBILL.DEPARTMENTNO *= ODRDEPARTMENT.DEPARTMENTNO" & _
                      "  AND SVCACCOUNT.COSTCENTER *= COSTCENTER.PROFITCENTERNO and svcorderfee.AccountID=SvcAccount.AccountID  AND SvcOrderFee .ORDERBILLID=SVCORDERBILL.ORDERBILLID " & _
                      "   AND SVCACCOUNT.ACCOUNTID>0 and svcorderbill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
            strsqly = strsqly & " AND SVCORDERBILL.ORDERCUSTOMERID=SVCORDERCUSTOMER.ORDERCUSTOMERID AND SVCACCOUNT.INNERTYPE in (100)  " & strsql1
            strsqly = strsqly & " group by SVCORDERBILL.ORDERBILLCODE,CUSTOMEROBJECT.OBJECTNAMEC,ODRDEPARTMENT.DEPARTMENTNAMEC," & _
                       " SVCORDERQUANTITY.QUANTITYCOUNT,SVCORDERQUANTITY.WEIGHTCOUNT,SVCORDERQUANTITY.VOLUMNCOUNT,SVCORDERQUANTITY.FEEWEIGHTCOUNT," & _
                       " SVCORDERBILL.MAKINGDATE,COSTCENTER.PROFITCENTERNAMEC,SVCACCOUNT.LOCKFEEDATE"
            strsqly = strsqly & " order by OrderBillCode "
            dt1y = G_objService.DB_ExecSelectSQLTable(strsqly, False)
            ' With both order-bill queries present, an order bill with accounts of both inner
            ' types appears twice.
            For Each rowky As DataRow In dt1y.Rows
                Dim irsy As DataRow = zz.NewRow
                irsy(0) = rowky(0)
                irsy(1) = rowky(1)
                irsy(2) = rowky(2)
                irsy(3) = rowky(3)
                irsy(4) = rowky(4)
                irsy(5) = rowky(5)
                irsy(6) = rowky(6)
                irsy(7) = rowky(7)
                irsy(8) = rowky(8)
                irsy(9) = rowky(9)
                irsy(10) = rowky(10)
                irsy(11) = rowky(11)
                irsy(12) = rowky(12)
                irsy(13) = rowky(13)
                irsy(14) = rowky(14)
                irsy(15) = rowky(15)
                irsy(16) = rowky(16)
                irsy(17) = rowky(17)
                irsy(18) = rowky(18)
                irsy(19) = rowky(19)
                irsy(20) = rowky(20)
                irsy(21) = rowky(21)
                irsy(22) = rowky(22)
                irsy(23) = rowky(23)
                irsy(24) = rowky(24)
                irsy(25) = rowky(25)
                irsy(26) = rowky(26)
                zz.Rows.Add(irsy)
            Next

        End If

        ' Sorting by MAs interleaves order-bill codes with master codes. ToTable returns a new
        ' table, so zz is reassigned.
        zz.DefaultView.Sort = "MAs"
        zz = zz.DefaultView.ToTable
        If costcenter <> "" Then
            ' costcenter already carries its quotes, so it forms the literal in this lookup as it
            ' stands.
            Dim strsqlght = "select  ProfitCenterNameC from  MTProfitCenter where ProfitCenterNo=" & costcenter
            Dim dtc As DataTable
            dtc = G_objService.DB_ExecSelectSQLTable(strsqlght, False)
            If dtc.Rows.Count > 0 Then
                ' Single quotes in the name are doubled for the filter expression. Only rows whose
                ' column 24 matches survive: positive rows by the account's cost center, negated
                ' rows by the fee object's profit center, order-bill rows by their cost center.
                zz.DefaultView.RowFilter = "ProfitCenterNameC = '" & Trim(dtc.Rows(0).Item(0).ToString).Replace("'", "''") & "'"
                zz = zz.DefaultView.ToTable
            End If
        End If
        ' If the lookup finds no name, the table is returned without the profit center filter.
        Return zz

    End Function

#End Region
#Region "运营数据"

#End Region
End Class
