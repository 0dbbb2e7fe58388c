''' <summary>
''' Builds a summary of house bills grouped by transport type and import/export type, with each
''' group's bill count and how many bills do or do not have a linked SvcOrderPic record. On first
''' load the list view is left idle. On postback the query-string filter and the query control's
''' filter are appended to the WHERE clause and the grouped query runs. A Total row is then added
''' before the table is bound to the list view.
''' </summary>
Public Class FMSDataUpload
    Inherits WelraVio.SysPageBase
    Dim strCaption As String
    Protected JsonString As String = ""

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This text goes straight into the WHERE clause after DeleteFlag=0, so it has to begin
        ' with its own connective such as "and".
        Dim strWhere As String = G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        Dim lngQuery As Integer = CInt(G_objService.SB_MyVal(Request.QueryString("QueryIndex")))
        ' Only a positive index replaces the query control's current query; zero or a negative
        ' value keeps it.
        If lngQuery > 0 Then CtlQuery1.QryIdx = lngQuery

        CtlListViewMy1.DoNewUpdate = 936
        strCaption = "海空运[1000/0],进出口[1000/0],总票数[1500/1],已上传[1200/1],未上传[1200/1]"
        If Not (IsPostBack) Then
            CtlListViewMy1.Running = False
        Else
            If CtlQuery1.GetQrySQL.Length > 0 Then
                strWhere += CtlQuery1.GetQrySQL
            End If
            Dim dttData As New System.Data.DataTable
            Dim strSQL As String = "select (case when SVCHBILL.AIRSEATYPE=0 then '海运' when  SVCHBILL.AIRSEATYPE=3 then '跨流程' else '空运' end ),(case when SVCHBILL.IMEXTYPE=0 then '出口' when  SVCHBILL.IMEXTYPE=3 then '单项报关' when  SVCHBILL.IMEXTYPE=4 then '单项仓储' when  SVCHBILL.IMEXTYPE=5 then '单项内贸' else'进口' end),COUNT(imextype),SUM(cut),SUM(cut1)"
            ' Grouping on both bill IDs gives one row per bill. A bill with three pictures yields
            ' cut=1 and cut1=0, so it counts once as uploaded.
            strSQL += "from SvcHBill left join (select svchbill.HBillID ,(case  when SvcOrderPic.HBillID>0 then 1 else 0 end) cut,(case  when SvcOrderPic.HBillID>0 then 0 else 1 end) cut1 from svchbill left join  SvcOrderPic on  SvcHBill.HBillID =SvcOrderPic.HBillID  group by SvcHBill.HBillID,SvcOrderPic.HBillID)a "
            strSQL += "  on a.HBillID =SvcHBill.HBillID where SvcHBill.HBillID>0   and AirSeaType<>-1 and SvcHBill.DeleteFlag=0 " + strWhere + ""
            strSQL += "  group by SvcHBill.AirSeaType,SvcHBill.ImExType order by AirSeaType,ImExType"
            dttData = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            Dim strOrder As String = "海运-出口/海运-进口/空运-进口/空运-出口/跨流程-单项报关/跨流程-单项仓储/跨流程-单项内贸"
            strOrder.Split("/"c).ToList.ForEach(Sub(S1)
                                                End Sub)

            If dttData.Rows.Count > 0 Then
                Dim drNew As System.Data.DataRow = dttData.NewRow
                drNew(0) = "Total:"
                drNew(1) = ""
                ' The sums are taken before drNew is added, so the total row does not count
                ' itself. For example, counts of 3 and 5 give 8.
                drNew(2) = dttData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(2)))
                drNew(3) = dttData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(3)))
                drNew(4) = dttData.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4)))
                dttData.Rows.Add(drNew)
                CtlListViewMy1.SetData(dttData, True)
            Else
                CtlListViewMy1.Running = False
            End If

        End If

        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
