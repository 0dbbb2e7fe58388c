Imports System
Imports System.Data.SqlClient
Imports WelraVio.CustomControls

''' <summary>
''' A back-office page edits or creates a record linking an employee number to two open IDs, held in
''' one MTAssociateUser object per request. On the first request with a positive MainKey, Page_Load
''' loads the record and fills the three text controls. The save button reads MainKey again. It
''' either reloads and updates that record with last-changed stamps, or clears the object and
''' inserts a new one with creation stamps and the request's ObjectNo. Success or failure is
''' reported through m_strErrorMsg.
''' </summary>
Public Class MTAssociateUserRec
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents mtEmployeeNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtWXPublicOpenID As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtWXProgramOpenID As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents BtnSend1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSend As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' The record key from MainKey; values of zero or below mean a new record is created.
    ''' </summary>
    Private lAssociateUserID As Integer = 0

    ''' <summary>
    ''' Page_Load gives this object its service, and Load runs before button events, so the save
    ''' handler can use it.
    ''' </summary>
    Dim oMTAssociateUser As New Fennoza.AWWMSMain.MTAssociateUser
    Protected Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        oMTAssociateUser.SetService(G_objService)
        lAssociateUserID = CInt(G_objService.SB_MyVal(Request("MainKey")))

        ' Fill controls only on the first request; on postback this would overwrite the user's
        ' edits.
        If IsPostBack = False Then
            If lAssociateUserID > 0 Then
                If oMTAssociateUser.LoadFromDB(lAssociateUserID) = False Then
                    m_strErrorMsg = "数据加载失败!" + oMTAssociateUser.ErrorMessage
                    Exit Sub
                End If
                mtEmployeeNo.Value = oMTAssociateUser.EmployeeNo
                mtWXPublicOpenID.Value = oMTAssociateUser.WXPublicOpenID
                mtWXProgramOpenID.Value = oMTAssociateUser.WXProgramOpenID

            End If
        End If

    End Sub
    Private Sub BtnSend_ServerClick(sender As Object, e As EventArgs) Handles BtnSend.ServerClick

        lAssociateUserID = CInt(G_objService.SB_MyVal(Request("MainKey")))
        Dim strObjectNo As String = G_objService.SB_MyTrim(Request("ObjectNo"))

        If lAssociateUserID > 0 Then

            ' Reloading first lets properties not set below keep their stored values when saved.
            If oMTAssociateUser.LoadFromDB(lAssociateUserID) = False Then
                m_strErrorMsg = "数据加载失败!" + oMTAssociateUser.ErrorMessage
                Exit Sub
            End If

            oMTAssociateUser.EmployeeNo = mtEmployeeNo.Value
            oMTAssociateUser.WXPublicOpenID = mtWXPublicOpenID.Value
            oMTAssociateUser.WXProgramOpenID = mtWXProgramOpenID.Value

            oMTAssociateUser.LastDate = Now()
            oMTAssociateUser.LastPersonNo = G_objService.LG_GetParaStr(101)

            If oMTAssociateUser.SaveToDB() = False Then
                m_strErrorMsg = "数据保存失败!" + oMTAssociateUser.ErrorMessage
                Exit Sub
            Else
                m_strErrorMsg = "保存成功！"
            End If

        Else
            ' Resets the object so a new record is built from the form and the creation stamps
            ' alone.
            oMTAssociateUser.ClearData(False)
            oMTAssociateUser.EmployeeNo = mtEmployeeNo.Value
            oMTAssociateUser.WXPublicOpenID = mtWXPublicOpenID.Value
            oMTAssociateUser.WXProgramOpenID = mtWXProgramOpenID.Value

            oMTAssociateUser.MakingDate = Now()
            oMTAssociateUser.MakingPersonNo = G_objService.LG_GetParaStr(101)
            ' The ObjectNo from the request is recorded only when a record is created.
            oMTAssociateUser.ObectNo = strObjectNo

            If oMTAssociateUser.SaveToDB() = False Then
                m_strErrorMsg = "数据保存失败!" + oMTAssociateUser.ErrorMessage
                Exit Sub
            Else
                m_strErrorMsg = "保存成功！"
            End If
        End If
    End Sub
End Class
