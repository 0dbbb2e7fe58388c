Partial Public Class FMSTESprocess
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' The four classification controls at the top of the page are set by ShowFrObj from Obj_HBill,
    ''' before any of the stage rows.
    ''' </summary>
    Protected WithEvents ctAirSeaType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctImExType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctSupplyType As WelraVio.CustomControls.CtlConst
    Protected WithEvents ctStatusHBillType As WelraVio.CustomControls.CtlConst
    ''' <summary>
    ''' From here on, each processing stage is a triple: a flag control, a date control and a person
    ''' control. ShowFrObj fills all three of a stage from the same source object, so a new stage
    ''' needs three fields declared here and three matching assignments there.
    ''' </summary>
    Protected WithEvents ctCashFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCashDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents ctLockFeeFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtLockFeeDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtLockFeePersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctIOType As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtIODate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtIOPerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctChFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtChDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtChPerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCustomRateFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCustomRateDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtCustomRatePersonNo1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCustomRatePayFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCustomRatePayDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtCustomRatePayPersonNo1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCusChkFlag1 As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCustomsInsDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtCustomsInsPerNo1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctCustomRelFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCustomRelDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtCustomRelPerNo1 As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctOverFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtOverDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtOverPerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctStockOutFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtStockOutDate1 As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtStockOutPerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctFinFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtFinDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtFinPerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents ctMBLCloseFlag As WelraVio.CustomControls.CtlConst
    Protected WithEvents dtMBLCloseDate As WelraVio.CustomControls.CtlDate
    Protected WithEvents mtMBLClosePerNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst59 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate64 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT77 As WelraVio.CustomControls.CtlMT
    Protected WithEvents Ctlconst60 As WelraVio.CustomControls.CtlConst
    Protected WithEvents CtlDate65 As WelraVio.CustomControls.CtlDate
    Protected WithEvents CtlMT78 As WelraVio.CustomControls.CtlMT

    'NOTE: The following placeholder declaration is required by the Web Form Designer.
    'Do not delete or move it.
    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Web Forms builds a new page object on each request, so this is created once per request.
    ''' ShowFrObj only reads its Obj_HBill, Obj_Custom and Obj_Stock members. The bill must be
    ''' loaded into it before ShowFrObj runs, or the controls show whatever those members hold at
    ''' that moment.
    ''' </summary>
    Public oHBL As New DorneZo.SvcCBPartBill
    Public oOMSLs As New DorneZo.OMSLSOrder
    Public lFatherKey, lMainKey As Integer
    Public lOBLID As Integer

    ''' <summary>
    ''' Page_Load is attached to the base Load event with AddHandler rather than a Handles clause.
    ''' It is hooked up as soon as the page object is built and fires once per request, after
    ''' Page_Init.
    ''' </summary>
    Public Sub New()
        AddHandler MyBase.Load, AddressOf Page_Load
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()

    End Sub

    ''' <summary>
    ''' Init fires before Load, so anything set up in InitializeComponent is in place before
    ''' Page_Load runs. InitializeComponent's body is currently empty.
    ''' </summary>
    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Copies the loaded bill into the display controls in one direction only. Nothing here reads
    ''' the controls back, so values in these fields are not carried into oHBL by this method. Each
    ''' assignment stands alone, so line order does not matter, even though MBL close is written
    ''' before the stages it follows on the page.
    ''' </summary>
    Private Sub ShowFrObj()
        ctAirSeaType.Value = oHBL.Obj_HBill.AirSeaType
        ctImExType.Value = oHBL.Obj_HBill.ImExType
        ctSupplyType.Value = oHBL.Obj_HBill.SupplyType
        ctStatusHBillType.Value = oHBL.Obj_HBill.StatusHBillType
        ctCashFlag.Value = oHBL.Obj_HBill.CashFlag
        dtCashDate.Value = oHBL.Obj_HBill.CashDate
        ctMBLCloseFlag.Value = oHBL.Obj_HBill.MBLCloseFlag
        dtMBLCloseDate.Value = oHBL.Obj_HBill.MBLCloseDate
        mtMBLClosePerNo.Value = oHBL.Obj_HBill.MBLClosePerNo
        ctLockFeeFlag.Value = oHBL.Obj_HBill.LockFeeFlag
        dtLockFeeDate.Value = oHBL.Obj_HBill.LockFeeDate
        mtLockFeePersonNo.Value = oHBL.Obj_HBill.LockFeePersonNo
        ctIOType.Value = oHBL.Obj_HBill.IOType
        dtIODate.Value = oHBL.Obj_HBill.IODate
        mtIOPerNo.Value = oHBL.Obj_HBill.IOPerNo
        ctChFlag.Value = oHBL.Obj_HBill.ChFlag
        dtChDate.Value = oHBL.Obj_HBill.ChDate
        mtChPerNo.Value = oHBL.Obj_HBill.ChPerNo
        ' The customs rate, customs payment and inspection stages come from Obj_Custom rather than
        ' Obj_HBill. A change to where customs data is stored touches these nine lines.
        ctCustomRateFlag.Value = oHBL.Obj_Custom.CustomRateFlag
        dtCustomRateDate1.Value = oHBL.Obj_Custom.CustomRateDate
        mtCustomRatePersonNo1.Value = oHBL.Obj_Custom.CustomRatePersonNo
        ctCustomRatePayFlag.Value = oHBL.Obj_Custom.CustomRatePayFlag
        dtCustomRatePayDate1.Value = oHBL.Obj_Custom.CustomRatePayDate
        mtCustomRatePayPersonNo1.Value = oHBL.Obj_Custom.CustomRatePayPersonNo
        ctCusChkFlag1.Value = oHBL.Obj_Custom.CusChkFlag
        dtCustomsInsDate1.Value = oHBL.Obj_Custom.CustomsInsDate
        mtCustomsInsPerNo1.Value = oHBL.Obj_Custom.CustomsInsPerNo
        ' Release is read from Obj_HBill, not Obj_Custom, although it sits among the customs
        ' stages on the page.
        ctCustomRelFlag.Value = oHBL.Obj_HBill.CustomRelFlag
        dtCustomRelDate1.Value = oHBL.Obj_HBill.CustomRelDate
        mtCustomRelPerNo1.Value = oHBL.Obj_HBill.CustomRelPerNo
        ctOverFlag.Value = oHBL.Obj_HBill.OverFlag
        dtOverDate.Value = oHBL.Obj_HBill.OverDate
        mtOverPerNo.Value = oHBL.Obj_HBill.OverPerNo
        ' Stock out is the only stage taken from Obj_Stock.
        ctStockOutFlag.Value = oHBL.Obj_Stock.StockOutFlag
        dtStockOutDate1.Value = oHBL.Obj_Stock.StockOutDate
        mtStockOutPerNo.Value = oHBL.Obj_Stock.StockOutPerNo
        ' Finance ends the list; like most stages, its flag, date and person all come from
        ' Obj_HBill.
        ctFinFlag.Value = oHBL.Obj_HBill.FinFlag
        dtFinDate.Value = oHBL.Obj_HBill.FinDate
        mtFinPerNo.Value = oHBL.Obj_HBill.FinPerNo
    End Sub

    Private Sub PrvCheck()
    End Sub
End Class
