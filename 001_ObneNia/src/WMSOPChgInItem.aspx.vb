Imports System
Imports System.Web
Imports System.Web.UI
Public Partial Class WMSOPChgInItem
    Inherits WelraVio.SysPageBase

    Public strFunExec As String = ""
    Public oInItem As New Fennoza.AWWMSMain.WMSInItem

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        strFunExec = G_objService.SB_MyTrim(Request("FunExec"))
        ' The service must be set before LoadFromDB is called. It is set on every request,
        ' including postbacks.
        oInItem.SetService(G_objService)

        If Page.IsPostBack = False Then
            ' With m_lKeyID at zero or below, no load is attempted, no error is recorded and every
            ' control keeps its default.
            If m_lKeyID > 0 Then
                If oInItem.LoadFromDB(m_lKeyID) = True Then
                    ' Both quantity controls start from the same figure: inbound quantity less
                    ' quantity out. So 50 in and 12 out shows 38 in each.
                    nmStkPCs.Value = oInItem.InItemQty - oInItem.InItemOutQty
                    nmChangePCS.Value = oInItem.InItemQty - oInItem.InItemOutQty
                    ' Each loaded value goes into a pair of controls, the plain one and its "1"
                    ' twin, which begin equal.
                    dtProductionDate.Value = oInItem.ProductionDate
                    dtProductionDate1.Value = oInItem.ProductionDate
                    txtInItemCode.Value = oInItem.InItemCode
                    txtInItemCode1.Value = oInItem.InItemCode
                    txtInItemColor.Value = oInItem.InItemColor
                    txtInItemColor1.Value = oInItem.InItemColor
                    txtInItemHSCode.Value = oInItem.InItemHSCode
                    txtInItemHSCode1.Value = oInItem.InItemHSCode
                    nmInItemTolWt.Value = oInItem.InItemTolWt
                    nmInItemTolWt1.Value = oInItem.InItemTolWt
                    dtExpiryDate.Value = oInItem.ExpiryDate
                    dtExpiryDate1.Value = oInItem.ExpiryDate
                Else
                    ' A failed load fills no controls and appends the object's own ErrorMessage to
                    ' the fixed text.
                    m_strErrorMsg = "Load Data Error!" & oInItem.ErrorMessage
                End If
            End If
        End If
        ' This is assigned outside the postback check, so it applies on first load and on every
        ' postback.
        BtnSave.ClickFunction = "DoOK()"
    End Sub

End Class
