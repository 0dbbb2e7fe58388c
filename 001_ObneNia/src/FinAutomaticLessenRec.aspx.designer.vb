Option Strict On
Option Explicit On

Partial Public Class FinAutomaticLessenRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''nmkxfeeamout 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents nmkxfeeamout As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmUnOverFeeAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents nmUnOverFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOverFeeAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents nmOverFeeAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtCommitDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents dtCommitDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtVoucherNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents txtVoucherNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要同时更改设计器文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
