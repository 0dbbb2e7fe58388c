Option Strict On
Option Explicit On


Partial Public Class MTMaterialRec

    '''<summary>
    '''Form2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form2 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtMaterialNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMaterialNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRemberCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCargoCodeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCargoCodeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMaterialBarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMaterialBarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVendorCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtVendorCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBuyerCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBuyerCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCargoStyleNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCargoStyleNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctDangerDocIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctDangerDocIndex As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtMaterialNameC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMaterialNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtStyleName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtStyleName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLableName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtLableName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtFatherNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtFatherNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtStandarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtStandarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMaterialNameE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMaterialNameE As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmUnitPrice 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmUnitPrice As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctTolWtType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctTolWtType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtPackageStyle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtPackageStyle As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmPriceBuy 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPriceBuy As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPriceSale 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPriceSale As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtBUName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBUName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmMinCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmMinCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtSBUName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtSBUName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtSectionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSectionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmAlertMax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmAlertMax As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmAlertMin 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmAlertMin As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmNetWTCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmNetWTCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPCSPerPallet 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPCSPerPallet As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmDensity 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmDensity As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVOLCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmVOLCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmLenCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmLenCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmWidCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmWidCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmHeiCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmHeiCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmKeepDay 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmKeepDay As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtMatLocationNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMatLocationNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMatHSCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMatHSCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtMatCountryNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMatCountryNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmKeepTempliture 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmKeepTempliture As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtPackageColor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackageColor As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCASCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCASCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctBizType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctBizType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctRiskManagement 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctRiskManagement As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtTranceCondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTranceCondition As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctMixPkgFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctMixPkgFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctMixPackageType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctMixPackageType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctUnitType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctUnitType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtUNNO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtUNNO As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCustomType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmAlertPickMax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmAlertPickMax As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtCargoDesc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCargoDesc As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''chMaterialType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents chMaterialType As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''nmWTCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmWTCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctSeriBarCodeFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctSeriBarCodeFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctWholeFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctWholeFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmAlertPickMin 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmAlertPickMin As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctSubLevel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctSubLevel As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmOrderIndex 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOrderIndex As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtTraderCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTraderCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackageNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmPalletCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPalletCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctPickFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctPickFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtMaterialNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMaterialNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmUnitPrice1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmUnitPrice1 As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtPackageNameC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackageNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackageNameE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackageNameE As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要将其声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
