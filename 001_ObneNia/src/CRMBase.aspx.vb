' Edits one CRM base record in a web page. On first load it reads the record named by the MainKey
' query value, or fills defaults for a new one. It then copies the record into the form controls
' and checks edit permission. On save, an existing record is reloaded; a new one is rejected if
' its Chinese name is already used by a valid record. The form is then copied back, the last
' editor and time are stamped, a number is made if empty, and the record is written. A check
' button looks up the same name and redirects to the match.
Imports WelraVio.CustomControls
Imports System.Data
Imports SelveLio

Public Class CRMBaseRec : Inherits WelraVio.SysPageBase

    ''CRMBase业务对象
    Dim oCRMBase As CRMBaseBusiness = New CRMBaseBusiness

    'CRMBase主键值
    Public strCRMBaseNo As String

    ''' <summary>
    ''' Object type from the ObjectType query value; used only as the default for a new record.
    ''' </summary>
    Private lObjectType As Integer

    Public ltype As Integer = 0

    Public Sub New()
        ' Load is wired here rather than by a Handles clause, so Page_Load runs on every request,
        ' postbacks included, before the button click handlers fire.
        AddHandler MyBase.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The service must be set on the business object before LoadFromDB or any other call, and
        ' the click handlers rely on this having run.
        oCRMBase.SetService(G_objService)
        ' Read on every request, so the save handler also sees it; an empty value means a new
        ' record.
        strCRMBaseNo = G_objService.SB_MyTrim(Request("MainKey"))
        lObjectType = G_objService.SB_MyVal(Request("ObjectType"))
        If Not IsPostBack Then
            If strCRMBaseNo.Length > 0 Then
                ' If loading fails, the form is left empty and only the error message is set.
                If oCRMBase.LoadFromDB(strCRMBaseNo) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oCRMBase.ErrorMessage
            Else
                ' New-record defaults: valid flag 1, the type from the query, and the maker from
                ' LG_GetParaStr(101) with the current time.
                oCRMBase.ValidFlag = 1
                oCRMBase.ObjectType = lObjectType
                oCRMBase.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oCRMBase.MakingPersonDate = Now
                ShowFrObj()
            End If
            ' Runs only on first load, after the object is filled, because the check is given that
            ' object.
            PrvCheck()
        End If
    End Sub

    '保存:新增时检查客户名称并生成编号
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' For an existing key, reload first so stored values are in place before the form
        ' overwrites them. For a new record, the name check sets its own error message.
        If strCRMBaseNo.Length > 0 Then
            If Not oCRMBase.LoadFromDB(strCRMBaseNo) Then
                m_strErrorMsg = "Save Data But Load Error!" & oCRMBase.ErrorMessage
                Exit Sub
            End If
        ElseIf Not CheckCRMBaseNameC() Then
            Exit Sub
        End If
        SaveToObj()
        ' Set after SaveToObj, so these values replace whatever the form held for the last editor
        ' and date.
        oCRMBase.LastPersonNo = G_objService.LG_GetParaStr(101)
        oCRMBase.LastDate = Now
        ' A number is generated only when the number box is empty, from the ObjectType chosen on
        ' the form.
        If oCRMBase.CRMBaseNo.Length = 0 Then oCRMBase.CRMBaseNo = oCRMBase.makeCRMBaseNo(oCRMBase.ObjectType)
        If oCRMBase.SaveToDB() Then
            ' After a new record is saved, PageAfterSaveInit is given its new number; saving an
            ' existing record skips this call.
            If strCRMBaseNo.Length = 0 Then PageAfterSaveInit(oCRMBase.CRMBaseNo)
        Else
            m_strErrorMsg = "Save Data Error!" & oCRMBase.ErrorMessage
        End If
    End Sub

    '显示某一个业务对象信息
    Private Sub ShowFrObj()
        ' Every property shown here has a matching assignment in SaveToObj; keep the two lists in
        ' step, since save writes each listed control back over the object.
        txtCRMBaseNo.Value = oCRMBase.CRMBaseNo
        txtRemberCode.Value = oCRMBase.RemberCode
        ctValidFlag.Value = oCRMBase.ValidFlag
        txtCRMBaseAltek.Value = oCRMBase.CRMBaseAltek
        ctDiscussStagFlag.Value = oCRMBase.DiscussStagFlag
        txtCRMBaseNameC.Value = oCRMBase.CRMBaseNameC
        ctCRMBaseBelongFlag.Value = oCRMBase.CRMBaseBelongFlag
        ctCRMBaseSourceFlag.Value = oCRMBase.CRMBaseSourceFlag
        ctCRMBaseLevelFlag.Value = oCRMBase.CRMBaseLevelFlag
        chkCRMBaseClassFlag.Value = oCRMBase.CRMBaseClassFlag
        txtCRMBaseNameE.Value = oCRMBase.CRMBaseNameE
        mtMakingPersonNo.Value = oCRMBase.MakingPersonNo
        dtMakingPersonDate.Value = oCRMBase.MakingPersonDate
        mtLastPersonNo.Value = oCRMBase.LastPersonNo
        dtLastDate.Value = oCRMBase.LastDate
        txtCRMBaseWebURL.Value = oCRMBase.CRMBaseWebURL
        mtSalesAffiliatedNo.Value = oCRMBase.SalesAffiliatedNo
        mtSalesSessionNo.Value = oCRMBase.SalesSessionNo
        mtSalesNo.Value = oCRMBase.SalesNo
        ctApprovalFlag.Value = oCRMBase.ApprovalFlag
        dtApprovalDate.Value = oCRMBase.ApprovalDate
        mtApprovalPersonNo.Value = oCRMBase.ApprovalPersonNo
        mtObjectNo.Value = oCRMBase.ObjectNo
        ctCRMBaseType.Value = oCRMBase.CRMBaseType
        txtCRMBaseNote.Value = oCRMBase.CRMBaseNote
        txtEnterpriseScale.Value = oCRMBase.EnterpriseScale
        chkCustomerFocus.Value = oCRMBase.CustomerFocus
        chkObjectVariable.Value = oCRMBase.ObjectVariable
        txtUnifiedsocialCode.Value = oCRMBase.UnifiedsocialCode
        txtRegisteredCapital.Value = oCRMBase.RegisteredCapital
        ctObjectType.Value = oCRMBase.ObjectType
        txtStandarCode.Value = oCRMBase.StandarCode
        chkCRMBaseModule.Value = oCRMBase.CRMBaseModule
        ctReviewFlag.Value = oCRMBase.ReviewFlag
        dtReviewDate.Value = oCRMBase.ReviewDate
        mtReviewPersonNo.Value = oCRMBase.ReviewPersonNo
        txtReviewnote.Value = oCRMBase.Reviewnote
        txtTaxCode.Value = oCRMBase.TaxCode
        txtEMail3.Value = oCRMBase.EMail3
        txtRMBBankCode.Value = oCRMBase.RMBBankCode
        txtRMBBankName.Value = oCRMBase.RMBBankName
    End Sub
    '保存界面到业务对象
    Private Sub SaveToObj()
        ' Copies every control, including the number and maker fields, over the object; the save
        ' handler then overrides the last editor and date.
        oCRMBase.CRMBaseNo = txtCRMBaseNo.Value
        oCRMBase.RemberCode = txtRemberCode.Value
        oCRMBase.ValidFlag = ctValidFlag.Value
        oCRMBase.CRMBaseAltek = txtCRMBaseAltek.Value
        oCRMBase.DiscussStagFlag = ctDiscussStagFlag.Value
        oCRMBase.CRMBaseNameC = txtCRMBaseNameC.Value
        oCRMBase.CRMBaseBelongFlag = ctCRMBaseBelongFlag.Value
        oCRMBase.CRMBaseSourceFlag = ctCRMBaseSourceFlag.Value
        oCRMBase.CRMBaseLevelFlag = ctCRMBaseLevelFlag.Value
        oCRMBase.CRMBaseClassFlag = chkCRMBaseClassFlag.Value
        oCRMBase.CRMBaseNameE = txtCRMBaseNameE.Value
        oCRMBase.MakingPersonNo = mtMakingPersonNo.Value
        oCRMBase.MakingPersonDate = dtMakingPersonDate.Value
        oCRMBase.LastPersonNo = mtLastPersonNo.Value
        oCRMBase.LastDate = dtLastDate.Value
        oCRMBase.CRMBaseWebURL = txtCRMBaseWebURL.Value
        oCRMBase.SalesAffiliatedNo = mtSalesAffiliatedNo.Value
        oCRMBase.SalesSessionNo = mtSalesSessionNo.Value
        oCRMBase.SalesNo = mtSalesNo.Value
        oCRMBase.ApprovalFlag = ctApprovalFlag.Value
        oCRMBase.ApprovalDate = dtApprovalDate.Value
        oCRMBase.ApprovalPersonNo = mtApprovalPersonNo.Value
        oCRMBase.ObjectNo = mtObjectNo.Value
        oCRMBase.CRMBaseType = ctCRMBaseType.Value
        oCRMBase.CRMBaseNote = txtCRMBaseNote.Value
        oCRMBase.EnterpriseScale = txtEnterpriseScale.Value
        oCRMBase.CustomerFocus = chkCustomerFocus.Value
        oCRMBase.UnifiedsocialCode = txtUnifiedsocialCode.Value
        oCRMBase.RegisteredCapital = txtRegisteredCapital.Value
        oCRMBase.ObjectType = ctObjectType.Value
        oCRMBase.StandarCode = txtStandarCode.Value
        oCRMBase.CRMBaseModule = chkCRMBaseModule.Value
        oCRMBase.ObjectVariable = chkObjectVariable.Value
        oCRMBase.ReviewFlag = ctReviewFlag.Value
        oCRMBase.ReviewDate = dtReviewDate.Value
        oCRMBase.ReviewPersonNo = mtReviewPersonNo.Value
        oCRMBase.Reviewnote = txtReviewnote.Value
        oCRMBase.TaxCode = txtTaxCode.Value
        oCRMBase.EMail3 = txtEMail3.Value
        oCRMBase.RMBBankCode = txtRMBBankCode.Value
        oCRMBase.RMBBankName = txtRMBBankName.Value
    End Sub
    '权限控制
    Private Sub PrvCheck()
        ' The loaded object is passed so the permission check can judge it against the edit right.
        PageChkPrvObject(enumPrvBranchCRM.PrvEditCRM, oCRMBase)
    End Sub

    Private Function CheckCRMBaseNameC() As Boolean
        Dim strSql As String = ""
        Dim oResultTable As DataTable = Nothing

        '判断客户名称是否已存在
        strSql = "Select CRMBaseNo From CRMBase Where ValidFlag=1 And CRMBaseNameC='" & Replace(txtCRMBaseNameC.Value, "'", "''") & "'"
        oResultTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        ' Any matching row blocks the insert, whatever its number.
        If oResultTable.Rows.Count > 0 Then
            m_strErrorMsg = "已存在该客户信息，请核实数据在添加！"
            Return False
        End If

        Return True

    End Function

    Private Sub Btncheck_ServerClick(sender As Object, e As EventArgs) Handles Btncheck.ServerClick
        Dim strSql As String = ""
        Dim oResultTable As DataTable = Nothing

        '判断客户名称是否已存在
        strSql = "Select CRMBaseNo From CRMBase Where ValidFlag=1 And CRMBaseNameC='" & Replace(txtCRMBaseNameC.Value, "'", "''") & "'"
        oResultTable = G_objService.DB_ExecSelectSQLTable(strSql, False)
        If oResultTable.Rows.Count > 0 Then
            ' On a match, the page reloads at its own path with MatchIndex=-1 and the first
            ' matching number as MainKey. With no match, nothing is written and the page stays as
            ' it is.
            Response.Write("<script>window.location.href='" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(System.UriPartial.Path).ToString) & "?MatchIndex=-1&MainKey=" & G_objService.SB_MyTrim(oResultTable.Rows(0).Item("CRMBaseNo")) & "';</script>")
            Exit Sub
        End If

    End Sub
End Class
