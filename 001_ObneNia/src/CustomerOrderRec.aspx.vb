Imports System.Web.UI.HtmlControls

Partial Public Class CustomerOrderRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' A new order object is created with each page instance, so every request, postback included,
    ''' starts from an empty order. ShowFrObj reads it and SaveToObj fills it.
    ''' </summary>
    Public oOMSCus As New DorneZo.OMSCusOrder
    Public lMainKey As Integer

    Public Sub New()
        ' Page_Load is attached to the Load event here, not by a Handles clause, so the wiring
        ' happens once for each page instance when it is built.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOMSCus.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oOMSCus.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oOMSCus.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Copies the order's fields into the controls. The latest-date, latest-person, expected and
    ''' actual delivery date controls are neither set here nor read back in SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        txtPOSONO.Value = oOMSCus.POSONO
        mtMakingPersonNo.Value = oOMSCus.MakingPersonNo
        dtMakingDate.Value = oOMSCus.MakingDate
        mtCustomerNo.Value = oOMSCus.CustomerNo
        mtCustomNo.Value = oOMSCus.CustomNo
        mtSalesNo.Value = oOMSCus.SalesNo
        mtContactor.Value = oOMSCus.Contactor
        txtTel.Value = oOMSCus.Tel
        txtFAX.Value = oOMSCus.FAX
        txtMail.Value = oOMSCus.Mail
        txtContractCode.Value = oOMSCus.ContractCode
        mtDepNo.Value = oOMSCus.DepNo
        mtTradeCounrty.Value = oOMSCus.TradeCountryNo
        mtSupplyNo.Value = oOMSCus.SupplyNo
        mtContactor1.Value = oOMSCus.Contactor1
        txtTel1.Value = oOMSCus.Tel1
        txtFax1.Value = oOMSCus.Fax1
        txtMail1.Value = oOMSCus.Mail1
        txtRemarks.Value = oOMSCus.Remarks
    End Sub

    ''' <summary>
    ''' Does the reverse of ShowFrObj over the same fields, so a field added to one should also be
    ''' added to the other.
    ''' </summary>
    Private Sub SaveToObj()
        oOMSCus.POSONO = txtPOSONO.Value
        oOMSCus.MakingPersonNo = mtMakingPersonNo.Value
        oOMSCus.MakingDate = dtMakingDate.Value
        oOMSCus.CustomerNo = mtCustomerNo.Value
        oOMSCus.CustomNo = mtCustomNo.Value
        oOMSCus.SalesNo = mtSalesNo.Value
        oOMSCus.Contactor = mtContactor.Value
        oOMSCus.Tel = txtTel.Value
        oOMSCus.FAX = txtFAX.Value
        oOMSCus.Mail = txtMail.Value
        ' A blank contract code falls back to the order number. For example, if txtPOSONO holds
        ' "SO100" and txtContractCode is empty, ContractCode becomes "SO100".
        If txtContractCode.Value <> "" Then
            oOMSCus.ContractCode = txtContractCode.Value
        Else
            oOMSCus.ContractCode = txtPOSONO.Value
        End If

        oOMSCus.DepNo = mtDepNo.Value
        oOMSCus.TradeCountryNo = mtTradeCounrty.Value
        oOMSCus.SupplyNo = mtSupplyNo.Value
        oOMSCus.Contactor1 = mtContactor1.Value
        oOMSCus.Tel1 = txtTel1.Value
        oOMSCus.Fax1 = txtFax1.Value
        oOMSCus.Mail1 = txtMail1.Value
        oOMSCus.Remarks = txtRemarks.Value
    End Sub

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
End Class
