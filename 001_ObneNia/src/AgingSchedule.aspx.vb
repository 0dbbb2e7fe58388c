' Builds an aging report of outstanding balances, where each balance is TotalFeeAmount minus
' OverFeeAmount, grouped by object name. Each group is split into five invoice-age buckets (under
' 30, 30–60, 60–90, 90–120 and 120+ days, counted up to the database server's current date), and
' each bucket also gets its share of the group total. The WHERE filter is the AttSQL query-string
' text followed by the query control's SQL. On postback the query runs, a totals row is appended
' and the table goes to the list view. The column caption is set on every request.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Public Class AgingSchedule
    Inherits WelraVio.SysPageBase
    Dim strCaption As String
    Protected JsonString As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        '********************读取查询关键字*********************
        Dim vAttSQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim vQueryIndex As Integer = G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' Only a positive QueryIndex overrides the query control's index; a missing or zero value
        ' leaves the control as it is.
        If vQueryIndex > 0 Then
            CtlQuery1.QryIdx = vQueryIndex
        End If
        CtlListViewMy1.DoNewUpdate = 936
        '*************************************************************
        strCaption = "账龄对象[2500/0]"
        strCaption = strCaption & ",总金额[1500/0]"
        strCaption = strCaption & ",账龄<30[1800/0]"
        strCaption = strCaption & ",占比%[1000/0]"
        strCaption = strCaption & ",30<=账龄<60[1800/0]"
        strCaption = strCaption & ",占比%[1000/0]"
        strCaption = strCaption & ",60<=账龄<90[1800/0]"
        strCaption = strCaption & ",占比%[1000/0]"
        strCaption = strCaption & ",90<=账龄<120[1800/0]"
        strCaption = strCaption & ",占比%[1000/0]"
        strCaption = strCaption & ",账龄>=120[1800/0]"
        strCaption = strCaption & ",占比%[1000/0]"
        ' On first load the list stays idle; data is queried only on postback, after the query
        ' control has been submitted.
        If Not IsPostBack() Then
            CtlListViewMy1.Running = False
        Else

            ' The query control's SQL is appended as-is after AttSQL, so it must start with its
            ' own connective such as AND.
            If CtlQuery1.GetQrySQL.Length > 0 Then
                vAttSQL = vAttSQL & CtlQuery1.GetQrySQL
            End If
            '***************************************************************
            Dim oDS As DataTable = New DataTable()
            Dim vSQL As String = ""


            vSQL = ""
            ' Line breaks are stripped from the object name both here and in GROUP BY, so names
            ' that differ only by an embedded line break fall into one group.
            vSQL = vSQL & "    SELECT REPLACE(SvcInvoice.ObjectName, CHAR(13) + CHAR(10), '') ObjectName, (SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)), "
            vSQL = vSQL & vbCrLf & vbTab & " Convert(decimal(18,2),ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<30 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)),"
            ' The percentage is the rounded bucket sum divided by the group total times 100, cast
            ' to text with '%' added; for example, 300 under 30 days out of a 1200 total gives
            ' 25.00%.
            vSQL = vSQL & vbCrLf & "   (CAST(CONVERT( DECIMAL(18,2),(ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<30 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)/(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))*100)AS VARCHAR(10))+'%'),"
            ' The buckets are half-open, so an invoice exactly 30 days old falls in 30–60 and not
            ' in under 30.
            vSQL = vSQL & vbCrLf & vbTab & "Convert(decimal(18,2),ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=30 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<60 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)),"
            vSQL = vSQL & vbCrLf & vbTab & "(CONVERT(varchar(50),(CONVERT( DECIMAL(18,2),(ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=30 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<60  THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)/(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))*100)))+'%'),"
            '-----------------------上为30-60天----------------------------
            vSQL = vSQL & vbCrLf & vbTab & "Convert(decimal(18,2),ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=60 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<90 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)),"
            vSQL = vSQL & vbCrLf & vbTab & "(CONVERT(varchar(50),(CONVERT( DECIMAL(18,2),(ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=60 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<90  THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)/(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))*100)))+'%'),"
            '-----------------------上为60-90天----------------------------
            vSQL = vSQL & vbCrLf & vbTab & "Convert(decimal(18,2),ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=90 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<120 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2))," '90-120
            vSQL = vSQL & vbCrLf & vbTab & "(CONVERT(varchar(50),(CONVERT( DECIMAL(18,2),(ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=90 AND DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())<120  THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)/(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))*100)))+'%'),"
            '-----------------------上为90-120天----------------------------
            vSQL = vSQL & vbCrLf & vbTab & "Convert(decimal(18,2),ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=120 THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)),"
            vSQL = vSQL & vbCrLf & vbTab & "(CONVERT(varchar(50),(CONVERT( DECIMAL(18,2),(ROUND(SUM(CASE WHEN DATEDIFF(DAY,SvcInvoice.InvoiceDate,GETDATE())>=120   THEN (SVCACCOUNT.TOTALFEEAMOUNT-SVCACCOUNT.OVERFEEAMOUNT) ELSE 0 END),2)/(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))*100) ))+'%')"
            '-----------------------上为120天以上----------------------------
            vSQL = vSQL & vbCrLf & "   FROM "
            vSQL = vSQL & vbCrLf & vbTab & "SVCACCOUNT"
            vSQL = vSQL & vbCrLf & vbTab & "inner JOIN MTOBJECT AS CUSTOMEROBJECT ON SvcAccount.FeeObjectNo=CUSTOMEROBJECT.OBJECTNO"
            vSQL = vSQL & vbCrLf & vbTab & "inner join SvcInvoice on SvcInvoice.InvoiceID =SvcAccount.InvoID "
            ' Rows with a zero fee or zero outstanding amount are excluded, as are invoices whose
            ' FirstSHFlag is not 1 and dates not after 1900-01-01.
            vSQL = vSQL & vbCrLf & vbTab & "WHERE  SvcAccount.TotalFeeAmount<>0 And   SVCACCOUNT.TOTALFEEAMOUNT-SvcAccount.OverFeeAmount<>0   and SvcInvoice.FirstSHFlag=1  AND SvcInvoice.InvoiceDate>'1900-01-01' " + vAttSQL
            ' The HAVING clause drops groups whose outstanding total rounds to 0.00 at two
            ' decimals.
            vSQL = vSQL & vbCrLf & "   GROUP BY REPLACE(SvcInvoice.ObjectName, CHAR(13) + CHAR(10), '') having " & vbTab & "Convert(decimal(18,2),(SUM(SvcAccount.TotalFeeAmount-SvcAccount.OverFeeAmount)))<>0" '货代账龄

            oDS = G_objService.DB_ExecSelectSQLTable(vSQL, False)
            If oDS.Rows.Count > 0 Then
                ' sumAry(0) totals column 1; sumAry(1) to sumAry(5) total the bucket amounts in
                ' columns 2, 4, 6, 8 and 10, while the percentage columns are not summed.
                Dim sumAry(5) As Decimal
                Dim i As Integer
                For i = 0 To oDS.Rows.Count - 1 Step 1
                    ' Each cell is converted through Double and the sum is stored back into the
                    ' Decimal array.
                    sumAry(0) = Convert.ToDouble(sumAry(0)) + Convert.ToDouble(oDS.Rows(i)(1))
                    sumAry(1) = Convert.ToDouble(sumAry(1)) + Convert.ToDouble(oDS.Rows(i)(2))
                    sumAry(2) = Convert.ToDouble(sumAry(2)) + Convert.ToDouble(oDS.Rows(i)(4))
                    sumAry(3) = Convert.ToDouble(sumAry(3)) + Convert.ToDouble(oDS.Rows(i)(6))
                    sumAry(4) = Convert.ToDouble(sumAry(4)) + Convert.ToDouble(oDS.Rows(i)(8))
                    sumAry(5) = Convert.ToDouble(sumAry(5)) + Convert.ToDouble(oDS.Rows(i)(10))
                Next
                ' The totals row is added after all grouped rows, so it shows last; its percentage
                ' cells are empty strings because those columns hold text.
                Dim dr = oDS.NewRow
                dr(0) = "合计："
                dr(1) = sumAry(0)
                dr(2) = sumAry(1)
                dr(3) = ""
                dr(4) = sumAry(2)
                dr(5) = ""
                dr(6) = sumAry(3)
                dr(7) = ""
                dr(8) = sumAry(4)
                dr(9) = ""
                dr(10) = sumAry(5)
                dr(11) = ""
                oDS.Rows.Add(dr)
                CtlListViewMy1.SetData(oDS, True)
            Else
                ' An empty result leaves the list idle instead of binding an empty table.
                CtlListViewMy1.Running = False
            End If
        End If
        ' The caption is assigned after both branches, so the headers appear even on first load.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
