Imports WelraVio.CustomControls
Imports System.Web.UI
Imports Fennoza.AWWMSMain

Partial Public Class WMSOutLocationLst
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Both business objects are created per page instance and are bound to the service in
    ''' Page_Load before any load call.
    ''' </summary>
    Dim oWMSOutPreMain As New WMSOutPreMain
    Dim oWMSOutPreItem As New WMSOutPreItem

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub


    ''' <summary>
    ''' Reads OutPreItemID, loads the pre-shipment line and its header, and builds the list view's
    ''' filter; if the line is not found, the list view is switched off instead.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vLngWMSOutPreItemID As Integer
        Dim szSQL As String = ""
        Dim szTempCustomer As String
        '出库前订舱明细ID
        vLngWMSOutPreItemID = G_objService.SB_MyVal(Request("OutPreItemID"))

        '初始设定
        oWMSOutPreMain.SetService(G_objService)
        oWMSOutPreItem.SetService(G_objService)

        ' The header is loaded only after the line loads, because its ID comes from the line's
        ' OutPreMainID.
        If oWMSOutPreItem.LoadFromDB(vLngWMSOutPreItemID) Then
            oWMSOutPreMain.LoadFromDB(oWMSOutPreItem.OutPreMainID)

            '获取客户号
            szTempCustomer = G_objService.DB_GetSystemValue(SysMessage.SystemItemCtlData.ICD_CustomerNo)
            '库位带出须进行仓库区间的判断
            szSQL = " And WMSInMain.WareHouseNo Like '" & SqlText(oWMSOutPreMain.WareHouseNo) & "%'" _
                                & " And WMSInMain.InCustomerNo='" & SqlText(oWMSOutPreMain.PreOutCustomerNo) & "' "


            '货物编码、唛头编码、款式编码、颜色编码相同
            szSQL = szSQL & " And (WMSInItem.InItemCargoNo='" & SqlText(oWMSOutPreItem.OutPreItemCargoNo) & "')"
            ' Each match value goes through SqlText, so a code like A'B becomes A''B inside the
            ' quoted literal.
            szSQL = szSQL & " And (WMSInItem.InItemMatch1No='" & SqlText(oWMSOutPreItem.OutPreItemMatch1No) & "')"
            szSQL = szSQL & " And (WMSInItem.InItemStyleNo='" & SqlText(oWMSOutPreItem.OutPreItemStyleNo) & "')"
            szSQL = szSQL & " And (WMSInItem.InItemCodeNo='" & SqlText(oWMSOutPreItem.OutPreItemCodeNo) & "')"

            '货物状态0：正常、未打数
            '货物锁定 ItemLock =0 
            szSQL = szSQL & " And WMSInItem.ItemLock=0 and WMSInItem.ConfirmFlag=1 "

            '卡板入仓件数-总出库件数>0 货物件数 入库单明细件数-出库单明细已打件数
            szSQL = szSQL & " And (WMSPALLETDTL.PalletInCount -WMSPALLETDTL.OutPcsQty) >0"

            ' The user's query conditions are appended last to the accumulated filter; a pallet
            ' with PalletInCount 10 and OutPcsQty 10 gives 0 and is excluded.
            Ctllistview1.AttSQL = szSQL & CtlQuery1.GetQrySQL

        Else
            Ctllistview1.Running = False
        End If

        ' These parameters are set on both paths; when the line was not found, the header was
        ' never loaded, so parameters 1 to 3 carry whatever the unloaded object holds.
        Ctllistview1.BtnPara(0) = vLngWMSOutPreItemID
        Ctllistview1.BtnPara(1) = oWMSOutPreMain.OrderBillID
        Ctllistview1.BtnPara(2) = oWMSOutPreMain.WareHouseNo
        Ctllistview1.BtnPara(3) = oWMSOutPreMain.PreOutCustomerNo
        Ctllistview1.MatchIdx = 1
        PrvCheck()
    End Sub

    ''' <summary>
    ''' Doubles every single quote; Nothing passes through unchanged.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then Return value
        Return value.Replace("'", "''")
    End Function

    Private Sub PrvCheck()
    End Sub

End Class
