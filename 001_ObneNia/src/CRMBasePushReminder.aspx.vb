Imports CalvoBex
Imports System.Net.Mail

Public Class CRMBasePushReminder
    Inherits WelraVio.SysPageBase

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents mtMakingPersonNo As WelraVio.CustomControls.CtlMT
    Protected WithEvents txtMailbox As WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents BtnNew As System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Both fields are recreated on each request, so each handler sets the service and reads
    ''' CRMBaseNo itself.
    ''' </summary>
    Dim strCRMBaseNo As String = ""
    Dim oCRMBaseBusiness As SelveLio.CRMBaseBusiness = New SelveLio.CRMBaseBusiness()
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        mtMakingPersonNo.SelPara = "MakingPersonNo"

        oCRMBaseBusiness.SetService(G_objService)
        strCRMBaseNo = G_objService.SB_MyTrim(Request.Item("CRMBaseNo"))

        Dim strSql As String = ""

        Dim dtBaseTable As DataTable = Nothing

        ' The first request fills in the marketing employee and that employee's e-mail. Both
        ' fields stay empty if the customer fails to load or its ObjectType is 2.
        If IsPostBack = False Then
            If oCRMBaseBusiness.LoadFromDB(strCRMBaseNo) = True Then
                If oCRMBaseBusiness.ObjectType <> 2 Then
                    strSql = "Select EMail from MTEmployee where EmployeeNo='MARKETING'"
                    dtBaseTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
                    ' With no matching employee row the mailbox stays empty, and the send button
                    ' then stops at its mailbox check.
                    If dtBaseTable.Rows.Count > 0 Then
                        mtMakingPersonNo.Value = "MARKETING"
                        txtMailbox.Value = G_objService.SB_MyTrim(dtBaseTable.Rows(0)("EMail"))
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Try
            oCRMBaseBusiness.SetService(G_objService)
            strCRMBaseNo = G_objService.SB_MyTrim(Request.Item("CRMBaseNo"))
            ' The checks run in order: customer number, mailbox, then the customer record. Each
            ' failure ends the click with a message.
            If strCRMBaseNo.Length <= 0 Then
                m_strErrorMsg = "客户异常，请检查是否存在客户信息！"
                Exit Sub
            End If
            If txtMailbox.Value.Length <= 0 Then
                m_strErrorMsg = "该推送用户未设置邮箱，请重新检查数据。"
                Exit Sub
            End If
            If oCRMBaseBusiness.LoadFromDB(strCRMBaseNo) = False Then
                m_strErrorMsg = "校验客户错误，请检查是否存在客户信息！" + oCRMBaseBusiness.ErrorMessage
                Exit Sub
            End If
            ' The mail goes to whatever address the mailbox control holds on postback, and its
            ' body begins with the trimmed CRMBaseNameC.
            oCRMBaseBusiness.sendMail("smtp.263.net", "service@mailer.example", "<SMTP_PASSWORD>", "", "service@mailer.example", txtMailbox.Value, "【远航】客户确认事项", G_objService.SB_MyTrim(oCRMBaseBusiness.CRMBaseNameC) + "已在CRM系统建立，请及时进入CRM系统进行后续流程", "", False)
            ' The success message is set whenever sendMail returns without throwing. Any exception
            ' from the checks or the send is shown through the catch below.
            m_strErrorMsg = "推送邮件成功！！"
        Catch ex As Exception
            m_strErrorMsg = "推送邮件异常，" + ex.Message
        End Try
    End Sub
End Class
