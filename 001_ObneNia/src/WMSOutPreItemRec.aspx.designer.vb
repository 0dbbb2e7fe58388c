Partial Public Class WMSOutPreItemRec

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''mtOutPreItemCargoNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents mtOutPreItemCargoNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtOutPreItemCargoNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemCargoNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemStyleNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemStyleNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemCodeNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemCodeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmOutPreItemQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPrePackageQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPrePackageQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreQtyPerPackage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreQtyPerPackage As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemPri 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemPri As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemAmount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemAmount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtPackageName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtPackageName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemCargoName 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemCargoName As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemHSCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemHSCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemColor 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemColor As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmInStockPkgQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmInStockPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInStockItemQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmInStockItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemOutQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemOutQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmReadyItemQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmReadyItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmReadyPkgQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmReadyPkgQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctOutPreItemTye 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOutPreItemTye As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''nmOutPreItemLength 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemLength As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemWidth 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemWidth As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemHeight 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemHeight As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemWeight 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemWeight As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemVolumn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemVolumn As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemNetWt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemNetWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemTolWt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemTolWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemTolVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemTolVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOutPreItemTolNetWt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents nmOutPreItemTolNetWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOutPreItemMatch1No 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemMatch1No As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemMatch2No 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemMatch2No As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemMatch3No 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemMatch3No As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemCargoModel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemCargoModel As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOutPreItemDesc 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemDesc As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctOutPreItemMatch1Type 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOutPreItemMatch1Type As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctOutPreItemMatch2Type 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOutPreItemMatch2Type As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctOutPreItemStatus 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ctOutPreItemStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtOutPreItemNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents txtOutPreItemNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnBack 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
