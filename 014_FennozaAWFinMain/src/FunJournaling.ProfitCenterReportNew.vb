' Builds a per-bill profit-center report from two SQL queries over account lines. One query totals
' non-internal fees (InnerFeeType other than 2). The other totals internal receivable fees
' (InnerFeeType 2). Before running them, GetprofitCenterNew pulls the cost-center condition out of
' the caller's filter, so the internal query can match either the account's cost center or the fee
' object's profit center. Each non-internal row is paired with its first matching internal row,
' whose amounts are subtracted from it. Internal rows are then added: paired ones as one positive
' row, unpaired ones as a negative row plus a positive row. The result is sorted by master code
' and, when a cost center was given, narrowed to rows carrying that center's name.
Imports LanleTec

Partial Public Class FunJournaling
    Inherits SvcHBill


    ''' <summary>
    ''' 按利润中心统计[账龄表]
    ''' </summary>
    Function GetprofitCenterNew(strsql As String) As DataTable
        ' strsql is pasted verbatim after fixed WHERE conditions, so it must be a run of extra
        ' conditions that each begin with And. The returned table has the 27 columns of the
        ' non-internal query, in that order, and later code addresses them by index.
        Dim MyDT As DataTable
        ' The four trailing spaces keep the Substring calls below in range when the cost-center
        ' condition ends the filter. Reading the five-character value and then skipping one more
        ' character needs six characters after the operator.
        strsql = strsql + "    "
        Dim Ag As String = ""
        ' The search is exact and case-sensitive, so only this spelling with single spaces is
        ' recognised. A match at index 0 counts as absent, because the test below is start > 0.
        Dim start As Integer = strsql.IndexOf(" And SvcAccount.Costcenter")
        Dim Costcenter As String
        Dim cj = ""
        Dim projectno As String = ""
        ''结算利润中心
        If start > 0 Then
            cj = strsql.Substring(0, start)
            ' 29 is the 26 characters of the searched text plus three more, taken as the operator
            ' with its spaces, so start lands on the value. Example: for " And A=1 And
            ' SvcAccount.Costcenter = '044'", start is 8 and moves to 37. Ag becomes '044', and cj
            ' becomes " And A=1" followed by three of the padding spaces.
            start = start + 29

            ' Exactly five characters are taken, quotes included, so a longer or shorter value is
            ' cut wrongly. The same text is kept in projectno for the name lookup at the end.
            Ag = strsql.Substring(start, 5)
            cj = cj + strsql.Substring(start + 6, strsql.Length - (start + 6))
            projectno = Ag
            ' Only the internal query uses cj and Ag. The non-internal query below still gets
            ' strsql with its original cost-center condition.
            Ag = " and ( svcaccount.Costcenter = " + Ag + " or CUSTOMEROBJECT.profitCenterNo = " + Ag + ") "
        Else
            ' Without a cost-center condition, the internal query gets the filter unchanged and Ag
            ' stays empty.
            cj = strsql
        End If
        MyDT = New DataTable
        ' This is the non-internal query. Column 0 is the master code, 1 a constant, 2 to 6
        ' labels, 7 to 15 amounts, 16 to 20 quantities, and 21 to 26 dates, codes and names. In
        ' the converted totals a12 and a13, a rate of 0 or less counts as 1. Account types 3 and 4
        ' are left out of every amount column.
        Costcenter = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,"
        Costcenter += " (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ) a1,"
        Costcenter += " (case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end)a2,"
        Costcenter += " isnull(CUSTOMEROBJECT.OBJECTNAMEC,'')a3,isnull(OPSESSIONNO.SECTIONNAMEC,'')a4,isnull(OPDEPNO.DEPARTMENTNAMEC,'')a5,"
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a6,"    '人民币对应的金额（应收）
        Costcenter += " sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a7,"    '人民币对应的金额（应付）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a8,"    '美金对应的金额（应收）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a9,"    '美金对应的金额（应付）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE<>2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a10,"     '日元对应的金额（应收）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE<>2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a11,"    '日元对应的金额（应付）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a12,"     '折合人民币金额（应收）
        Costcenter += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))a13,"    '折合人民币金额（应付）
        Costcenter += " Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) a14,"     '毛利
        Costcenter += " Sum(Convert(decimal(18,0),SVCHBILL.PREQTY))a15,Sum(Convert(decimal(18,2),SVCHBILL.PREWT))a16,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL))a17,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) a18,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID)a19,"
        ' Dates at or before the 1900-01-01 default print as empty text. Format 120 gives
        ' yyyy-mm-dd hh:mi:ss.
        Costcenter += " ( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end)a20,"
        ' a212 shows ETD for exports (ImExType 0) and ETA otherwise. The last column is the
        ' lock-fee day, or 1900-01-01 when it is null.
        Costcenter += " (CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) a212,ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) a22,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01') "
        Costcenter += " FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
        ' Here CUSTOMEROBJECT is the order customer's object, so a3 is the customer name.
        Costcenter += "      LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SVCORDERCUSTOMER.CUSTOMERNO = CUSTOMEROBJECT.OBJECTNO "
        Costcenter += "    LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        Costcenter += "    LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        Costcenter += "    LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo "
        Costcenter += "     left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
        ' The ProfitCenterNameC and OBJECTNAMEC null tests make the left joins to the cost center
        ' and the customer act as required matches.
        Costcenter = Costcenter + "    WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SvcAccount.InnerFeeType <> 2 And SvcAccount.AccountType <> 4 and ProfitCenterNameC is not null and OBJECTNAMEC is not null  " + strsql
        Costcenter += " and ((svchbill.OPSessionNo='025' or svcaccount.Costcenter<>'044') or svcaccount.Costcenter='044')  "
        ' Grouping includes HBillID, the dates and the lock-fee day, so one bill yields several
        ' rows when its lines differ in cost center or lock date.
        Costcenter += "     GROUP BY SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECT.OBJECTNAMEC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),Costcenter.ProfitCenterNameC,HBLSalesNo.EmployeeNameC "

        ' The internal query uses the same layout shifted by one. b3, the fee object's
        ' profit-center name, sits at index 4, so b4 to b23 are one index above a3 to a22. A
        ' trailing bn column at index 28 starts at 0.
        Dim strcost As String = "SELECT DISTINCT(SVCHBILL.MASTERCODE) MAs,1,(case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ) b1,(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end) b2,isnull(mtcenter.ProfitCenterNameC,'') b3,isnull(CUSTOMEROBJECTs.OBJECTNAMEC,'') b4,isnull(OPSESSIONNO.SECTIONNAMEC,'') b5,isnull(OPDEPNO.DEPARTMENTNAMEC,'') b6,"
        strcost += " SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b7," ''人民币对应的金额(应收)
        strcost += "sum(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=3 AND INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b8," ''人民币对应的金额(应付)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b9," '美金对应的金额(应收)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=1 AND SVCACCOUNT.CREDITDEBITTYPE =0 AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b10," '美金对应的金额(应付)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0  AND INNERFEETYPE = 2 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4 AND SVCACCOUNT.CREDITDEBITTYPE =1  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b11," '日元对应的金额(应收)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN SVCACCOUNT.CURRENCYTYPE=0 AND INNERFEETYPE = 2 AND SVCACCOUNT.CREDITDEBITTYPE =0  AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b12," '日元对应的金额(应付)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b13," '折合人民币金额(应收)
        strcost += "SUM(Convert(decimal(18,2),ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))) b14," '折合人民币金额(应付)
        strcost += "Convert(decimal(18,2),(SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =1 AND "
        strcost += "ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL((CASE WHEN  INNERFEETYPE = 2  AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))) b15," '毛利
        strcost += "Sum(Convert(decimal(18,0),SVCHBILL.PREQTY)) b16,Sum(Convert(decimal(18,2),SVCHBILL.PREWT)) b17,Sum(Convert(decimal(18,3),SVCHBILL.PREVOL)) b18,sum(Convert(decimal(18,2),SVCHBILL.PREFEEWEIGHTCOUNT)) b19,DBO.FUN_FMSGETEQUALTOCOUNT(SVCHBILL.HBILLID) b20,"   ''件毛体
        strcost += "( case  when SvcHBill.MAKINGDATE >'1900-01-01 00:00:00.000' then CONVERT(varchar(100),SvcHBill.MAKINGDATE,120) else '' end) b21,"
        strcost += "(CASE WHEN SVCHBILL.IMEXTYPE =0 THEN (case when SVCHBILL.ETDDATE ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETDDATE,120) end) ELSE (case when SVCHBILL.ETADate ='1900-01-01 00:00:00.000' then '' else CONVERT(varchar(100),SVCHBILL.ETADate,120) end) END ) b22,ltrim(SvcOrderBill.AirCarrierCode)+LTRIM(SvcOrderBill.DRCode) b23,Costcenter.ProfitCenterNameC,isnull(HBLSalesNo.EmployeeNameC,'') namec,ISNULL(CONVERT(varchar(10),SvcAccount.LockFeeDate,120),'1900-01-01')"  ''客户sort
        strcost += ",0 bn FROM SVCACCOUNT LEFT JOIN SVCHBILL  ON SVCACCOUNT.HBILLID =SVCHBILL.HBILLID LEFT JOIN SVCORDERCUSTOMER ON SVCHBILL.ORDERCUSTOMERID =SVCORDERCUSTOMER.ORDERCUSTOMERID "
        ' Two object joins serve different columns. CUSTOMEROBJECT is the fee object, and it feeds
        ' b3 and the Ag clause. CUSTOMEROBJECTs is the order customer, and it feeds b4.
        strcost += "    LEFT JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo = CUSTOMEROBJECT.OBJECTNO"
        strcost += "    LEFT JOIN MTOBJECT AS CUSTOMEROBJECTs ON SVCORDERCUSTOMER.CustomerNo = CUSTOMEROBJECTs.OBJECTNO"   ''tomtobject关联后可以正确核对应收应付
        strcost += "     LEFT JOIN MTSECTION AS OPSESSIONNO ON SVCHBILL.OPSESSIONNO = OPSESSIONNO.SECTIONNO  "
        strcost += "     LEFT JOIN MTProfitCenter AS mtcenter ON CUSTOMEROBJECT.profitCenterNo = mtcenter.ProfitCenterNo  "
        strcost += "     LEFT JOIN MTSECTION AS SECTIONNO ON SVCHBILL.SECTIONNO = SECTIONNO.SECTIONNO  LEFT JOIN MTDEPARTMENT AS OPDEPNO ON SVCHBILL.OPDEPNO = OPDEPNO.DEPARTMENTNO  "
        strcost += "     LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID  left join MTProfitCenter as Costcenter ON SvcAccount.Costcenter=Costcenter.ProfitCenterNo"
        strcost += "    left join svcorderbill on svchbill.orderbillID=svcorderbill.orderbillID LEFT join  OMSLSOrder on SvcHBill.OMSLSOrderID=OMSLSOrder.OMSLSOrderID   left join MTEmployee as HBLSalesNo on SvcHBill.HBLSalesNo=HBLSalesNo.EmployeeNo"
        ' This keeps only internal, receivable lines whose fee object has a named profit center.
        ' cj + Ag replace the caller's cost-center condition with the either-or clause.
        strcost = strcost + "    WHERE SVCHBILL.HBILLID > 0 And SVCHBILL.DELETEFLAG <> 1 And SVCACCOUNT.INNERFEETYPE = 2 And SVCACCOUNT.ACCOUNTTYPE <> 4 And SvcAccount.CreditDebitType = 1  and mtcenter.ProfitCenterNameC is not null and CUSTOMEROBJECTs.OBJECTNAMEC is not null  " + cj + Ag
        strcost += " and (svchbill.OPSessionNo='025' or svcaccount.Costcenter<>'044')  "
        strcost += "     GROUP BY Costcenter.ProfitCenterNameC,SVCHBILL.MasterCode,SVCHBILL.AirSeaType,SVCHBILL.ImExType,CUSTOMEROBJECTs.OBJECTNAMEC,mtcenter.ProfitCenterNameC,OPSESSIONNO.SECTIONNAMEC,OPDEPNO.DEPARTMENTNAMEC,SVCHBILL.HBillID,SVCHBILL.MakingDate,SVCHBILL.ETDDate,SVCHBILL.ETADate,svcorderbill.AirCarrierCode,svcorderbill.DRCode,OMSLSOrder.CustomerCode,SVCHBILL.BLCode,OMSLSOrder.POSONo,CONVERT(varchar(10),SvcAccount.LockFeeDate,120),HBLSalesNo.EmployeeNameC "

        Dim ss = G_objService.DB_ExecSelectSQLTable(strcost, False)
        MyDT = G_objService.DB_ExecSelectSQLTable(Costcenter, False)
        ' df takes MyDT's column schema with no rows. Rows from both queries are written into
        ' these 27 columns by index.
        Dim df As DataTable = MyDT.Clone()
        For i = 0 To MyDT.Rows.Count - 1


            ' An internal row pairs when mode, import/export type, customer, section, department,
            ' making date, ETD/ETA, carrier code, cost-center name and salesperson all match as
            ' text. Only the first pair found is used.
            Dim dd = (From s In ss Where s("b1") = MyDT.Rows(i)(2).ToString And s("b2") = MyDT.Rows(i)(3).ToString And s("b4") = MyDT.Rows(i)(4).ToString And s("b5") = MyDT.Rows(i)(5).ToString And s("b6") = MyDT.Rows(i)(6).ToString And s("b21") = MyDT.Rows(i)(21).ToString And s("b22") = MyDT.Rows(i)(22).ToString And s("b23") = MyDT.Rows(i)(23).ToString And s("ProfitCenterNameC") = MyDT.Rows(i)(24).ToString And s("namec") = MyDT.Rows(i)(25).ToString Select s)
            If dd.Count > 0 Then
                Dim dr1 = dd.First()
                Dim newRow As DataRow = df.NewRow()
                newRow(0) = MyDT.Rows(i)(0).ToString
                newRow(1) = MyDT.Rows(i)(1).ToString
                newRow(2) = MyDT.Rows(i)(2).ToString
                newRow(3) = MyDT.Rows(i)(3).ToString
                newRow(4) = MyDT.Rows(i)(4).ToString
                newRow(5) = MyDT.Rows(i)(5).ToString
                newRow(6) = MyDT.Rows(i)(6).ToString
                ' Amounts become external minus internal. Example: an a6 of 1000 against a b7 of
                ' 300 gives 700 in column 7. Val reads the leading number of the text, so empty
                ' text counts as 0.
                newRow(7) = Val(MyDT.Rows(i)(7).ToString) - Val(dd.First()("b7"))
                newRow(8) = Val(MyDT.Rows(i)(8).ToString) - Val(dd.First()("b8"))
                newRow(9) = Val(MyDT.Rows(i)(9).ToString) - Val(dd.First()("b9"))
                newRow(10) = Val(MyDT.Rows(i)(10).ToString) - Val(dd.First()("b10"))
                newRow(11) = Val(MyDT.Rows(i)(11).ToString) - Val(dd.First()("b11"))
                newRow(12) = Val(MyDT.Rows(i)(12).ToString) - Val(dd.First()("b12"))
                newRow(13) = Val(MyDT.Rows(i)(13).ToString) - Val(dd.First()("b13"))
                newRow(14) = Val(MyDT.Rows(i)(14).ToString) - Val(dd.First()("b14"))
                ' Column 15 is gross profit, reduced by the internal gross profit b15 like the
                ' amounts above. The quantity and label columns after it stay as in MyDT.
                newRow(15) = MyDT.Rows(i)(15).ToString - Val(dd.First()("b15"))      ''毛利
                newRow(16) = MyDT.Rows(i)(16).ToString
                newRow(17) = MyDT.Rows(i)(17).ToString
                newRow(18) = MyDT.Rows(i)(18).ToString
                newRow(19) = MyDT.Rows(i)(19).ToString
                newRow(20) = MyDT.Rows(i)(20).ToString
                newRow(21) = MyDT.Rows(i)(21).ToString
                newRow(22) = MyDT.Rows(i)(22).ToString
                newRow(23) = MyDT.Rows(i)(23).ToString
                newRow(24) = MyDT.Rows(i)(24).ToString
                newRow(25) = MyDT.Rows(i)(25).ToString
                newRow(26) = MyDT.Rows(i)(26).ToString
                df.Rows.Add(newRow)
                ' Marking bn tells the second loop to emit this internal row once, as a positive
                ' row. If several non-internal rows pair with the same internal row, each of them
                ' subtracts it.
                dr1("bn") = 1
            Else

                ' With no internal counterpart, the row is copied unchanged.
                Dim newRow1 As DataRow = df.NewRow()

                newRow1(0) = MyDT.Rows(i)(0).ToString
                newRow1(1) = MyDT.Rows(i)(1).ToString
                newRow1(2) = MyDT.Rows(i)(2).ToString
                newRow1(3) = MyDT.Rows(i)(3).ToString
                newRow1(4) = MyDT.Rows(i)(4).ToString
                newRow1(5) = MyDT.Rows(i)(5).ToString
                newRow1(6) = MyDT.Rows(i)(6).ToString
                newRow1(7) = MyDT.Rows(i)(7).ToString
                newRow1(8) = MyDT.Rows(i)(8).ToString
                newRow1(9) = MyDT.Rows(i)(9).ToString
                newRow1(10) = MyDT.Rows(i)(10).ToString
                newRow1(11) = MyDT.Rows(i)(11).ToString
                newRow1(12) = MyDT.Rows(i)(12).ToString
                newRow1(13) = MyDT.Rows(i)(13).ToString
                newRow1(14) = MyDT.Rows(i)(14).ToString
                newRow1(15) = MyDT.Rows(i)(15).ToString
                newRow1(16) = MyDT.Rows(i)(16).ToString
                newRow1(17) = MyDT.Rows(i)(17).ToString
                newRow1(18) = MyDT.Rows(i)(18).ToString
                newRow1(19) = MyDT.Rows(i)(19).ToString
                newRow1(20) = MyDT.Rows(i)(20).ToString
                newRow1(21) = MyDT.Rows(i)(21).ToString
                newRow1(22) = MyDT.Rows(i)(22).ToString
                newRow1(23) = MyDT.Rows(i)(23).ToString
                newRow1(24) = MyDT.Rows(i)(24).ToString
                newRow1(25) = MyDT.Rows(i)(25).ToString
                newRow1(26) = MyDT.Rows(i)(26).ToString
                df.Rows.Add(newRow1)
            End If
        Next

        ' Each internal row is emitted at least once, with its shifted columns mapped back into
        ' df's layout.
        For Each dr As DataRow In ss.Rows
            If dr("bn") = 0 Then
                ' This is the first of two rows for an unpaired internal row. Columns 7 to 16 are
                ' negated, including the quantity in column 16, so a b7 of 300 shows as -300. The
                ' customer column gets b4, and ProfitCenterNameC gets b3, the fee object's profit
                ' center.
                Dim ddr2 = df.NewRow()
                ddr2(0) = dr(0)
                ddr2(1) = dr(1)
                ddr2(2) = dr(2)
                ddr2(3) = dr(3)
                ddr2(4) = dr(5)
                ddr2(5) = dr(6)
                ddr2(6) = dr(7)
                ddr2(7) = 0 - dr(8)
                ddr2(8) = 0 - dr(9)
                ddr2(9) = 0 - dr(10)
                ddr2(10) = 0 - dr(11)
                ddr2(11) = 0 - dr(12)
                ddr2(12) = 0 - dr(13)
                ddr2(13) = 0 - dr(14)
                ddr2(14) = 0 - dr(15)
                ddr2(15) = 0 - dr(16)
                ddr2(16) = 0 - dr(17)
                ddr2(17) = dr(18)
                ddr2(18) = dr(19)
                ddr2(19) = dr(20)
                ddr2(20) = dr(21)
                ddr2(21) = dr(22)
                ddr2(22) = dr(23)
                ddr2(23) = dr(24)
                ddr2(24) = dr(4)
                ddr2(25) = dr(26)
                ddr2(26) = dr(27)
                df.Rows.Add(ddr2)

                ' The second row carries the same values positive, under the account's cost-center
                ' name, with b3 in the customer column. Together the pair puts -300 under the fee
                ' object's center and +300 under the cost center.
                Dim ddr1 = df.NewRow()
                ddr1(0) = dr(0)
                ddr1(1) = dr(1)
                ddr1(2) = dr(2)
                ddr1(3) = dr(3)
                ddr1(4) = dr(4)
                ddr1(5) = dr(6)
                ddr1(6) = dr(7)
                ddr1(7) = dr(8)
                ddr1(8) = dr(9)
                ddr1(9) = dr(10)
                ddr1(10) = dr(11)
                ddr1(11) = dr(12)
                ddr1(12) = dr(13)
                ddr1(13) = dr(14)
                ddr1(14) = dr(15)
                ddr1(15) = dr(16)
                ddr1(16) = dr(17)
                ddr1(17) = dr(18)
                ddr1(18) = dr(19)
                ddr1(19) = dr(20)
                ddr1(20) = dr(21)
                ddr1(21) = dr(22)
                ddr1(22) = dr(23)
                ddr1(23) = dr(24)
                ddr1(24) = dr(25)
                ddr1(25) = dr(26)
                ddr1(26) = dr(27)
                df.Rows.Add(ddr1)
            Else
                ' A paired internal row was already subtracted from its non-internal row, so it is
                ' added once, positive, with the same layout as ddr1.
                Dim newRowas = df.NewRow()

                newRowas(0) = dr(0)
                newRowas(1) = dr(1)
                newRowas(2) = dr(2)
                newRowas(3) = dr(3)
                newRowas(4) = dr(4)
                newRowas(5) = dr(6)
                newRowas(6) = dr(7)
                newRowas(7) = dr(8)
                newRowas(8) = dr(9)
                newRowas(9) = dr(10)
                newRowas(10) = dr(11)
                newRowas(11) = dr(12)
                newRowas(12) = dr(13)
                newRowas(13) = dr(14)
                newRowas(14) = dr(15)
                newRowas(15) = dr(16)
                newRowas(16) = dr(17)
                newRowas(17) = dr(18)
                newRowas(18) = dr(19)
                newRowas(19) = dr(20)
                newRowas(20) = dr(21)
                newRowas(21) = dr(22)
                newRowas(22) = dr(23)
                newRowas(23) = dr(24)
                newRowas(24) = dr(25)
                newRowas(25) = dr(26)
                newRowas(26) = dr(27)
                df.Rows.Add(newRowas)

            End If
        Next
        ' Sorting and then calling ToTable produces a new table in master-code order, with rows
        ' and columns otherwise unchanged.
        df.DefaultView.Sort = "MAs"
        df = df.DefaultView.ToTable()


        ' projectno holds the five characters cut from the filter, as written there, and is joined
        ' straight into the lookup. If the lookup finds no center, the table is returned
        ' unfiltered.
        If Not projectno = "" Then
            Dim sql = "select  ProfitCenterNameC from  MTProfitCenter where ProfitCenterNo=" & projectno
            Dim dy = G_objService.DB_ExecSelectSQLTable(sql, False)
            If dy.Rows.Count > 0 Then
                ' This keeps rows whose ProfitCenterNameC equals the trimmed center name, with
                ' single quotes doubled for the filter expression. Negative rows from ddr2 carry
                ' the fee object's center in that column, so they survive when that center is the
                ' one selected.
                df.DefaultView.RowFilter = "ProfitCenterNameC = '" & Trim(dy.Rows(0)(0).ToString).Replace("'", "''") & "'"
                df = df.DefaultView.ToTable()
            End If
        End If
        ' With no rows from either query, the result has MyDT's columns and no rows.
        Return df


    End Function


End Class
