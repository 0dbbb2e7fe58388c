Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Data.SqlClient
Imports CalvoBex
Imports AWFinBase
Imports WelraVio
Imports AWWebConst
Imports DorneZo
Partial Public Class TMSSetCompNum
    Inherits SysPageBase
    Public oRailWay As New WMSRailway
    Public strIDs As String
    ''' <summary>
    ''' lOK starts at -1 and keeps that value until other code on the page assigns it.
    ''' </summary>
    Public lOK As Int32 = -1
    Public strMyTitle As String = "承运商实际赔偿数量"

    Public Sub New()
        ' Page_Load is attached in the constructor rather than through a Handles clause, so it
        ' runs on every request to this page.
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    'IDs:一个或多个铁路单ID(逗号隔开),统一登记承运商实际赔偿数量
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oRailWay.SetService(G_objService)
        strIDs = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If oRailWay.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strIDs, 1, ","))) Then nmCompensateCount.Value = oRailWay.CompensateCount
            dtCompensateDate.Value = Now
            mtCompensatePersonNo.Value = G_objService.LG_GetParaStr(101)
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 1
        For i As Integer = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            If oRailWay.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then
                oRailWay.CompensateCount = CDec(nmCompensateCount.Value)
                oRailWay.CompensateDate = dtCompensateDate.Value
                oRailWay.CompensatePersonNo = mtCompensatePersonNo.Value
                If Not oRailWay.SaveToDB() Then lOK = 0
            Else
                lOK = 0
            End If
        Next
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & oRailWay.ErrorMessage
    End Sub

End Class
