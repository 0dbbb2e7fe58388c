Option Strict On
Option Explicit On


Partial Public Class FMSWMSInMainIm

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtInMainFlowNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtInMainFlowNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtHBillCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtHBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInItemCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtInItemCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtWareHouseNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents mtWareHouseNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''mtLatestPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents mtLatestPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtLatestDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents dtLatestDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''ctAirSeaType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents ctAirSeaType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctImExType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents ctImExType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctFCLLCLFalg 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents ctFCLLCLFalg As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''ctInMainType 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents ctInMainType As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtManifestDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents dtManifestDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmInItemQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmInItemQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInItemWT 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmInItemWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmInItemVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmInItemVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtLocationNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtLocationNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''nmPreQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmPreQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreWT 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmPreWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmPreVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmPreVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''ctInOutFlag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents ctInOutFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''dtInMainDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents dtInMainDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmTotalQty 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmTotalQty As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmTotalWt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmTotalWt As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmTotalVol 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmTotalVol As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtPackageNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents mtPackageNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmBadQtyCount 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents nmBadQtyCount As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''dtATADate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents dtATADate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtMark 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtMark As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtInMainNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtInMainNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtWearHouseSize 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtWearHouseSize As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtPackageNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtPackageNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtBadQtyNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtBadQtyNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtWHDescNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents txtWHDescNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到后台代码文件。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
