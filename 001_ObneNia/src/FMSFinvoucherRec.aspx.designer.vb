Partial Public Class FMSFinvoucherRec

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtVoucherCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVoucherCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctVoucherType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVoucherType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtMakingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtMakingPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtSubVoucherCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSubVoucherCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctVoucherStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVoucherStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtVoucherObjNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVoucherObjNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtVoucherBankNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVoucherBankNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctVCdtDbtType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVCdtDbtType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtVInitFeeAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVInitFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctVInitCurrType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVInitCurrType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmUSDExchangRate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmUSDExchangRate As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctVoucherFinType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVoucherFinType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmVPayFeeAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVPayFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctVoucherBizType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVoucherBizType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmPrePayAmount1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPrePayAmount1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVOverFeeAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVOverFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVPayMakeAmount1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVPayMakeAmount1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtVPayMakeCreditAmount1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVPayMakeCreditAmount1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVBankFeeAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVBankFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctVBankFeeCurrType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVBankFeeCurrType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtVoucherDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtVoucherDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctBalanceType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctBalanceType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtSessionNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtSessionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctVTaxRate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVTaxRate As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtVoucherNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVoucherNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctVOverFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVOverFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtVOverDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtVOverDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtDepartmentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmAdvanceBalance control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmAdvanceBalance As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPrepaidAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPrepaidAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtVOverPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVOverPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmTaxpayment control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmTaxpayment As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVPayMakeAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVPayMakeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVPayMakeCreditAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmVPayMakeCreditAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmDifference control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmDifference As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPrePayAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPrePayAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctVConfirmFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVConfirmFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtVConfirmDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtVConfirmDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtVConfirmPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVConfirmPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctVPayType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctVPayType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmExchLostAmount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmExchLostAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtVOverCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVOverCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnOK control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnOK As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
