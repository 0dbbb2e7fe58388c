' Loads the warehouse entry record with ID 328 into a WMSInMain object and copies four of its
' fields into page controls, or writes the load error to the response. The tab control is given
' the same record ID.
Imports System.Web
Imports CalvoBex
Imports SelriLio
Imports Fennoza.AWWMSMain

Public Class QueryTMSOrderBillRec
    Inherits SysPageBase
    Public strUID As String = ""

    Public lLoginType As Integer = 0
    Public oInMain As WMSInMain
    Public Sub New()
        ' Created in the constructor so the object already exists when Page_Load gives it the
        ' service and loads the record.
        oInMain = New WMSInMain()
    End Sub
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        Me.m_bCheckLogin = False
    End Sub
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        lLoginType = GetLoginType(G_objService, strUID)

        oInMain.SetService(G_objService)

        If oInMain.LoadFromDB(328) Then
            ShowFrObj()
        Else
            Me.m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
            Response.Write(oInMain.ErrorMessage)
        End If
        CtlTabExt1.FormPageIndex = 11020
        CtlTabExt1.TabPara(0) = 328 '进仓号

    End Sub

    Private Sub ShowFrObj()
        CType(txtInMainFlowNo, CustomControls.CtlText).Value = oInMain.InMainFlowNo
        CType(mtInCustomerNo, CustomControls.CtlMT).Value = oInMain.InCustomerNo
        CType(txtInMainOrder, CustomControls.CtlText).Value = oInMain.InMainOrder
        CType(txtInBarCode, CustomControls.CtlText).Value = oInMain.InBarCode
    End Sub
End Class
