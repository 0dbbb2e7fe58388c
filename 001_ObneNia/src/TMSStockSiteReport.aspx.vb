' Builds a stock ledger per product, customer, site and warehouse for the list view control. A
' common table expression stacks three grouped sources with UNION ALL: forecast tonnage, confirmed
' inbound quantities and delivered weights. Each source fills one quantity column and leaves the
' others at zero. The outer query totals those columns per key, looks up display names, adds site
' stock and in-transit figures from two database functions, and appends the caller's filter. The
' query runs only on postback, and a totals row is added before binding.
Imports AWClass
Imports AWComFun
Imports ObneNiaPara
Imports System.Web
Imports System.Web.Services
Imports System.Web.Script.Serialization
Imports System.Data
Imports Newtonsoft.Json.JsonConvert
''' <summary>
''' 运输台帐
''' </summary>
Public Class TMSStockSiteReport
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Nine captions, one for each result column, in select order.
    ''' </summary>
    Dim strCaption As String
    Protected JsonString As String = ""
    ''' <summary>
    ''' The first request only shows the captions, with the list stopped; postbacks build and run
    ''' the query.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strQrySQL As String
        Dim intQueryIdx As Integer
        Dim dsT As DataTable
        Dim strSQL As String
        Dim rowNew As DataRow

        ' AttSQL is raw SQL appended after 1=1 in the outer WHERE, where it can refer to Stock
        ' columns or the joined name tables.
        strQrySQL = Me.G_objService.SB_MyTrim(Request.QueryString("AttSQL"))
        intQueryIdx = Me.G_objService.SB_MyVal(Request.QueryString("QueryIndex"))
        ' A QueryIndex of 0 or less leaves the query control's own index in place.
        If intQueryIdx > 0 Then
            CtlQuery1.QryIdx = intQueryIdx
        End If

        CtlListViewMy1.DoNewUpdate = 936

        '按行写Caption文字，排序顺序与数据行一致
        strCaption = "产品[1500/0],客户[3500/0],站台名称[1500/0],仓库[3500/0],发货量[2000/1],到货量[2000/1],送货量[2000/1],站台库存[2000/1],在途[2000/1]"

        If Page.IsPostBack = False Then
            CtlListViewMy1.Running = False
            CtlListViewMy1.CaptionString = strCaption
            Exit Sub
        End If

        ' The query control's condition text follows the query-string condition, so both filters
        ' apply together.
        If CtlQuery1.GetQrySQL.Length > 0 Then
            strQrySQL = strQrySQL & CtlQuery1.GetQrySQL
        End If

        strSQL = ""
        strSQL = ""

        '站台预报
        strSQL = strSQL & vbCrLf & "With Stock(TrkCargoNo,CustomerNo,SiteNo,WarehouseNo,SendDate,PutQty,InQty,OutQty,WayQty)"
        strSQL = strSQL & vbCrLf & " As ("
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "    WMSRailway.StockCode"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.StockCustomerNo"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.ArriveNo"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.WarehouseNo"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.SendDate"
        ' Forecast branch: TonageCount is summed into PutQty, while InQty, OutQty and WayQty stay
        ' 0.
        strSQL = strSQL & vbCrLf & "    ,SUM(WMSRailway.TonageCount) AS '预报数量'"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "From"
        ' The inner join keeps only railway rows that have an OMSLSOrder; no order columns are
        ' read.
        strSQL = strSQL & vbCrLf & "    OMSLSOrder Inner Join WMSRailway On OMSLSOrder.OMSLSOrderID = WMSRailway.OMSLsOrderID"
        strSQL = strSQL & vbCrLf & "Group By"
        ' SendDate is a group key, so each date yields its own CTE row.
        strSQL = strSQL & vbCrLf & "    WMSRailway.StockCode,WMSRailway.StockCustomerNo,WMSRailway.ArriveNo ,WMSRailway.SendDate ,WMSRailway.WarehouseNo"

        '站台到货
        strSQL = strSQL & vbCrLf & "UNION ALL"
        strSQL = strSQL & vbCrLf & "Select "
        strSQL = strSQL & vbCrLf & "    InItemCargoNo"
        strSQL = strSQL & vbCrLf & "    ,InCustomerNo"
        strSQL = strSQL & vbCrLf & "    ,SvcOrderPort.DeliveryPortNo"
        strSQL = strSQL & vbCrLf & "    ,SvcOrderStock.StockCompanyNo"
        strSQL = strSQL & vbCrLf & "    ,WMSInMain.InMainDate"
        strSQL = strSQL & vbCrLf & "    ,0"
        ' Arrival branch: item quantities are divided by 1000 before summing and converted to
        ' decimal(18,4), and a NULL sum becomes 0.
        strSQL = strSQL & vbCrLf & "    ,ISNULL(Convert(decimal(18,4),SUM(WMSInItem.InItemQty/1000)),0) As 'InItemQty' "
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "From "
        ' Tables listed with commas and linked by the WHERE equalities act as inner joins.
        ' SvcOrderQuantity adds no columns but drops bills that lack a matching quantity row.
        strSQL = strSQL & vbCrLf & "    WMSInItem,WMSInMain,SvcOrderBill,OMSLSOrder,SvcOrderPort,SvcOrderStock,SvcOrderQuantity"
        strSQL = strSQL & vbCrLf & "Where "
        strSQL = strSQL & vbCrLf & "    WMSInItem.InMainID=WMSInMain.InMainID "
        strSQL = strSQL & vbCrLf & "    and WMSInMain.OrderBillID=svcorderbill.OrderBillID "
        strSQL = strSQL & vbCrLf & "    and svcorderbill.OMSLSOrderID =OMSLSOrder.OMSLSOrderID "
        strSQL = strSQL & vbCrLf & "    And SvcOrderBill.OrderPortID = SvcOrderPort.OrderPortID"
        strSQL = strSQL & vbCrLf & "    And SvcOrderBill.OrderStockID = SvcOrderStock.OrderStockID"
        strSQL = strSQL & vbCrLf & "    And SvcOrderBill.OrderQuantityID = SvcOrderQuantity.OrderQuantityID"
        ' Only confirmed inbound headers on order bills of inner type 200 count.
        strSQL = strSQL & vbCrLf & "    and WMSInMain.ConfirmFlag=1  "
        strSQL = strSQL & vbCrLf & "    And SvcOrderBill.OBLInnerType=" & 200
        strSQL = strSQL & vbCrLf & "Group by"
        strSQL = strSQL & vbCrLf & "    InItemCargoNo,InCustomerNo,SvcOrderPort.DeliveryPortNo,WMSInMain.InMainDate,SvcOrderStock.StockCompanyNo"

        '站台送货
        strSQL = strSQL & vbCrLf & "UNION ALL"
        strSQL = strSQL & vbCrLf & "Select"
        ' Delivery branch: outbound stock-item weight fills OutQty, keyed by the railway row that
        ' the cargo item points to.
        strSQL = strSQL & vbCrLf & "    TrkCargoItem.TrkCargoNo"
        strSQL = strSQL & vbCrLf & "    ,SvcOrderCustomer.CustomerNo"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.ArriveNo"
        strSQL = strSQL & vbCrLf & "    ,WMSRailway.WarehouseNo"
        strSQL = strSQL & vbCrLf & "    ,TrkCarBill.CarActDepartDate"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "    ,SUM(TrkStockItem.StockItemOutWT)"
        strSQL = strSQL & vbCrLf & "    ,0"
        strSQL = strSQL & vbCrLf & "From"
        strSQL = strSQL & vbCrLf & "    SvcOrderBill"
        strSQL = strSQL & vbCrLf & "    Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkCargoItem On SvcOrderBill.OrderBillID = TrkCargoItem.OrderBillID"
        strSQL = strSQL & vbCrLf & "    Inner Join WMSRailway On TrkCargoItem.RailwayID = WMSRailway.RailwayID"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkStockItem On TrkCargoItem.TrkCargoItemID = TrkStockItem.TrkCargoItemID"
        strSQL = strSQL & vbCrLf & "    Inner JOin TrkStockDetail On TrkStockItem.TrkStockItemID = TrkStockDetail.TrkStockItemID"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkStock On TrkStockDetail.TrkStockID = TrkStock.TrkStockID"
        ' A stock detail must belong to the same TrkStock header as its stock item, and that
        ' header must have site code 0001.
        strSQL = strSQL & vbCrLf & "    And TrkStockItem.TrkStockID = TrkStock.TrkStockID"
        strSQL = strSQL & vbCrLf & "    And TrkStock.StockSiteNo='" & "0001" & "'"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkTransItem On TrkStockDetail.TrkTransItemID = TrkTransItem.TrkTransItemID"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkTransBill On TrkTransItem.TrkTransBillID = TrkTransBill.TrkTransBillID"
        strSQL = strSQL & vbCrLf & "    Inner Join TrkCarBill On TrkTransBill.TrkCarBillID = TrkCarBill.TrkCarBillID"
        ' Only car bills with status 50 or above count; their actual departure date serves as the
        ' row date.
        strSQL = strSQL & vbCrLf & "    And TrkCarBill.CarBillStatus>=" & 50 & " "
        strSQL = strSQL & vbCrLf & "Group by"
        strSQL = strSQL & vbCrLf & "    TrkCargoItem.TrkCargoNo,SvcOrderCustomer.CustomerNo,WMSRailway.ArriveNo,TrkCarBill.CarActDepartDate,WMSRailway.WarehouseNo"

        strSQL = strSQL & vbCrLf & ")"

        ' The outer query gives one row per cargo, site, customer and warehouse. The CTE date is
        ' not grouped, so quantities from all dates that pass the filter are summed together.
        strSQL = strSQL & vbCrLf & "Select"
        strSQL = strSQL & vbCrLf & "    MTMaterial.MaterialNameC"
        strSQL = strSQL & vbCrLf & "    ,MTObject.ObjectNameC"
        strSQL = strSQL & vbCrLf & "    ,MTSite.SiteNameC"
        strSQL = strSQL & vbCrLf & "    ,WHObject.ObjectNameC"
        strSQL = strSQL & vbCrLf & "    ,SUM(PutQty) As 'PutQty'"
        strSQL = strSQL & vbCrLf & "    ,SUM(InQty) As 'InQty'"
        strSQL = strSQL & vbCrLf & "    ,SUM(OutQty) As 'OutQty'"
        ' Columns 7 and 8 come from database functions called with the four group keys, not from
        ' the CTE sums.
        strSQL = strSQL & vbCrLf & "    ,dbo.Fun_WMSInStock(Stock.TrkCargoNo,Stock.SiteNo,Stock.CustomerNo,Stock.WarehouseNo)"
        strSQL = strSQL & vbCrLf & "    ,dbo.Fun_WMSRailwayInTans(Stock.TrkCargoNo,Stock.SiteNo,Stock.CustomerNo,Stock.WarehouseNo) as 'InTans'"
        strSQL = strSQL & vbCrLf & "From Stock"
        ' Inner joins to MTMaterial and MTObject drop CTE rows whose cargo or customer code has no
        ' master record. Site and warehouse use left joins, so a missing name comes back NULL and
        ' the row stays.
        strSQL = strSQL & vbCrLf & "    Inner Join MTMaterial On Stock.TrkCargoNo = MTMaterial.MaterialNo"
        strSQL = strSQL & vbCrLf & "    Left Join MTSite On Stock.SiteNo = MTSite.SiteNo"
        strSQL = strSQL & vbCrLf & "    Inner Join MTObject On Stock.CustomerNo = MTObject.ObjectNo"
        strSQL = strSQL & vbCrLf & "    Left Join MTObject AS WHObject On Stock.WarehouseNo = WHObject.ObjectNo"
        strSQL = strSQL & vbCrLf & "Where"
        ' 1=1 keeps the WHERE clause valid when strQrySQL is empty.
        strSQL = strSQL & vbCrLf & "    1=1"
        strSQL = strSQL & vbCrLf & " " & strQrySQL
        strSQL = strSQL & vbCrLf & "Group By"
        ' Codes are grouped alongside names so the function calls and Order By can use them, and
        ' two codes that share a name still give separate rows.
        strSQL = strSQL & vbCrLf & "    MTMaterial.MaterialNameC,MTObject.ObjectNameC,MTSite.SiteNameC,WHObject.ObjectNameC,Stock.TrkCargoNo,Stock.SiteNo,Stock.CustomerNo,Stock.WarehouseNo"
        ' Rows are ordered by code, not by displayed name.
        strSQL = strSQL & vbCrLf & "Order By Stock.TrkCargoNo,Stock.SiteNo,Stock.CustomerNo,Stock.WarehouseNo"

        dsT = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If dsT.Rows.Count > 0 Then
            rowNew = dsT.NewRow
            rowNew.Item(0) = "Total:"
            rowNew.Item(1) = ""
            rowNew.Item(2) = ""
            rowNew.Item(3) = ""
            ' Each numeric column is summed through SB_MyVal before the totals row is added, so
            ' the new row does not count itself.
            rowNew.Item(4) = dsT.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(4)))
            rowNew.Item(5) = dsT.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(5)))
            rowNew.Item(6) = dsT.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(6)))
            rowNew.Item(7) = dsT.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(7)))
            rowNew.Item(8) = dsT.AsEnumerable.Sum(Function(r) G_objService.SB_MyVal(r(8)))
            dsT.Rows.Add(rowNew)
            CtlListViewMy1.SetData(dsT, True)
        Else
            ' With no rows, the list is stopped, so no lone totals row is shown.
            CtlListViewMy1.Running = False
        End If
        ' Captions are set after binding on every postback.
        CtlListViewMy1.CaptionString = strCaption
    End Sub

End Class
