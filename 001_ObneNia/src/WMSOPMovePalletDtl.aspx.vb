Imports CalvoBex.SysConst
Imports System.Data.SqlClient
Imports Fennoza.AWWMSMain
Public Class WMSOPMovePalletDtl
    Inherits WelraVio.SysPageBase
    Public lBtnID As Integer = -1
    Public strID As String = ""
    Public oPallet As New WMSPallet
    Public oPalletDtl As New WMSPalletDtl
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lBtnID = G_objService.SB_MyVal(Request.Item("BtnID"))
        ' The detail line is chosen by PalletDtlID from the query string, while the pallet comes
        ' from m_lKeyID. The line is loaded only if the pallet loads.
        strID = G_objService.SB_MyTrim(Request.Item("PalletDtlID"))
        oPallet.SetService(G_objService)
        oPalletDtl.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) Then
            If oPalletDtl.LoadFromDB(strID) Then
                mtLocationFromNo.Value() = oPallet.LocationNo
                ' Remaining pieces are the pieces put in minus the pieces taken out; for example,
                ' 50 in and 12 out shows 38.
                nmStkPCs.Value = oPalletDtl.PalletInCount - oPalletDtl.OutPcsQty

            End If
        End If
    End Sub

End Class
