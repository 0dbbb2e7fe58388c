Imports WelraVio
Imports DorneZo
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Data.SqlClient
Partial Public Class FMSWMSInmainRec
    Inherits SysPageBase
    Private designerPlaceholderDeclaration As System.Object
    Public oInMain As New WMSInMain
    Public oInItem As New WMSInItem
    Public lHBLID As Integer
    Public lSelType As Integer
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是由 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInMain.SetService(G_objService)
        lSelType = G_objService.SB_MyVal(Request("SelType"))
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oInMain.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
            End If
            ' BtnSel 跳回本页 SelType=1&MBLCode=...: 按主单带出分单
            If lSelType = 1 Then DoSelect() Else ShowData(m_lKeyID)
        End If
    End Sub
    ''' <summary>
    ''' Saving is handed off entirely to DoSave, so the button adds no checks of its own before the
    ''' save runs.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Instead of querying during this postback, the page sends the browser to its own path with a
    ''' fresh query string: MainKey, SelType=1 and the trimmed, URL-encoded bill number, so " 784
    ''' 1234 " becomes MBLCode=784+1234. DoSelect later reads that MBLCode value from the request.
    ''' </summary>
    Private Sub BtnSel_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSel.ServerClick
        Dim sMBLCode As String
        sMBLCode = txtOBLCode.Value
        Dim sUrl As String
        sUrl = Request.Url.GetLeftPart(UriPartial.Path).ToString() & _
               "?MainKey=" & m_lKeyID & "&SelType=1&MBLCode=" & System.Web.HttpUtility.UrlEncode(Trim(sMBLCode))
        ' JavaScriptStringEncode escapes quotes and backslashes so the URL cannot break out of the
        ' single-quoted script string.
        Response.Write("<script>window.location.href='" & _
                       System.Web.HttpUtility.JavaScriptStringEncode(sUrl) & "';</script>")

    End Sub
  
    ''' <summary>
    ''' The grid gets an extra filter clause built from the integer ID, so 42 becomes " And
    ''' WMSInItem.InMainID=42".
    ''' </summary>
    Private Sub ShowData(ByVal lInMainID As Integer)
        CtlGridEdit1.MakingData(" And WMSInItem.InMainID=" & lInMainID)
    End Sub
    ''' <summary>
    ''' Finds the child element named "c_" plus the column index, so column 3 looks for "c_3". A
    ''' missing element returns an empty string, so callers never receive Nothing.
    ''' </summary>
    Function SubGetXMLValueByIdx(ByVal oNode As System.Xml.XmlNode, ByVal lCol As Integer) As String
        Dim oFileNode As System.Xml.XmlNode
        oFileNode = oNode.SelectSingleNode("c_" & lCol)
        If oFileNode IsNot Nothing Then
            Return oFileNode.InnerText
        Else
            Return ""
        End If
    End Function
    

    ''' <summary>
    ''' Copies the header object into the controls. SaveToObj does the reverse.
    ''' </summary>
    Private Sub ShowFrObj()
        txtInMainFlowNo.Value = oInMain.InMainFlowNo
        txtOBLCode.Value = oInMain.OBLCode
        mtMakingPersonNo.Value = oInMain.MakingPersonNo
        dtMakingDate.Value = oInMain.MakingDate
        mtWareHouseNo.Value = oInMain.WareHouseNo
        mtLatestPersonNo.Value = oInMain.LatestPersonNo
        dtLatestDate.Value = oInMain.LatestDate
        ctAirSeaType.Value = oInMain.AirSeaType
        ctImExType.Value = oInMain.ImExType
        ctFCLLCLFalg.Value = oInMain.FCLLCLFalg
        ctInMainType.Value = oInMain.InMainType
        dtInMainDate.Value = oInMain.InMainDate
        nmTotalQty.Value = oInMain.TotalQty
        nmTotalWt.Value = oInMain.TotalWt
        nmTotalVol.Value = oInMain.TotalVol
        txtMark.Value = oInMain.Mark
        mtDepartmentNo.Value = oInMain.DepartmentNo
        txtInMainNote.Value = oInMain.InMainNote
        dtManifestDate.Value = oInMain.ManifestDate
        dtATADate.Value = oInMain.ATADate
       
    End Sub
    ''' <summary>
    ''' The three total controls are not read back here, so oInMain keeps whatever TotalQty, TotalWt
    ''' and TotalVol it already held.
    ''' </summary>
    Private Sub SaveToObj()
        oInMain.InMainFlowNo = txtInMainFlowNo.Value
        oInMain.OBLCode = txtOBLCode.Value
        oInMain.MakingPersonNo = mtMakingPersonNo.Value
        oInMain.MakingDate = dtMakingDate.Value
        oInMain.WareHouseNo = mtWareHouseNo.Value
        oInMain.LatestPersonNo = mtLatestPersonNo.Value
        oInMain.LatestDate = dtLatestDate.Value
        oInMain.AirSeaType = ctAirSeaType.Value
        oInMain.ImExType = ctImExType.Value
        oInMain.FCLLCLFalg = ctFCLLCLFalg.Value
        oInMain.InMainType = ctInMainType.Value
        oInMain.InMainDate = dtInMainDate.Value
        oInMain.Mark = txtMark.Value
        oInMain.DepartmentNo = mtDepartmentNo.Value
        oInMain.InMainNote = txtInMainNote.Value
        oInMain.ManifestDate = dtManifestDate.Value
        oInMain.ATADate = dtATADate.Value

    End Sub
    Private Sub DoSelect()
        Dim sSQL As String
        Dim i As Integer
        Dim sOBLCode As String
        Dim oTable As DataTable
        Dim oTable1 As DataTable
        ' The bill number comes from the query string written by BtnSel_ServerClick, not from the
        ' text box.
        sOBLCode = G_objService.SB_MyTrim(Request("MBLCode"))
        If sOBLCode.Trim.Length = 0 Then
            Response.Write("<script>alert('主单编号不能为空！')</script>")
            Exit Sub
        End If
        ' A master bill code is the trimmed carrier code joined to the trimmed DR code, so "784  "
        ' and "12345678" match "78412345678". Rows with deleteflag 1 are skipped.
        sSQL = "Select SvcOrderBill.OrderBillID,RTrim(AirCarrierCode)+RTrim(DRCode) as MBLCode,DRCode," & _
            "WearHouseNo,AirSeaType,ImExType from SvcOrderBill where deleteflag <>1 "
        ' Doubling single quotes keeps the entered value inside the SQL string literal.
        sSQL = sSQL & " And RTrim(AirCarrierCode)+RTrim(DRCode)='" & sOBLCode.Replace("'", "''") & "'"
        oTable1 = G_objService.DB_ExecSelectSQLTable(sSQL, False)
        If oTable1 Is Nothing OrElse oTable1.Rows.Count = 0 Then
            Response.Write("<script>alert('未找到相关主单！')</script>")
            Exit Sub
        End If
        ' Exactly one master bill is required, because only row 0's OrderBillID drives the
        ' house-bill query.
        If oTable1.Rows.Count > 1 Then
            Response.Write("<script>alert('查询出多个主单,不够明确！')</script>")
            Exit Sub
        End If
        sSQL = "Select SvcHBill.MasterCode,SvcHBill.PreQty,SvcHBill.PreWT,SvcHBill.PreVol,"
        sSQL = sSQL & " SvcOrderQuantity.PackageNo,SvcHBill.BLCode," & _
            " SubQty.QuantityCount as SubQtyCount,SubQty.WeightCount as SubWT," & _
            "SubQty.VolumnCount as SubVol "
        sSQL = sSQL & " from SvcHBill"
        sSQL = sSQL & " inner join SvcOrderQuantity on SvcOrderQuantity.OrderQuantityID = SvcHBill.OrderQuantityID"
        ' These are inner joins, so a house bill missing its order quantity, its sub-quantity row
        ' or its stock row is left out of the grid.
        sSQL = sSQL & " inner join SvcOrderQuantity as SubQty on SubQty.OrderQuantityID = SvcHBill.OrderSubQtyID"
        sSQL = sSQL & " inner join SvcOrderStock on SvcOrderStock.OrderStockID = SvcHBill.OrderStockID"
        sSQL = sSQL & " where svchbill.deleteflag <>1  and SvcHBill.OrderBillID= " & oTable1.Rows(0).Item("OrderBillID").ToString
        oTable = G_objService.DB_ExecSelectSQLTable(sSQL, False)

        ' Only Nothing stops the method here. An empty table still continues and simply adds zero
        ' grid rows.
        If oTable Is Nothing Then Response.Write("<script>alert('未找到相关分单信息！')</script>") : Exit Sub
        CtlGridEdit1.IsRunning = True
        CtlGridEdit1.NewRowCount = oTable.Rows.Count
        For i = 0 To oTable.Rows.Count - 1
            ' One placeholder row is added per house bill, with ID -1 and default values, before
            ' any real values are written in.
            CtlGridEdit1.FormData.Rows.Add(-1, "", "", "1900-01-01", 0, 0, 0, "", "", "", "", 0, "", "")
        Next i
        ' Grid row i is paired with query row i, which assumes FormData holds only the rows just
        ' added.
        For i = 0 To CtlGridEdit1.FormData.Rows.Count - 1
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("HBillCode")) = oTable.Rows(i).Item("MasterCode")
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("InItemCode")) = oTable.Rows(i).Item("BLCode")
            ' The quantity shown is what is still outstanding: a PreQty of 10 with a SubQtyCount
            ' of 4 gives 6. Weight and volume are worked out the same way.
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("InItemQty")) = oTable.Rows(i).Item("PreQty") - oTable.Rows(i).Item("SubQtyCount")
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("InItemWt")) = oTable.Rows(i).Item("PreWT") - oTable.Rows(i).Item("SubWT")
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("InItemVol")) = oTable.Rows(i).Item("PreVol") - oTable.Rows(i).Item("SubVol")
            CtlGridEdit1.FormData.Rows(i).Item(CtlGridEdit1.CvtColNameToIdx("PackageNo")) = oTable.Rows(i).Item("PackageNo")
        Next
        ' The header is overwritten with the bill code as stored in the database. The
        ' import/export type is always set to 1.
        txtOBLCode.Value = oTable1.Rows(0).Item("MBLCode").ToString
        ctAirSeaType.Value = CInt(G_objService.SB_MyVal(oTable1.Rows(0).Item("AirSeaType")))
        ctImExType.Value = 1
    End Sub
  
    Private Function DoSave() As Boolean
        oInMain.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oInMain.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oInMain.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oInMain.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oInMain.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oInMain.InMainID)
        Return True
    End Function
End Class
