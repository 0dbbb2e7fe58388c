Imports CalvoBex.Base
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Partial Public Class CRMAgreementRecBC
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' The one agreement object the page works on: SaveToObj copies the form controls into it,
    ''' ShowFrObj copies it back out, the edit save reloads it from the database, and PrvCheck
    ''' passes it to the permission check.
    ''' </summary>
    Private oCRMAgreement As New SelveLio.CRMAgreement
    Dim strCRMBaseNo As String
    Public strCRMProObjectNo As String
    Public strCRMAgreementNo As String
    Public strMyNewIndex As String = ""
    Public strMyAgreementIndex As String = ""
    Public strMyAgreementIndexNew As String = ""
    ''' <summary>
    ''' BtnSave_ServerClick branches on this key: an empty key takes the new-agreement path with its
    ''' duplicate-number check, and a non-empty key reloads and updates the agreement stored under
    ''' that key.
    ''' </summary>
    Public strMainKey As String = ""

    Public Sub New()
        ' Page_Load is attached to the Load event here, in the constructor, so it runs on every
        ' request to the page.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oCRMAgreement.SetService(G_objService)
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        If Not IsPostBack Then
            If strMainKey.Length > 0 Then
                If oCRMAgreement.LoadFromDB(strMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oCRMAgreement.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' The date order is checked only when both dates are later than 1900-01-01, so a blank or
        ' unset date skips the check and the save goes ahead.
        If dtDeadlineEndDate.Value > CDate("1900-01-01") And dtDeadlineDate.Value > CDate("1900-01-01") Then
            ' A negative difference in file times means the end date is before the start date. For
            ' example, a start on the 10th and an end on the 5th gives a negative value, so the
            ' error is set and nothing is saved. Equal dates give zero and are allowed.
            If (dtDeadlineEndDate.Value.ToFileTime - dtDeadlineDate.Value.ToFileTime < 0) Then
                m_strErrorMsg = "协议截至日期不能小于协议开始日期"

                Exit Sub
            End If
        End If
        If strMainKey.Length > 0 Then


            ' The stored record is loaded before SaveToObj lays the form values over it. If the
            ' load fails, nothing is saved and the error message includes the key.
            If oCRMAgreement.LoadFromDB(strMainKey) Then
                Dim strSQL As String = ""
                Dim oTable As DataTable = Nothing
                SaveToObj()

                If oCRMAgreement.SaveToDB() Then

                    MakeCRMContact()
                    ' After a successful update the view state is marked as Update for the
                    ' requests that follow.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Update
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMAgreement.ObjStatus) & "Save Data Error!" & oCRMAgreement.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMAgreement.ErrorMessage & "Key=" & strMainKey
            End If

        Else

            ' SaveToObj has to run before the duplicate query, because the query reads the
            ' agreement number from the object and not from the text box.
            SaveToObj()
            ' Single quotes in the number are doubled so that the value stays inside the SQL
            ' string literal.
            Dim seSQL As String = "select  * from  CRMAgreement where CRMAgreementNo='" & Replace(oCRMAgreement.CRMAgreementNo, "'", "''") & "'"
            Dim oDataTable As DataTable = G_objService.DB_ExecSelectSQLTable(seSQL, False)
            ' A Nothing result is treated as "no match", so the save goes on without the duplicate
            ' check having found anything.
            If oDataTable IsNot Nothing Then
                If oDataTable.Rows.Count > 0 Then
                    m_strErrorMsg = "协议编号已存在，请检查"
                    Exit Sub
                End If
            End If


            ' The contact is written only after the agreement itself has saved, so a failed save
            ' leaves the contacts unchanged.
            If oCRMAgreement.SaveToDB() Then
                MakeCRMContact()
                PageAfterSaveInit(oCRMAgreement.CRMAgreementNo, "", 0)

            Else
                m_strErrorMsg = "Save Data Error!" & oCRMAgreement.ErrorMessage
            End If
        End If
    End Sub
    '显示对象数据
    Private Sub ShowFrObj()
        ' ShowFrObj does the reverse of SaveToObj. Any field added to one of them must also be
        ' added to the other, or that field will not survive an edit.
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
        ' ContractStates and AgreementCategory are kept as strings on the object, but the controls
        ' hold integers. CInt throws if the stored value is not numeric.
        ctContractStates.Value = CInt(oCRMAgreement.ContractStates)
        mtCompanyNo.Value = oCRMAgreement.CompanyNo
        ctAgreementCategory.Value = CInt(oCRMAgreement.AgreementCategory)
    End Sub
    '保存到对象，准备保存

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
        oCRMAgreement.AgreementNameType = ctAgreementNameType.Value
        oCRMAgreement.CustomerContractNo = txtCustomerContractNo.Value
        ' CStr turns the integer control value back into the string form the object keeps, the
        ' reverse of the CInt calls in ShowFrObj.
        oCRMAgreement.ContractStates = CStr(ctContractStates.Value)
        oCRMAgreement.CompanyNo = mtCompanyNo.Value
        oCRMAgreement.AgreementCategory = CStr(ctAgreementCategory.Value)
    End Sub

    '检查权限
    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMAgreement)
    End Sub
    'Add a contact
    Private Sub MakeCRMContact()
        Dim sSQL As String = ""
        Dim oTable As DataTable = Nothing
        Dim oCRMContact As New SelveLio.CRMContact
        oCRMContact.SetService(G_objService)
        ' Without a customer base number no contact is looked up or created.
        If mtCRMBaseNo.Value.Length > 0 Then
            ' A contact is matched by customer and phone number. If the phone on the agreement
            ' changes, no row matches, so a new contact is created and the old one is left as it
            ' was.
            sSQL = "Select CRMContactNo From CRMContact Where CRMBaseNo='" & Replace(mtCRMBaseNo.Value, "'", "''") & "' And Mobile='" & Replace(txtTel.Value, "'", "''") & "'"
            oTable = G_objService.DB_ExecSelectSQLTable(sSQL, False)
            ' When several contacts match, only the first row returned is updated, with the
            ' agreement's name and e-mail.
            If oTable.Rows.Count > 0 Then

                G_objService.DB_ExecUpdateSQL("Update CRMContact Set Mobile='" & Replace(txtTel.Value, "'", "''") & "',ContactsNameC='" & Replace(txtContactor.Value, "'", "''") & "',Email='" & Replace(txtMail.Value, "'", "''") & "' Where CRMContactNo='" & oTable.Rows(0)("CRMContactNo") & "'", False)

            Else
                ' The contact object is cleared before it is filled, so every field not set below
                ' starts from its cleared state.
                oCRMContact.ClearData(False)
                oCRMContact.ValidFlag = 1
                ' The new contact number comes from the flow-number generator before the save, so
                ' every inserted contact gets a key of its own.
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
