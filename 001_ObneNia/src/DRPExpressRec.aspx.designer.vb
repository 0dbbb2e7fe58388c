Option Strict On
Option Explicit On

Partial Public Class DRPExpressRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtB2CExpressNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CExpressNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CTraceCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CTraceCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtBookingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtBookingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctB2CStatus 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctB2CStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtWareHouseNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtWareHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtB2CBarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtExpressCorpNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtExpressCorpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctUrgenType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctUrgenType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtPlatformNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtPlatformNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmExpressID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmExpressID As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOrderBillCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOrderBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtShopID 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtShopID As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''chkB2CType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents chkB2CType As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''mtNomiExpressCorpNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtNomiExpressCorpNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtOutPreMainCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreMainCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtB2CSaleNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CSaleNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctB2CPayMethod 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctB2CPayMethod As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctB2CPayType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctB2CPayType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctReturnStatus 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctReturnStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMakeingPerson 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMakeingPerson As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakeingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtMakeingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmB2CStockQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmB2CStockQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmB2CStockWt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmB2CStockWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmB2CStockVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmB2CStockVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeExchRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeExchRate As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtBuyerName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyerTel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyerEmail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerEmail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyerCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctBuyerPaperType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctBuyerPaperType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtBuyerPaperCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerPaperCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CDistributeNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CDistributeNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyerAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CToPsn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToPsn As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CToZIP 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToZIP As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtB2CToProvinceNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CToProvinceNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtB2CToCityNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CToCityNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtB2CToMobile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToMobile As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CToPhone 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToPhone As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtB2CToAreaNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CToAreaNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtB2CToVillageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToVillageNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CToAddr 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CToAddr As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CServiceNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CServiceNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmFeeRecv1Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeRecv1Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeRecv2Amoun 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeRecv2Amoun As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeRecv3Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeRecv3Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeRecv4Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeRecv4Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeRecvTotal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeRecvTotal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeCost1Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeCost1Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeCost2Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeCost2Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeCost3Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeCost3Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeCost4Amount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeCost4Amount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeCostTotal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeCostTotal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtB2CNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''txtB2CFromPsn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromPsn As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CFromMobile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromMobile As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtB2CFromProvinceNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CFromProvinceNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtB2CFromCityNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CFromCityNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtB2CFromPhone 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromPhone As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CFromZIP 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromZIP As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtB2CFromAreaNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtB2CFromAreaNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtB2CFromVillageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromVillageNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CFromCompany 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromCompany As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtB2CFromAddr 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtB2CFromAddr As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
