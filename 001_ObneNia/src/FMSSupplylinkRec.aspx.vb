Imports System
Imports WelraVio

Partial Public Class FMSSupplylinkRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The one order object the page works on: ShowFrObj reads from it into the controls and
    ''' SaveToObj writes the controls back into it, so it must hold the loaded order before
    ''' ShowFrObj runs.
    ''' </summary>
    Public oOMSCus As New DorneZo.OMSCusOrder
    Public lMainKey As Integer

    ''' <summary>
    ''' Wires the page Load event to Page_Load in code rather than with a Handles clause, so
    ''' Page_Load runs on every request, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOMSCus.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oOMSCus.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oOMSCus.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Runs before Load; InitializeComponent has an empty body, so this call currently has no
    ''' effect.
    ''' </summary>
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        Call InitializeComponent()
    End Sub

    '按确认按钮后开始保存
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Sub BtnLoadOMS_ServerClick(sender As Object, e As EventArgs) Handles BtnLoadOMS.ServerClick
        Call OnLoadOMS()
    End Sub

    ''' <summary>
    ''' Copies every order field into its form control, mirroring SaveToObj field for field; a field
    ''' added to one method must be added to the other, or it will not be shown or will not be
    ''' saved.
    ''' </summary>
    Private Sub ShowFrObj()
        '显示界面

        txtPOSONO.Value = oOMSCus.POSONO
        mtMakingPersonNo.Value = oOMSCus.MakingPersonNo
        dtMakingDate.Value = oOMSCus.MakingDate
        mtCustomerNo.Value = oOMSCus.CustomerNo
        txtContactor.Value = oOMSCus.Contactor
        txtTel.Value = oOMSCus.Tel
        txtFAX.Value = oOMSCus.FAX
        txtMail.Value = oOMSCus.Mail
        dtPayDate.Value = oOMSCus.PayDate
        dtExpDevDate.Value = oOMSCus.ExpDevDate
        dtActDevDate.Value = oOMSCus.ActDevDate
        ctPaymentType.Value = oOMSCus.PaymentType
        ctGoodsType.Value = oOMSCus.GoodsType
        txtShpAddress.Value = oOMSCus.ShpAddress
        ctCargoType.Value = oOMSCus.CargoType
        txtContractCode.Value = oOMSCus.ContractCode
        mtSalesNo.Value = oOMSCus.SalesNo
        mtDepNo.Value = oOMSCus.DepNo
        txtRemarks.Value = oOMSCus.Remarks
        nmTolPakQty.Value = oOMSCus.TolPakQty
        nmTolWeight.Value = oOMSCus.TolWeight
        nmTolGoodsQty.Value = oOMSCus.TolGoodsQty
        nmTolAmount.Value = oOMSCus.TolAmount
        dtLatestDate.Value = oOMSCus.LatestDate
        mtLatestPersonNo.Value = oOMSCus.LatestPersonNo
        mtContactorNo.Value = oOMSCus.ContactorNo
        mtCustomNo.Value = oOMSCus.CustomNo
        mtSupplyNo.Value = oOMSCus.SupplyNo
        mtContactor1.Value = oOMSCus.Contactor1
        txtTel1.Value = oOMSCus.Tel1
        txtFax1.Value = oOMSCus.Fax1
        txtMail1.Value = oOMSCus.Mail1
        txtDelivAddress.Value = oOMSCus.DelivAddress
        mtDelivAgentNo.Value = oOMSCus.DelivAgentNo
        ctSupplyType.Value = oOMSCus.SupplyType

    End Sub

    ''' <summary>
    ''' Copies the controls back into oOMSCus in the same field order as ShowFrObj; it only changes
    ''' the in-memory object, so storing the order is left to the caller.
    ''' </summary>
    Private Sub SaveToObj()

        oOMSCus.POSONO = txtPOSONO.Value
        oOMSCus.MakingPersonNo = mtMakingPersonNo.Value
        oOMSCus.MakingDate = dtMakingDate.Value
        oOMSCus.CustomerNo = mtCustomerNo.Value
        oOMSCus.Contactor = txtContactor.Value
        oOMSCus.Tel = txtTel.Value
        oOMSCus.FAX = txtFAX.Value
        oOMSCus.Mail = txtMail.Value
        oOMSCus.PayDate = dtPayDate.Value
        oOMSCus.ExpDevDate = dtExpDevDate.Value
        oOMSCus.ActDevDate = dtActDevDate.Value
        oOMSCus.PaymentType = ctPaymentType.Value
        oOMSCus.GoodsType = ctGoodsType.Value
        oOMSCus.ShpAddress = txtShpAddress.Value
        oOMSCus.CargoType = ctCargoType.Value
        ' An empty contract code takes the order number instead: with txtContractCode blank and
        ' txtPOSONO "A100", ContractCode becomes "A100", so this method leaves ContractCode blank
        ' only when the order number is blank too.
        If txtContractCode.Value <> "" Then
            oOMSCus.ContractCode = txtContractCode.Value
        Else
            oOMSCus.ContractCode = txtPOSONO.Value
        End If
        oOMSCus.SalesNo = mtSalesNo.Value
        oOMSCus.DepNo = mtDepNo.Value
        oOMSCus.Remarks = txtRemarks.Value
        ' CInt rounds fractional counts half to even, so 2.5 packages is stored as 2 and 3.5 as 4,
        ' while weight and amount keep their fractions through CDec; a value that cannot convert
        ' raises an exception and stops the save.
        oOMSCus.TolPakQty = CInt(nmTolPakQty.Value)
        oOMSCus.TolWeight = CDec(nmTolWeight.Value)
        oOMSCus.TolGoodsQty = CInt(nmTolGoodsQty.Value)
        oOMSCus.TolAmount = CDec(nmTolAmount.Value)
        oOMSCus.LatestDate = dtLatestDate.Value
        oOMSCus.LatestPersonNo = mtLatestPersonNo.Value
        oOMSCus.ContactorNo = mtContactorNo.Value
        oOMSCus.CustomNo = mtCustomNo.Value
        oOMSCus.SupplyNo = mtSupplyNo.Value
        oOMSCus.Contactor1 = mtContactor1.Value
        oOMSCus.Tel1 = txtTel1.Value
        oOMSCus.Fax1 = txtFax1.Value
        oOMSCus.Mail1 = txtMail1.Value
        oOMSCus.DelivAddress = txtDelivAddress.Value
        oOMSCus.DelivAgentNo = mtDelivAgentNo.Value
        oOMSCus.SupplyType = ctSupplyType.Value

    End Sub
    ''' <summary>
    ''' Passes a fixed rights code and the current order to the base page's PageChkPrvObject check;
    ''' changing the code changes which right the page checks.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(70001, oOMSCus)

    End Sub

    Private Function DoSave() As Boolean
        oOMSCus.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oOMSCus.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oOMSCus.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oOMSCus.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oOMSCus.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oOMSCus.OMSOrderID)
        Return True
    End Function
    '按当前编号重新载入订单
    Private Sub OnLoadOMS()
        oOMSCus.SetService(G_objService)
        If oOMSCus.LoadFromDB(m_lKeyID) Then ShowFrObj()
    End Sub
End Class
