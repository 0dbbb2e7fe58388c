' Follows the same load-and-display flow as the pallet record page and differs only in tab page
' index 11116. oPallet is loaded by m_lKeyID and its fields fill the form; if the load fails, its
' error text is written to the response.
Imports SelveLio
Imports AWSysDBA
Imports CalvoBex
Imports SelriLio
Imports AWWMSMain
Imports Fennoza.AWWMSMain

Partial Public Class HD_WMS_PalletRecCombine
    Inherits SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0


    Public oPallet As WMSPallet = New WMSPallet
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lLoginType = GetLoginType(G_objService, strUID)
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) Then
            ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" + oPallet.ErrorMessage
            Response.Write(oPallet.ErrorMessage)
        End If
        CtlTabExt1.FormPageIndex = 11116
        CtlTabExt1.TabPara(0) = m_lKeyID

    End Sub

    Private Sub ShowFrObj()
        txtPalletFlowCode.Value = oPallet.PalletFlowCode
        txtLocationNo.Value = oPallet.LocationNo
        txtPalletBarCode.Value = oPallet.PalletBarCode
        ' Shows the remaining pieces, PalletPcsQty minus OutPcsQty; CDbl converts the difference
        ' to Double before it is assigned.
        nmPalletPcsQty.Value = CDbl(oPallet.PalletPcsQty - oPallet.OutPcsQty)
    End Sub


End Class
