Option Strict On
Option Explicit On


Partial Public Class FMScustomHBL

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtMasterCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMasterCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtSPNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtSPNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtDRcode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtDRcode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBLCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBLCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctAirSeaTypes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctAirSeaTypes As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctImExTypes 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctImExTypes As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctAirSeaType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctAirSeaType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctImExType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctImExType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtHBLSalesNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtHBLSalesNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtContactor1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtContactor1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtTel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTel1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtLSOPNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLSOPNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtOPSessionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOPSessionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtFax1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFax1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMail1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMail1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtHOPNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtHOPNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtOPDepNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOPDepNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtActShipperNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtActShipperNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSectionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSectionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCarrierNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCarrierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtVessleNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtVessleNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtVessleName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtVessleName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCargoSource 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCargoSource As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtLoadingPortNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLoadingPortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMiddlePortNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMiddlePortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDeliveryPortNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDeliveryPortNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtFinPortName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFinPortName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtETDDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtETDDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtETADate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtETADate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtATDDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtATDDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtATADate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtATADate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctTradeModeType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctTradeModeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctHTransModeType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctHTransModeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctOverType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOverType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctSuperFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctSuperFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCustomType1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomType1 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctTransType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctTransType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctFCLFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctFCLFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctLineFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctLineFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctHMstPayModeType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctHMstPayModeType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctHBLPayType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctHBLPayType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCODFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCODFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCODDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCODDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmPreQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPreQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreWT 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPreWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPreVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreFeeWeightCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmPreFeeWeightCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSuqty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmSuqty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmWT 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtAllContainerChar 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtAllContainerChar As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCargoType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCargoType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtTepNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTepNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmSmallNum 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmSmallNum As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtSmallPackageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSmallPackageNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtPackage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackage As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtPackageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtPackageNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctAsignType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctAsignType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''chkRadomFile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents chkRadomFile As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''mtWearHouseNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtWearHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtStockDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtStockDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtStockOutDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtStockOutDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctStatusHBillType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctStatusHBillType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtOPDep1No 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOPDep1No As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctInspFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctInspFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCusChkFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCusChkFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmQuantityCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmQuantityCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmWeightCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmWeightCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmVolumnCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmVolumnCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFeeWeightCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmFeeWeightCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtShipperNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtShipperNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtShipper 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtShipper As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtActConsigneeAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtActConsigneeAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtConsigneeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtConsigneeNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtActConsigneeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtActConsigneeNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtConsignee 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtConsignee As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtActShipperAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtActShipperAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtNotifierNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtNotifierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtActNotifierNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtActNotifierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtNotifier 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtNotifier As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtActNotifierAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtActNotifierAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMark 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMark As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCargoName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCargoName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtHBLNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtHBLNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtShipNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtShipNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPerSize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPerSize As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtHBLFeeNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtHBLFeeNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBookingNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtBookingNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCustomDestType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomDestType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCustomResultType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomResultType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtReleaseCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtReleaseCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtCustomAgentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCheckAgentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCheckAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCustomDocCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCustomDocCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCheckDocCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCheckDocCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtCustomStaffNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomStaffNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCheckStaffNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCheckStaffNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtEDISendDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtEDISendDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomDeClearPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomDeClearPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomDeClearDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomDeClearDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtQuaClearPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtQuaClearPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtQuaClearDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtQuaClearDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomsInsPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomsInsPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomsInsDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomsInsDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtQuaCheckPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtQuaCheckPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtQuaCheckDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtQuaCheckDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRelPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRelPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomRelDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRelDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtQuaRelPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtQuaRelPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtQuaRelDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtQuaRelDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomClearPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomClearPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomClearDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomClearDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtOrdersPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOrdersPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtOrdersDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtOrdersDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtChaOrdersPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtChaOrdersPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtChaOrdersDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtChaOrdersDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtDelOrderPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDelOrderPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtDelOrderDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtDelOrderDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRatePersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRatePersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomRateDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRateDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRatePayPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRatePayPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtCustomRatePayDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRatePayDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtCustomsNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCustomsNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInspectionNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtInspectionNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtElectronRelNews 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtElectronRelNews As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomRequire 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtCustomRequire As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctSupplyType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctSupplyType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCashFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCashFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCashDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCashDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctMBLCloseFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctMBLCloseFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtMBLCloseDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtMBLCloseDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtMBLClosePerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMBLClosePerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctLockFeeFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctLockFeeFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtLockFeeDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtLockFeeDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtLockFeePersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLockFeePersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctIOType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctIOType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtIODate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtIODate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtIOPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtIOPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctChFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctChFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtChDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtChDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtChPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtChPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCustomRateFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomRateFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCustomRateDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRateDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRatePersonNo1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRatePersonNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCustomRatePayFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomRatePayFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCustomRatePayDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRatePayDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRatePayPersonNo1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRatePayPersonNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCusChkFlag1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCusChkFlag1 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCustomsInsDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomsInsDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomsInsPerNo1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomsInsPerNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCustomRelFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCustomRelFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtCustomRelDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtCustomRelDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomRelPerNo1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomRelPerNo1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctOverFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOverFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtOverDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtOverDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtOverPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOverPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctStockOutFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctStockOutFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtStockOutDate1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtStockOutDate1 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtStockOutPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtStockOutPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctFinFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctFinFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtFinDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtFinDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtFinPerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtFinPerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''Ctlconst59 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst59 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlDate64 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate64 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlMT77 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlMT77 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''Ctlconst60 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Ctlconst60 As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''CtlDate65 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlDate65 As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlMT78 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlMT78 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
