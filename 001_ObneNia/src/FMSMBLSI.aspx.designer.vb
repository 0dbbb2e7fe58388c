Partial Public Class FMSMBLSI

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtOrderBillCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOrderBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtDRCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDRCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''cWholePartType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cWholePartType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtLatestPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtLatestPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtLatestDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtLatestDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''cAirSeaType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cAirSeaType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''cImExType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cImExType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtMBLNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMBLNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtOPDepNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOPDepNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtOpNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMakingPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtLoadingPortNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtLoadingPortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMiddlePortNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMiddlePortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMiddlePort1No control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMiddlePort1No As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMiddlePort2No control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtMiddlePort2No As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDeliveryPortNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDeliveryPortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtVessleNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtVessleNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtVessleName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtVessleName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtCarrierNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCarrierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtShippingDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtShippingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtArriveDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtArriveDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtATDDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtATDDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtATADate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtATADate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''cSingleType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cSingleType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctTransModeType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctTransModeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''cFCLFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cFCLFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''cMstPayModeType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents cMstPayModeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmPreQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPreQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreWT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPreWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreVol control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPreVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreFeeWeightCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmPreFeeWeightCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSubQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmSubQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSubWT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmSubWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSubVol control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmSubVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtPackageNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtPackageNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtTurnoffNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTurnoffNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtAllContainerChar control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtAllContainerChar As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtBookingAgentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtBookingAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtAgentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtShipperNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtShipperNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtConsigneeNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtConsigneeNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtShipper control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtShipper As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtConsignee control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtConsignee As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtNotifierNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtNotifierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtOBLFeeNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtOBLFeeNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtNotifier control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtNotifier As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCargoName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCargoName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMark control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtMark As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtWearHouseNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtWearHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDepartmentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''CtlTabExt1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnCopy control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnCopy As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
