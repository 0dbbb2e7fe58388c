Option Strict On
Option Explicit On

Partial Public Class SvcInvoiceinfoChkAccNew

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ctInvoiceType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents ctInvoiceType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctInvoiceSpecies 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents ctInvoiceSpecies As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCurrencyType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents ctCurrencyType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmUSDExchangeRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents nmUSDExchangeRate As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctTaxRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents ctTaxRate As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtKPDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents mtKPDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSectionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents mtSectionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtAccountCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtAccountCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtInvoiceDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents dtInvoiceDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtAccountObjectNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents mtAccountObjectNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtoverobject 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents mtoverobject As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtobjectname 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtobjectname As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''MTswh 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents MTswh As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCumulativesum 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents ctCumulativesum As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtTaxCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtTaxCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtEMail3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtRMBBankCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtRMBBankName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInvoiceNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents txtInvoiceNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它可能导致错误。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
