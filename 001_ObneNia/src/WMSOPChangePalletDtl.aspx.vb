Imports System
Imports System.Web
Imports System.Web.UI
Public Partial Class WMSOPChangePalletDtl
    Inherits WelraVio.SysPageBase

    Public strFunExec As String = ""
    Public oPalletDtl As New Fennoza.AWWMSMain.WMSPalletDtl
    Public oInItem As New Fennoza.AWWMSMain.WMSInItem
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strFunExec = G_objService.SB_MyTrim(Request("FunExec"))
        ' Both business objects receive the same service before any LoadFromDB call. This runs on
        ' every request, postbacks included.
        oPalletDtl.SetService(G_objService)
        oInItem.SetService(G_objService)

        If Page.IsPostBack = False Then
            ' When m_lKeyID is zero or below, nothing is loaded, the controls keep their defaults
            ' and no error message is set.
            If m_lKeyID > 0 Then

                If oPalletDtl.LoadFromDB(m_lKeyID) = True Then
                    ' The stock figure is the pallet's inbound count less the quantity already
                    ' out, so 100 in and 30 out shows 70. The next line subtracts the allocated
                    ' quantity instead, so 100 in and 45 allocated shows 55.
                    nmStkPCs.Value = oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty
                    nmChangePCS.Value = oPalletDtl.PalletInCount - oPalletDtl.AllocateQty

                    ' The item is looked up by the pallet line's InItemID. If this load fails, the
                    ' item controls stay empty and no message is recorded.
                    If oInItem.LoadFromDB(oPalletDtl.InItemID) = True Then
                        mtInItemCargoNo.Value = oInItem.InItemCargoNo
                        txtInItemStyleNo.Value = oInItem.InItemStyleNo
                        InItemCodeNo.Value = oInItem.InItemCodeNo
                        ' The same three values fill a second set of controls, so each starts out
                        ' equal to its twin.
                        mtInItemCargoNo1.Value = oInItem.InItemCargoNo
                        txtInItemStyleNo1.Value = oInItem.InItemStyleNo
                        InItemCodeNo1.Value = oInItem.InItemCodeNo
                    End If

                Else
                    m_strErrorMsg = "Load Data Error!" & oPalletDtl.ErrorMessage
                End If
            End If
        End If
        ' This is assigned outside the postback check, so it is set again on every request.
        BtnSave.ClickFunction = "DoOK()"
    End Sub

End Class
