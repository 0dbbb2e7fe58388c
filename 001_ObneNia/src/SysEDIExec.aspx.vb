Imports Fennoza.AWSysPrevlige
Imports System.Web.UI.WebControls
Imports System.Web.HttpUtility
Imports CalvoBex
Imports WelraVio
Imports WelraVio.CustomControls
Imports Fennoza.SysInterface

Partial Class SysEDIExec
    Inherits SysPageBase

    ''' <summary>
    ''' Starts False on every request and turns True only after a successful rerun in the save
    ''' handler.
    ''' </summary>
    Public bClose As Boolean = False
    Public oSysEDIOpHis As New SysEDIOpHis
 
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        oSysEDIOpHis.SetService(G_objService)

        If Not IsPostBack Then
            ' A request with no positive key is ended at once, so the page never shows an empty
            ' record; a failed load writes the error text straight into the response.
            If m_lKeyID > 0 Then
                If oSysEDIOpHis.LoadFromDB(m_lKeyID) Then
                    txtHisData.Value = oSysEDIOpHis.HisData
                Else
                    m_strErrorMsg = "Load Data Error!" & oSysEDIOpHis.ErrorMessage
                    Response.Write(oSysEDIOpHis.ErrorMessage)
                End If
            Else
                Response.End()
            End If
        Else
            '默认为该页
        End If

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

    End Sub

    ''' <summary>
    ''' Reruns the history record using the text as edited in the box, not the stored text; the
    ''' record itself is not reloaded or saved here, and on failure the interface's error message is
    ''' kept for display.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        Dim oIf As New EDIInterface
        oIf.SetService(G_objService)
        If oIf.EDIExecHis(m_lKeyID, txtHisData.Value) Then
            bClose = True
        Else
            m_strErrorMsg = oIf.ErrorMessage
        End If

    End Sub

End Class
