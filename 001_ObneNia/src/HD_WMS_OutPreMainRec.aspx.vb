' Loads the outbound pre-main record keyed by the inherited m_lKeyID through oOutPreMain, using
' the shared G_objService, and ShowFrObj copies four of its fields into form controls. If the load
' fails, the object's error text is written to the response instead.
Imports SelveLio
Imports AWSysDBA
Imports CalvoBex
Imports SelriLio
Imports AWWMSMain
Imports Fennoza.AWWMSMain
Partial Public Class HD_WMS_OutPreMainRec
    Inherits SysPageBase

    Public strUID As String = ""
    Public lLoginType As Integer = 0


    Public oOutPreMain As WMSOutPreMain = New WMSOutPreMain
    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles Me.Init
        m_bCheckLogin = False
    End Sub

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lLoginType = GetLoginType(G_objService, strUID)
        oOutPreMain.SetService(G_objService)
        If oOutPreMain.LoadFromDB(m_lKeyID) Then
            ShowFrObj()
        Else
            m_strErrorMsg = "Load Data Error!" + oOutPreMain.ErrorMessage
            Response.Write(oOutPreMain.ErrorMessage)
        End If
        ' This runs whether or not the load succeeded, so the tab control gets m_lKeyID even for a
        ' record that failed to load.
        CtlTabExt1.FormPageIndex = 11110
        CtlTabExt1.TabPara(0) = m_lKeyID

    End Sub

    Private Sub ShowFrObj()
        txtOutPreMainFlowNo.Value = oOutPreMain.OutPreMainFlowNo
        mtPreOutCustomerNo.Value = oOutPreMain.PreOutCustomerNo
        txtCustomerCode.Value = oOutPreMain.CustomerCode
        txtOutPreBarCode.Value = oOutPreMain.OutPreBarCode
    End Sub


End Class
