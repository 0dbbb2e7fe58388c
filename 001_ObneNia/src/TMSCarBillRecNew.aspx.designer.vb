Option Strict On
Option Explicit On


Partial Public Class TMSCarBillRecNew

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtCarBillCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtCarBillCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtCarCode 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtCarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctCarBillStatus 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents ctCarBillStatus As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''mtTruckCarrierNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents mtTruckCarrierNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtDriverName1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtDriverName1 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtDriverName2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtDriverName2 As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''txtLoadAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtLoadAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtDestAddress 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtDestAddress As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''dtCarPreDepartDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents dtCarPreDepartDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''dtCarActDepartDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents dtCarActDepartDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''txtDriverMobile 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtDriverMobile As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtDepartmentNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmDistanceStd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmDistanceStd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmDistanceReal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmDistanceReal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmMeterStart 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmMeterStart As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmMeterEnd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmMeterEnd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''mtMakingPersonNo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''dtMakingDate 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate

    '''<summary>
    '''nmOilStd 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmOilStd As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmOilReal 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents nmOilReal As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtCarBillNote 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents txtCarBillNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''Ctllistview1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents Ctllistview1 As Global.WelraVio.CustomControls.CtlListView

    '''<summary>
    '''BtnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    '''<summary>
    '''BtnNew 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它需要将设计器文件从生成目录移动到源位置。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
