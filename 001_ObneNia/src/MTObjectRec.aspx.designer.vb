Option Strict On
Option Explicit On

Partial Public Class MTObjectRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtObjectNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtObjectNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRemberCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''MtProfitCenterNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents MtProfitCenterNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSalesNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtSalesNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctWHType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctWHType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctMonitorType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctMonitorType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtObjectNameC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtObjectNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCheckCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCheckCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctObjPort 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctObjPort As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''chkObjTypeIdx 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents chkObjTypeIdx As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''txtObjectNameE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtObjectNameE As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFinCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtFinCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCustomCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtWebSite 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtWebSite As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents BtnSel As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''txtStandarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtStandarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''chkMTAppType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents chkMTAppType As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''txtAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtCoutryNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtCoutryNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtCityNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtCityNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtObjectNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtObjectNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtAgentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtAgentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSectionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtSectionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDefLocationNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtDefLocationNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtAffiliatedNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtAffiliatedNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtCompanyNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCompanyNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtEMail2 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCustomsTen 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtCustomsTen As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtQuarantineTen 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtQuarantineTen As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtSocialCredit 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtSocialCredit As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtManualNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtManualNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTradeNations 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtTradeNations As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtAEOCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtAEOCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLinkMan3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtLinkMan3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTel3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtTel3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFax3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtFax3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''txtLinkMan1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtLinkMan1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtTel1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFax1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtFax1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtEMail1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLinkMan2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtLinkMan2 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTel2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtTel2 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFax2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtFax2 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctBLIssueType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctBLIssueType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmBLOriCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmBLOriCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmBLCopyCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmBLCopyCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmFreeStockDays 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmFreeStockDays As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtContractCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtContractCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtContractBeginDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents dtContractBeginDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtContractDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents dtContractDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtZipCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtZipCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctGiftType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctGiftType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtSubtractName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtSubtractName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''chkVatNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents chkVatNote As Global.WelraVio.CustomControls.CtlCheckList

    '''<summary>
    '''txtOrgCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtOrgCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtMTMKPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtMTMKPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMTMKDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents dtMTMKDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtLicenseCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtLicenseCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtMTLastPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtMTLastPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMTLastDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents dtMTLastDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtFeeSeperate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtFeeSeperate As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctClassType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctClassType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmDebitCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmDebitCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmAccPayDay 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmAccPayDay As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctAccPayType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctAccPayType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctAccPayMonType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctAccPayMonType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmAccCutDay 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmAccCutDay As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSalesRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmSalesRate As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmSales1Rate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmSales1Rate As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctPayObjType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctPayObjType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctOutPutType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents ctOutPutType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtTaxCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtTaxCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtEMail3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtUSDBankCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtUSDBankCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtUSDBankName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtUSDBankName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtRMBBankCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents txtRMBBankName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDistributeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtDistributeNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''nmFatherNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents nmFatherNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtClassNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''</remarks>
    Protected WithEvents mtClassNo As Global.WelraVio.CustomControls.CtlConst
End Class
