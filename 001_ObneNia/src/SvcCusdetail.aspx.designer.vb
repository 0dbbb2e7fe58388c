Option Strict On
Option Explicit On


Partial Public Class FMSSvcCusdetail
    
    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    
    '''<summary>
    '''txtPOSONo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtPOSONo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''mtMatnrNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents mtMatnrNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''txtCargoNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtCargoNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''nmOrderQty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmOrderQty As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmOrderNetWT 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmOrderNetWT As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''mtPackageNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents mtPackageNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''ctCurrencyType 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents ctCurrencyType As Global.WelraVio.CustomControls.CtlConst
    
    '''<summary>
    '''nmUnitPrice 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmUnitPrice As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmAmount 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmAmount As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmRalUnitPrice 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmRalUnitPrice As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmTolAmount 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmTolAmount As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''nmOrderVol 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmOrderVol As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''txtUNO 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtUNO As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''MTOrgCountryNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents MTOrgCountryNo As Global.WelraVio.CustomControls.CtlMT
    
    '''<summary>
    '''txtClassNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtClassNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtDNSNNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtDNSNNo As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''ctUnitType 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents ctUnitType As Global.WelraVio.CustomControls.CtlConst
    
    '''<summary>
    '''txtInvoCode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtInvoCode As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''nmShippedQty 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents nmShippedQty As Global.WelraVio.CustomControls.CtlNumber
    
    '''<summary>
    '''txtExemption 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtExemption As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txttariff 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txttariff As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtincrement 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtincrement As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtcertificate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtcertificate As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtCargoNameE 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtCargoNameE As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtCargoName 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtCargoName As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''txtGRemarks 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents txtGRemarks As Global.WelraVio.CustomControls.CtlText
    
    '''<summary>
    '''BtnSave1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnBack 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    
    '''<summary>
    '''BtnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改為將欄位宣告從設計工具檔案移到後置程式碼檔案。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
End Class
