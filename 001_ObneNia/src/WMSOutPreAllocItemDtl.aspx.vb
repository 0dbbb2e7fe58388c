Imports System
Imports System.Web
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Imports Fennoza.AWWMSMain
Imports WelraVio
Imports ADODB
''' <summary>
''' Shows pallet stock that can be allocated to one outbound forecast line. Page_Load loads the line
''' by OutPreItemID, then its forecast header. It starts from a base condition stored as a system
''' value, then adds the header's warehouse and customer and the line's four item codes. It keeps
''' only unlocked, confirmed items that still have pieces on the pallet. The list's buttons get the
''' line ID plus the header's order, warehouse and customer.
''' </summary>
Public Class WMSOutPreAllocItemDtl
    Inherits SysPageBase
    Dim oWMSOutPreMain As New WMSOutPreMain
    Dim oWMSOutPreItem As New WMSOutPreItem
    '分配
#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是设计器所必需的。
        InitializeComponent()
    End Sub

#End Region

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lOutPreItemID As Integer = G_objService.SB_MyVal(Request("OutPreItemID"))
        oWMSOutPreMain.SetService(G_objService)
        oWMSOutPreItem.SetService(G_objService)
        Dim sSQL As String = ""

        ' When the line is not found, the list is switched off and oWMSOutPreMain is never loaded,
        ' so the button parameters below take whatever an unloaded header holds.
        If oWMSOutPreItem.LoadFromDB(lOutPreItemID) = True Then
            oWMSOutPreMain.LoadFromDB(oWMSOutPreItem.OutPreMainID)
            ' The warehouse uses LIKE with a trailing %, so "W1" also matches "W10", while the
            ' customer must match exactly.
            sSQL = G_objService.DB_GetSystemValue(20901) & " And WMSInMain.WareHouseNo Like '" & Replace(oWMSOutPreMain.WareHouseNo, "'", "''") & "%' And WMSInMain.InCustomerNo='" & Replace(oWMSOutPreMain.PreOutCustomerNo, "'", "''") & "' "
            ' All four item codes must equal the forecast line's codes exactly.
            sSQL = sSQL & " And (WMSInItem.InItemCargoNo='" & Replace(oWMSOutPreItem.OutPreItemCargoNo, "'", "''") & "')"
            sSQL = sSQL & " And (WMSInItem.InItemMatch1No='" & Replace(oWMSOutPreItem.OutPreItemMatch1No, "'", "''") & "')"
            sSQL = sSQL & " And (WMSInItem.InItemStyleNo='" & Replace(oWMSOutPreItem.OutPreItemStyleNo, "'", "''") & "')"
            sSQL = sSQL & " And (WMSInItem.InItemCodeNo='" & Replace(oWMSOutPreItem.OutPreItemCodeNo, "'", "''") & "')"
            sSQL = sSQL & " And WMSInItem.ItemLock=0 and WMSInItem.ConfirmFlag=1 "
            ' Remaining pieces are the pallet's inbound count minus the pieces already out; for
            ' example, 50 in and 50 out gives 0, so that pallet is excluded.
            sSQL = sSQL & " And (WMSPALLETDTL.PalletInCount -WMSPALLETDTL.OutPcsQty) >0"
            Ctllistview1.AttSQL = sSQL & CtlQuery1.GetQrySQL()
        Else
            Ctllistview1.Running = False
        End If

        '根据订单ID获得一些缺省值用来做初始条件
        Ctllistview1.BtnPara(0) = lOutPreItemID
        Ctllistview1.BtnPara(1) = oWMSOutPreMain.OrderBillID
        Ctllistview1.BtnPara(2) = oWMSOutPreMain.WareHouseNo
        Ctllistview1.BtnPara(3) = oWMSOutPreMain.PreOutCustomerNo

        Ctllistview1.MatchIdx = 1
        PrvCheck()
    End Sub

    Private Sub PrvCheck()

    End Sub

    Protected WithEvents Ctllistview1 As WelraVio.CustomControls.CtlListView
End Class
