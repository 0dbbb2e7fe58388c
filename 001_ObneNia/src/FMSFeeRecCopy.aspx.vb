' Loads the bill named by the page key, then filters the first list to that bill's fees and the
' second to the other bills under the same order bill.
Imports WelraVio
Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports CalvoBex.AWAttack
Imports DorneZo

Partial Public Class FMSFeeRecCopy
    Inherits SysPageBase

    ''' <summary>
    ''' Public fields are created anew with each page instance, so their values last one request
    ''' unless saved elsewhere.
    ''' </summary>
    Public oHBL As New DorneZo.SvcCBPartBill
    Public oOMSLs As New OMSLSOrder
    Public lFatherKey As Integer
    Public lMainKey As Integer
    Public lOBLID As Integer

    '上方列出本分单的费用，下方列出同一主单下可复制到的其他分单
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lMainKey = m_lKeyID
        lFatherKey = m_lFatherID
        oHBL.SetService(G_objService)
        ' If loading fails, lOBLID stays 0, so the second list filters on OrderBillID=0.
        If oHBL.LoadFromDB(lMainKey) Then lOBLID = oHBL.Obj_HBill.OrderBillID
        If lMainKey > 0 Then
            ctllistview1.AttSQL = " And SvcOrderFee.HBillID=" & lMainKey
            Ctllistview2.AttSQL = " And SvcHBill.OrderBillID=" & lOBLID & " And SvcHBill.HBillID<>" & lMainKey
        Else
            ' Without a positive key, neither list runs.
            ctllistview1.Running = False
            Ctllistview2.Running = False
        End If
        ' Set on every request, whichever branch ran.
        Ctllistview2.IsMultiGrid = True
    End Sub

End Class
