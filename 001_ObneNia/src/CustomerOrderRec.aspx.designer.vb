Partial Public Class CustomerOrderRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtPOSONO 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPOSONO As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomerNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomerNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtLatestDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtLatestDate As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtLatestPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtLatestPersonNo As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtCustomNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtCustomNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSalesNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSalesNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtContactor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtContactor As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtTel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFAX 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFAX As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMail 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMail As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtContractCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtContractCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDepNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtDepNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtTradeCounrty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtTradeCounrty As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtSupplyNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtSupplyNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtContactor1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtContactor1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtTel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtTel1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtFax1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtFax1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtMail1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtMail1 As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtExpDevDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtExpDevDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtActDevDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents dtActDevDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtRemarks 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtRemarks As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlTabExt1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移至代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
