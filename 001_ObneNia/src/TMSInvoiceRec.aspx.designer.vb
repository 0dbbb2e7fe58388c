Option Strict On
Option Explicit On

Partial Public Class TMSInvoiceRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtInvoiceCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtInvoiceCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctInvoiceType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctInvoiceType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctStatusInvoiceType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctStatusInvoiceType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtLTPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLTPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtLTDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtLTDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtAccountObjectNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtAccountObjectNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtAccountCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtAccountCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtInvoiceDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtInvoiceDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtObjectName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtObjectName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSectionNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSectionNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''ctCreditDebitType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCreditDebitType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctCurrencyType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctCurrencyType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmTotalFeeAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmTotalFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtChkNoteFlowCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtChkNoteFlowCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtDRCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtDRCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtJOBNO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtJOBNO As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInvoSales 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtInvoSales As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctTaxRate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctTaxRate As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmOverFeeAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOverFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtTaxCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTaxCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtEMail3 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtRMBBankCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRMBBankName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtRMBBankName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInvoiceNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtInvoiceNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtLoadingPortName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtLoadingPortName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtDeliveryPortName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtDeliveryPortName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVessleName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtVessleName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtVoyage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtVoyage As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtVoyageDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtVoyageDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的。
    '''若要进行修改，请将控件声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
