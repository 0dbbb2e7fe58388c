Imports System.Web.UI
Imports Fennoza.AWWMSMain

''' <summary>
''' Lists stock for an outbound pre-order, filtered to that order's customer and warehouse plus the
''' query control's conditions.
''' </summary>
Public Class JXCOutPreMainAddStkList
    Inherits WelraVio.SysPageBase

    Public lOutPreMainID As Integer = -1
    Public oWMSOutPreMain As New MMSOutPreMain()

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim vSQL As String = ""

        ' Any id below 1 becomes -1, and that value goes into both the lookup SQL and the list
        ' button parameter.
        lOutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))
        If lOutPreMainID < 1 Then
            lOutPreMainID = -1
        End If
        oWMSOutPreMain.SetService(G_objService)
        Call oWMSOutPreMain.LoadFromDB(lOutPreMainID)
        If oWMSOutPreMain.OutMainID > 0 Then
            Call PageLockForm()
        End If

        Dim rs = G_objService.DB_ExecSelectSQL("select PreOutCustomerNo,WareHouseNo from MMSOutPreMain where OutPreMainID=" & lOutPreMainID, False)
        ' With no matching order row, vSQL stays empty and the list is filtered only by CtlQuery1.
        If rs.EOF = False Then
            ' Single quotes in the customer and warehouse values are doubled so that each value
            ' stays inside its SQL string literal.
            vSQL = " And MMSInMain.InCustomerNo='" & Replace(rs.Fields("PreOutCustomerNo").Value & "", "'", "''") & "' and MMSInMain.WareHouseNo='" & Replace(rs.Fields("WareHouseNo").Value & "", "'", "''") & "'"
        End If
        Ctllistview1.AttSQL = vSQL & CtlQuery1.GetQrySQL()
        Ctllistview1.BtnPara(0) = lOutPreMainID
        Call PrvCheck()
    End Sub
    Private Sub PrvCheck()
    End Sub


End Class
