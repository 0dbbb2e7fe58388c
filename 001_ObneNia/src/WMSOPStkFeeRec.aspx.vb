Imports System.Web.UI.WebControls
Imports CalvoBex.SysConst

Partial Public Class WMSOPStkFeeRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' One instance per request: LoadFromDB or the new-record defaults fill it, ShowFrObj copies it
    ''' into the controls, and SaveToObj fills it back from them; nothing keeps it between
    ''' postbacks, so DoSave loads it again.
    ''' </summary>
    Public oStkFee As New Fennoza.AWWMSMain.WMSOPStkFeeMake


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ' The service must be attached before any LoadFromDB or SaveToDB call on this object.
        oStkFee.SetService(G_objService)

        If Page.IsPostBack = False Then

            ' A positive m_lKeyID opens an existing record; zero or less starts a new one with
            ' defaults.
            If m_lKeyID > 0 Then
                If oStkFee.LoadFromDB(m_lKeyID) = True Then
                    ' OverFlag 1 marks a finished run, so the whole form is locked.
                    If oStkFee.OverFlag = 1 Then
                        PageLockForm()
                    End If

                    ' Even on an unfinished run, the warehouse, customer, fee period and make
                    ' types cannot change once the record exists.
                    mtWarehouseNo.Locked = True
                    mtFeeCustomerNo.Locked = True
                    dtFeeFromDate.Locked = True
                    dtFeeToDate.Locked = True
                    ctFeeMakeType.Locked = True
                    ctFeeMakeSubType.Locked = True


                    ShowFrObj()
                Else
                    ' On a failed load ShowFrObj is skipped and the error is also written straight
                    ' into the response.
                    m_strErrorMsg = "Load Data Error!" + oStkFee.ErrorMessage
                    Response.Write(oStkFee.ErrorMessage)
                End If

            Else
                oStkFee.MakingPersonNo = G_objService.LG_GetParaStr(101) '取当前登录ID
                oStkFee.MakingDate = Now
                oStkFee.WarehouseNo = G_objService.LG_GetParaStr(110)
                ' Builds day 1 of the current month as text, then steps back one month; run in
                ' month M, the default period starts on day 1 of M-1, and in January that rolls
                ' into December of the prior year.
                Dim dtDtA As Date = DateAdd(DateInterval.Month, -1, CDate(Now.Year.ToString + "-" + Format(Now.Month, "00") + "-01"))
                oStkFee.FeeFromDate = dtDtA
                ' Adding a month and taking off a day gives the last day of that month, whatever
                ' its length (28 to 31 days).
                oStkFee.FeeToDate = DateAdd(DateInterval.Day, -1, DateAdd(DateInterval.Month, 1, dtDtA))

                ShowFrObj()
            End If
        End If
        ' These settings sit outside the IsPostBack check, so they are applied on every request.
        m_lInputChkIdx = 45500
        CtlTabExt1.FormPageIndex = 10260 '$CRM_OrderMake
        CtlTabExt1.TabPara(0) = m_lKeyID
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)


    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Function DoSave() As Boolean

        ' The stored record is reloaded first so SaveToObj overwrites only form-backed fields; if
        ' the reload fails, nothing is saved and the load error is reported.
        If m_lKeyID > 0 Then
            If oStkFee.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()

                If oStkFee.SaveToDB() = True Then
                    Me.ViewState("VS_ObjStatus") = SysObjStatusConstants.att_Formal
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oStkFee.ObjStatus) & "Save Data Error!" & oStkFee.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Load Data Error!" + oStkFee.ErrorMessage
            End If
        Else
            SaveToObj()
            If oStkFee.SaveToDB() = True Then
                ' The StkFeeMakeID assigned by SaveToDB is passed on as a string.
                PageAfterSaveInit(CStr(oStkFee.StkFeeMakeID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oStkFee.ErrorMessage
            End If

        End If

    End Function
    Sub ShowFrObj()
        txtStkFeeCode.Value = oStkFee.StkFeeCode
        dtMakingDate.Value = oStkFee.MakingDate
        mtMakingPersonNo.Value = oStkFee.MakingPersonNo
        mtFeeCustomerNo.Value = oStkFee.FeeCustomerNo
        ctOverFlag.Value = oStkFee.OverFlag
        mtOverPersonNo.Value = oStkFee.OverPersonNo
        dtOverDate.Value = oStkFee.OverDate
        dtFeeFromDate.Value = oStkFee.FeeFromDate
        dtFeeToDate.Value = oStkFee.FeeToDate
        mtStkFeeGrpNo.Value = oStkFee.StkFeeGrpNo
        txtFeeMakeNote.Value = oStkFee.FeeMakeNote
        mtWarehouseNo.Value = oStkFee.WarehouseNo
        ctFeeMakeType.Value = oStkFee.FeeMakeType
        ctFeeMakeSubType.Value = oStkFee.FeeMakeSubType

    End Sub

    ''' <summary>
    ''' Mirror of ShowFrObj field for field; a field added to one needs adding to the other.
    ''' </summary>
    Private Sub SaveToObj()
        oStkFee.StkFeeCode = txtStkFeeCode.Value
        oStkFee.MakingDate = dtMakingDate.Value
        oStkFee.MakingPersonNo = mtMakingPersonNo.Value
        oStkFee.FeeCustomerNo = mtFeeCustomerNo.Value
        oStkFee.OverFlag = ctOverFlag.Value
        oStkFee.OverPersonNo = mtOverPersonNo.Value
        oStkFee.OverDate = dtOverDate.Value
        oStkFee.FeeFromDate = dtFeeFromDate.Value
        oStkFee.FeeToDate = dtFeeToDate.Value
        oStkFee.StkFeeGrpNo = mtStkFeeGrpNo.Value
        oStkFee.FeeMakeNote = txtFeeMakeNote.Value
        oStkFee.WarehouseNo = mtWarehouseNo.Value
        oStkFee.FeeMakeType = ctFeeMakeType.Value
        oStkFee.FeeMakeSubType = ctFeeMakeSubType.Value
    End Sub
End Class
