''' <summary>
''' Builds a per-customer receivables ageing report and binds it to the list view on postback. On
''' the first load it only sets up the controls and stops the list view. On postback it combines the
''' query-string filter with the query control's filter into one SQL statement and loads the result
''' into a DataTable. It then appends a totals row, and the caption is set on every request.
''' </summary>
Public Class FMSREcivable
    Inherits WelraVio.SysPageBase
    Private strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Appended verbatim after the inner WHERE conditions, so any text passed here must start
        ' with its own connective, such as " and ...".
        Dim strAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim lngQueryIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))

        ' Only a positive index replaces the query control's default.
        If lngQueryIndex > 0 Then Me.CtlQuery1.QryIdx = lngQueryIndex

        Dim Type As Integer = CInt(Request("type"))
        Me.CtlListViewMy1.DoNewUpdate = 940

        ' Fourteen headers in the same order as the query's fourteen result columns: customer
        ' number, name, bill count, total amount, then a count and percentage pair for each ageing
        ' band.
        Me.strCaption = "OBJectNO[1/0],委托客户[2500/0],票数[1000/1],总金额[1800/1],账龄<=30[1800/1],%[1000/1],账龄>30and账龄<=60[2100/1],%[1000/1],账龄>60and账龄<=90[2100/1],%[1000/1],账龄>90and账龄<=120[2100/1],%[1000/1],账龄>120[1000/1],%[1000/1]"

        Dim objRecordset As ADODB.Recordset
        If Not IsPostBack Then
            ' No query runs until the first postback.
            Me.CtlListViewMy1.Running = False

        Else
            '判断是否有查询条件
            If Me.CtlQuery1.GetQrySQL.Length > 0 Then
                ' Also lands in the inner WHERE, after the query-string filter.
                strAttSQL &= Me.CtlQuery1.GetQrySQL
            End If

            Dim objds As New DataTable, strSqlText As String


            strSqlText = "select CustomerNo,MTObject.ObjectNameC,COUNT(HBillID),sum(a),sum(a1) " & _
                ",Convert(decimal(18,3),ROUND((CAST(isnull(sum(a1),0) AS FLOAT)/COUNT(HBillID))*100,3)) a1,sum(a2) " & _
                ",Convert(decimal(18,3),ROUND((CAST(isnull(sum(a2),0) AS FLOAT)/COUNT(HBillID))*100,3)) a2, " & _
                " sum(a3) " & _
                ",Convert(decimal(18,3),ROUND((CAST(isnull(sum(a3),0) AS FLOAT)/COUNT(HBillID))*100,3)) a3" & _
                ",sum(a4) " & _
                ",Convert(decimal(18,3),ROUND((CAST(isnull(sum(a4),0) AS FLOAT)/COUNT(HBillID))*100,3)) a4" & _
                ",sum(a5) " & _
                ",Convert(decimal(18,3),ROUND((CAST(isnull(sum(a5),0) AS FLOAT)/COUNT(HBillID))*100,3)) a5"
            ' Collapses account rows to one row per bill: a is the summed net fee, and each band
            ' flag becomes 1 if any of the bill's account rows fell in that band. A bill can
            ' therefore count in several bands, so band counts may sum to more than the bill
            ' count.
            strSqlText &= " from (select SvcOrderCustomer.CustomerNo, SvcHBill.hbillID,ISNULL(sum(a6),0) a,(case when SUM(a1)>0 then 1 else 0 end)a1,(case when SUM(a2)>0 then 1 else 0 end)a2,(case when SUM(a3)>0 then 1 else 0 end)a3,(case when SUM(a4)>0 then 1 else 0 end)a4,(case when SUM(a5)>0 then 1 else 0 end)a5" & _
                " from SvcHBill " & _
                "left join SvcOrderCustomer on  SvcHBill.OrderCustomerID =SvcOrderCustomer.OrderCustomerID  " & _
                "  inner join (SELECT SVCHBILL.HBILLID,(case when SVCACCOUNT.RECEIVABLE<=30 then 1 else 0 end) A1,(case when SVCACCOUNT.RECEIVABLE<=60 and SVCACCOUNT.RECEIVABLE>30  then 1 else 0 end) A2,"
            ' Band flags split RECEIVABLE into <=30, 31–60, 61–90, 91–120 and >120. A6 is the
            ' total fee minus the over fee, with nulls treated as 0.
            strSqlText &= "(case when SVCACCOUNT.RECEIVABLE<=90 and SVCACCOUNT.RECEIVABLE>60then 1 else 0 end) A3,(case when SVCACCOUNT.RECEIVABLE<=120 and SVCACCOUNT.RECEIVABLE>90 then 1 else 0 end) A4,(case when SVCACCOUNT.RECEIVABLE>120 then 1 else 0 end) A5,(isnull(svcaccount.TotalFeeAmount,0)-isnull(svcaccount.OverFeeAmount,0)) A6 FROM SVCHBILL left join SVCACCOUNT on  SVCHBILL.HBILLID =SVCACCOUNT.HBILLID   where SVCACCOUNT.CREDITDEBITTYPE = " & CStr(Type) & " And SVCACCOUNT.OVERFLAG <> 1 AND SVCACCOUNT.INNERFEETYPE <>2 AND SVCACCOUNT.ACCOUNTTYPE<>4 and SvcHBill.DeleteFlag <>1   " & strAttSQL & " "
            strSqlText &= " )ZL on zl.HBillID =SvcHBill.HBillID "
            strSqlText &= " left join MTObject on MTObject.ObjectNo =SvcOrderCustomer.CustomerNo   "
            strSqlText &= "  where SvcHBill.HBillID>0 and SvcHBill.DeleteFlag <>1  and MTObject.ValidFlag=1  "
            ' The outer level groups per customer and drops rows without a name. Example: 4 bills
            ' with 1 in the first band gives a1 = 1 and a percentage of 25.000.
            strSqlText &= " group by SvcHBill.hbillID,SvcOrderCustomer.CustomerNo) " & _
                "a left join MTObject on MTObject.ObjectNo =a.CustomerNo where ObjectNameC is not null " & _
                "group by CustomerNo,ObjectNameC"

            objRecordset = G_objService.DB_ExecSelectSQL(strSqlText, False)
            objds = G_objService.DB_ExecSelectSQLTable(strSqlText, False)
            ' An empty result stops the list view and adds no totals row.
            If objds.Rows.Count > 0 Then
                ' Slot 0 holds the bill count, slot 1 the amount, and slots 2–6 the band counts,
                ' taken from the count columns only.
                Dim Summary(6) As Decimal
                For i As Integer = 0 To objds.Rows.Count - 1
                    Summary(0) += Convert.ToDouble(objds.Rows(i).Item(2))
                    Summary(1) += Convert.ToDouble(objds.Rows(i).Item(3))
                    Summary(2) += Convert.ToDouble(objds.Rows(i).Item(4))
                    Summary(3) += Convert.ToDouble(objds.Rows(i).Item(6))
                    Summary(4) += Convert.ToDouble(objds.Rows(i).Item(8))
                    Summary(5) += Convert.ToDouble(objds.Rows(i).Item(10))
                    Summary(6) += Convert.ToDouble(objds.Rows(i).Item(12))
                Next

                Dim tr As DataRow = objds.NewRow()
                tr.Item(0) = ""
                tr.Item(1) = "合计："
                tr.Item(2) = Summary(0)
                tr.Item(3) = Summary(1)
                tr.Item(4) = Summary(2)
                ' The totals row recomputes each percentage from the summed counts with two
                ' decimals: 3 of 12 bills gives "25.00".
                tr.Item(5) = Format(Summary(2) / Summary(0) * 100, "0.00")
                tr.Item(6) = Summary(3)
                tr.Item(7) = Format(Summary(3) / Summary(0) * 100, "0.00")
                tr.Item(8) = Summary(4)
                tr.Item(9) = Format(Summary(4) / Summary(0) * 100, "0.00")
                tr.Item(10) = Summary(5)
                tr.Item(11) = Format(Summary(5) / Summary(0) * 100, "0.00")
                tr.Item(12) = Summary(6)
                tr.Item(13) = Format(Summary(6) / Summary(0) * 100, "0.00")
                objds.Rows.Add(tr)
                Me.CtlListViewMy1.SetData(objds, True)
            Else
                Me.CtlListViewMy1.Running = False
            End If

        End If

        ' Set in both branches so the headers always show.
        Me.CtlListViewMy1.CaptionString = Me.strCaption

    End Sub
End Class
