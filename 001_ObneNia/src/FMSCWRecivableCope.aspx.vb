' Builds a receivables aging report grouped by business department and shows it in a list control.
' Each postback builds one SQL statement, runs it, appends a totals row, and sends the rows to
' CtlListViewMy1. The filter text comes from the AttSQL query string plus whatever CtlQuery1
' produces. The first, non-postback request only prepares the control and runs no query. The
' caption string is rebuilt on every request and assigned last, so the fifteen headers always
' match the fifteen columns of the SQL.
Imports ADODB.Recordset
Imports AWSys.Data

Imports AWSys.CommonFunc
Imports AWSys.AWControls
Imports System.Text

Partial Class FMSCWRecivableCope
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Comma-separated list of column headers, rebuilt in Page_Load and assigned to
    ''' CtlListViewMy1.CaptionString at the end of every request.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim mstrAttSQL As String
        Dim mintQueryIndex As Integer
        ' AttSQL is appended as raw SQL text to two WHERE clauses further down, so it must be
        ' empty or begin with " and ..." and name only tables joined in both the inner and outer
        ' query.
        mstrAttSQL = G_objService.SB_MyTrim(Me.Request.QueryString("AttSQL"))
        mintQueryIndex = G_objService.SB_MyVal(Me.Request.QueryString("QueryIndex"))
        ' Only a positive index is passed on, so the query control keeps its own default
        ' otherwise.
        If (mintQueryIndex > 0) Then
            Me.CtlQuery1.QryIdx = mintQueryIndex
        End If
        Me.CtlListViewMy1.DoNewUpdate = 936
        '定义表头
        strCaption = "业务编号[0/0],"
        ' The fifteen entries are in the same order as the fifteen columns selected below: number,
        ' department, bill count, total, in-term amount, then five aging buckets each followed by
        ' its percentage.
        strCaption = strCaption + "业务部门[2500/0],"
        strCaption = strCaption + "票数[1000/1],"
        strCaption = strCaption + "总金额[1800/1],"
        strCaption = strCaption + "账期内金额[1500/1],"

        strCaption = strCaption + "账龄<=30[1800/1],"
        strCaption = strCaption + "%[1000/1],"
        strCaption = strCaption + "账龄>30and账龄<=60[2100/1],"
        strCaption = strCaption + "%[1000/1],"
        strCaption = strCaption + "账龄>60and账龄<=90[2100/1],"
        strCaption = strCaption + "%[1000/1],"
        strCaption = strCaption + "账龄>90and账龄<=120[2100/1],"
        strCaption = strCaption + "%[1000/1],"
        strCaption = strCaption + "账龄>120[1000/1],"
        strCaption = strCaption + "%[1000/1]"

        ' On the first request the list control is switched off and nothing is queried; data
        ' appears only after the query form posts back.
        If Not Me.IsPostBack Then
            Me.CtlListViewMy1.Running = False
        Else
            ' The query control's filter is appended after the URL filter, so both sets of
            ' conditions apply.
            If Me.CtlQuery1.GetQrySQL.Length > 0 Then
                mstrAttSQL = mstrAttSQL + Me.CtlQuery1.GetQrySQL
            End If

            Dim mobjDataTable As New DataTable

            Dim mobjADODBRecordset As ADODB.Recordset
            Dim mstrSQLQuery As String
            Dim mrowNew As DataRow

            ' COUNT(SectionNameC) counts one row per joined bill, so column 2 is the number of
            ' bills in each section.
            mstrSQLQuery = "select MtSection.SectionNO, MTSection.SectionNameC,COUNT(SectionNameC),"
            mstrSQLQuery = mstrSQLQuery + "Convert(decimal(18,2),ISNULL(sum(a6),0)),Convert(decimal(18,2),ISNULL(sum(a7),0)),"
            ' Each bucket percentage is bucket / total * 100 rounded to three places, and the CASE
            ' returns 0 when the section total is not positive, so SQL never divides by zero.
            mstrSQLQuery = mstrSQLQuery + "isnull(SUM(A1),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A1),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            mstrSQLQuery = mstrSQLQuery + "isnull(SUM(A2),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A2),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            mstrSQLQuery = mstrSQLQuery + "isnull(SUM(A3),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A3),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            mstrSQLQuery = mstrSQLQuery + "isnull(SUM(A4),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A4),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end)),"
            mstrSQLQuery = mstrSQLQuery + " isnull(SUM(A5),0),Convert(decimal(18,3),(case when ISNULL(sum(a6),0)>0 then  ROUND((CAST(isnull(SUM(A5),0) AS FLOAT)/ISNULL(sum(a6),0))*100,3) else 0 end))"
            mstrSQLQuery = mstrSQLQuery + " from SvcHBill left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID    "
            mstrSQLQuery = mstrSQLQuery + " inner join "
            ' Subquery ZL produces one row per bill, grouped with the customer's ContractDate. A1
            ' to A5 are the outstanding amounts per aging bucket, A6 is the whole outstanding
            ' amount and A7 is the in-term part.
            mstrSQLQuery = mstrSQLQuery + "(SELECT SVCHBILL.HBILLID,"
            ' Outstanding = (TotalFeeAmount - OverFeeAmount) * ExchangeRate, with null amounts
            ' taken as 0. For example, RECEIVABLE 45 with 100 outstanding at rate 7 adds 700 to A2
            ' only.
            mstrSQLQuery = mstrSQLQuery + " sum((case when SVCACCOUNT.RECEIVABLE<=30 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A1,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A2,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A3,"
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A4, "
            mstrSQLQuery = mstrSQLQuery + "sum((case when SVCACCOUNT.RECEIVABLE>120 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A5 ,"
            mstrSQLQuery = mstrSQLQuery + "sum((isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))*svcaccount.ExchangeRate) A6,"
            ' A7 counts an amount only when the days from today until ContractDate are above 0 and
            ' no more than Receivable.
            mstrSQLQuery = mstrSQLQuery + "sum((case when DATEDIFF(D,GETDATE(),ContractDate) <=Receivable and  DATEDIFF(D,GETDATE(),ContractDate)>0 then (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) else 0 end)*svcaccount.ExchangeRate) A7 "
            mstrSQLQuery = mstrSQLQuery + "FROM SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID left join SvcOrderCustomer on SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID"
            mstrSQLQuery = mstrSQLQuery + " left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo  "
            ' Only confirmed, non-deleted entries with a positive outstanding amount and
            ' CREDITDEBITTYPE 0 are aggregated. INNERFEETYPE 2, ACCOUNTTYPE 4 and OverFlag 2 are
            ' excluded.
            mstrSQLQuery = mstrSQLQuery + " where SVCACCOUNT.CREDITDEBITTYPE = 0 "
            mstrSQLQuery = mstrSQLQuery + "  AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4  and SvcAccount.OverFlag<>2 and SvcHBill.DeleteFlag <>1   and SvcAccount.ConfirmFlag=1   and (isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0))>0  " + mstrAttSQL + " "
            mstrSQLQuery = mstrSQLQuery + " GROUP BY SVCHBILL.HBILLID,MTObject.ContractDate)ZL on zl.HBillID =SvcHBill.HBillID"
            mstrSQLQuery = mstrSQLQuery + "  left join MTSection on MTSection.SectionNo =SvcHBill.OPSessionNo  "
            ' The same filter text is applied again to the outer query, and only valid,
            ' non-deleted sections are kept.
            mstrSQLQuery = mstrSQLQuery + "  where SvcHBill.HBillID>0 and MTSection.DeleteFlag <>1 and MTSection.ValidFlag=1 and SvcHBill.DeleteFlag <>1  " + mstrAttSQL + " "
            mstrSQLQuery = mstrSQLQuery + " group by SectionNameC,MTSection.SectionNo "
            mobjADODBRecordset = G_objService.DB_ExecSelectSQL(mstrSQLQuery, False)
            ' The report is built from this DataTable.
            mobjDataTable = G_objService.DB_ExecSelectSQLTable(mstrSQLQuery, False)

            If mobjDataTable.Rows.Count > 0 Then
                Dim intTemi5 As Integer
                ' Running sums of the numeric columns. Index 0 is the bill count (column 2), 1 the
                ' total (3), 2 the in-term amount (4), 3 to 7 the bucket amounts (columns 5, 7, 9,
                ' 11, 13).
                Dim dblTemp(7) As Decimal
                For intTemi5 = 0 To mobjDataTable.Rows.Count - 1
                    dblTemp(0) = dblTemp(0) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(2))
                    dblTemp(1) = dblTemp(1) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(3))
                    dblTemp(2) = dblTemp(2) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(4))
                    dblTemp(3) = dblTemp(3) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(5))
                    dblTemp(4) = dblTemp(4) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(7))
                    dblTemp(5) = dblTemp(5) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(9))
                    dblTemp(6) = dblTemp(6) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(11))
                    dblTemp(7) = dblTemp(7) + System.Convert.ToDouble(mobjDataTable.Rows(intTemi5).Item(13))

                Next intTemi5
                mrowNew = mobjDataTable.NewRow
                ' The appended row becomes the totals line shown last in the list.
                mrowNew(0) = "合计："
                mrowNew(1) = "："
                mrowNew(2) = dblTemp(0)
                mrowNew(3) = dblTemp(1)
                mrowNew(4) = dblTemp(2)
                mrowNew(5) = dblTemp(3)
                ' Total-row percentages are recomputed from the summed amounts rather than added
                ' up from the per-row percentages. For example, a bucket of 500 against a total of
                ' 2000 gives "25.00".
                mrowNew(6) = Format((dblTemp(3) / dblTemp(1)) * 100, "0.00")
                mrowNew(7) = dblTemp(4)
                mrowNew(8) = Format((dblTemp(4) / dblTemp(1)) * 100, "0.00")
                mrowNew(9) = dblTemp(5)
                mrowNew(10) = Format((dblTemp(5) / dblTemp(1)) * 100, "0.00")
                mrowNew(11) = dblTemp(6)
                mrowNew(12) = Format((dblTemp(6) / dblTemp(1)) * 100, "0.00")
                mrowNew(13) = dblTemp(7)
                mrowNew(14) = Format((dblTemp(7) / dblTemp(1)) * 100, "0.00")

                mobjDataTable.Rows.Add(mrowNew)
                ' The table, including the totals row, is handed to the list control for display.
                Me.CtlListViewMy1.SetData(mobjDataTable, True)


            Else
                Me.CtlListViewMy1.Running = False
            End If

        End If
        ' The headers are assigned on every request, including the first load when no data is
        ' shown.
        Me.CtlListViewMy1.CaptionString = strCaption

    End Sub
End Class
