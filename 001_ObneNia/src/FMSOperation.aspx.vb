' Builds a grouped freight summary page. On first load the list view is left idle. On each
' postback the page combines a filter fragment from the query string with the query control's
' conditions and runs one grouped SQL query over SVCHBILL, keyed by AIRSEATYPE and IMEXTYPE. It
' then shows those rows plus a totals row. The filter text is spliced into the outer query and
' into every joined subquery, so each joined count or amount is filtered the same way as the row
' it joins to. Column captions are set after the data on every request.
Imports AWSysPrevlige.Inmp_Prv_GetUserId

Public Class FMSOperation
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Comma-separated captions, one per result column in order; Page_Load fills it and hands it to
    ''' the list view as its last step.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""
    ''' <summary>
    ''' The AttSQL value is a SQL condition fragment appended as-is after existing WHERE conditions,
    ''' so it must be empty or start with a connector such as AND. It may only use columns reachable
    ''' in every subquery, and the account subqueries join only SVCACCOUNT and SVCHBILL.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim SQL As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim myIndex As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        ' Only an index above zero replaces the query control's own index; zero or below leaves it
        ' unchanged.
        If myIndex > 0 Then CtlQuery1.QryIdx = myIndex

        CtlListViewMy1.DoNewUpdate = 936
        ' The 18 captions pair by position with the 18 columns selected below, from the two label
        ' columns through the three money columns, so adding or reordering a column means editing
        ' both.
        strCaption = "海空运[1000/0],进出口[1000/0],票数[1000/1],危险品票数[1000/1],20(整)[1000/1],40(整)[1000/1],20(拼)[1000/1],40(拼)[1000/1],件数拼[1800/1],件数整[1800/1],TEU[1000/1],重量拼[1800/1],重量整[1800/1],体积拼[1800/1],体积整[1800/1],本位币应收[1800/1],本位币应付[1800/1],本位币利润[1800/1]"
        If Not Page.IsPostBack Then
            ' First load only: the list is kept from running, so no query executes until a
            ' postback.
            CtlListViewMy1.Running = False

        Else
            ' The query control's conditions follow the query-string fragment, and both travel
            ' together into every place SQL is spliced in.
            If CtlQuery1.GetQrySQL.Length > 0 Then SQL += CtlQuery1.GetQrySQL

            ' AIRSEATYPE 0 is labelled sea, 3 cross-process and anything else air; IMEXTYPE 0 is
            ' export, 3 to 5 are single-service kinds and anything else import. a counts bills in
            ' the group and aa counts those whose quantity row has CargoType 1 or 3. b, c, j and k
            ' come from the container subqueries joined below, with ISNULL giving 0 when a group
            ' has no containers.
            Dim StrSQL As String = "SELECT (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),COUNT(SVCHBILL.IMEXTYPE) a,sum(case when SvcOrderQuantity.CargoType=1 or SvcOrderQuantity.CargoType=3 then 1 else 0 end ) aa,ISNULL(GP2.G2,0) b,ISNULL(GP4.G4,0) c,ISNULL(GP2s.G2s,0) j,ISNULL(GP4s.G4s,0) k ,"
            ' Pieces, weights and volumes are split by OMSLSOrder.FCLFlag, a null flag counting as
            ' 0: d, e and f take flag 1 rows, while d1, e1 and f1 take flag 0 rows. Q adds the
            ' per-bill result of dbo.Fun_FMSGetEqualToCount.
            StrSQL &= " Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d,Convert(int,SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREQTY,0) else 0 end))) d1,sum(dbo.Fun_FMSGetEqualToCount(SvcHBill.HBillID)) Q,Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e,Convert(decimal(18,2),SUM( (case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREWT,0) else 0 end))) e1,"
            StrSQL &= " Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =1 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f ,Convert(decimal(18,3),SUM((case when isnull(OMSLSOrder.FCLFlag,0) =0 then ISNULL(SVCHBILL.PREVOL,0) else 0 end))) f1 ,Convert(decimal(18,2),ACC.MONEYS) g,Convert(decimal(18,2),ACCB.MONEYS) h,Convert(decimal(18,2),AC.MONEYS) i  "
            StrSQL &= " FROM SVCHBILL LEFT JOIN SVCORDERSEA ON SVCHBILL.ORDERSEAID =SVCORDERSEA.ORDERSEAID LEFT JOIN SVCORDERQUANTITY ON SVCHBILL.ORDERQUANTITYID=SVCORDERQUANTITY.ORDERQUANTITYID "
            ' GP2 and GP4 count container rows on flag 0 orders whose container type has
            ' EQUALTOCOUNT 1 or 2 respectively; GP2s and GP4s below do the same for flag 1. Each
            ' groups by the outer keys, so at most one row joins per group.
            StrSQL &= " Left Join(SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2,SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder WHERE SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID and " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " & SQL & "  " &
                " and OMSLSOrder.FCLFlag =0  AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1   " &
                "GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)GP2 ON GP2.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =GP2.IMEXTYPE "
            StrSQL &= "  LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4,SVCHBILL.AIRSEATYPE,SVCHBILL .IMEXTYPE FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder WHERE SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID " & SQL &
                "   and " & " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " &
                " and OMSLSOrder.FCLFlag =0   AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " &
                "GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)GP4 ON GP4.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =GP4.IMEXTYPE"
            ' ACC sums charges with CREDITDEBITTYPE 1 and ACCB those with 0, both skipping
            ' INNERFEETYPE 2 and ACCOUNTTYPE 3 and 4. Each amount is multiplied by its exchange
            ' rate, or by 1 when the rate is not above zero: amount 100 at rate 6.5 adds 650, and
            ' at rate 0 adds 100.
            StrSQL &= " LEFT JOIN (SELECT SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE, SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  " &
                "AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  " &
                "THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)" &
                "*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))MONEYS FROM SVCACCOUNT,SVCHBILL WHERE SVCACCOUNT.HBILLID =SVCHBILL.HBILLID " & SQL &
                " GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)ACC ON ACC.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =ACC.IMEXTYPE "
            StrSQL &= "  LEFT JOIN (SELECT SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE, SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  " &
                "AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  " &
                "THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)" &
                "*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))MONEYS FROM SVCACCOUNT,SVCHBILL WHERE SVCACCOUNT.HBILLID =SVCHBILL.HBILLID " & SQL &
                " GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)ACCB ON ACCB.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =ACCB.IMEXTYPE "
            ' AC is the ACC sum minus the ACCB sum taken in one pass, e.g. 650 receivable against
            ' 400 payable gives 250 for the group.
            StrSQL &= "  LEFT JOIN (SELECT SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE, " &
                "(SUM(ISNULL((CASE WHEN  INNERFEETYPE<>2  " &
                "AND SVCACCOUNT.CREDITDEBITTYPE =1 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  " &
                "THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)" &
                "*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0))-SUM(ISNULL(" &
                "(CASE WHEN  INNERFEETYPE<>2  " &
                "AND SVCACCOUNT.CREDITDEBITTYPE =0 AND ACCOUNTTYPE<>3 AND ACCOUNTTYPE<>4  " &
                "THEN (CASE  WHEN SVCACCOUNT.EXCHANGERATE >0 THEN SVCACCOUNT.EXCHANGERATE ELSE 1 END)" &
                "*SVCACCOUNT.TOTALFEEAMOUNT ELSE 0 END),0)))MONEYS " &
                "FROM SVCACCOUNT,SVCHBILL WHERE SVCACCOUNT.HBILLID =SVCHBILL.HBILLID " & SQL &
                " GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)AC ON AC.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =AC.IMEXTYPE "
            StrSQL &= "  Left Join(SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G2s,SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder WHERE SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID and " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " & SQL & " " &
                " and OMSLSOrder.FCLFlag =1 AND SVCHBILL.DELETEFLAG =0  AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=1   " &
                "GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)GP2s ON GP2s.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =GP2s.IMEXTYPE "
            StrSQL &= "  LEFT JOIN (SELECT COUNT(SVCCONBILL.CONTAINERTYPENO) G4s,SVCHBILL.AIRSEATYPE,SVCHBILL .IMEXTYPE FROM SVCCONBILL,MTCONTAINERTYPE,SVCHBILL,OMSLSOrder" &
                " WHERE SvcHBill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID and " &
                " SVCCONBILL.CONTAINERTYPENO =MTCONTAINERTYPE.CONTAINERTYPENO AND SVCCONBILL.HBILLID =SVCHBILL.HBILLID " & SQL &
                " and OMSLSOrder.FCLFlag =1 AND SVCHBILL.DELETEFLAG =0   AND SVCHBILL.HBILLID>0 AND MTCONTAINERTYPE.EQUALTOCOUNT=2 " &
                "GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE)GP4s ON GP4s.AIRSEATYPE =SVCHBILL.AIRSEATYPE AND SVCHBILL.IMEXTYPE =GP4s.IMEXTYPE "


            ' This join supplies FCLFlag to the outer CASE sums; the subqueries join OMSLSOrder
            ' themselves.
            StrSQL &= " left join omslsorder on omslsorder.omslsorderID=svchbill.omslsorderID "

            ' The joined subquery values are selected unaggregated, so they must appear in GROUP
            ' BY. Since each joins one row per AIRSEATYPE and IMEXTYPE pair, this does not split
            ' groups. Rows with AIRSEATYPE -1 are left out.
            StrSQL &= " WHERE  SVCHBILL.DELETEFLAG<>1 AND SVCHBILL.HBILLID>0 " & SQL & "  AND SVCHBILL.AIRSEATYPE<>-1" & " GROUP BY SVCHBILL.AIRSEATYPE,SVCHBILL.IMEXTYPE,GP2.G2,GP4.G4,ACC.MONEYS,ACCB.MONEYS,AC.MONEYS,GP2s.G2s,GP4s.G4s "
            Dim rs As ADODB.Recordset = G_objService.DB_ExecSelectSQL(StrSQL, False)
            ' This DataTable is what the totals row and the list view use.
            Dim dtTemp As DataTable = G_objService.DB_ExecSelectSQLTable(StrSQL, False)

            Dim rStr As String = "海运-出口/海运-进口/空运-进口/空运-出口/跨流程-单项报关/跨流程-单项仓储/跨流程-单项内贸"
            Call rStr.Split("/"c).ToList().ForEach(Sub(a)
                                                   End Sub)
            ' With at least one group, a totals row goes after the group rows; column 0 carries
            ' the label and column 1 stays blank since the label columns are text.
            If dtTemp.Rows.Count > 0 Then
                Dim br As DataRow = dtTemp.NewRow()
                br(0) = "Total:"
                br(1) = ""
                ' Columns 2 through 17 are each summed over the group rows through SB_MyVal, then
                ' rounded. Column 10 and the volume columns 13 and 14 keep 3 decimals, the volumes
                ' matching their decimal(18,3) output; the rest keep 2. For example, group volumes
                ' 1.250 and 2.125 total 3.375.
                br(2) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(2))), 2)
                br(3) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(3))), 2)
                br(4) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4))), 2)
                br(5) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(5))), 2)
                br(6) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(6))), 2)
                br(7) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(7))), 2)
                br(8) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(8))), 2)
                br(9) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(9))), 2)
                br(10) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(10))), 3)
                br(11) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(11))), 2)
                br(12) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(12))), 2)
                br(13) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(13))), 3)
                br(14) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(14))), 3)
                br(15) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(15))), 2)
                br(16) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(16))), 2)
                br(17) = Math.Round(dtTemp.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(17))), 2)
                ' The row is added only after every sum is taken, so it never counts toward its
                ' own totals.
                dtTemp.Rows.Add(br)
                ' The list view receives the table with the totals row as its last row.
                CtlListViewMy1.SetData(dtTemp, True)
            Else
                ' No matching groups: nothing is shown and no totals row is built.
                CtlListViewMy1.Running = False
            End If
        End If

        ' Runs on both first load and postback, so headers are set even when no data is shown.
        CtlListViewMy1.CaptionString = strCaption
    End Sub
End Class
