' Handles account login and logout through session state, sends an arrival-notice email for one
' job with its attachments, and provides name-to-code lookups for master data. BRIVEVIOLogIn
' matches the account and password against the registration table, copies the row into session
' keys and then rejects inactive or unapproved accounts. BRIVEVIOLogOut empties the session.
' AOGNotice loads the job into the inherited fields, gathers attachment paths and fee data, builds
' an HTML body and hands everything to SendMailNew. Only after a successful send does it stamp the
' notice date, sender and count and save the job. The four lookup helpers each return an empty
' string when no valid row matches.
Imports CalvoBex
Imports LanleTec
Imports ADODB.CursorLocationEnum
Imports AWSvcMain

Partial Public Class SvcHBill
    Inherits LanleTec.SvcHBill

#Region "BRIVEVIO LOGIN METHOD"

    ''' <summary>
    ''' 验证登录信息
    ''' </summary>
    ''' <param name="G_objService"></param>
    ''' <param name="strUID">账号</param>
    ''' <param name="strPWD">密码原始密码</param>
    ''' <param name="oForm"></param>
    ''' <param name="strError">错误信息</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function BRIVEVIOLogIn(ByVal G_objService As SysServer, ByVal strUID As String, ByVal strPWD As String, ByRef oForm As System.Web.UI.Page, Optional ByRef strError As String = "") As Boolean

        ' Cleared first so that a failed match leaves LGUserNo empty rather than holding an
        ' earlier user's number.
        oForm.Session("LGUserNo") = ""

        Dim strSQL As String = ""

        strSQL = "select MTDSVRegist.MTDSVRegistID,MTDSVRegist.UserName,MTDSVRegist.UserType,MTObject.ObjectNameC, MTDSVRegist.ValidFlag,MTDSVRegist.SHFlag,MTDSVRegist.RegistNo,MTDSVRegist.[Password],MTDSVRegist.Mobil,MTDSVRegist.Email From MTDSVRegist"
        strSQL = strSQL + " left join MTObject on MTDSVRegist.CustomerNo=MTObject.ObjectNo"
        ' The typed password goes through Sys_GetSysPara with code 8888, and that result is
        ' compared with the stored column, so the match is on the transformed value, not the raw
        ' input. Both values go through SB_FormatSQLString before being quoted into the text.
        strSQL = strSQL + " where MTDSVRegist.RegistNo='" & G_objService.SB_FormatSQLString(strUID) & "'And [Password]='" & G_objService.SB_FormatSQLString(G_objService.Sys_GetSysPara(8888, 0, strPWD, "")) & "'"

        Dim rsTmp As New DataTable
        Dim rowUser As DataRow

        rsTmp = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        '匹配登陆名和密码
        If (rsTmp.Rows.Count > 0) Then
            ' If the account number appears more than once, only the first matching row is used.
            rowUser = rsTmp.Rows(0)
            oForm.Session("LGUserNo") = G_objService.SB_MyTrim(rowUser("MTDSVRegistID"))
            oForm.Session("LGUserNameC") = G_objService.SB_MyTrim(rowUser("UserName"))
            ' Line breaks are removed from the object name, mobile and email so these session
            ' values stay on one line.
            oForm.Session("LGUserObjNameC") = Replace(G_objService.SB_MyTrim(rowUser("ObjectNameC")), vbCrLf, "")
            oForm.Session("LGUserType") = G_objService.SB_MyVal(rowUser("UserType"))
            oForm.Session("LGRegistNo") = G_objService.SB_MyTrim(rowUser("RegistNo"))
            ' The stored password goes through Sys_GetSysPara with code 8889, not the 8888 used in
            ' the query, before it is kept in session.
            oForm.Session("LGPassword") = G_objService.Sys_GetSysPara(8889, 0, G_objService.SB_MyTrim(rowUser("Password")), "")
            oForm.Session("LGMobil") = Replace(G_objService.SB_MyTrim(rowUser("Mobil")), vbCrLf, "")
            oForm.Session("LGEmail") = Replace(G_objService.SB_MyTrim(rowUser("Email")), vbCrLf, "")

            ' These checks run after the session keys are filled, so a rejected account leaves
            ' them set, and only the return value tells callers whether login passed. ValidFlag 0
            ' is rejected first, then SHFlag 0 (under review) and 2 (not approved). Any other
            ' SHFlag, such as 1, is accepted.
            If (G_objService.SB_MyVal(rowUser("ValidFlag")) = 0) Then
                strError = "该账号无效"
                Return (False)
            ElseIf (G_objService.SB_MyVal(rowUser("SHFlag")) = 0) Then
                strError = "该账号审核中"
                Return (False)
            ElseIf (G_objService.SB_MyVal(rowUser("SHFlag")) = 2) Then
                strError = "该账号未通过审核"
                Return (False)
            End If

            Return (True)
        Else
            ' When no row matches, the function returns False without setting strError, so callers
            ' see an empty message for a wrong account or password.
            Return (False)
        End If

    End Function

    ''' <summary>
    ''' Clears every session key, not only the LG ones, and always returns True. The service
    ''' argument is not used.
    ''' </summary>
    Public Shared Function BRIVEVIOLogOut(ByVal G_objService As SysServer, ByRef oForm As System.Web.UI.Page) As Boolean
        oForm.Session.Clear()
        Return (True)
    End Function

    Public Function AOGNotice(ByVal lHBillID As Integer) As Boolean

        ' Defaults to True. A failed send or any exception in the Try block is logged,
        ' and the function then returns False.
        AOGNotice = True

        ' A negative id is rejected before any database access. Zero is passed on to LoadFromDB.
        If lHBillID < 0 Then
            AOGNotice = False
            strErrorMsg = "lHBillID有误！"
            Exit Function
        End If

        ' LoadFromDB fills the inherited fields, such as MailCount, that are read and updated
        ' further down. On failure its message is copied to strErrorMsg.
        If LoadFromDB(lHBillID) = False Then
            strErrorMsg = MyBase.ErrorMessage
            Return False
        End If

        Try

            Dim rsTmp As ADODB.Recordset
            Dim strSQL As String '包含表的所有字段

            Dim rsEmployee As ADODB.Recordset
            Dim strEmployeeSql As String
            Dim strEmail As String

            Dim SendCount As Integer
            Dim MailFileList As List(Of String)

            '查询附件
            strSQL = "select OrderPicID,PicPath from SvcOrderPic where PicDocumentNo<>'014' and HBillID=" & lHBillID
            ' Rows whose PicDocumentNo is '014' are left out of the attachments.
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL)


            MailFileList = New List(Of String)
            ' The two fixed documents are always attached first. Job attachments follow, by their
            ' stored file name under the same folder.
            MailFileList.Add("E:\UpLoadFiels\RALSAREL\DSV更新保函.docx")
            MailFileList.Add("E:\UpLoadFiels\RALSAREL\换单情况说明.docx")

            If (Not rsTmp.EOF) Then
                Do While Not rsTmp.EOF
                    MailFileList.Add("E:\UpLoadFiels\RALSAREL\" & G_objService.SB_MyTrim(rsTmp("PicPath").Value))
                    rsTmp.MoveNext()
                Loop
            Else
                ' A job with no qualifying attachment rows stops here with False, even though the
                ' fixed documents are available, so nothing is sent.
                AOGNotice = False
                strErrorMsg = "您点击的JOB中没有附件可以发送，请上传附件后再点击！"
                Exit Function

            End If

            '获取账单数据
            Dim strSql1 As String
            ' Sums only debit entries (CreditDebitType=0) of fee type '037' for this job.
            ' Because of the inner join, a job without such a fee returns no row. In that case
            ' the function stops with False and no mail is sent.
            strSql1 = "select SvcHBill.CusBLCode,SvcHBill.JobOperator,isnull(MTDSVEmployee.Email,'') as DSVEMail,isnull(MTObject.EMail2,'') as EMail,SUM( SvcAccount.TotalFeeAmount) as sumTotalFeeAmount,SvcHBill.HBillID,SvcHBill.ATADate,SvcAccount.FeeTypeNo,dbo.Fun_ConvertConst(61,SvcAccount.CurrencyType) as SvcCurrencyType"
            strSql1 = strSql1 + " from SvcHBill LEFT join MTObject on SvcHBill.CustomerNo=MTObject.ObjectNo LEFT join MTDSVEmployee on SvcHBill.JobOperator=MTDSVEmployee.RemberCode"
            strSql1 = strSql1 + " INNER join SvcAccount on SvcHBill.HBillID=SvcAccount.HBillID and SvcAccount.CreditDebitType=0 and SvcAccount.FeeTypeNo='037'"
            strSql1 = strSql1 + " and SvcAccount.HBillID =" & lHBillID
            ' Grouping by currency keeps amounts in different currencies in separate rows instead
            ' of adding them together.
            strSql1 = strSql1 + " GROUP BY SvcHBill.HBillID,SvcHBill.ATADate,SvcAccount.FeeTypeNo,SvcAccount.CurrencyType,MTObject.EMail2,SvcHBill.JobOperator,MTDSVEmployee.Email,SvcHBill.CusBLCode"

            Dim rs1 As ADODB.Recordset
            rs1 = G_objService.DB_ExecSelectSQL(strSql1)

            Dim strATADate As String
            Dim sumFee As String
            Dim strFeeCurr As String
            Dim strJobOpertorEmail As String
            Dim strEmail2 As String
            Dim strBlNo As String
            Dim strMail As String
            sumFee = ""
            strATADate = ""
            strFeeCurr = ""
            strEmail2 = ""
            strJobOpertorEmail = ""
            strBlNo = ""

            If Not rs1.EOF Then
                ' Only the first row is read, so when fee '037' exists in several currencies, the
                ' other currency totals do not appear in the mail.
                sumFee = G_objService.SB_MyTrim(rs1.Fields("sumTotalFeeAmount").Value)
                ' An ATADate stored as the 1900/1/1 default appears blank in the body instead of
                ' showing that placeholder.
                strATADate = IIf(G_objService.SB_MyTrim(rs1.Fields("ATADate").Value) = "1900/1/1", "", G_objService.SB_MyTrim(rs1.Fields("ATADate").Value))
                strFeeCurr = G_objService.SB_MyTrim(rs1.Fields("SvcCurrencyType").Value)
                strBlNo = G_objService.SB_MyTrim(rs1.Fields("CusBLCode").Value)
                '判断是否存在收货人邮箱
                If G_objService.SB_MyTrim(rs1.Fields("EMail").Value) = "" Then
                    AOGNotice = False
                    strErrorMsg = "收件人内未维护邮箱,请检查！"
                    Exit Function
                Else
                    strEmail2 = G_objService.SB_MyTrim(rs1.Fields("EMail").Value)
                End If
                '判断是否存在DSV 中EMail
                If G_objService.SB_MyTrim(rs1.Fields("DSVEMail").Value) = "" Then
                Else
                    ' The operator email is optional and stays empty when missing. It is used only
                    ' on resends, below.
                    strJobOpertorEmail = G_objService.SB_MyTrim(rs1.Fields("DSVEMail").Value)
                End If

            Else
                AOGNotice = False
                strErrorMsg = "未找到换单费或收件人信息,请检查！"
                Exit Function
            End If
            ' The body is HTML, matching the format set in SendMailNew. ETA, fee currency and fee
            ' amount are the only job values in the body, and the bill number goes only into the
            ' subject.
            strMail = "你好!" + "<br /><br />"
            strMail = strMail + "     " & "请使用附件保函，7.01日起，不再接受旧版保函换单，请知悉！谢谢配合！" + "<br /><br />"
            strMail = strMail + "     " & "请参考到货通知，ETA:" & strATADate + "<br /><br />"
            strMail = strMail + "     " & "换单费" & strFeeCurr & ":" & sumFee & "/票，我司不接受现金和支票，转账和支付宝微信均可，请提供 贵司开票信息，并请保持开票和付款为同一抬头." + "<br /><br />"
            strMail = strMail + "     " & "换单时，请带好水单，我司为电子发票。" + "<br /><br />"
            strMail = strMail + "     " & "人民币账号：000000000000" + "<br />"
            strMail = strMail + "     " & "开  户 行 ：中国银行上海市长宁支行" + "<br />"
            strMail = strMail + "     " & "开 票 抬头：示例国际物流有限公司" + "<br /><br />"
            strMail = strMail + "     " & "正本换单请带好三份正本，如银行交单，请提供DSV情况说明盖公章+1份正本" + "<br />"
            strMail = strMail + "     " & "电放和SEAWAY BILL换单，请带好DSV格式保函。" + "<br /><br /><br />"
            strMail = strMail + "     " & "*** 请注意，为方便二次换单，自2019年1月23日起，" + "<br />"
            strMail = strMail + "     " & "我司换单地址更新为：示例市示例区示例路100号A座101室。" + "<br /><br />"
            strMail = strMail + "     " & "*******此邮箱仅代表DSV SHANGHAI 海运进口部 发送到货通知使用*******" + "<br /><br /><br />"
            strMail = strMail + "     " & "Thanks & Best Regards" + "<br /><br />"
            strMail = strMail + "     " & "Sample Forwarding Co.,Ltd." + "<br />"
            strMail = strMail + "     " & "10F, Example Office Tower" + "<br />"
            strMail = strMail + "     " & "No.100 Example Road,200000 Shanghai" + "<br />"

            '获取login员工邮箱
            strEmployeeSql = "select EMail,EmployeeNo from MTEmployee where EmployeeNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr("101")) & "'"
            ' The logged-in employee is found through LG_GetParaStr("101"). Their address becomes
            ' the Cc and stays empty when the employee row or its email is missing.
            rsEmployee = G_objService.DB_ExecSelectSQL(strEmployeeSql)

            strEmail = ""
            If Not rsEmployee.EOF Then
                strEmail = G_objService.SB_MyTrim(rsEmployee.Fields("EMail").Value)
            End If


            '获取发送数
            SendCount = MailCount
            Dim strSubject As String
            strSubject = "DSV到货通知_" & strBlNo
            ' MailCount holds the number of earlier successful sends. From the second send on, the
            ' operator email is added to Cc and the subject gets a resend marker. For example,
            ' with MailCount 2 the subject ends with " (UPDATE/2 次)", and Cc becomes the login
            ' email, a semicolon and the operator email, with a bare semicolon at either end when
            ' one of them is empty.
            If SendCount >= 1 Then
                strEmail = strEmail & ";" & strJobOpertorEmail
                strSubject = strSubject & " (UPDATE/" & SendCount & " 次)"
            End If

            ' The job fields change only after SendMailNew reports success, so a failed send
            ' leaves MailCount unchanged and the next attempt uses the same subject.
            If SendMailNew(G_objService, strSubject, strMail, "noreply@mailer.example", "<SMTP_PASSWORD>", strEmail2, strEmail, MailFileList) = True Then

                ' The notice time, sending employee and incremented count are set on the loaded
                ' job and then written back together by SaveToDB.
                ArrivalNoticeDate = Now
                ArrivalNoticePersonNo = G_objService.LG_GetParaStr("101")
                MailCount = MailCount + 1
                SaveToDB()

                G_objService.Sys_WriteDebug("DSV发送邮件(发送到货通知)", "发送成功" & lHBillID)
            Else
                G_objService.Sys_WriteDebug("DSV发送邮件(发送到货通知)", "发送失败" & lHBillID)
                AOGNotice = False
                strErrorMsg = "邮件发送失败！"
            End If

        Catch ex As Exception
            ' Any exception in the block, including a failed query, is logged and turned into
            ' False, with its message placed in strErrorMsg.
            G_objService.Sys_WriteDebug("AOGNotice", ex.Message)
            AOGNotice = False
            strErrorMsg = ex.Message
        End Try

    End Function

    '''' <summary>
    '''' 发送邮件，直接发送。
    '''' </summary>
    '''' <param name="G_objService"></param>
    '''' <param name="Subject">邮件主题/标题</param>
    '''' <param name="HtmlBody">邮件内容</param>
    '''' <param name="SendFrom">发件邮箱</param>
    '''' <param name="PassWord">密码</param>
    '''' <param name="SendTo">收件邮箱</param>
    '''' <returns></returns>
    '''' <remarks></remarks>
    Public Shared Function SendMailNew(ByVal G_objService As SysServer, ByVal Subject As String, ByVal HtmlBody As String, ByVal SendFrom As String, ByVal PassWord As String, ByVal SendTo As String, ByVal strCc As String, ByVal FileList As List(Of String)) As Boolean
        ' Builds one System.Web.Mail message and sends it using CDO configuration fields. Any
        ' exception, whether from setup, an attachment or the send, is logged and reported as
        ' False, and True is returned only after Send completes.
        Dim objMessage As New System.Web.Mail.MailMessage
        Dim File As String

        Try
            objMessage.To = SendTo
            ' An empty Cc string is not assigned at all. Any other value, including one with stray
            ' semicolons, is passed on unchanged.
            If strCc = "" Then
            Else
                objMessage.Cc = strCc
            End If
            objMessage.From = SendFrom
            objMessage.Subject = Subject
            '注意:Body类型是:Html
            objMessage.BodyFormat = System.Web.Mail.MailFormat.Html
            objMessage.Body = HtmlBody
            '打开SMTP验证.
            '构建SMTP的身份验证***********
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpauthenticate", "1")
            ' Authentication uses the sender address as the user name, together with the given
            ' password.
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendusername", SendFrom)
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/sendpassword", PassWord)
            '设置邮件的端口号
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserverport", "465")
            '设置邮件的SMTP服务地址
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpserver", If(System.Configuration.ConfigurationManager.AppSettings("SmtpHost"), "smtp.ee-post.com"))
            ' Port 465 is used together with SSL. The server comes from the SmtpHost app setting,
            ' with a fixed fallback when that setting is absent.
            objMessage.Fields.Add("http://schemas.microsoft.com/cdo/configuration/smtpusessl", "true")

            ' A Nothing list sends the message without attachments. Otherwise each path is
            ' attached as given, and any exception from an attachment ends the call with False.
            If FileList IsNot Nothing Then
                For Each File In FileList
                    objMessage.Attachments.Add(New System.Web.Mail.MailAttachment(File))
                Next
            End If


            System.Web.Mail.SmtpMail.Send(objMessage)
        Catch ex As Exception
            G_objService.Sys_WriteDebug("SendMailNew", ex.Message)

            Return False
        End Try

        Return True
    End Function

#End Region

#Region "POD"

    ''' <summary>
    ''' Returns the ObjectNo of a row with ValidFlag 1 whose ObjectNameC equals the trimmed input,
    ''' or an empty string when none matches. If several rows match, the first one returned is used.
    ''' </summary>
    Private Function GetObjectNo(ByVal strObjCode As String) As String
        Dim rsTmp As ADODB.Recordset
        Dim strSql As String

        GetObjectNo = ""

        strSql = "Select ObjectNo from MTObject Where ObjectNameC='" & G_objService.SB_FormatSQLString(Trim(strObjCode)) & "'  and ValidFlag =1 "
        rsTmp = G_objService.DB_ExecSelectSQL(strSql)

        If (Not rsTmp.EOF) Then
            GetObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
        End If

    End Function

    ''' <summary>
    ''' Works like GetObjectNo but matches on ObjectNameE, with the same empty-string result when no
    ''' valid row is found.
    ''' </summary>
    Private Function GetObjectNoByNameE(ByVal strObjCode As String) As String
        Dim rsTmp As ADODB.Recordset
        Dim strSql As String

        GetObjectNoByNameE = ""

        strSql = "Select ObjectNo from MTObject Where ObjectNameE='" & G_objService.SB_FormatSQLString(Trim(strObjCode)) & "'  and ValidFlag =1 "
        rsTmp = G_objService.DB_ExecSelectSQL(strSql)

        If (Not rsTmp.EOF) Then
            GetObjectNoByNameE = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
        End If

    End Function

    ''' <summary>
    ''' Looks up PortNo by exact PortNameC among rows with ValidFlag 1 and returns an empty string
    ''' when nothing matches.
    ''' </summary>
    Private Function GetportNo(ByVal strObjCode As String) As String
        Dim rsTmp As ADODB.Recordset
        Dim strSql As String

        GetportNo = ""

        strSql = "Select PortNo from MTPort Where PortNameC='" & G_objService.SB_FormatSQLString(Trim(strObjCode)) & "'  and ValidFlag =1 "
        rsTmp = G_objService.DB_ExecSelectSQL(strSql)

        If (Not rsTmp.EOF) Then
            GetportNo = G_objService.SB_MyTrim(rsTmp.Fields("PortNo").Value)
        End If

    End Function

    ''' <summary>
    ''' Looks up PackageNo by exact PackageNameC among rows with ValidFlag 1 and returns an empty
    ''' string when nothing matches.
    ''' </summary>
    Private Function GetPackageNo(ByVal strObjCode As String) As String
        Dim rsTmp As ADODB.Recordset
        Dim strSql As String

        GetPackageNo = ""

        strSql = "Select PackageNo from MTPackage Where PackageNameC='" & G_objService.SB_FormatSQLString(Trim(strObjCode)) & "'  and ValidFlag =1 "
        rsTmp = G_objService.DB_ExecSelectSQL(strSql)

        If (Not rsTmp.EOF) Then
            GetPackageNo = G_objService.SB_MyTrim(rsTmp.Fields("PackageNo").Value)
        End If

    End Function

#End Region

End Class
