Partial Public Class DeclareCustomRec
    Inherits WelraVio.SysPageBase

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Holds the customs bill record that ShowFrObj reads from and SaveToObj writes into; ASP.NET
    ''' builds a new page object for each request, so this starts fresh on every request and holds
    ''' only what code loads into it.
    ''' </summary>
    Public ocu As New DorneZo.SvcCusbill
    Public oHBL As New DorneZo.SvcCBPartBill
    Public lkey, lhbillID As Integer

    Public Sub New()
        ' Page_Load is wired to Load by hand here, so giving it a Handles MyBase.Load clause as
        ' well would make it run twice per request.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ocu.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If ocu.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & ocu.ErrorMessage
            End If
        End If
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init fires before Load, so this runs ahead of Page_Load on every request.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '该调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Fires on postback from the plain HTML BtnSave input; BtnSave1, BtnBack and BtnPrint are
    ''' separate controls and do not reach this handler.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    ''' <summary>
    ''' Copies each ocu property into its matching control, one to one, in the same order SaveToObj
    ''' reads them back, so a field added to one method needs the mirror line in the other.
    ''' </summary>
    Private Sub ShowFrObj()
        With ocu 'TI00040N
            txtPreEntryCode.Value = .PreEntryCode '预录入编号
            txtEntryCode.Value = .EntryCode '海关编号
            mtMakingPersonNo.Value = .MakingPersonNo '制单员 
            ' Date properties go into date controls and numeric properties into number controls,
            ' so the record's types must match what each control's Value accepts.
            dtMakingDate.Value = .MakingDate '制单日期
            mtTradeCorpNo.Value = .TradeCorpNo      'tradecorpno 对外委托单位	
            txtExPortNo.Value = .ExPortNo '货物编号 
            dtExportDate.Value = .ExportDate '出口日期
            dtOrderDate.Value = .OrderDate '订仓时间
            mtOwnCorpNo.Value = .OwnCorpNo '申报单位
            txtTransNo.Value = .TransNo '运单号 
            txtVessleVoyage.Value = .VessleVoyage '航班
            txtMBLCode.Value = .MBLCode '主提单
            mtAgentNo.Value = .AgentNo '货代公司
            txtCargoSource.Value = .CargoSource '货物来源
            txtCutModeNo.Value = .CutModeNo '集拼方式
            txtBackCode.Value = .BackCode '备案编号
            mtTradeModeNo.Value = .TradeModeNo     'trademodeno char 委托方式	
            txtAgentName.Value = .AgentName '货代名称
            txtOwnCorpName.Value = .OwnCorpName '申报单位名称
            txtTradeCorpName.Value = .TradeCorpName      'tradecorpname varchar 委托单位名称	
            txtLicenseCode.Value = .LicenseCode '许可证
            ' PayWayNo and FrtCurrNo go into constant-list controls, not free-text boxes.
            ctPayWayNo.Value = .PayWayNo '运费缴付方式
            nmFrtFee.Value = .FrtFee '运费
            nmOtherFee.Value = .OtherFee '杂费
            txtContractCode.Value = .ContractCode '合同代码
            nmQuantity.Value = .Quantity '件数
            mtPackageNo.Value = .PackageNo    'packageno char 包装种类	
            nmGrossWt.Value = .GrossWt '毛重
            txtContainerCode.Value = .ContainerCode '集装箱号
            txtAttDocument.Value = .AttDocument '随附单证
            ctFrtCurrNo.Value = .FrtCurrNo '运费币别
            nmNetWt.Value = .NetWt '净重
        End With

    End Sub

    ''' <summary>
    ''' Overwrites every mapped ocu property with the control's current value, blanks included, so
    ''' it should run after the form posts back and before ocu is persisted.
    ''' </summary>
    Private Sub SaveToObj()
        With ocu
            .PreEntryCode = txtPreEntryCode.Value
            .EntryCode = txtEntryCode.Value
            .MakingPersonNo = mtMakingPersonNo.Value
            .MakingDate = dtMakingDate.Value
            .TradeCorpNo = mtTradeCorpNo.Value       'tradecorpno 对外委托单位	
            .ExPortNo = txtExPortNo.Value
            .ExportDate = dtExportDate.Value
            .OrderDate = dtOrderDate.Value
            .OwnCorpNo = mtOwnCorpNo.Value
            .TransNo = txtTransNo.Value
            .VessleVoyage = txtVessleVoyage.Value
            .MBLCode = txtMBLCode.Value
            .AgentNo = mtAgentNo.Value
            .CargoSource = txtCargoSource.Value
            .CutModeNo = txtCutModeNo.Value
            .BackCode = txtBackCode.Value
            .TradeModeNo = mtTradeModeNo.Value      'trademodeno char 委托方式	
            .AgentName = txtAgentName.Value
            .OwnCorpName = txtOwnCorpName.Value
            .TradeCorpName = txtTradeCorpName.Value      'tradecorpname varchar 委托单位名称	
            .LicenseCode = txtLicenseCode.Value
            .PayWayNo = ctPayWayNo.Value
            ' Fees, quantity and weights come back from number controls.
            .FrtFee = nmFrtFee.Value
            .OtherFee = nmOtherFee.Value
            .ContractCode = txtContractCode.Value
            .Quantity = nmQuantity.Value
            .PackageNo = mtPackageNo.Value     'packageno char 包装种类	
            .GrossWt = nmGrossWt.Value
            .ContainerCode = txtContainerCode.Value
            .AttDocument = txtAttDocument.Value
            .FrtCurrNo = ctFrtCurrNo.Value
            .NetWt = nmNetWt.Value
        End With
    End Sub
    Private Function DoSave() As Boolean
        ocu.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not ocu.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & ocu.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not ocu.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & ocu.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(ocu.CusBillID)
        Return True
    End Function
End Class
