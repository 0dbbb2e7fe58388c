' Manages prospective customers: approval-state changes (MakeReview), project confirmation
' (MakeProCon), voiding project links (MakeInvalidProObject), bulk import from MTObject into
' CRMBase (MakeTaoru) and new customer numbers (makeCRMBaseNo), plus a plain-text SMTP mail
' helper. Every database method goes through the inherited G_objService and writes the person
' stamp from LG_GetParaStr(101). Failures are reported by returning False and putting text in the
' inherited ErrorMessage. MakeTaoru fills the inherited fields of Me row by row and saves them, so
' it overwrites whatever record the instance held.
Imports CalraTix
Imports CalvoBex
Imports System.Net.Mail
Imports System.Text
    '意向客户的基础业务管理
Public Class CRMBaseBusiness
    Inherits CRMBase

    ''' <summary>
    ''' For each CRMAddress row of the given customer number, saves one address record tied to
    ''' strMyObjectNo. A single TsObjAddress is reused and cleared with ClearData(False) before each
    ''' save. No rows means nothing is saved.
    ''' </summary>
    Private Sub MakeCRMAddress(strMyCRMBaseNo As String, strMyObjectNo As String)
        Dim strSQL As String = ""
        Dim tmpDT As System.Data.DataTable = Nothing
        strSQL = "Select * From CRMAddress where CRMBaseNo='" & Replace(strMyCRMBaseNo, "'", "''") & "'"
        tmpDT = G_objService.DB_ExecSelectSQLTable(strSQL, False)


        If tmpDT.Rows.Count > 0 Then
            '如果存在就逐条添加
            Dim tmpSaveAddress As New TsObjAddress
            tmpSaveAddress.SetService(G_objService)
            For lMyIndex As Integer = 0 To tmpDT.Rows.Count - 1
                tmpSaveAddress.ClearData(False)
                tmpSaveAddress.ObjectNo = strMyObjectNo
                tmpSaveAddress.ValidFlag = 1
                tmpSaveAddress.MakingDate = Now()
                tmpSaveAddress.MakingPersonNo = G_objService.LG_GetParaStr(101)
                tmpSaveAddress.SaveToDB()
            Next
        End If

    End Sub

    ''' <summary>
    ''' Checks run in order: empty number, then failed load (the loader's own ErrorMessage is
    ''' appended), then a duplicate request, where the loaded ReviewFlag already equals the target.
    ''' Only then is the update issued.
    ''' </summary>
    Public Function MakeReview(strMyCRMBaseNo As String, lMyReviewFlag As Integer) As Boolean
        If strMyCRMBaseNo.Length <= 0 Then
            ErrorMessage = "客户编号出现错误！请重新刷新页面！"
            Return False
        End If
        If Not LoadFromDB(strMyCRMBaseNo) Then
            ErrorMessage = "加载客户信息失败，" & ErrorMessage
            Return False
        End If

        If ReviewFlag = lMyReviewFlag Then
            ErrorMessage = "客户已经是当前状态，不可重复修改！"
            Return False
        End If

        ' ReviewDate is written as the client's Now() converted to text, so its format follows the
        ' running culture.
        If Not G_objService.DB_ExecUpdateSQL("Update CRMBase Set ReviewFlag='" & lMyReviewFlag & "',ReviewDate='" & Now() _
                                                 & "',ReviewPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where  CRMBaseNo = '" & Replace(strMyCRMBaseNo, "'", "''") & "'", False) Then
            ErrorMessage = "数据保存失败！"
            Return False
        End If

        Return True
    End Function
    '发邮件 smtpserver 服务器地址 userName 用户名 pwd 密码 nickName 发件人名称 strfrom 发件人，strto  收件人
    ' subj 主题 bodys 内容 strPicPath 附件路径
    Public Sub sendMail(smtpserver As String, userName As String, pwd As String, nickName As String, ByVal strfrom As String, ByVal strto As String, ByVal subj As String,
      ByVal bodys As String, ByVal strPicPath As String, Optional isSSL As Boolean = False)
        Try

            Using mailClient As New SmtpClient '实例化发送邮件客户端  
            mailClient.DeliveryMethod = SmtpDeliveryMethod.Network '指定电子邮件发送方式  
            mailClient.EnableSsl = isSSL '是否使用安全链接套接字  
            mailClient.Host = smtpserver '指定发件服务器 
            ' 配置 appSettings 的 SmtpHost 有值时改用该发件服务器（运行环境指向本机）
            If System.Configuration.ConfigurationManager.AppSettings("SmtpHost") <> "" Then mailClient.Host = System.Configuration.ConfigurationManager.AppSettings("SmtpHost")
            mailClient.Port = 25
            mailClient.UseDefaultCredentials = True
            mailClient.Credentials = New System.Net.NetworkCredential(userName, pwd)

            Dim fromAddress As New MailAddress(strfrom, nickName) '发件人 
            Dim toAddress As New MailAddress(strto) '收件人 
            Using mailMessage As New MailMessage(fromAddress, toAddress) '发送邮件信息  
            mailMessage.Subject = subj '邮件主题,编码方法 
            mailMessage.SubjectEncoding = Encoding.UTF8 '主题编码  
            mailMessage.Body = bodys '邮件主体  
            mailMessage.BodyEncoding = Encoding.UTF8 '邮件主体编码  
            mailMessage.IsBodyHtml = False '是否是html邮件  
            mailMessage.Priority = MailPriority.Normal '优先级
            mailClient.DeliveryMethod = SmtpDeliveryMethod.Network
            '附件，如有的话 
            If strPicPath.Length > 0 Then
                Dim attachment As New Attachment(strPicPath)
                mailMessage.Attachments.Add(attachment)
            End If


            mailClient.Send(mailMessage)
            End Using
            End Using

        Catch ex As Exception
            Console.WriteLine(ex.ToString())
        End Try
    End Sub
    ''' <summary>
    ''' strMyProObjectNo is a comma-separated list of project numbers. Each item is handled
    ''' independently, and problems are appended to ErrorMessage without stopping the loop. True
    ''' comes back only when ErrorMessage is still empty after the loop. Otherwise the function ends
    ''' without a Return and yields False.
    ''' </summary>
    Public Function MakeProCon(strMyProObjectNo As String) As Boolean
        Dim tmpDT As System.Data.DataTable = Nothing
        Dim strSQL As String = ""
        Dim proObject As New CRMProObject()
        proObject.SetService(G_objService)
        If strMyProObjectNo.Length <= 0 Then
            ErrorMessage = "项目编号出错，请重新选择项目信息！"
            Return False
        End If
        ' The item index runs from 1 to the count, so SB_SeperateGetItem is used with 1-based
        ' positions.
        For lmyIndex = 1 To G_objService.SB_SeperateGetCount(strMyProObjectNo, ",")
            Dim strMyItemValue = G_objService.SB_SeperateGetItem(strMyProObjectNo, lmyIndex, ",")
            If proObject.LoadFromDB(strMyItemValue) Then
                ' A project with no linked customer is reported and skipped, so it is not
                ' confirmed.
                If proObject.CRMBaseNo.Length <= 0 Then
                    ErrorMessage = ErrorMessage & "项目编号：" & strMyItemValue & "，无对应的客户信息，请及时检查数据！"
                    Continue For
                End If
                Try
                    ' ConfirmDate uses the database server's GETDATE(), unlike the other stamps in
                    ' this class, which use the client's Now().
                    If Not G_objService.DB_ExecUpdateSQL("Update CRMProObject Set ConfirmFlag=1,ConfirmDate=GETDATE(),ConfirmPersonNo='" & G_objService.LG_GetParaStr(101) & "' where CRMProObject.CRMProObjectNo='" & proObject.CRMProObjectNo & "'", False) Then
                        ErrorMessage = ErrorMessage & "项目编号：" & strMyItemValue & "，项目确认失败！"
                    End If
                Catch ex As Exception
                    ErrorMessage = ErrorMessage & "项目编号：" & strMyItemValue & "，项目确认！" & ex.Message
                    Continue For
                End Try
            Else
                ErrorMessage = ErrorMessage & "项目编号：" & strMyItemValue & "，加载数据失败！" & proObject.ErrorMessage
            End If
        Next
        If Len(ErrorMessage) <= 0 Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Sets ValidFlag=0 on every MTProCusObject row of the object whose NPNetType is 1, one update
    ''' per row. Each failed key is collected as "作废失败：key；". If none failed, or no rows matched,
    ''' the result is True.
    ''' </summary>
    Public Function MakeInvalidProObject(strMyObjectNo As String) As Boolean
        Dim tmpDT As System.Data.DataTable = Nothing
        Dim ss As String = ""
        Dim strSQL As String = ""
        strSQL = "Select ProCusObjectNo From MTProCusObject Where NPNetType=1 And ObjectNo='" & Replace(strMyObjectNo, "'", "''") & "'"
        tmpDT = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If tmpDT.Rows.Count > 0 Then
            For lMyIndex = 0 To tmpDT.Rows.Count - 1
                If Not G_objService.DB_ExecUpdateSQL("Update MTProCusObject Set ValidFlag=0 Where ProCusObjectNo='" & tmpDT.Rows(lMyIndex)("ProCusObjectNo") & "'", False) Then
                    ss = ss & "作废失败：" & tmpDT.Rows(lMyIndex)("ProCusObjectNo") & "；"
                End If

            Next
            If ss <> "" Then
                ErrorMessage = ss
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Copies every distinct MTObject row into a new CRMBase record with fixed flags, review and
    ''' approval already set, and a fresh KH number.
    ''' </summary>
    Public Function MakeTaoru() As Boolean
        SetService(G_objService)
        Dim tmpDT As System.Data.DataTable = Nothing
        Dim ss As String = ""
        Dim strSQL As String = ""
        strSQL = "select "
        ' isnull turns NULL text columns into empty strings so the CStr calls below don't fail on
        ' DBNull. ValidFlag, MTAppType and ObjTypeIdx are not wrapped, so a NULL in any of them
        ' makes its CInt throw.
        strSQL = strSQL & " distinct isnull(ObjectNameC,'') as ObjectNameC,isnull(RemberCode,'') as RemberCode,ValidFlag,isnull(CheckCode,'') as CheckCode,isnull(ObjectNameE,'') as ObjectNameE,isnull(MakingPersonNo,'') as MakingPersonNo,MakingDate,isnull(MTLastPersonNo,'') as MTLastPersonNo,MTLastDate,isnull(WebSite,'') as WebSite,isnull(CoutryNo,'') as CoutryNo,isnull(SectionNo,'') as SectionNo,ObjectNo,isnull(ObjectNote,'') as ObjectNote,isnull(StandarCode,'') as StandarCode,MTAppType,isnull(TaxCode,'') as TaxCode,isnull(EMail3,'') as EMail3,isnull(RMBBankCode,'') as RMBBankCode,isnull(RMBBankName,'') as RMBBankName,ObjTypeIdx "
        strSQL = strSQL & " from MTObject "


        tmpDT = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If tmpDT.Rows.Count > 0 Then
            For lMyIndex = 0 To tmpDT.Rows.Count - 1
                ' Clearing first keeps fields from the previous row out of the record, because Me
                ' is reused for every row.
                Me.ClearData(False)
                Me.CRMBaseNameC = CStr(tmpDT.Rows(lMyIndex)("ObjectNameC"))
                ' Type 0 takes the KH branch of makeCRMBaseNo, so each row gets the next KH number
                ' for the current month.
                Me.CRMBaseNo = makeCRMBaseNo(0)
                Me.RemberCode = CStr(tmpDT.Rows(lMyIndex)("RemberCode"))
                Me.ValidFlag = CInt(tmpDT.Rows(lMyIndex)("ValidFlag"))
                Me.CRMBaseAltek = CStr(tmpDT.Rows(lMyIndex)("CheckCode"))
                Me.DiscussStagFlag = 3
                Me.CRMBaseBelongFlag = 6
                Me.CRMBaseSourceFlag = 0
                Me.CRMBaseLevelFlag = 6
                Me.CRMBaseClassFlag = 7231
                Me.CRMBaseNameE = CStr(tmpDT.Rows(lMyIndex)("ObjectNameE"))
                Me.MakingPersonNo = CStr(tmpDT.Rows(lMyIndex)("MakingPersonNo"))
                ' The date columns have no isnull, so they are assigned only when present and
                ' otherwise keep the value left by ClearData.
                If Not IsDBNull(tmpDT.Rows(lMyIndex)("MakingDate")) Then Me.MakingPersonDate = CDate(tmpDT.Rows(lMyIndex)("MakingDate"))
                Me.LastPersonNo = CStr(tmpDT.Rows(lMyIndex)("MTLastPersonNo"))
                If Not IsDBNull(tmpDT.Rows(lMyIndex)("MTLastDate")) Then Me.LastDate = CDate(tmpDT.Rows(lMyIndex)("MTLastDate"))
                Me.CRMBaseWebURL = CStr(tmpDT.Rows(lMyIndex)("WebSite"))
                Me.SalesAffiliatedNo = CStr(tmpDT.Rows(lMyIndex)("CoutryNo"))
                Me.SalesSessionNo = CStr(tmpDT.Rows(lMyIndex)("SectionNo"))
                ' MakingPersonNo feeds both the making person and the salesperson.
                Me.SalesNo = CStr(tmpDT.Rows(lMyIndex)("MakingPersonNo"))
                Me.ApprovalFlag = 1
                Me.ApprovalDate = Now()
                Me.ApprovalPersonNo = "XY-01"
                Me.ObjectNo = CStr(tmpDT.Rows(lMyIndex)("ObjectNo"))
                Me.StatusFlag = 0
                Me.CRMBaseNote = CStr(tmpDT.Rows(lMyIndex)("ObjectNote"))
                Me.EnterpriseScale = "导入数据请根据情况自己修改"
                Me.CustomerFocus = 16
                ' TaxCode fills both UnifiedsocialCode and TaxCode.
                Me.UnifiedsocialCode = CStr(tmpDT.Rows(lMyIndex)("TaxCode"))
                Me.ObjectType = 0
                Me.StandarCode = CStr(tmpDT.Rows(lMyIndex)("StandarCode"))
                Me.CRMBaseModule = CInt(tmpDT.Rows(lMyIndex)("MTAppType"))
                Me.ReviewFlag = 1
                Me.ReviewPersonNo = "XY-01"
                Me.ReviewDate = Now()
                Me.TaxCode = CStr(tmpDT.Rows(lMyIndex)("TaxCode"))
                Me.EMail3 = CStr(tmpDT.Rows(lMyIndex)("EMail3"))
                Me.RMBBankCode = CStr(tmpDT.Rows(lMyIndex)("RMBBankCode"))
                Me.RMBBankName = CStr(tmpDT.Rows(lMyIndex)("RMBBankName"))
                Me.ObjectVariable = CInt(tmpDT.Rows(lMyIndex)("ObjTypeIdx"))
                Me.SaveToDB()


            Next
            If ss <> "" Then
                ErrorMessage = ss
                Return False
            Else
                Return True
            End If
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds a number as prefix (parameter 100) + "LS" for type 2 or "KH" for any other type +
    ''' yyMM of now, followed by a four-digit sequence. For example, a one-character prefix gives a
    ''' 7-character head, so only existing numbers that start with that head and are 11 characters
    ''' long are considered, with "0001" passed as the starting value.
    ''' </summary>
    Public Function makeCRMBaseNo(ObjectType As Integer) As String
        Dim lHeadLen As Integer
        Dim tmpDT As System.Data.DataTable = Nothing
        Dim strIndexName As String
        Dim strHead As String = ""
        Dim tmpHead As String
        Dim strIndex As String = ""
        tmpHead = G_objService.LG_GetParaStr(100)

        If ObjectType = 2 Then
            strHead = tmpHead & "LS" & Format(Now(), "yyMM")
        Else

            strHead = tmpHead & "KH" & Format(Now(), "yyMM")
        End If


        lHeadLen = Len(strHead)
        strIndexName = G_objService.SB_GetNextIndex("CRMBase", "CRMBaseNo", "substring(CRMBaseNo,1," & lHeadLen & ")='" & strHead & "'" _
             & "and len(CRMBaseNo)=" & lHeadLen + 4, "0001")
        ' A result longer than four characters is taken as the complete number. A shorter one is
        ' appended to the head.
        If strIndexName.Length > 4 Then
            strHead = strIndexName
        Else
            strHead = strHead & strIndexName
        End If
        Return strHead
    End Function

End Class
