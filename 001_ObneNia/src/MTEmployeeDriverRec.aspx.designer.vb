Partial Public Class MTEmployeeDriverRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtEmployeeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtEmployeeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRemberCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctValidFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtEmployeeNameC 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtEmployeeNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEmployeeNameE 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtEmployeeNameE As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtStandarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtStandarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtEMail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtEMail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMobile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtMobile As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtTel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtIDCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents txtIDCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtClassNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents mtClassNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMTCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents mtMTCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnNew1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents BtnNew1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将声明从设计器文件移到代码文件背后的文件。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
