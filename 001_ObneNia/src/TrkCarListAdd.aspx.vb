Option Strict Off
Imports System.Web.UI

''' <summary>
''' Lists rows using the SQL built by the query control, and passes the TrkCarBillID from the query
''' string as the list's first button parameter on every load.
''' </summary>
Public Class TrkCarListAdd
    Inherits WelraVio.SysPageBase


    Dim lTrkCarBillID As Integer

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lTrkCarBillID = G_objService.SB_MyVal(Request.Item("TrkCarBillID"))

        Ctllistview1.AttSQL = CtlQuery1.GetQrySQL

        Ctllistview1.BtnPara(0) = lTrkCarBillID
    End Sub

End Class
