' Lets a user view and submit one stage of feedback on a single TrkAccident record, with the stage
' picked by the Type and MainKey query values. Page_Load parses both values on every request. On
' the first request it loads the record and shows the stage's text; for Type 5 it instead runs a
' confirmation step at once. BtnSave reloads the record, writes the textbox into the stage's field
' along with a status code, timestamp and person number, and saves it. For Types 2 to 4 it then
' mails an HTML summary built by SendMailByWebMail from the shared oTrkAccident. Every outcome is
' reported as a script alert that closes the parent dialog.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports WelraVio.CustomControls
Imports System.Web
Imports System.Web.SessionState
Imports System.Net.Mail


Imports WelraVio
Imports Fennoza.AWTruckMain
Imports System.DateTime
Public Class TMSUnusualFeedback
    Inherits SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtReceiptCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtUnusualFeedback As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave1 As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As Global.WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Record shared by the save handler and SendMailByWebMail, which reads its fields, so it must
    ''' be loaded before a mail is built.
    ''' </summary>
    Private oTrkAccident As New TrkAccident

    ''' <summary>
    ''' Both keys start at -1 and are read again on each request, postbacks included, because page
    ''' fields do not survive between requests.
    ''' </summary>
    Private lMyType As Integer = -1
    Private lMyTrkAccidentID As Integer = -1


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' Both values come from the request, go through SB_MyVal and then CInt, so the save
        ' handler on a postback sees the same Type and id as the first load.
        lMyType = CInt(G_objService.SB_MyVal(Request("Type")))
        lMyTrkAccidentID = CInt(G_objService.SB_MyVal(Request("MainKey")))
        oTrkAccident.SetService(G_objService)
        ' A missing or non-positive id shows an alert, closes the dialog and ends Page_Load before
        ' any record is loaded.
        If lMyTrkAccidentID <= 0 Then
            Response.Write("<script >alert('异常ID错误！');parent.G_DialogClose();</script>")
            Return
        End If


        Dim s As String = ""
        ' The textbox is filled only on the first request, so text the user typed is not
        ' overwritten when the form posts back.
        If Not IsPostBack Then
            If lMyTrkAccidentID > 0 Then
                ' If the load fails, the textbox stays empty and no message is shown.
                If Not oTrkAccident.LoadFromDB(lMyTrkAccidentID) Then
                Else
                    ' Type selects the field: 1 AcdAdvise, 2 AcdResult, 3 AcdToPerson2, 4 AcdNote.
                    ' The save handler writes back to the same fields. Any other value leaves the
                    ' box empty.
                    Select Case lMyType
                        Case 1
                            txtUnusualFeedback.Value = oTrkAccident.AcdAdvise
                        Case 2
                            txtUnusualFeedback.Value = oTrkAccident.AcdResult
                        Case 3
                            txtUnusualFeedback.Value = oTrkAccident.AcdToPerson2
                        Case 4
                            txtUnusualFeedback.Value = oTrkAccident.AcdNote
                        Case 5
                            ' Type 5 has no editing step: the confirmation runs as soon as the
                            ' page opens, and its result string is shown in the alert before the
                            ' dialog closes.
                            s = MakeProjectManagerConfirms(lMyTrkAccidentID)
                            Response.Write("<script >alert('" & s & "！');parent.G_DialogClose();</script>")
                    End Select
                End If
            End If

        End If
        Return
    End Sub

    ''' <summary>
    ''' Saves the textbox into the stage field chosen by lMyType, then reports the result and sends
    ''' mail when the stage needs it.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim lRet As Integer

        ' The record is read fresh from the database so that only this stage's fields change on
        ' top of the stored values.
        If oTrkAccident.LoadFromDB(lMyTrkAccidentID) Then
            Select Case lMyType
                Case 1
                    oTrkAccident.AcdAdvise = txtUnusualFeedback.Value
                    ' Each stage stamps its own status code, date and person number taken from
                    ' LG_GetParaStr(101). For example, Type 2 writes AcdResult, status 10 and
                    ' AcdPurchaseDate.
                    oTrkAccident.AcdStatusType = 5
                    oTrkAccident.AcdDispatchDate = Now()
                    oTrkAccident.AcdDispatchPersonNo = G_objService.LG_GetParaStr(101)

                Case 2
                    oTrkAccident.AcdResult = txtUnusualFeedback.Value
                    oTrkAccident.AcdStatusType = 10
                    oTrkAccident.AcdPurchaseDate = Now()
                    oTrkAccident.AcdPurchasePersonNo = G_objService.LG_GetParaStr(101)

                Case 3
                    oTrkAccident.AcdToPerson2 = txtUnusualFeedback.Value
                    oTrkAccident.AcdStatusType = 20
                    oTrkAccident.AcdQCDate = Now()
                    oTrkAccident.AcdQCPresonNo = G_objService.LG_GetParaStr(101)


                Case 4
                    oTrkAccident.AcdNote = txtUnusualFeedback.Value
                    oTrkAccident.AcdStatusType = 25
                    oTrkAccident.AcdGeneralManagerDate = Now()
                    oTrkAccident.AcdGeneralManagerPresonNo = G_objService.LG_GetParaStr(101)
            End Select
        End If

        ' If the save fails, an alert is shown and no mail is sent.
        If Not oTrkAccident.SaveToDB() Then
            Response.Write("<script >alert('提交意见失败！');parent.G_DialogClose();</script>")
            Return
        End If


        ' Type 1 saves without mail. Types 2 to 4 send mail, and a mail failure is still reported
        ' as a successful save with a mail warning.
        If lMyType = 2 Or lMyType = 3 Or lMyType = 4 Then
            If Not SendMailByWebMail("") Then
                Response.Write("<script >alert('提交意见成功！但邮件发送失败！');parent.G_DialogClose();</script>")
                Return
            End If
        End If
        Response.Write("<script >alert('提交意见成功！');parent.G_DialogClose();</script>")

    End Sub


    ''' <summary>
    ''' Looks up the order code, customer, car bill and carrier name for the loaded accident, then
    ''' builds an HTML body listing all five stage texts. It sends the mail through System.Web.Mail
    ''' using SMTP authentication set in CDO fields. It returns True only after Send completes. It
    ''' returns False when the query returns nothing or no rows, or when sending throws, in which
    ''' case the message is kept in m_strErrorMsg.
    ''' </summary>
    Function SendMailByWebMail(ByVal filename As String) As Boolean
        Dim sSQL As String
        Dim dt As DataTable

        sSQL = ""
        dt = Nothing

        sSQL = sSQL & vbCrLf & "Select"
        sSQL = sSQL & vbCrLf & "	SvcOrderBill.OrderBillCode"
        sSQL = sSQL & vbCrLf & "	,CustomerNo.ObjectNameC As CustomerName"
        sSQL = sSQL & vbCrLf & "	,TrkCarBill.CarBillFlowNo"
        sSQL = sSQL & vbCrLf & "	,AcdToPerson1.ObjectNameC As TruckCarrierName"
        sSQL = sSQL & vbCrLf & "From "
        sSQL = sSQL & vbCrLf & "	TrkAccident "
        sSQL = sSQL & vbCrLf & "	Inner Join SvcOrderBill On TrkAccident.OrderBillID = SvcOrderBill.OrderBillID"
        ' The accident id filter sits in the inner join condition, which limits the result to this
        ' one accident.
        sSQL = sSQL & vbCrLf & "	And TrkAccident.TrkAccidentID=" & oTrkAccident.TrkAccidentID
        sSQL = sSQL & vbCrLf & "	Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        ' The left joins keep the row when a name is missing. The inner joins need the order bill,
        ' order customer and car bill to exist, otherwise no row comes back and the method returns
        ' False.
        sSQL = sSQL & vbCrLf & "	Left Join MTObject As CustomerNo On SvcOrderCustomer.CustomerNo = CustomerNo.ObjectNo"
        sSQL = sSQL & vbCrLf & "	Inner Join TrkCarBill On TrkAccident.TrkCarBillID=TrkCarBill.TrkCarBillID"
        sSQL = sSQL & vbCrLf & "	Left Join MTObject As AcdToPerson1 On TrkAccident.AcdToPerson1 = AcdToPerson1.ObjectNo"

        dt = G_objService.DB_ExecSelectSQLTable(sSQL, False)
        If dt IsNot Nothing Then
            If dt.Rows.Count > 0 Then
                Dim sTopic As String = ""
                Dim sBody As String = ""


                ' Only the first row is used.
                sTopic = "单号：" + G_objService.SB_MyTrim(dt.Rows(0)("OrderBillCode")) + "异常订单处理状况"
                sBody = "dear all:"
                sBody = sBody & vbCrLf & "<br>"
                ' Values are HTML-encoded because the body is sent with the HTML format.
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;JOB单号为:&nbsp;" & HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(0)("OrderBillCode"))) & ",分供方是:&nbsp;" & HttpUtility.HtmlEncode(Convert.ToString(dt.Rows(0)("TruckCarrierName"))) & ",车牌号:&nbsp;" & HttpUtility.HtmlEncode(oTrkAccident.VehicleNo) & "的异常护理处理信息 <br>"
                sBody = sBody & vbCrLf & "<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;事件原因:<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & HttpUtility.HtmlEncode(oTrkAccident.AcdAnalysis) & "<br>"
                sBody = sBody & vbCrLf & " &nbsp;&nbsp;&nbsp;&nbsp;调度&供应处理意见:<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & HttpUtility.HtmlEncode(oTrkAccident.AcdAdvise) & "<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;采购处理意见:<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & HttpUtility.HtmlEncode(oTrkAccident.AcdResult) & "<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;QC处理意见:<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" & HttpUtility.HtmlEncode(oTrkAccident.AcdToPerson2) & "<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;总经理批示:<br>"
                sBody = sBody & vbCrLf & "&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;&nbsp;" + HttpUtility.HtmlEncode(oTrkAccident.AcdNote) & ""

                Dim objMsg As New Mail.MailMessage


                Try
                    ' The recipient comes from the record's AcdToCompany2 field.
                    objMsg.To = oTrkAccident.AcdToCompany2
                    objMsg.From = "notice@mailer.example"
                    objMsg.Subject = sTopic
                    objMsg.BodyFormat = Mail.MailFormat.Html

                    '后台系统所添加的邮件内容需要以传过来的数据为准，然后将内容转换为html语言
                    objMsg.Body = sBody

                    '以下是所需要添加的用户验证的字段填写，必填
                    objMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")
                    ' The SMTP user name and password come from app settings, and port 465 with
                    ' SSL is set through the same CDO fields.
                    objMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", System.Web.Configuration.WebConfigurationManager.AppSettings("SmtpUserName"))
                    objMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", System.Web.Configuration.WebConfigurationManager.AppSettings("SmtpPassword"))
                    objMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", 465)
                    objMsg.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", "true")

                    ' An empty file name means no attachment is added, and every call in this
                    ' class passes "".
                    If filename.Length > 0 Then
                        objMsg.Attachments.Add(New Mail.MailAttachment(filename))
                    End If

                    ' The two-argument If returns the SmtpHost setting, or the fixed host when
                    ' that setting is Nothing.
                    Mail.SmtpMail.SmtpServer = If(System.Configuration.ConfigurationManager.AppSettings("SmtpHost"), "smtp.ee-post.com")
                    Mail.SmtpMail.Send(objMsg)
                    Return True
                Catch ex As Exception
                    m_strErrorMsg = "发送邮件异常，" & ex.Message
                    Return False
                End Try
            Else
                '出错
            End If
        Else
            '出错
        End If

        Return False
    End Function

    ''' <summary>
    ''' Uses its own local TrkAccident for the check and update. SendMailByWebMail reads the page's
    ''' field record, which Page_Load loaded before this update ran.
    ''' </summary>
    Private Function MakeProjectManagerConfirms(ByVal lTrkAccidentID As Integer) As String
        Dim sRet As String
        Dim oTrkAccident As TrkAccident

        sRet = ""
        oTrkAccident = New TrkAccident
        oTrkAccident.SetService(G_objService)

        If Not oTrkAccident.LoadFromDB(lTrkAccidentID) Then
            sRet = oTrkAccident.ErrorMessage
        Else
            ' A Deduction of 5000 or more takes the first branch and sets status 15 by direct SQL,
            ' so 5000 goes to QC while 4999 goes to the close path.
            If oTrkAccident.Deduction >= 5000 Then
                ' Apostrophes in the person number are doubled so the value stays a single SQL
                ' string literal.
                G_objService.DB_ExecUpdateSQL("Update TrkAccident Set  AcdStatusType = 15,AcdProjectManagerDate=GetDate(),AcdProjectManagerPresonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where TrkAccidentID=" & lTrkAccidentID, False)
                If Not SendMailByWebMail("") Then
                    sRet = "确认成功！已提交至QC!,邮件发送失败！"
                Else
                    sRet = "确认成功！已提交至QC!"
                End If
            Else

                ' Below the threshold, MakeCloseAccident must succeed before the project manager
                ' date and person are stamped. If it fails, its ErrorMessage is returned and no
                ' mail is sent.
                If oTrkAccident.MakeCloseAccident(lTrkAccidentID) Then
                    G_objService.DB_ExecUpdateSQL("Update TrkAccident Set  AcdProjectManagerDate=GetDate(),AcdProjectManagerPresonNo='" & Replace(G_objService.LG_GetParaStr(101), "'", "''") & "' Where TrkAccidentID=" & lTrkAccidentID, False)
                    If Not SendMailByWebMail("") Then
                        sRet = "确认成功,邮件发送失败！"
                    Else
                        sRet = "确认成功！"
                    End If
                Else
                    sRet = oTrkAccident.ErrorMessage
                End If
            End If

        End If

        ' The returned text is placed inside the alert written by Page_Load.
        Return sRet
    End Function

End Class
