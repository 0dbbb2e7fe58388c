Imports CalvoBex
Imports WelraVio
Imports SelveLio

''' <summary>
''' Records a customer agreement; the Save button checks dates, inserts or updates the agreement
''' through oCRMAgreement, then syncs the customer's contact person.
''' </summary>
Public Class CRMAgreementRec : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' One agreement object per page instance, shared by the save, the form-copy methods and the
    ''' permission check.
    ''' </summary>
    Dim oCRMAgreement As New CRMAgreement
    ''' <summary>
    ''' When strCRMAgreementNo is non-empty, saving updates that agreement; when it is empty, saving
    ''' creates and numbers a new one.
    ''' </summary>
    Public strCRMProObjectNo, strCRMAgreementNo As String
    Private strCRMBaseNo As String

    Public strMyNewIndex As String = ""
    Public strMyAgreementIndex As String = ""
    Public strMyAgreementIndexNew As String = ""

    ''' <summary>
    ''' Attaches Page_Load to the Load event here, not through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oCRMAgreement.SetService(G_objService)
        strCRMAgreementNo = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strCRMAgreementNo.Length > 0 Then
                If oCRMAgreement.LoadFromDB(strCRMAgreementNo) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oCRMAgreement.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' The range check runs only when both dates are later than 1900-01-01. Otherwise it is
        ' skipped. This also keeps ToFileTime from failing on dates before 1601.
        If dtDeadlineEndDate.Value > CDate("1900-01-01") And dtDeadlineDate.Value > CDate("1900-01-01") Then
            ' ToFileTime turns both dates into ticks on the same scale. An end date one day before
            ' the start gives a negative difference and is rejected, while equal dates pass.
            If (CDate(dtDeadlineEndDate.Value).ToFileTime() - CDate(dtDeadlineDate.Value).ToFileTime()) < 0 Then
                m_strErrorMsg = "协议截至日期不能小于协议开始日期"
                Exit Sub
            End If
        End If

        If strCRMAgreementNo.Length > 0 Then
            ' Loads the stored record before SaveToObj overwrites the form-bound fields, so a key
            ' that no longer loads stops the save with an error.
            If oCRMAgreement.LoadFromDB(strCRMAgreementNo) = True Then
                Dim strSq As String = ""
                Dim dtBreakPoint As DataTable = Nothing

                SaveToObj()
                ' The contact is synced only after a successful save, and ViewState is then marked
                ' with the after-save status.
                If oCRMAgreement.SaveToDB = True Then
                    MakeCRMContact()
                    ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.CodeAfterSave
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMAgreement.ObjStatus) & "Save Data Error!" & oCRMAgreement.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMAgreement.ErrorMessage & "Key=" & strCRMAgreementNo
            End If
        Else
            ' SaveToObj runs first, so the number copied from txtCRMAgreementNo is replaced at
            ' once by the code built from the name type and agreement type.
            SaveToObj()
            oCRMAgreement.CRMAgreementNo = oCRMAgreement.makeQuotedPriceCode(ctAgreementNameType.Value, (ctCRMAgreementType.Value))
            ' Single quotes are doubled so the generated number cannot break the SQL literal.
            Dim strsq As String = "select  * from  CRMAgreement where CRMAgreementNo='" & Replace(oCRMAgreement.CRMAgreementNo, "'", "''") & "'"
            Dim Encode As DataTable = G_objService.DB_ExecSelectSQLTable(strsq, False)
            ' A Nothing result skips the duplicate check and goes on to save. Any matching row
            ' stops the save before anything is written.
            If Encode IsNot Nothing Then
                If Encode.Rows.Count > 0 Then
                    m_strErrorMsg = "协议编号已存在，请检查"
                    Exit Sub
                End If
            End If

            If oCRMAgreement.SaveToDB = True Then
                MakeCRMContact()
                ' Re-initialises the page with the newly generated agreement number.
                PageAfterSaveInit(oCRMAgreement.CRMAgreementNo, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMAgreement.ErrorMessage
            End If

        End If

    End Sub
    ''' <summary>
    ''' Copies every agreement property into its form control, mirroring SaveToObj. A new field must
    ''' be added to both methods or it will not round-trip.
    ''' </summary>
    Private Sub ShowFrObj()
        ctAgreementNameType.Value = oCRMAgreement.AgreementNameType
        txtCRMAgreementNo.Value = oCRMAgreement.CRMAgreementNo
        txtCRMOriginalAgreementNo.Value = oCRMAgreement.CRMOriginalAgreementNo
        mtAgreementTitle.Value = oCRMAgreement.AgreementTitle
        ctCRMAgreementType.Value = oCRMAgreement.CRMAgreementType
        dtDeadlineDate.Value = oCRMAgreement.DeadlineDate
        dtDeadlineEndDate.Value = oCRMAgreement.DeadlineEndDate
        txtCRMAgreementName.Value = oCRMAgreement.CRMAgreementName
        mtCRMBaseNo.Value = oCRMAgreement.CRMBaseNo
        txtUnifiedsocialCode.Value = oCRMAgreement.UnifiedsocialCode
        mtCRMProObjectNo.Value = oCRMAgreement.CRMProObjectNo
        txtContactor.Value = oCRMAgreement.Contactor
        txtTel.Value = oCRMAgreement.Tel
        txtMail.Value = oCRMAgreement.Mail
        txtAddress.Value = oCRMAgreement.Address
        txtIntroductory.Value = oCRMAgreement.Introductory
        ctPaymentMethod.Value = oCRMAgreement.PaymentMethod
        ctRates.Value = oCRMAgreement.Rates
        txtAnticipatedProfit.Value = oCRMAgreement.AnticipatedProfit
        txtApecialRequirements.Value = oCRMAgreement.ApecialRequirements
        ctAgreementRange.Value = oCRMAgreement.AgreementRange
        mtSessionNo.Value = oCRMAgreement.SessionNo
        mtSalesAffiliatedNo.Value = oCRMAgreement.SalesAffiliatedNo
        mtMakingPersonNo.Value = oCRMAgreement.MakingPersonNo
        dtMakingDate.Value = oCRMAgreement.MakingDate
        mtLastpersonNo.Value = oCRMAgreement.LastpersonNo
        dtLastDate.Value = oCRMAgreement.LastDate
        txtAgreementIndexNew.Value = oCRMAgreement.AgreementIndexNew
        txtAgreementIndex.Value = oCRMAgreement.AgreementIndex
        mtCustomerPersonNo.Value = oCRMAgreement.CustomerPersonNo
        dtDelayDate.Value = oCRMAgreement.DelayDate
        txtCustomerContractNo.Value = oCRMAgreement.CustomerContractNo
        ctContractStates.Value = oCRMAgreement.ContractStates
        mtCompanyNo.Value = oCRMAgreement.CompanyNo
        ctAgreementCategory.Value = oCRMAgreement.AgreementCategory

    End Sub

    ''' <summary>
    ''' Copies form controls into oCRMAgreement, including CRMAgreementNo from the textbox. In the
    ''' new-agreement path that number is overwritten afterwards.
    ''' </summary>
    Private Sub SaveToObj()
        oCRMAgreement.CRMAgreementNo = txtCRMAgreementNo.Value
        oCRMAgreement.CRMOriginalAgreementNo = txtCRMOriginalAgreementNo.Value
        oCRMAgreement.AgreementTitle = mtAgreementTitle.Value
        oCRMAgreement.CRMAgreementType = ctCRMAgreementType.Value
        oCRMAgreement.DeadlineDate = dtDeadlineDate.Value
        oCRMAgreement.DeadlineEndDate = dtDeadlineEndDate.Value
        oCRMAgreement.CRMAgreementName = txtCRMAgreementName.Value
        oCRMAgreement.CRMBaseNo = mtCRMBaseNo.Value
        oCRMAgreement.UnifiedsocialCode = txtUnifiedsocialCode.Value
        oCRMAgreement.CRMProObjectNo = mtCRMProObjectNo.Value
        oCRMAgreement.Contactor = txtContactor.Value
        oCRMAgreement.Tel = txtTel.Value
        oCRMAgreement.Mail = txtMail.Value
        oCRMAgreement.Address = txtAddress.Value
        oCRMAgreement.Introductory = txtIntroductory.Value
        oCRMAgreement.PaymentMethod = ctPaymentMethod.Value
        oCRMAgreement.Rates = ctRates.Value
        oCRMAgreement.AnticipatedProfit = txtAnticipatedProfit.Value
        oCRMAgreement.ApecialRequirements = txtApecialRequirements.Value
        oCRMAgreement.AgreementRange = ctAgreementRange.Value
        oCRMAgreement.SessionNo = mtSessionNo.Value
        oCRMAgreement.SalesAffiliatedNo = mtSalesAffiliatedNo.Value
        oCRMAgreement.MakingPersonNo = mtMakingPersonNo.Value
        oCRMAgreement.MakingDate = dtMakingDate.Value
        oCRMAgreement.LastpersonNo = mtLastpersonNo.Value
        oCRMAgreement.LastDate = dtLastDate.Value
        oCRMAgreement.AgreementIndexNew = txtAgreementIndexNew.Value
        oCRMAgreement.AgreementIndex = txtAgreementIndex.Value
        oCRMAgreement.CustomerPersonNo = mtCustomerPersonNo.Value
        oCRMAgreement.DelayDate = dtDelayDate.Value
        oCRMAgreement.AgreementNameType = ctAgreementNameType.Value
        oCRMAgreement.CustomerContractNo = txtCustomerContractNo.Value
        oCRMAgreement.ContractStates = ctContractStates.Value
        oCRMAgreement.CompanyNo = mtCompanyNo.Value
        oCRMAgreement.AgreementCategory = ctAgreementCategory.Value

    End Sub
    Private Sub PrvCheck()
        ' Passes the current agreement to the base page's permission check, using the rule that
        ' raises an error.
        PageChkPrvObject(SysConst.ChkPrvObjectRuleCodes.RaiseErr, oCRMAgreement)
    End Sub
    ''' <summary>
    ''' Reads mtCRMBaseNo, txtTel, txtContactor and txtMail straight from the form rather than from
    ''' the saved agreement.
    ''' </summary>
    Private Sub MakeCRMContact()
        Dim strSq As String = ""
        Dim dtBreakPoint As DataTable = Nothing

        Dim oCRMContact As New SelveLio.CRMContact
        oCRMContact.SetService(G_objService)
        ' Without a customer base number, no contact is touched.
        If mtCRMBaseNo.Value.Length > 0 Then
            ' A contact matches on the same customer base number and the same mobile number. An
            ' empty phone field therefore matches contacts whose Mobile is empty.
            strSq = "Select CRMContactNo From CRMContact Where CRMBaseNo='" & Replace(mtCRMBaseNo.Value, "'", "''") & "' And Mobile='" & Replace(txtTel.Value, "'", "''") & "'"
            dtBreakPoint = G_objService.DB_ExecSelectSQLTable(strSq, False)
            If dtBreakPoint Is Nothing Then Exit Sub
            ' Only the first matching contact is updated, even if several rows share that customer
            ' and mobile.
            If dtBreakPoint.Rows.Count > 0 Then
                G_objService.DB_ExecUpdateSQL("Update CRMContact Set Mobile='" & Replace(txtTel.Value, "'", "''") & "',ContactsNameC='" & Replace(txtContactor.Value, "'", "''") & "',Email='" & Replace(txtMail.Value, "'", "''") & "' Where CRMContactNo='" & dtBreakPoint.Rows(0)("CRMContactNo") & "'", False)
            Else
                ' The shared CRMContact object is reset before filling, and ValidFlag is set to 1
                ' on the new record.
                oCRMContact.ClearData(False)
                oCRMContact.ValidFlag = 1
                ' The new contact key comes from the service's flow-number generator.
                oCRMContact.CRMContactNo = G_objService.FL_GenerateFlowNo(1402, "")
                oCRMContact.Mobile = txtTel.Value
                oCRMContact.ContactsNameC = txtContactor.Value
                oCRMContact.Email = txtMail.Value
                oCRMContact.CRMBaseNo = mtCRMBaseNo.Value
                oCRMContact.SaveToDB()
            End If
        End If
    End Sub

End Class
