''' <summary>
''' Edits one city trip record through a single TrkCarBill object that is rebuilt on every request
''' and given the page service in Page_Load. On first display it either loads the record named by
''' m_lKeyID or starts a new one stamped with the current time and user, then copies it into the
''' controls with ShowFrObj. On save, an existing record is reloaded, the form values are copied
''' over it with SaveToObj, and it is written back. A new record is saved and the page is
''' reinitialised with its new ID. ShowFrObj and SaveToObj mirror each other field by field, so a
''' field added to one must be added to the other.
''' </summary>
Public Class TMSCarBillCityRec
    Inherits WelraVio.SysPageBase
    Public oTrkCarBill As New Fennoza.AWTruckMain.TrkCarBill
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' This runs before the IsPostBack test, so the object also has its service when ASP.NET
        ' raises the save click, which comes after Load.
        oTrkCarBill.SetService(G_objService)
        If IsPostBack = False Then
            ' A key of zero or less means a new record.
            If m_lKeyID > 0 Then
                If oTrkCarBill.LoadFromDB(m_lKeyID) = True Then
                    '装入新对象数据到页面
                    ShowFrObj()
                Else
                    ' On a failed load the error is kept in m_strErrorMsg and also written
                    ' straight into the response, and the controls keep their defaults.
                    m_strErrorMsg = "Load Data Error!" & oTrkCarBill.ErrorMessage
                    Response.Write(oTrkCarBill.ErrorMessage)
                End If
            Else
                ' These defaults reach the form through ShowFrObj and return to the object on save
                ' through SaveToObj.
                oTrkCarBill.MakingDate = Now()
                oTrkCarBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
        Else
        End If
        ' Everything from here on runs on postbacks too, because it sits outside the IsPostBack
        ' branch.
        m_lInputChkIdx = 40006 '写死固定的
        CtlTabExt1.FormPageIndex = 30010
        ' For a new record the tab receives "0", since m_lKeyID is not positive.
        CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)

        ' On first display this runs after the record is loaded, so the check receives the
        ' populated object.
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The object is new on this request, so an existing record must be reloaded before the
            ' form values are copied over it.
            If oTrkCarBill.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oTrkCarBill.SaveToDB = True Then
                    ' A successful save stores the browsed status in ViewState, so it is kept for
                    ' the next postback.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SchBrowsed
                Else
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oTrkCarBill.ObjStatus)) & "Save Data Error!" & oTrkCarBill.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oTrkCarBill.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            SaveToObj()
            If oTrkCarBill.SaveToDB Then
                ' The database has now assigned TrkCarBillID, and the page is reinitialised around
                ' that ID.
                PageAfterSaveInit(CStr(oTrkCarBill.TrkCarBillID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oTrkCarBill.ErrorMessage
            End If
        End If
    End Sub

    ''' <summary>
    ''' The numeric totals are held as Decimal on the object and converted to Double for the number
    ''' controls.
    ''' </summary>
    Private Sub ShowFrObj()
        With oTrkCarBill
            ctCarBillType.Value = .CarBillType
            ctCarBillStatus.Value = .CarBillStatus
            ctCarBillOpType.Value = .CarBillOpType
            txtCarBillNote.Value = .CarBillNote
            txtCarBillFlowNo.Value = .CarBillFlowNo
            txtCarBillCode.Value = .CarBillCode
            txtCarBillBarCode.Value = .CarBillBarCode
            mtCarBillLinerNo.Value = .CarBillLinerNo
            mtOpNo.Value = .OpNo
            mtTruckCarrierNo.Value = .TruckCarrierNo
            txtTruckContact.Value = .TruckContact
            txtTruckTel.Value = .TruckTel
            txtTruckEmail.Value = .TruckEmail
            mtCarTypeNo.Value = .CarTypeNo
            txtCarBodyCode.Value = .CarBodyCode
            txtCarSealCode.Value = .CarSealCode
            txtDriverNo.Value = .DriverNo
            txtDriverMobile.Value = .DriverMobile
            dtCarPreDepartDate.Value = .CarPreDepartDate
            dtCarActDepartDate.Value = .CarActDepartDate
            dtCarPreArrDate.Value = .CarPreArrDate
            dtCarActArrDate.Value = .CarActArrDate
            nmDistanceStd.Value = CDbl(.DistanceStd)
            nmDistanceReal.Value = CDbl(.DistanceReal)
            nmOilStd.Value = CDbl(.OilStd)
            nmOilReal.Value = CDbl(.OilReal)
            nmCarTotalQty.Value = CDbl(.CarTotalQty)
            nmCarTotalWT.Value = CDbl(.CarTotalWT)
            nmCarTotalVol.Value = CDbl(.CarTotalVol)
            nmCarTotalPkg.Value = CDbl(.CarTotalPkg)
            mtMakingPersonNo.Value = .MakingPersonNo
            dtMakingDate.Value = .MakingDate
            mtCostFeeGrpNo.Value = .CostFeeGrpNo
            txtCarCode.Value = .CarCode
        End With
    End Sub
    ''' <summary>
    ''' The number controls are converted back with CDec, the reverse of ShowFrObj.
    ''' </summary>
    Private Sub SaveToObj()
        With oTrkCarBill
            .CarBillType = ctCarBillType.Value
            .CarBillStatus = ctCarBillStatus.Value
            .CarBillOpType = ctCarBillOpType.Value
            .CarBillNote = txtCarBillNote.Value
            .CarBillFlowNo = txtCarBillFlowNo.Value
            .CarBillCode = txtCarBillCode.Value
            .CarBillBarCode = txtCarBillBarCode.Value
            .CarBillLinerNo = mtCarBillLinerNo.Value
            .OpNo = mtOpNo.Value
            .TruckCarrierNo = mtTruckCarrierNo.Value
            .TruckContact = txtTruckContact.Value
            .TruckTel = txtTruckTel.Value
            .TruckEmail = txtTruckEmail.Value
            .CarTypeNo = mtCarTypeNo.Value
            .CarBodyCode = txtCarBodyCode.Value
            .CarSealCode = txtCarSealCode.Value
            .DriverNo = txtDriverNo.Value
            .DriverMobile = txtDriverMobile.Value
            .CarPreDepartDate = dtCarPreDepartDate.Value
            .CarActDepartDate = dtCarActDepartDate.Value
            .CarPreArrDate = dtCarPreArrDate.Value
            .CarActArrDate = dtCarActArrDate.Value
            .DistanceStd = CDec(nmDistanceStd.Value)
            .DistanceReal = CDec(nmDistanceReal.Value)
            .OilStd = CDec(nmOilStd.Value)
            .OilReal = CDec(nmOilReal.Value)
            .CarTotalQty = CDec(nmCarTotalQty.Value)
            .CarTotalWT = CDec(nmCarTotalWT.Value)
            .CarTotalVol = CDec(nmCarTotalVol.Value)
            .CarTotalPkg = CDec(nmCarTotalPkg.Value)
            .MakingPersonNo = mtMakingPersonNo.Value
            .MakingDate = dtMakingDate.Value
            .CostFeeGrpNo = mtCostFeeGrpNo.Value
            .CarCode = txtCarCode.Value
        End With
    End Sub
    Private Sub PrvCheck()

        PageChkPrvObject(eChkPrvConstants.PrvViewDetail, oTrkCarBill)


    End Sub
End Class
