' Loads one pallet by the page's key ID and, if the load succeeds, copies its flow code, location,
' barcode and remaining piece count into the form. If it fails, the loader's error text is saved
' to the page error message and written to the response. The pallet gets the service before it
' loads. The tab control is set to form page 11205 with the same key whether or not the load
' succeeded.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Imports Fennoza.AWWMSMain
Partial Public Class HD_WMS_CombinePalletList
    Inherits SelriLio.SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0
    Public oPallet As New WMSPallet

    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init

        ' ============= 本段代码必须放在所有代码的最前面，确保第一个被初始 ===============
        '警告:这里的代码是必需的
        '要检查或者设置的变量
        m_bCheckLogin = False
        ' ============================== 初始化变量到此结束 =============================
    End Sub

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        'Put user code to initialize the page here
        lLoginType = GetLoginType(G_objService, strUID)

        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) = True Then
            ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" & oPallet.ErrorMessage
            Response.Write(oPallet.ErrorMessage)
        End If

        CtlTabExt1.FormPageIndex = 11205
        CtlTabExt1.TabPara(0) = m_lKeyID
    End Sub

    Private Sub ShowFrObj()
        With Me
            txtPalletFlowCode.Value = oPallet.PalletFlowCode
            txtLocationNo.Value = oPallet.LocationNo
            txtPalletBarCode.Value = oPallet.PalletBarCode
            ' Shows the pieces still on the pallet; for example, 120 loaded minus 45 already out
            ' shows 75.
            nmPalletPcsQty.Value = oPallet.PalletPcsQty - oPallet.OutPcsQty

        End With
    End Sub
End Class
