Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Imports WelraVio
Imports System.Web

''' <summary>
''' Shows one visit record in the form and writes edits back; m_lKeyID above zero means an existing
''' visit, zero or less a new one.
''' </summary>
Public Class DEMO
    Inherits SysPageBase
#Region " Web Form 设计器生成的代码 "

#End Region


    ''' <summary>
    ''' Created fresh on every request, so a postback starts with an empty object until the save
    ''' handler loads or fills it.
    ''' </summary>
    Private oCRMVisit As New SelveLio.CRMVisit

    '----------------------------------------------------------------------
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 在此处放置初始化页面的用户代码
        oCRMVisit.SetService(G_objService)
        ' Fields are filled only on the first request; on postback the controls keep the posted
        ' values, which ShowFrObj would otherwise overwrite.
        If Not Page.IsPostBack Then
            If m_lKeyID > 0 Then
                ' On a failed load the form stays empty, and the error text goes both to
                ' m_strErrorMsg and straight into the response.
                If oCRMVisit.LoadFromDB(m_lKeyID) = True Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oCRMVisit.ErrorMessage
                    Response.Write(oCRMVisit.ErrorMessage)
                End If
            Else
                ' A new record gets its making date and maker defaulted here for display;
                ' SaveToObj does not touch these two properties.
                oCRMVisit.MakingDate = Now
                oCRMVisit.MakingPersonNo = G_objService.LG_GetParaStr(101)
                Call ShowFrObj()
            End If
        Else

        End If
        '根据前台参数决定当前按钮的状态
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' Caption and tooltip are looked up by number and set on every request, postbacks
        ' included.
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        '权限检查
        Call PrvCheck()

    End Sub
 
 

#Region " My WebForm "

   

    '----------------------------------------------------------------------
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' Holds the load result first, then the save result.
        Dim lRet As Boolean
        ' For an existing record, it is reloaded before the form values are applied, so properties
        ' the form does not cover keep their stored values.
        If m_lKeyID > 0 Then
            lRet = oCRMVisit.LoadFromDB(m_lKeyID)
            If lRet = True Then
                Call SaveToObj()
                lRet = oCRMVisit.SaveToDB()
                If lRet = True Then
                    ' After a successful update the page state in ViewState becomes read-only.
                    Me.ViewState("VS_ObjStatus") = SysConst.SysObjStatusConstants.ObjStatusReadOnly
                Else
                    m_strErrorMsg = "objStatus=" & CStr(oCRMVisit.ObjStatus) & "Save Data Error!" & oCRMVisit.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oCRMVisit.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For a new record the object is empty, so the making date, the maker and the
            ' form-backed properties are set before saving.
            oCRMVisit.MakingDate = Now
            oCRMVisit.MakingPersonNo = G_objService.LG_GetParaStr(101)
            Call SaveToObj()
            lRet = oCRMVisit.SaveToDB()
            If lRet = True Then
                ' The VisitID read after the save is passed to PageAfterSaveInit with an empty
                ' string and 0.
                Call PageAfterSaveInit(CStr(oCRMVisit.VisitID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oCRMVisit.ErrorMessage
            End If
        End If
    End Sub

    '----------------------------------------------------------------------
    Private Sub ShowFrObj()

        ' ShowFrObj and SaveToObj map the same 19 properties in the same pairs; a new field must
        ' go into both, or it will show without saving or save without showing.
        txtVisitcode.Value = oCRMVisit.VisitCode
        dtVisitTime.Value = oCRMVisit.VisitTime
        mtCRMProObjectNo.Value = oCRMVisit.CRMProObjectNo
        mtCRMBaseNo.Value = oCRMVisit.CRMBaseNo
        mtCRMTaskNo.Value = oCRMVisit.CRMTaskNo
        ctContentWay.Value = oCRMVisit.ContentWay
        txtVisitPersonT.Value = oCRMVisit.VisitPersonT
        dtVisitStartDate.Value = oCRMVisit.VisitStartDate
        txtVisitContent.Value = oCRMVisit.VisitContent
        txtVisitResult.Value = oCRMVisit.VisitResult
        txtManagerDiscass.Value = oCRMVisit.ManagerDiscass
        mtLastpersonNo.Value = oCRMVisit.LastpersonNo
        dtLastDate.Value = oCRMVisit.LastDate
        dtVisitEndDate.Value = oCRMVisit.VisitEndDate
        ctVisitStatus.Value = oCRMVisit.VisitStatus
        txtVisitPlaces.Value = oCRMVisit.VisitPlaces
        txtEntourage.Value = oCRMVisit.Entourage
        ctVisitType.Value = oCRMVisit.VisitType
        txtPurposeReasonOfVisit.Value = oCRMVisit.PurposeReasonOfVisit

    End Sub

    '----------------------------------------------------------------------
    Private Sub SaveToObj()

        ' Copies every control value onto the object, including empty ones, so a cleared field
        ' overwrites the stored value.
        oCRMVisit.VisitCode = txtVisitcode.Value
        oCRMVisit.VisitTime = dtVisitTime.Value
        oCRMVisit.CRMProObjectNo = mtCRMProObjectNo.Value
        oCRMVisit.CRMBaseNo = mtCRMBaseNo.Value
        oCRMVisit.CRMTaskNo = mtCRMTaskNo.Value
        oCRMVisit.ContentWay = ctContentWay.Value
        oCRMVisit.VisitPersonT = txtVisitPersonT.Value
        oCRMVisit.VisitStartDate = dtVisitStartDate.Value
        oCRMVisit.VisitContent = txtVisitContent.Value
        oCRMVisit.VisitResult = txtVisitResult.Value
        oCRMVisit.ManagerDiscass = txtManagerDiscass.Value
        oCRMVisit.LastpersonNo = mtLastpersonNo.Value
        oCRMVisit.LastDate = dtLastDate.Value
        oCRMVisit.VisitEndDate = dtVisitEndDate.Value
        oCRMVisit.VisitStatus = ctVisitStatus.Value
        oCRMVisit.VisitPlaces = txtVisitPlaces.Value
        oCRMVisit.Entourage = txtEntourage.Value
        oCRMVisit.VisitType = ctVisitType.Value
        oCRMVisit.PurposeReasonOfVisit = txtPurposeReasonOfVisit.Value

    End Sub

    '----------------------------------------------------------------------
    Private Sub PrvCheck()
        ' 权限检查
        Call PageChkPrvObject(0, oCRMVisit)

    End Sub

#End Region

End Class
