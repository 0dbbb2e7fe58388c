Imports CalvoBex.SysConst
Imports CalvoBex

''' <summary>
''' Serves one customer project record. Page_Load runs on every request: it reads the MainKey and
''' CRMBaseNo request values, and on first display it either loads the record or seeds a new one,
''' then ShowFrObj copies it into the controls. On save, SaveToObj copies the controls back into
''' oCRMProObject. An existing record is reloaded from the database before that copy, while a new
''' record gets a generated number. The confirm button sets the record's confirm fields through SQL
''' and mails a notice.
''' </summary>
Public Class CRMProObjectRec : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Built fresh on each request and never kept across postbacks, so the click handlers rely on
    ''' Page_Load having attached the service and read the keys first.
    ''' </summary>
    Dim oCRMProObject As New SelveLio.CRMProObject
    Dim strCRMProObjectNo, strCRMBaseNo As String

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The service must be attached before LoadFromDB or SaveToDB are called.
        oCRMProObject.SetService(G_objService)
        strCRMProObjectNo = G_objService.SB_MyTrim(Request("MainKey"))
        strCRMBaseNo = G_objService.SB_MyTrim(Request("CRMBaseNo"))
        ' This is applied on every request, so a new record opened with a CRMBaseNo starts with
        ' that customer. On save, SaveToObj replaces it with the mtCRMBaseNo value.
        If strCRMBaseNo.Length > 0 Then oCRMProObject.CRMBaseNo = strCRMBaseNo
        If Not IsPostBack Then
            If strCRMProObjectNo.Length > 0 Then
                '进行系统初始化
                If oCRMProObject.LoadFromDB(strCRMProObjectNo) Then
                    ' These last-change stamps are shown in the form, so SaveToObj writes them
                    ' back when the record is saved.
                    oCRMProObject.LastDate = Now()
                    oCRMProObject.lastpersonNo = G_objService.LG_GetParaStr(para.loginP)
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMProObject.ErrorMessage
                    Response.Write(oCRMProObject.ErrorMessage)
                    ' Leaving here also skips the tab setup, the button captions and PrvCheck.
                    Exit Sub
                End If
            Else
                ' These defaults apply only to a new record: creation time, creator and a valid
                ' flag of 1.
                oCRMProObject.Makingdate = Now()
                oCRMProObject.MakingPersonNo = G_objService.LG_GetParaStr(para.loginP)
                oCRMProObject.ValidFlag = 1
                ShowFrObj()
            End If
        Else
            '自动处理CheckList
        End If
        ' The tab control gets the record key, which stays empty for an unsaved record.
        CtlTabExt1.FormPageIndex = 4001
        CtlTabExt1.TabPara(0) = strCRMProObjectNo
        ' 按钮   增加 弹出提示
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 7002
        ' The permission check runs last, after oCRMProObject holds any loaded data.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If strCRMProObjectNo.Length > 0 Then
            '进行系统初始化
            If oCRMProObject.LoadFromDB(strCRMProObjectNo) Then
                SaveToObj()
                If oCRMProObject.SaveToDB() Then
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.SOS_DBLoaded
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMProObject.ObjStatus) & "Save Data Error!" & oCRMProObject.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMProObject.ErrorMessage & "Key=" & strCRMProObjectNo
            End If
        Else
            ' The number is assigned after SaveToObj, because SaveToObj copies the project number
            ' text box into CRMProObjectNo.
            SaveToObj()
            oCRMProObject.CRMProObjectNo = G_objService.FL_GenerateFlowNo(1404)
            If oCRMProObject.SaveToDB() Then
                PageAfterSaveInit(oCRMProObject.CRMProObjectNo)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMProObject.ErrorMessage
            End If
        End If
    End Sub

    Private Sub BtnProCon_ServerClick(sender As Object, e As EventArgs) Handles BtnProCon.ServerClick
        ' Single quotes are doubled so that each value stays inside its SQL string literal. The
        ' update runs before the mail lookups, so the confirmation is stored even when no mail is
        ' sent.
        If Not oCRMProObject.LoadFromDB(strCRMProObjectNo) Then
            m_strErrorMsg = "Load Data Error!" & oCRMProObject.ErrorMessage
            Exit Sub
        End If
        G_objService.DB_ExecUpdateSQL("Update CRMProObject Set ConfirmFlag=1,ConfirmDate=GETDATE(),ConfirmPersonNo='" & Replace(G_objService.LG_GetParaStr(para.loginP), "'", "''") & "' where CRMProObject.CRMProObjectNo='" & Replace(oCRMProObject.CRMProObjectNo, "'", "''") & "'")

        Dim mailBase As SelveLio.CRMBaseBusiness = New SelveLio.CRMBaseBusiness
        mailBase.SetService(G_objService)

        Dim strSQL As String = ""
        Dim dtMail As DataTable = Nothing
        strSQL = "Select EMail From MTEmployee where EmployeeNo='MARKETING'"
        dtMail = G_objService.DB_ExecSelectSQLTable(strSQL)
        ' Only the first matching row is used, both here and for the customer name.
        If dtMail.Rows.Count > 0 Then
            Dim strSQLB As String = ""
            Dim dtBaseName As DataTable = Nothing
            strSQLB = "Select CRMBase.CRMBaseNameC from CRMBase where CRMBase.CRMBaseNo='" & Replace(oCRMProObject.CRMBaseNo, "'", "''") & "'"
            dtBaseName = G_objService.DB_ExecSelectSQLTable(strSQLB)
            If dtBaseName.Rows.Count > 0 Then
                ' The mail body joins the customer name, the project name and the confirming
                ' employee's name, taken from the login parameter.
                mailBase.sendMail("smtp.263.net", "service@mailer.example", "<SMTP_PASSWORD>", "", "service@mailer.example", G_objService.SB_MyTrim(dtMail.Rows(0)("EMail")), "【melmevel】客户项目确认事项", G_objService.SB_MyTrim(dtBaseName.Rows(0)("CRMBaseNameC")) & "客户下，" & oCRMProObject.CRMProObjectName & "项目由 " & G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_Employee, G_objService.LG_GetParaStr(para.loginP)) & " 确认，请及时上系统查看", "")
                ' Every outcome, success included, is reported through m_strErrorMsg.
                m_strErrorMsg = "推送邮件成功！！"
            Else
                m_strErrorMsg = "未查询到项目对应的客户信息！！"
            End If
        Else
            m_strErrorMsg = "未查询到制单人信息！！"
        End If
    End Sub
    '显示数据对象
    Private Sub ShowFrObj()
        ' The field list here must mirror SaveToObj, so that every value shown is also saved back.
        txtCRMProObjectNo.Value = oCRMProObject.CRMProObjectNo
        txtCRMProObjectName.Value = oCRMProObject.CRMProObjectName
        ctDiscussStagFlag.Value = oCRMProObject.DiscussStagFlag
        mtCRMBaseNo.Value = oCRMProObject.CRMBaseNo
        chkCRMProObjectType.Value = oCRMProObject.CRMProObjectType
        mtResponsiblePerNo.Value = oCRMProObject.ResponsiblePerNo
        txtBillingInformation.Value = oCRMProObject.BillingInformation
        txtCRMProObjectNote.Value = oCRMProObject.CRMProObjectNote
        mtMakingPersonNo.Value = oCRMProObject.MakingPersonNo
        dtMakingdate.Value = oCRMProObject.Makingdate
        mtlastpersonNo.Value = oCRMProObject.lastpersonNo
        dtLastDate.Value = oCRMProObject.LastDate
        txtRemberCode.Value = oCRMProObject.RemberCode
        txtProtocolNote.Value = oCRMProObject.ProtocolNote
        mtProfitPersonNo.Value = oCRMProObject.ProfitPersonNo
        ctValidFlag.Value = oCRMProObject.ValidFlag
    End Sub

    Private Sub SaveToObj()
        ' CRMProObjectNo comes from the text box, so a new record needs its number assigned
        ' afterwards.
        oCRMProObject.CRMProObjectNo = txtCRMProObjectNo.Value
        oCRMProObject.CRMProObjectName = txtCRMProObjectName.Value
        oCRMProObject.DiscussStagFlag = ctDiscussStagFlag.Value
        oCRMProObject.CRMBaseNo = mtCRMBaseNo.Value
        oCRMProObject.CRMProObjectType = chkCRMProObjectType.Value
        oCRMProObject.ResponsiblePerNo = mtResponsiblePerNo.Value
        oCRMProObject.BillingInformation = txtBillingInformation.Value
        oCRMProObject.CRMProObjectNote = txtCRMProObjectNote.Value
        oCRMProObject.MakingPersonNo = mtMakingPersonNo.Value
        oCRMProObject.Makingdate = dtMakingdate.Value
        oCRMProObject.lastpersonNo = mtlastpersonNo.Value
        oCRMProObject.LastDate = dtLastDate.Value
        oCRMProObject.RemberCode = txtRemberCode.Value
        oCRMProObject.ProtocolNote = txtProtocolNote.Value
        oCRMProObject.ProfitPersonNo = mtProfitPersonNo.Value
        oCRMProObject.ValidFlag = ctValidFlag.Value
    End Sub
    '权限管理
    Private Sub PrvCheck()
        ' Index 0 and the current object are passed to the base page's permission routine.
        PageChkPrvObject(0, oCRMProObject)
    End Sub
End Class
