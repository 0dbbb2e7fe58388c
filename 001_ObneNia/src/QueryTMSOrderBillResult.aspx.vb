' Searches order bills with filters taken from the query string and binds the matches, newest
' first, to a repeater along with a record count. Page_Load trims each parameter and builds a
' fragment of extra conditions. ProcessData appends that fragment to a fixed join query and copies
' the resulting recordset into a hand-built DataTable through MakeRsToTableAndCvtConst.
Imports System.Web
Imports CalvoBex
Imports SelriLio
Imports System.Web.UI.WebControls
Partial Public Class QueryTMSOrderBillResult
    Inherits SysPageBase


    Protected strOpenID As String


    Private strCarrierNo As String
    Private strMainNo As String
    Private strDeliveryPortName As String
    Private strJCNo As String
    Private strNo As String
    Private strFromDate As String
    Private strToDate As String

    Public strErrorMsg As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.strOpenID = Request("OpenID")
        Dim ck As HttpCookie = Request.Cookies("SyriTec")


        strCarrierNo = G_objService.SB_MyTrim(Me.Request("CarrierNo"))
        strMainNo = G_objService.SB_MyTrim(Me.Request("MainNo"))
        strDeliveryPortName = G_objService.SB_MyTrim(Me.Request("DeliveryPortName"))
        strJCNo = G_objService.SB_MyTrim(Me.Request("JCNo"))
        strNo = G_objService.SB_MyTrim(Me.Request("No"))
        strFromDate = G_objService.SB_MyTrim(Me.Request("FromDate"))
        strToDate = G_objService.SB_MyTrim(Me.Request("ToDate"))
        ' Each filter that has a value adds an " And ..." clause, so the fragment attaches
        ' directly after the base WHERE. With no filters it stays empty and the query returns
        ' every bill. For example, MainNo A'B adds " And SvcOrderCustomer.CustomerCode Like
        ' '%A''B%'".
        Dim strAttSQL As String = ""
        If strCarrierNo <> "" Then
            strAttSQL = strAttSQL & " "
        End If
        If strMainNo <> "" Then
            ' Doubling single quotes keeps the value inside the SQL string literal. The % on both
            ' sides matches the text anywhere in the customer code.
            strAttSQL = strAttSQL & " And SvcOrderCustomer.CustomerCode Like '%" & Replace(strMainNo, "'", "''") & "%'"
        End If
        If strDeliveryPortName <> "" Then
            strAttSQL = strAttSQL & " "
        End If
        If strNo <> "" Then
            strAttSQL = strAttSQL & " And SvcOrderBill.LinerNo = '" & Replace(strNo, "'", "''") & "'"
        End If
        If strFromDate <> "" Then
            ' The dates are passed as text for SQL Server to compare with MakingDate. Both bounds
            ' are inclusive, so FromDate alone gives an open-ended range.
            strAttSQL = strAttSQL & " And SvcOrderBill.MakingDate>='" & Replace(strFromDate, "'", "''") & "'"
        End If
        If strToDate <> "" Then
            strAttSQL = strAttSQL & " And SvcOrderBill.MakingDate<='" & Replace(strToDate, "'", "''") & "'"
        End If
        ProcessData(strAttSQL)
    End Sub
    Private Sub ProcessData(strAttSQL As String)
        Dim tabNewDo As DataTable
        tabNewDo = New DataTable()

        ' The column names differ from the selected fields: ID receives OrderBillID, CustomerNo
        ' receives ObjectNameC and LinerNo receives LinerNameC. The twelve columns match the
        ' twelve SELECT fields by position, so keep both lists in the same order when changing
        ' either one.
        tabNewDo.Columns.Add(New DataColumn("ID", GetType(Integer)))
        tabNewDo.Columns.Add(New DataColumn("CustomerNo", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("MakingDate", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("QuantityCount", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("WeightCount", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("VolumnCount", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("ArriveDate", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("OverDate", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("LinerNo", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("LoadAreaNo", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("DestAreaNo", GetType(String)))
        tabNewDo.Columns.Add(New DataColumn("CustomerCode", GetType(String)))
        Dim rsOrderBill As ADODB.Recordset
        Dim strSql As String
        ' The inner joins require a port, customer, quantity and customer object for each bill.
        ' The *= outer joins keep bills with no matching liner, load area or destination area,
        ' leaving those names null. The WHERE clause ends without a dangling condition, so the
        ' appended " And" clauses extend it directly.
        strSql = "Select SvcOrderBill.OrderBillID,MTObject.ObjectNameC,SvcOrderBill.MakingDate,QuantityCount,WeightCount,VolumnCount,ArriveDate,OverDate,LinerNameC,LoadArea.AreaNameC,DeliArea.AreaNameC,SvcOrderCustomer.CustomerCode From SvcOrderBill,SvcOrderPort,SvcOrderCustomer,SvcOrderQuantity,MTObject,MTLiner,MTArea As LoadArea,MTArea As DeliArea Where SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcOrderCustomer.CustomerNo=MTObject.ObjectNo And SvcOrderBill.LinerNo*=MTLiner.LinerNo And SvcOrderPort.LoadAreaNo*=LoadArea.AreaNo And SvcOrderPort.DestAreaNo*=DeliArea.AreaNo "
        strSql = strSql & " " & strAttSQL
        strSql = strSql & " Order By SvcOrderBill.MakingDate Desc"
        rsOrderBill = G_objService.DB_ExecSelectSQL(strSql, False)
        MakeRsToTableAndCvtConst(G_objService, tabNewDo, rsOrderBill, "", 0, False)
        rDataList.DataSource = tabNewDo
        rDataList.DataBind()
        ' Counted after the table is filled, so the label shows the number of bills that matched
        ' the filters.
        labRecordCount.Text = tabNewDo.Rows.Count
    End Sub
End Class
