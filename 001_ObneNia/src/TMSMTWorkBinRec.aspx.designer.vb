Partial Public Class TMSMTWorkBinRec

    '''<summary>
    '''Form1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''txtContainerTypeNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtContainerTypeNo As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtRemberCode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtRemberCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''ctValidFlag 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents ctValidFlag As Global.WelraVio.CustomControls.CtlConst

    '''<summary>
    '''txtContainerTypeNameC 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtContainerTypeNameC As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtStandarCode 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtStandarCode As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''mtFatherNo 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents mtFatherNo As Global.WelraVio.CustomControls.CtlMT

    '''<summary>
    '''nmConCapacity 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConCapacity As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmConMaxWT 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConMaxWT As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmConWeight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConWeight As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmConLength 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConLength As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmConWidth 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConWidth As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''nmConHeight 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents nmConHeight As Global.WelraVio.CustomControls.CtlNumber

    '''<summary>
    '''txtOuterLen 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtOuterLen As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOuterWid 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtOuterWid As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtOuterHei 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtOuterHei As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''txtNote 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents txtNote As Global.WelraVio.CustomControls.CtlText

    '''<summary>
    '''CtlGridEdit1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents CtlGridEdit1 As Global.WelraVio.CustomControls.CtlGridEdit

    '''<summary>
    '''BtnSave 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''若要進行修改，請將宣告從設計工具檔案移到程式碼behind檔案。
    '''</remarks>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

End Class
