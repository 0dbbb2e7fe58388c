Option Strict Off

Imports SelveLio
Imports CalvoBex.SysFormData
Imports CalvoBex.SysConst
Imports CalvoBex.SysTabIndex


''' <summary>
''' Records one customer visit through a single form bound to a CRMVisit object. On the first
''' request, Page_Load either loads the record named by m_lKeyID or starts a blank one, stamps the
''' current user and time, copies the object into the controls with ShowFrObj, and then checks
''' rights. On a save postback, BtnSave_ServerClick rebuilds the object, copies the controls into it
''' with SaveToObj, and writes it. An existing record is reloaded first. A new one gets a generated
''' visit code and must have a result when its status value is 3. ShowFrObj and SaveToObj are mirror
''' copies, so a new field needs a line in both.
''' </summary>
Public Class CRMVisitRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' A fresh object is built on every request, so each handler must fill it again by LoadFromDB
    ''' or SaveToObj before using it.
    ''' </summary>
    Private oCRMVisit As New SelveLio.CRMVisit
    Private strCRMBaseNo As String
    Private strVisitID As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oCRMVisit.SetService(G_objService)
        strCRMBaseNo = G_objService.SB_MyTrim(Request("CRMBaseNo"))
        ' A blank CRMBaseNo parameter leaves the object's own customer number untouched.
        If strCRMBaseNo.Length > 0 Then
            oCRMVisit.CRMBaseNo = strCRMBaseNo
        End If


        ' Nothing is loaded on postback, so posted control values reach BtnSave_ServerClick
        ' unchanged.
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oCRMVisit.LoadFromDB(m_lKeyID) Then
                    ' The editor stamp is set before display, so the form shows the current user
                    ' and time rather than the stored ones.
                    oCRMVisit.LastDate = Now()
                    oCRMVisit.LastpersonNo = G_objService.LG_GetParaStr(LoginPara.UserNo)
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMVisit.ErrorMessage
                    Response.Write(oCRMVisit.ErrorMessage)
                End If
            Else
                ' A key of zero or less means a new record, which gets both creator and editor
                ' stamps.
                oCRMVisit.LastDate = Now()
                oCRMVisit.LastpersonNo = G_objService.LG_GetParaStr(LoginPara.UserNo)
                oCRMVisit.MakingDate = Now()
                oCRMVisit.MakingPersonNo = G_objService.LG_GetParaStr(LoginPara.UserNo)
                ShowFrObj()
            End If
        Else

        End If
        CtlTabExt1.FormPageIndex = CRMVisitRecForm
        CtlTabExt1.TabPara(0) = m_lKeyID
        CtlTabExt1.TabPara(1) = m_lKeyID

        BtnSave.Value = G_objService.DB_GetFieldCaption(CRMVisitRecSaveCaption)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(CRMVisitRecSaveCaptionHint)

        ' Rights are checked last, against the object as loaded or prepared above.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' Reloading first keeps stored values for fields the form does not carry.
            If oCRMVisit.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oCRMVisit.SaveToDB() Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.LOADDATA
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oCRMVisit.ObjStatus) & "Save Data Error!" & oCRMVisit.ErrorMessage
                End If

            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMVisit.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For example, status 3 with a blank result sets the message and returns before
            ' SaveToObj, so nothing is written.
            If ctVisitStatus.Value = 3 Then
                If txtVisitResult.Value = "" Then
                    m_strErrorMsg = "拜访结果不可为空"
                    Exit Sub
                End If
            End If
            SaveToObj()
            ' The generated code replaces whatever SaveToObj copied from txtVisitcode.
            oCRMVisit.VisitCode = oCRMVisit.makeVisitcode()
            If oCRMVisit.SaveToDB() Then
                PageAfterSaveInit(oCRMVisit.VisitID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMVisit.ErrorMessage
            End If
        End If
    End Sub


    Private Sub ShowFrObj()
        ' CRM回访
        txtVisitcode.Value = oCRMVisit.VisitCode
        mtCRMProObjectNo.Value = oCRMVisit.CRMProObjectNo
        mtCRMBaseNo.Value = oCRMVisit.CRMBaseNo
        mtCRMTaskNo.Value = oCRMVisit.CRMTaskNo
        ctContentWay.Value = oCRMVisit.ContentWay
        txtVisitPersonT.Value = oCRMVisit.VisitPersonT
        txtVisitContent.Value = oCRMVisit.VisitContent
        txtVisitResult.Value = oCRMVisit.VisitResult
        txtManagerDiscass.Value = oCRMVisit.ManagerDiscass
        mtLastpersonNo.Value = oCRMVisit.LastpersonNo
        dtLastDate.Value = oCRMVisit.LastDate
        ctVisitStatus.Value = oCRMVisit.VisitStatus
        txtVisitPlaces.Value = oCRMVisit.VisitPlaces
        txtEntourage.Value = oCRMVisit.Entourage
        ctVisitType.Value = oCRMVisit.VisitType
        txtPurposeReasonOfVisit.Value = oCRMVisit.PurposeReasonOfVisit

        mtMakingPersonNo.Value = oCRMVisit.MakingPersonNo
        dtMakingDate.Value = oCRMVisit.MakingDate


    End Sub

    Private Sub SaveToObj()
        ' CRM回访
        oCRMVisit.VisitCode = txtVisitcode.Value
        oCRMVisit.CRMProObjectNo = mtCRMProObjectNo.Value
        oCRMVisit.CRMBaseNo = mtCRMBaseNo.Value
        oCRMVisit.CRMTaskNo = mtCRMTaskNo.Value
        oCRMVisit.ContentWay = ctContentWay.Value
        oCRMVisit.VisitPersonT = txtVisitPersonT.Value
        oCRMVisit.VisitContent = txtVisitContent.Value
        oCRMVisit.VisitResult = txtVisitResult.Value
        oCRMVisit.ManagerDiscass = txtManagerDiscass.Value
        ' The editor is taken from the login, so edits to mtLastpersonNo and dtLastDate are
        ' ignored.
        oCRMVisit.LastpersonNo = G_objService.LG_GetParaStr(LoginPara.UserNo)
        oCRMVisit.LastDate = Now()
        oCRMVisit.VisitStatus = ctVisitStatus.Value
        oCRMVisit.VisitPlaces = txtVisitPlaces.Value
        oCRMVisit.Entourage = txtEntourage.Value
        oCRMVisit.VisitType = ctVisitType.Value
        oCRMVisit.PurposeReasonOfVisit = txtPurposeReasonOfVisit.Value

        ' Existing records keep the creator fields from LoadFromDB, because the making controls
        ' are never read.
        If m_lKeyID <= 0 Then
            oCRMVisit.MakingPersonNo = G_objService.LG_GetParaStr(LoginPara.UserNo)
            oCRMVisit.MakingDate = Now()
        End If
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMVisit)

    End Sub
End Class
