Partial Public Class TMSCarBillRec

    '''<summary>
    '''Form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtCarBillFlowNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarBillFlowNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCarBillCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCarBillBarCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarBillBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCarBillStatus control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarBillStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtTruckCarrierNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtTruckCarrierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDepartmentNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCostFeeGrpNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCostFeeGrpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCarBillLinerType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarBillLinerType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtLocLoadNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtLocLoadNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtLocDestNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtLocDestNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCarBillLinerNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCarBillLinerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctReceiptType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctReceiptType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtTruckContact control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTruckContact As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTruckTel control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTruckTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTruckEmail control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtTruckEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCarSealCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarSealCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCarCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarCode As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCarBodyCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarBodyCode As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCarTypeNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarTypeNo As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtEscortNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtEscortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtDriverNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDriverNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtDriverMobile control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtDriverMobile As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtReceiptCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtReceiptCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtSubDriverNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtSubDriverNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmCarTotalQty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmCarTotalQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmCarTotalWT control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmCarTotalWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmCarTotalVol control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmCarTotalVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmCarTotalPkg control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmCarTotalPkg As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtCarPreDepartDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarPreDepartDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtCarActDepartDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarActDepartDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtCarPreArrDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarPreArrDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtCarActArrDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarActArrDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmDistanceStd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmDistanceStd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmDistanceReal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmDistanceReal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmMeterStart control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmMeterStart As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmMeterEnd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmMeterEnd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOilStd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOilStd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOilReal control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmOilReal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtCarPreOutStkDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarPreOutStkDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctCarBillType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarBillType As Global.WelraVio.CustomControls.CtlConst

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
    '''ctStowageFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctStowageFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtStowagePersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtStowagePersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtStowageDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtStowageDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''clCarRoadType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents clCarRoadType As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''ctCarBillOpType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarBillOpType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOPNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOPNote As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmTimeLimitCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmTimeLimitCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtOpNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCarAirSeaType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarAirSeaType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCarOverFlag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarOverFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtCarOverPersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCarOverPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCarOverDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtCarOverDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctCarBillInnerType control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctCarBillInnerType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtCarBillSiteNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtCarBillSiteNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmUseHourCount control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nmUseHourCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtCarBillNote control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtCarBillNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtGPSLocation control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents txtGPSLocation As Global.WelraVio.CustomControls.CtlText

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
    '''ButArrival control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ButArrival As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''ButSigning control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ButSigning As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''ButComplete control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ButComplete As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnPushWMSCrCode control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnPushWMSCrCode As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnGetCBL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnGetCBL As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnDtlCBL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnDtlCBL As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''ctOrderNode1Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode1Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode1PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode1PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode1Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode1Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNodeActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNodeActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode2Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode2Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode2PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode2PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode2Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode2Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode2ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode2ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode3Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode3Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode3PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode3PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode3Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode3Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode3ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode3ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode4Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode4Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode4PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode4PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode4Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode4Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode4ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode4ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode5Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode5Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode5PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode5PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode5Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode5Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode5ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode5ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode6Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode6Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode6PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode6PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode6Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode6Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode6ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode6ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode7Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode7Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode7PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode7PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode7Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode7Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode7ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode7ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode8Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode8Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode8PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode8PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode8Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode8Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode8ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode8ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode9Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode9Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode9PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode9PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode9Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode9Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode9ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode9ActualDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctOrderNode10Flag control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ctOrderNode10Flag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOrderNode10PersonNo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtOrderNode10PersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrderNode10Date control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode10Date As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtOrderNode10ActualDate control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dtOrderNode10ActualDate As Global.WelraVio.CustomControls.CtlDate
End Class
