Imports WelraVio.CustomControls

''' <summary>
''' Edits one quote record by moving values between the page's controls and an SelveLio.CRMQuote
''' object. On the first request, Page_Load either loads the quote named by m_lKeyID or starts a
''' blank one, and ShowFrObj copies the object into the controls. Query-string values can preset the
''' base and project numbers, and they always override the agreement number. BtnSave_ServerClick
''' reloads an existing record, lays the form over it with SaveToObj and writes it back with
''' SaveToDB; a new record is saved directly. PrvCheck runs last on every request, after the
''' controls are filled.
''' </summary>
Public Class CRMQuoteRec
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtQuotedPriceCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtQuotedPriceTitle As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtCRMAgreementNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctQuotedPriceStatus As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCRMBaseNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtCRMProObjectNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtSalesContactsNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtCompanyNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtCRMContactNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtPosition As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtQuotedPriceDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents dtValidityDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtApprovalPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtAuditContent As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmVATTaz As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctQuotationType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtPortNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtSiteNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtConsignee As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtQuotedPriceContent As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtQuotationNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt

    ''' <summary>
    ''' ASP.NET builds a new page instance per request, so this object starts empty on every
    ''' postback; the save handler reloads the record rather than relying on state kept from the
    ''' first request.
    ''' </summary>
    Private oCRMQuote As New SelveLio.CRMQuote
    Private strCRMBaseNo As String
    Private strCRMProObjectNo As String
    Public lMainKey As Int32
    Private strAgreementNo As String
    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        oCRMQuote.SetService(Me.G_objService)
        strCRMBaseNo = G_objService.SB_MyTrim(Request("CRMBaseNo"))
        strCRMProObjectNo = G_objService.SB_MyTrim(Request("CRMProObjectNo"))
        lMainKey = CInt(G_objService.SB_MyVal(Request("MainKey")))
        strAgreementNo = G_objService.SB_MyTrim(Request("lKey"))
        Dim sql As String
        Dim dt As DataTable
        ' When both query values are given, the base number looked up from the project is assigned
        ' second and wins; CRMBaseNo=A with a project whose base is B leaves B.
        If strCRMBaseNo.Length > 0 Then
            oCRMQuote.CRMBaseNo = strCRMBaseNo
        End If
        If strCRMProObjectNo.Length > 0 Then
            oCRMQuote.CRMProObjectNo = strCRMProObjectNo
            sql = ""
            dt = Nothing
            ' Single quotes are doubled so that the project number stays inside the SQL string
            ' literal.
            sql = "Select CRMBaseNo From CRMProObject Where CRMProObjectNo='" & strCRMProObjectNo.Replace("'", "''") & "'"
            dt = G_objService.DB_ExecSelectSQLTable(sql, False)
            If dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)("CRMBaseNo")) Then
                oCRMQuote.CRMBaseNo = CStr(dt.Rows(0)("CRMBaseNo"))
            End If
        End If


        ' The controls are filled only on the first request; on a postback they keep the values
        ' the user posted, which SaveToObj then reads.
        If IsPostBack = False Then

            If m_lKeyID > 0 Then
                If oCRMQuote.LoadFromDB(m_lKeyID) = True Then
                    ' The edit stamps are set on the loaded object before it is shown; ShowFrObj
                    ' does not display them.
                    oCRMQuote.LastPersonNo = G_objService.LG_GetParaStr(101)
                    oCRMQuote.LastDate = Now()
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMQuote.ErrorMessage
                    Response.Write(oCRMQuote.ErrorMessage)
                End If
            Else
                oCRMQuote.MakingDate = Now()
                oCRMQuote.LastPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else

        End If

        ' This runs after ShowFrObj and on postbacks too, and Page_Load runs before the click
        ' handler. The agreement number from the "lKey" query value therefore replaces both the
        ' loaded value and any value the user typed before saving.
        If strAgreementNo.Length > 0 Then
            mtCRMAgreementNo.Value = strAgreementNo
        End If

        Me.CtlTabExt1.FormPageIndex = 4002
        ' The tab strip gets the record key as text, which is 0 for a quote that has not been
        ' saved yet.
        CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        ' The button caption and tooltip are looked up on every request, so a postback shows the
        ' same text.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub


    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        ' Reloading first means any stored fields that SaveToObj does not touch keep their
        ' database values when SaveToDB writes the record back.
        If m_lKeyID > 0 Then
            If oCRMQuote.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                oCRMQuote.LastDate = Now()
                oCRMQuote.LastPersonNo = G_objService.LG_GetParaStr(101)
                If oCRMQuote.SaveToDB = True Then
                    ' The saved status is kept in view state so that it survives the next
                    ' postback.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.eObj_Saved
                Else
                    m_strErrorMsg = "objStatus=" & CStr(oCRMQuote.ObjStatus) & "Save Data Error!" & oCRMQuote.ErrorMessage
                End If
            Else
                ' The key is added to the message because a failed load cannot report which record
                ' it was.
                m_strErrorMsg = "Save Data But Load Error!" & oCRMQuote.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            SaveToObj()
            oCRMQuote.MakingDate = Now()
            oCRMQuote.MakingPersonNo = G_objService.LG_GetParaStr(101)
            If oCRMQuote.SaveToDB = True Then
                ' The new QuotedPriceID is read after SaveToDB succeeds and passed to
                ' PageAfterSaveInit as text.
                PageAfterSaveInit(CStr(oCRMQuote.QuotedPriceID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMQuote.ErrorMessage
            End If
        End If

    End Sub

    ''' <summary>
    ''' This mirrors SaveToObj field for field; a field added to the quote needs a line in both
    ''' methods, or it will either not show or not save.
    ''' </summary>
    Private Sub ShowFrObj()

        mtCRMProObjectNo.Value = oCRMQuote.CRMProObjectNo
        txtQuotedPriceCode.Value = oCRMQuote.QuotedPriceCode
        txtQuotedPriceTitle.Value = oCRMQuote.QuotedPriceTitle
        mtSalesContactsNo.Value = oCRMQuote.SalesContactsNo
        ctQuotedPriceStatus.Value = oCRMQuote.QuotedPriceStatus
        mtCompanyNo.Value = oCRMQuote.CompanyNo
        dtQuotedPriceDate.Value = oCRMQuote.QuotedPriceDate
        dtValidityDate.Value = oCRMQuote.ValidityDate
        txtQuotedPriceContent.Value = oCRMQuote.QuotedPriceContent
        mtApprovalPersonNo.Value = oCRMQuote.ApprovalPersonNo
        txtAuditContent.Value = oCRMQuote.AuditContent
        mtCRMBaseNo.Value = oCRMQuote.CRMBaseNo
        mtCRMAgreementNo.Value = oCRMQuote.CRMAgreementNo
        mtCRMContactNo.Value = oCRMQuote.CRMContactNo
        txtPosition.Value = oCRMQuote.Position
        nmVATTaz.Value = oCRMQuote.VATTaz
        txtQuotationNote.Value = oCRMQuote.QuotationNote
        ctQuotationType.Value = oCRMQuote.QuotationType

        mtPortNo.Value = oCRMQuote.PortNo
        mtSiteNo.Value = oCRMQuote.SiteNo
        mtConsignee.Value = oCRMQuote.Consignee
    End Sub

    Private Sub SaveToObj()
        oCRMQuote.CRMProObjectNo = mtCRMProObjectNo.Value
        oCRMQuote.QuotedPriceCode = txtQuotedPriceCode.Value
        oCRMQuote.QuotedPriceTitle = txtQuotedPriceTitle.Value
        oCRMQuote.SalesContactsNo = mtSalesContactsNo.Value
        oCRMQuote.QuotedPriceStatus = ctQuotedPriceStatus.Value
        oCRMQuote.CompanyNo = mtCompanyNo.Value
        oCRMQuote.QuotedPriceDate = dtQuotedPriceDate.Value
        oCRMQuote.ValidityDate = dtValidityDate.Value
        oCRMQuote.QuotedPriceContent = txtQuotedPriceContent.Value
        oCRMQuote.ApprovalPersonNo = mtApprovalPersonNo.Value
        oCRMQuote.AuditContent = txtAuditContent.Value
        oCRMQuote.CRMBaseNo = mtCRMBaseNo.Value
        oCRMQuote.CRMAgreementNo = mtCRMAgreementNo.Value
        oCRMQuote.CRMContactNo = mtCRMContactNo.Value
        oCRMQuote.Position = txtPosition.Value
        ' CInt rounds half to even, so a rate of 12.5 is stored as 12 and 13.5 as 14; any
        ' fractional tax rate is lost.
        oCRMQuote.VATTaz = CInt(nmVATTaz.Value)
        oCRMQuote.QuotationNote = txtQuotationNote.Value
        oCRMQuote.QuotationType = ctQuotationType.Value

        oCRMQuote.PortNo = mtPortNo.Value
        oCRMQuote.SiteNo = mtSiteNo.Value
        oCRMQuote.Consignee = mtConsignee.Value

    End Sub

    ''' <summary>
    ''' The permission check receives the quote object after its controls have been filled, on both
    ''' first requests and postbacks.
    ''' </summary>
    Private Sub PrvCheck()

        PageChkPrvObject(0, oCRMQuote)

    End Sub
End Class
