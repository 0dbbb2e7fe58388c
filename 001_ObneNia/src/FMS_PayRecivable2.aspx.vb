' Shows the aging detail of one customer in one operating section, one row per master code and
' transport and import/export type, with a totals row. OPSessionNo and MainKey from the URL are
' added as quoted filters to the AttSQL text, and Ctype chooses the CREDITDEBITTYPE to aggregate.
' Only postbacks run the query; the first request just switches the list control off. The eight
' caption entries are assigned last and match the eight selected columns.
Imports ADODB.Recordset
Imports AWSys.Data

Imports AWSys.CommonFunc
Imports AWSys.AWControls

Partial Class FMACWRecivable2
    Inherits WelraVio.SysPageBase

    Dim strCaption As String
    Protected JsonString As String = ""
    ''' <summary>
    ''' Public field holding the raw Ctype value; on postback it is replaced by the CREDITDEBITTYPE
    ''' value used in the SQL.
    ''' </summary>
    Public Createtype As Integer = 1

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mstrAttSQL As String
        Dim mintQueryIndex As Integer
        Dim mstrMainKey As String
        mstrAttSQL = G_objService.SB_MyTrim(Me.Request.QueryString("AttSQL"))
        mintQueryIndex = G_objService.SB_MyVal(Me.Request.QueryString("QueryIndex"))
        ' Read through Request rather than Request.QueryString, so a posted form value named Ctype
        ' is also accepted.
        Createtype = G_objService.SB_MyVal(Me.Request("Ctype"))
        Dim mstrOPSectionNO As String
        mstrOPSectionNO = G_objService.SB_MyTrim(Me.Request.QueryString("OPSessionNo"))
        ' Single quotes are doubled before the section number is placed in a quoted SQL literal,
        ' so a value such as O'X stays one string.
        mstrAttSQL = mstrAttSQL + " and SvcHBill.OPSessionNo='" + Replace(mstrOPSectionNO, "'", "''") + "'"
        mstrMainKey = G_objService.SB_MyTrim(Me.Request.QueryString("MainKey"))
        ' The customer key gets the same quote doubling and narrows the report to one customer.
        mstrAttSQL = mstrAttSQL + " and SvcOrderCustomer.CustomerNo='" + Replace(mstrMainKey, "'", "''") + "'"
        Me.CtlListViewMy1.DoNewUpdate = 288
        '定义表头
        strCaption = "JOBNO[2500/0],"
        ' Entries run in the same order as the columns selected below: job number, sea/air,
        ' import/export, then the five aging buckets.
        strCaption = strCaption & "海空运[1000/0],"
        strCaption = strCaption & "进出口[1000/0],"
        strCaption = strCaption & "账龄<=30[1800/1],"
        strCaption = strCaption & "账龄>30and账龄<=60[2100/1],"
        strCaption = strCaption & "账龄>60and账龄<=90[2100/1],"
        strCaption = strCaption & "账龄>90and账龄<=120[2100/1],"
        strCaption = strCaption & "账龄>120[1000/1]"
        ' The first request runs no query; data appears only on postback.
        If Not Me.IsPostBack Then
            Me.CtlListViewMy1.Running = False
        Else
            Dim mobjDataTable As New DataTable
            ' Ctype 2 selects CREDITDEBITTYPE 0 and any other value, including 0 or a missing
            ' value, selects 1.
            If Me.Createtype <> 2 Then
                Me.Createtype = 1
            Else
                Me.Createtype = 0
            End If

            Dim mobjADODBRecordset As ADODB.Recordset
            Dim mstrSQLQuery As String

            Dim mrowNew As DataRow
            mstrSQLQuery = "select SvcHBill.MasterCode,"
            ' Transport label: AIRSEATYPE 0 is sea, 3 is cross-process, anything else is air.
            mstrSQLQuery = mstrSQLQuery + "(case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),"
            ' Trade label: IMEXTYPE 0 is export, 3 customs only, 4 warehousing only, 5 domestic
            ' trade, anything else import.
            mstrSQLQuery = mstrSQLQuery + "(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end), "

            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),isnull(SUM(A1),0)) a, "
            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),isnull(SUM(A2),0)),"
            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),isnull(SUM(A3),0)),"
            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),isnull(SUM(A4),0)),"
            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),isnull(SUM(A5),0))"
            mstrSQLQuery = mstrSQLQuery + " from SvcHBill left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID   "
            mstrSQLQuery = mstrSQLQuery + " inner join "
            mstrSQLQuery = mstrSQLQuery + "(SELECT SVCHBILL.HBILLID,"
            ' Each bucket sums (TotalFeeAmount - OverFeeAmount) * ExchangeRate for entries whose
            ' RECEIVABLE falls in its range. For example, RECEIVABLE 100 goes into A4.
            mstrSQLQuery = mstrSQLQuery + " sum((case when SVCACCOUNT.RECEIVABLE<=30 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A1,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A2,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A3,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A4, "
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE>120 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A5 ,"
            mstrSQLQuery = mstrSQLQuery + "sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate) A6 "
            mstrSQLQuery = mstrSQLQuery + "  from  SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID left join svcordercustomer on svcordercustomer.ordercustomerID =svchbill.ordercustomerID "
            ' The mapped Createtype value is placed into the CREDITDEBITTYPE comparison.
            mstrSQLQuery = mstrSQLQuery + " where SVCACCOUNT.CREDITDEBITTYPE = '" & Me.Createtype & "'"
            ' Filters match the department report, and mstrAttSQL here already carries the section
            ' and customer conditions.
            mstrSQLQuery = mstrSQLQuery + " And SVCACCOUNT.OVERFLAG <>2  AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4 and SvcHBill.DeleteFlag <>1   and SvcAccount.ConfirmFlag=1  and (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))>0    " + mstrAttSQL + " "
            ' The HAVING keeps only bills whose converted outstanding total is above zero.
            mstrSQLQuery = mstrSQLQuery + " GROUP BY SVCHBILL.HBILLID having sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate)>0)ZL on zl.HBillID =SvcHBill.HBillID"
            mstrSQLQuery = mstrSQLQuery + "  left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo "
            ' The filter text is applied again to the outer query.
            mstrSQLQuery = mstrSQLQuery + "  where SvcHBill.HBillID>0 and SvcHBill.DeleteFlag <>1 " + mstrAttSQL + " "
            ' Bills that share a master code, transport type and trade type are combined into one
            ' row.
            mstrSQLQuery = mstrSQLQuery + " group by SvcHBill.MasterCode,SvcHBill.AirSeaType,SVCHBILL.IMEXTYPE "
            mobjADODBRecordset = G_objService.DB_ExecSelectSQL(mstrSQLQuery, False)
            mobjDataTable = G_objService.DB_ExecSelectSQLTable(mstrSQLQuery, False)
            If mobjDataTable.Rows.Count > 0 Then
                mrowNew = mobjDataTable.NewRow
                mrowNew(0) = "合计："
                mrowNew(1) = ""
                mrowNew(2) = ""
                ' Each totals cell sums its column over all result rows through SB_MyVal. Columns
                ' 1 and 2 stay empty because they hold labels.
                mrowNew(3) = mobjDataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r.Item(3)))
                mrowNew(4) = mobjDataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r.Item(4)))
                mrowNew(5) = mobjDataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r.Item(5)))
                mrowNew(6) = mobjDataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r.Item(6)))
                mrowNew(7) = mobjDataTable.AsEnumerable.Sum(Function(r As DataRow) G_objService.SB_MyVal(r.Item(7)))

                mobjDataTable.Rows.Add(mrowNew)
                ' The list control displays the rows together with the appended totals line.
                Me.CtlListViewMy1.SetData(mobjDataTable, True)
            Else
                Me.CtlListViewMy1.Running = False
            End If

        End If
        ' The headers are assigned on every request, whether or not data was loaded.
        Me.CtlListViewMy1.CaptionString = strCaption

    End Sub
End Class
