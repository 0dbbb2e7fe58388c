Option Strict On
Option Explicit On


Partial Public Class WMSInPreItemRec
    
    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''mtInPreItemCargoNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents mtInPreItemCargoNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''txtInPreItemCargoNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemCargoNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemStyleNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemStyleNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemCodeNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemCodeNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''nmInPreItemQty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemQty As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPrePackageQty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPrePackageQty As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreQtyPrePackage 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreQtyPrePackage As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''txtInPreItemCargoModel 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemCargoModel As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''nmInPreItemPri 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemPri As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemAmount 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemAmount As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''txtPackageName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtPackageName As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemHSCode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemHSCode As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemCode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemCode As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemColor 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemColor As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''nmInPreItemLength 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemLength As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemWidth 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemWidth As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemHeight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemHeight As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemVolumn 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemVolumn As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemWeight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemWeight As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''ctInPreItemStatus 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents ctInPreItemStatus As Global.WelraVio.CustomControls.CtlConst
    
    '''<summary>
    '''nmInPreItemTolVol 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemTolVol As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemNetWt 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemNetWt As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPreItemTolWt 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPreItemTolWt As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmInPrePCSPerPallet 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents nmInPrePCSPerPallet As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''dtProductionDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents dtProductionDate As Global.WelraVio.CustomControls.CtlDate
    
    '''<summary>
    '''txtInPreItemMatch1No 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemMatch1No As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemMatch2No 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemMatch2No As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemMatch3No 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemMatch3No As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtInPreItemNote 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtInPreItemNote As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtLocationNote 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents txtLocationNote As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''dtExpiryDate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents dtExpiryDate As Global.WelraVio.CustomControls.CtlDate
    
    '''<summary>
    '''mtBomID 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents mtBomID As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''BtnSave1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnNew1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents BtnNew1 As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnBack 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    
    '''<summary>
    '''BtnNew 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改工具移動或刪除宣告。
    '''</remarks>
    Protected WithEvents BtnNew As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
