Imports CalvoBex.SysConst
Imports System.Data.SqlClient
Imports Fennoza.AWWMSMain
Public Class WMSOPMovePallet
    Inherits WelraVio.SysPageBase
    Public lBtnID As Integer = -1
    Public oPallet As New WMSPallet

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' BtnID is read from the query string through SB_MyVal. The pallet is loaded on every
        ' request, postbacks included, so the from-location is refilled each time. If loading
        ' fails, the field is left unchanged.
        lBtnID = G_objService.SB_MyVal(Request.Item("BtnID"))
        oPallet.SetService(G_objService)
        If oPallet.LoadFromDB(m_lKeyID) Then
            mtLocationFromNo.Value() = oPallet.LocationNo
        End If

    End Sub
End Class
