' Builds a per-bill profit-center report by combining two grouped queries over bill fee accounts.
' The main query sums fees whose InnerFeeType is not 2, split by currency and side. The second
' query sums InnerFeeType 2 fees with CreditDebitType 1. An internal row that matches a main row
' on bill identity is subtracted from that row and then listed on its own. An unmatched internal
' row is listed twice: once negated under the fee object's profit center, and once as is under the
' cost center. A cost-center condition in the caller's filter is cut out, rewritten for the
' internal query, and applied at the end as a name filter.
Imports CalvoBex
Imports System.Data
Imports System.Data.SqlClient
Imports LanleTec.SvcHBill
Imports System.Math

Partial Public Class FunJournaling
    Inherits LanleTec.SvcHBill

    ''' <summary>
    ''' strsql goes verbatim into the main WHERE clause, and with its cost-center condition removed
    ''' into the internal one. It must therefore be empty or start with an AND condition. A
    ''' condition starting " And SvcAccount.Costcenter" inside it receives special handling.
    ''' </summary>
    Public Function GetprofitCenter(ByVal strsql As String) As DataTable
        ' The four trailing spaces give the fixed-offset Substring calls room when the cost-center
        ' value sits at the very end of the string.
        strsql = strsql & "    "
        Dim strcostcenter, strcostcenter1, strcostcenter2 As String
        strcostcenter = ""
        strcostcenter1 = ""
        strcostcenter2 = ""
        ' IndexOf is case-sensitive, so only this exact spelling is recognised. A match at
        ' position 0 is treated the same as no match.
        Dim intcostcenter As Integer = strsql.IndexOf(" And SvcAccount.Costcenter")
        If intcostcenter > 0 Then
            strcostcenter1 = strsql.Substring(0, intcostcenter)
            ' The marker is 26 characters long. Adding 29 skips the marker plus three more
            ' characters, and the next five characters become the value. The remainder starts
            ' after the value and the one character following it. Example: " and A=1 And
            ' SvcAccount.Costcenter = 10001" gives value 10001 and strcostcenter1 " and A=1"
            ' followed by three spaces.
            intcostcenter = intcostcenter + 29
            strcostcenter = strsql.Substring(intcostcenter, 5)
            strcostcenter1 = strcostcenter1 & strsql.Substring(intcostcenter + 6, strsql.Length - (intcostcenter + 6))
            strcostcenter2 = strcostcenter
            ' The internal query gets the value as a match on either the fee's cost center or the
            ' customer object's profit center.
            strcostcenter = " and ( svcaccount.Costcenter = " & strcostcenter & " or CUSTOMEROBJECT.profitCenterNo = " & strcostcenter & ") "
        Else
            ' Without the marker, the whole filter is used and strcostcenter stays empty. No extra
            ' condition is added and no final name filter applies.
            strcostcenter1 = strsql
        End If

        Dim DtCur As DataTable

        Dim DtAll As DataTable
        DtAll = New DataTable
        Dim strSQLCur As String

        ' Main query: one row per bill and lock date, limited to AccountType other than 3 and 4.
        ' The merge below addresses its columns by position. Column 0 is MAs, 2 to 6 are labels
        ' and names, 7 to 12 are per-currency sums, and 13 to 15 are converted totals. Columns 16
        ' to 26 hold quantities, dates, carrier code, ProfitCenterNameC, namec and lock date.
        strSQLCur = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,"
        ' AirSeaType codes 0, 3 and 6, and ImExType codes 0, 3, 4, 5 and 6, map to fixed labels.
        ' Every other code falls to the ELSE label.
        strSQLCur = strSQLCur & " (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' when  SVCHBILL.AIRSEATYPE=6 then '换单' else '空运' end ) a1,"
        strSQLCur = strSQLCur & " (case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸'  when  SVCHBILL.IMEXTYPE=6 then '换单' else'进口' end)a2,"
        strSQLCur = strSQLCur & " isnull(CUSTOMEROBJECT.OBJECTNAMEC,'')a3,isnull(OPSESSIONNO.SECTIONNAMEC,'')a4,isnull(OPDEPNO.DEPARTMENTNAMEC,'')a5,"

        ' a6 to a11 pair CurrencyType 3, 1 and 0, each with CreditDebitType 1 and then 0. They sum
        ' TotalFeeAmount in its own currency.
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a6,"
        strSQLCur = strSQLCur & " sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a7,"
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a8,"
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a9,"
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a10,"
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a11,"

        ' Converted totals multiply by ExchangeRate when it is positive and by 1 otherwise.
        ' Example: 100 at rate 7.1 adds 710, and 100 at rate 0 adds 100. a14 is a12 minus a13, so
        ' 1000 against 600 gives 400.
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a12,"
        strSQLCur = strSQLCur & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a13,"

        strSQLCur = strSQLCur & " Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) a14,"
        strSQLCur = strSQLCur & " Sum(Convert(decimal(18,0),SVCHBILL.PREQTY))a15,Sum(Convert(decimal(18,2),SVCHBILL.PREWT))a16,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL))a17,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) a18,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID)a19,"
        ' Dates not later than the sentinel minimum date become empty text. a212 shows ETD for
        ' ImExType 0 and ETA for every other type.
        strSQLCur = strSQLCur & " ( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end)a20,"
        strSQLCur = strSQLCur & " (CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) a212,"
        strSQLCur = strSQLCur & "ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) a22,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01') "
        strSQLCur = strSQLCur & " FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
        strSQLCur = strSQLCur & " LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
        strSQLCur = strSQLCur & " LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        strSQLCur = strSQLCur & " LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        strSQLCur = strSQLCur & " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo "
        strSQLCur = strSQLCur & " LEFT join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"

        ' Rows without a cost-center name or a customer name are dropped before grouping.
        strSQLCur = strSQLCur & " WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SvcAccount.InnerFeeType <> 2 And SvcAccount.AccountType <> 4 and ProfitCenterNameC is not null and OBJECTNAMEC is not null  " & strsql
        strSQLCur = strSQLCur & " GROUP BY SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECT.OBJECTNAMEC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),Costcenter.ProfitCenterNameC,HBLSalesNo.EmployeeNameC "

        Dim strSQLCur1 As String
        ' Internal query. It groups bills the same way as the main query, for InnerFeeType 2 fees.
        ' b3 is the profit-center name of the fee object, and b4 is the order customer's name.
        ' From column 4 on, positions are one higher than in the main query: b7 to b15 sit at 8 to
        ' 16, and the added bn column sits at 28.
        strSQLCur1 = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,(case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程'  when  SVCHBILL.AIRSEATYPE=6 then '换单' else '空运' end ) b1"
        strSQLCur1 = strSQLCur1 & " ,(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸'  when  SVCHBILL.IMEXTYPE=6 then '换单' else'进口' end) b2"
        strSQLCur1 = strSQLCur1 & " ,isnull(mtcenter.ProfitCenterNameC,'') b3,isnull(CUSTOMEROBJECTs.OBJECTNAMEC,'') b4,isnull(OPSESSIONNO.SECTIONNAMEC,'') b5,isnull(OPDEPNO.DEPARTMENTNAMEC,'') b6,"
        strSQLCur1 = strSQLCur1 & " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b7,"
        strSQLCur1 = strSQLCur1 & "sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b8,"
        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b9,"
        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b10,"
        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b11,"
        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b12,"

        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b13,"
        strSQLCur1 = strSQLCur1 & "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b14,"

        strSQLCur1 = strSQLCur1 & "Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND "
        strSQLCur1 = strSQLCur1 & "ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) b15,"

        strSQLCur1 = strSQLCur1 & "Sum(Convert(decimal(18,0),SVCHBILL.PREQTY)) b16,Sum(Convert(decimal(18,2),SVCHBILL.PREWT)) b17,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL)) b18,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) b19,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID) b20,( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end) b21,(CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) b22,ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) b23,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01')"
        ' bn starts at 0 for every row. The merge sets it to 1 on the internal row it subtracts.
        strSQLCur1 = strSQLCur1 & ",0 bn FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "

        strSQLCur1 = strSQLCur1 & " LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo = CUSTOMEROBJECT.OBJECTNO"
        strSQLCur1 = strSQLCur1 & " LEFT JOIN MTOBJECT AS CUSTOMEROBJECTs ON SVCORDERCUSTOMER.CustomerNo = CUSTOMEROBJECTs.OBJECTNO"
        strSQLCur1 = strSQLCur1 & " LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        strSQLCur1 = strSQLCur1 & " LEFT JOIN MTProfitCenter AS mtcenter ON CUSTOMEROBJECT.profitCenterNo = mtcenter.ProfitCenterNo  "
        strSQLCur1 = strSQLCur1 & " LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        strSQLCur1 = strSQLCur1 & " LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo"

        strSQLCur1 = strSQLCur1 & " left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID   left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"

        ' This WHERE keeps only CreditDebitType 1. The side-0 sums b8, b10, b12 and b14 are
        ' therefore always zero, and b15 equals b13.
        strSQLCur1 = strSQLCur1 & " WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SVCACCOUNT.INNERFEETYPE = 2 And SVCACCOUNT.ACCOUNTTYPE <> 4 And SvcAccount.CreditDebitType = 1  and mtcenter.ProfitCenterNameC is not null and CUSTOMEROBJECTs.OBJECTNAMEC is not null  " & strcostcenter1 & strcostcenter
        strSQLCur1 = strSQLCur1 & " GROUP BY Costcenter.ProfitCenterNameC,SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECTs.OBJECTNAMEC,mtcenter.ProfitCenterNameC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),HBLSalesNo.EmployeeNameC "

        Dim DtNTD As DataTable
        DtNTD = G_objService.DB_ExecSelectSQLTable(strSQLCur1, False)

        DtAll = G_objService.DB_ExecSelectSQLTable(strSQLCur, False)
        ' DtCur takes the main query's 27-column schema. Every row added below, internal rows
        ' included, is laid out in those columns.
        DtCur = DtAll.Clone

        Dim drfind As EnumerableRowCollection(Of DataRow)
        ' Each main row is matched to internal rows on master code, both labels, customer name,
        ' section, department, the b20 function value, making date and carrier code. Only the
        ' first match is used.
        For i As Integer = 0 To DtAll.Rows.Count - 1
            drfind = From dr As DataRow In DtNTD Where dr("MAs").ToString = DtAll.Rows(i)(0).ToString _
                                                    And dr("b1").ToString = DtAll.Rows(i)(2).ToString _
                                                And dr("b2").ToString = DtAll.Rows(i)(3).ToString _
                                               And dr("b4").ToString = DtAll.Rows(i)(4).ToString _
                                               And dr("b5").ToString = DtAll.Rows(i)(5).ToString _
                                               And dr("b6").ToString = DtAll.Rows(i)(6).ToString _
                                               And dr("b20").ToString = DtAll.Rows(i)(20).ToString _
                                               And dr("b21").ToString = DtAll.Rows(i)(21).ToString _
                                               And dr("b23").ToString = DtAll.Rows(i)(23).ToString
                               Select dr
            ' On a match, columns 7 to 15 become the main amount minus the internal one. Example:
            ' a12 of 1000 minus b13 of 300 gives 700. The remaining columns are copied. The
            ' internal row's bn is set to 1, so the later loop lists it once instead of as an
            ' unmatched pair.
            If drfind.Count > 0 Then
                Dim activationCodeRow As DataRow = drfind.First()
                Dim drnew As DataRow = DtCur.NewRow()
                drnew(0) = DtAll.Rows(i)(0).ToString
                drnew(1) = DtAll.Rows(i)(1).ToString
                drnew(2) = DtAll.Rows(i)(2).ToString
                drnew(3) = DtAll.Rows(i)(3).ToString
                drnew(4) = DtAll.Rows(i)(4).ToString
                drnew(5) = DtAll.Rows(i)(5).ToString
                drnew(6) = DtAll.Rows(i)(6).ToString
                drnew(7) = Val(DtAll.Rows(i)(7).ToString) - Val(drfind.First()("b7"))
                drnew(8) = Val(DtAll.Rows(i)(8).ToString) - Val(drfind.First()("b8"))
                drnew(9) = Val(DtAll.Rows(i)(9).ToString) - Val(drfind.First()("b9"))
                drnew(10) = Val(DtAll.Rows(i)(10).ToString) - Val(drfind.First()("b10"))
                drnew(11) = Val(DtAll.Rows(i)(11).ToString) - Val(drfind.First()("b11"))
                drnew(12) = Val(DtAll.Rows(i)(12).ToString) - Val(drfind.First()("b12"))
                drnew(13) = Val(DtAll.Rows(i)(13).ToString) - Val(drfind.First()("b13"))
                drnew(14) = Val(DtAll.Rows(i)(14).ToString) - Val(drfind.First()("b14"))

                drnew(15) = DtAll.Rows(i)(15).ToString - Val(drfind.First()("b15"))
                drnew(16) = DtAll.Rows(i)(16).ToString
                drnew(17) = DtAll.Rows(i)(17).ToString
                drnew(18) = DtAll.Rows(i)(18).ToString
                drnew(19) = DtAll.Rows(i)(19).ToString
                drnew(20) = DtAll.Rows(i)(20).ToString
                drnew(21) = DtAll.Rows(i)(21).ToString
                drnew(22) = DtAll.Rows(i)(22).ToString
                drnew(23) = DtAll.Rows(i)(23).ToString
                drnew(24) = DtAll.Rows(i)(24).ToString
                drnew(25) = DtAll.Rows(i)(25).ToString
                drnew(26) = DtAll.Rows(i)(26).ToString
                DtCur.Rows.Add(drnew)
                activationCodeRow("bn") = 1
            Else
                ' A main row with no internal counterpart is copied unchanged.
                Dim drnew As DataRow = DtCur.NewRow()
                drnew(0) = DtAll.Rows(i)(0).ToString
                drnew(1) = DtAll.Rows(i)(1).ToString
                drnew(2) = DtAll.Rows(i)(2).ToString
                drnew(3) = DtAll.Rows(i)(3).ToString
                drnew(4) = DtAll.Rows(i)(4).ToString
                drnew(5) = DtAll.Rows(i)(5).ToString
                drnew(6) = DtAll.Rows(i)(6).ToString
                drnew(7) = DtAll.Rows(i)(7).ToString
                drnew(8) = DtAll.Rows(i)(8).ToString
                drnew(9) = DtAll.Rows(i)(9).ToString
                drnew(10) = DtAll.Rows(i)(10).ToString
                drnew(11) = DtAll.Rows(i)(11).ToString
                drnew(12) = DtAll.Rows(i)(12).ToString
                drnew(13) = DtAll.Rows(i)(13).ToString
                drnew(14) = DtAll.Rows(i)(14).ToString
                drnew(15) = DtAll.Rows(i)(15).ToString
                drnew(16) = DtAll.Rows(i)(16).ToString
                drnew(17) = DtAll.Rows(i)(17).ToString
                drnew(18) = DtAll.Rows(i)(18).ToString
                drnew(19) = DtAll.Rows(i)(19).ToString
                drnew(20) = DtAll.Rows(i)(20).ToString
                drnew(21) = DtAll.Rows(i)(21).ToString
                drnew(22) = DtAll.Rows(i)(22).ToString
                drnew(23) = DtAll.Rows(i)(23).ToString
                drnew(24) = DtAll.Rows(i)(24).ToString
                drnew(25) = DtAll.Rows(i)(25).ToString
                drnew(26) = DtAll.Rows(i)(26).ToString
                DtCur.Rows.Add(drnew)
            End If
        Next

        ' Every internal row is added at least once, after all main rows.
        For Each dritem As DataRow In DtNTD.Rows
            ' For an unmatched internal row, this first copy negates columns 7 to 16, which
            ' include the quantity b16. It places the customer name b4 in column 4 and b3 in
            ' ProfitCenterNameC.
            If dritem("bn") = 0 Then
                Dim drnewadd As DataRow = DtCur.NewRow()
                drnewadd(0) = dritem(0)
                drnewadd(1) = dritem(1)
                drnewadd(2) = dritem(2)
                drnewadd(3) = dritem(3)
                drnewadd(4) = dritem(5)
                drnewadd(5) = dritem(6)
                drnewadd(6) = dritem(7)
                drnewadd(7) = 0 - dritem(8)
                drnewadd(8) = 0 - dritem(9)
                drnewadd(9) = 0 - dritem(10)
                drnewadd(10) = 0 - dritem(11)
                drnewadd(11) = 0 - dritem(12)
                drnewadd(12) = 0 - dritem(13)
                drnewadd(13) = 0 - dritem(14)
                drnewadd(14) = 0 - dritem(15)
                drnewadd(15) = 0 - dritem(16)
                drnewadd(16) = 0 - dritem(17)
                drnewadd(17) = dritem(18)
                drnewadd(18) = dritem(19)
                drnewadd(19) = dritem(20)
                drnewadd(20) = dritem(21)
                drnewadd(21) = dritem(22)
                drnewadd(22) = dritem(23)
                drnewadd(23) = dritem(24)
                drnewadd(24) = dritem(4)
                drnewadd(25) = dritem(26)
                drnewadd(26) = dritem(27)
                DtCur.Rows.Add(drnewadd)

                ' The second copy keeps the internal amounts positive. It puts b3 in column 4 and
                ' the cost-center name in ProfitCenterNameC. Example: an internal amount of 500
                ' appears as -500 under the fee object's profit center and as 500 under the cost
                ' center.
                Dim drnewadd1 As DataRow = DtCur.NewRow()
                drnewadd1(0) = dritem(0)
                drnewadd1(1) = dritem(1)
                drnewadd1(2) = dritem(2)
                drnewadd1(3) = dritem(3)
                drnewadd1(4) = dritem(4)
                drnewadd1(5) = dritem(6)
                drnewadd1(6) = dritem(7)
                drnewadd1(7) = dritem(8)
                drnewadd1(8) = dritem(9)
                drnewadd1(9) = dritem(10)
                drnewadd1(10) = dritem(11)
                drnewadd1(11) = dritem(12)
                drnewadd1(12) = dritem(13)
                drnewadd1(13) = dritem(14)
                drnewadd1(14) = dritem(15)
                drnewadd1(15) = dritem(16)
                drnewadd1(16) = dritem(17)
                drnewadd1(17) = dritem(18)
                drnewadd1(18) = dritem(19)
                drnewadd1(19) = dritem(20)
                drnewadd1(20) = dritem(21)
                drnewadd1(21) = dritem(22)
                drnewadd1(22) = dritem(23)
                drnewadd1(23) = dritem(24)
                drnewadd1(24) = dritem(25)
                drnewadd1(25) = dritem(26)
                drnewadd1(26) = dritem(27)
                DtCur.Rows.Add(drnewadd1)
            Else
                ' A matched internal row is added once, using the same column mapping as the
                ' positive copy above.
                Dim drnewadd As DataRow = DtCur.NewRow()
                drnewadd(0) = dritem(0)
                drnewadd(1) = dritem(1)
                drnewadd(2) = dritem(2)
                drnewadd(3) = dritem(3)
                drnewadd(4) = dritem(4)
                drnewadd(5) = dritem(6)
                drnewadd(6) = dritem(7)
                drnewadd(7) = dritem(8)
                drnewadd(8) = dritem(9)
                drnewadd(9) = dritem(10)
                drnewadd(10) = dritem(11)
                drnewadd(11) = dritem(12)

                drnewadd(12) = dritem(13)
                drnewadd(13) = dritem(14)
                drnewadd(14) = dritem(15)
                drnewadd(15) = dritem(16)
                drnewadd(16) = dritem(17)
                drnewadd(17) = dritem(18)
                drnewadd(18) = dritem(19)
                drnewadd(19) = dritem(20)
                drnewadd(20) = dritem(21)
                drnewadd(21) = dritem(22)
                drnewadd(22) = dritem(23)
                drnewadd(23) = dritem(24)
                drnewadd(24) = dritem(25)
                drnewadd(25) = dritem(26)
                drnewadd(26) = dritem(27)
                DtCur.Rows.Add(drnewadd)
            End If
        Next
        ' Sorting by MAs brings each bill's main and internal rows together. ToTable materialises
        ' the sorted order as a new table.
        DtCur.DefaultView.Sort = "MAs"
        DtCur = DtCur.DefaultView.ToTable

        ' When a cost-center value was parsed, the result is narrowed to rows whose
        ' ProfitCenterNameC equals that center's name. Negated internal rows carry b3 there, so
        ' they remain only when the fee object's profit center is the selected one.
        If strcostcenter2 <> "" Then
            Dim strsqlsum As String
            strsqlsum = "select  ProfitCenterNameC from  MTProfitCenter where ProfitCenterNo=" & strcostcenter2
            Dim DTsum As DataTable
            DTsum = G_objService.DB_ExecSelectSQLTable(strsqlsum, False)
            If DTsum.Rows.Count > 0 Then
                ' Doubling single quotes keeps the name a valid RowFilter string literal. A code
                ' with no MTProfitCenter row leaves the table unfiltered.
                DtCur.DefaultView.RowFilter = "ProfitCenterNameC = '" & Trim(DTsum.Rows(0)(0).ToString).Replace("'", "''") & "'"
                DtCur = DtCur.DefaultView.ToTable
            End If
        End If
        Return DtCur
    End Function


End Class
