Imports WelraVio.CustomControls
Imports CalvoBex.SysConst

''' <summary>
''' Page for one mail quotation record. Each request builds a fresh business object, so edits reload
''' it from the database before saving rather than relying on state from the previous request.
''' </summary>
Public Class CRMByMailRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Holds the record for this request only. ShowFrObj fills the controls from it, and SaveToObj
    ''' fills it from the controls.
    ''' </summary>
    Dim oCRMByMail As SelveLio.CRMByMail = New SelveLio.CRMByMail()
    Dim strOrderBillCode As String

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oCRMByMail.SetService(G_objService)
        ' The trimmed MainKey value only decides between loading and starting a new record; the
        ' load itself uses m_lKeyID.
        strOrderBillCode = G_objService.SB_MyTrim(Request("MainKey"))

        '第一次加载时
        If Not IsPostBack Then
            If strOrderBillCode.Length > 0 Then
                ' On success the stored record is shown. On failure the error goes into
                ' m_strErrorMsg and is also written straight into the response.
                If oCRMByMail.LoadFromDB(m_lKeyID) Then
                    'データがあるならキーより読み込みます.編集画面にデータよりセット
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" + oCRMByMail.ErrorMessage
                    Response.Write(oCRMByMail.ErrorMessage)
                End If

            Else
                '新規データ登録時に、初期値の設定に書く.
                oCRMByMail.MakingDate = Now()
                ' A new, unsaved form shows the current time and user. Both are set again on the
                ' first save, so the saved stamp is the save time, not the time the form was
                ' opened.
                oCRMByMail.MakingPersonNo = G_objService.LG_GetParaStr(101) '現在のログイン者
                ShowFrObj()
            End If

        Else
        End If
        ' This runs on every request, after any first-load fill. It limits both contact pickers to
        ' rows whose ObjectNo equals the current customer value. Single quotes in that value are
        ' doubled so the value stays inside the SQL literal.
        mtContactor.AttSQL = " And ObjectNo='" & Replace(mtCustomerNo.Value, "'", "''") & "'"
        mtConsigneePerson.AttSQL = " And ObjectNo='" & Replace(mtCustomerNo.Value, "'", "''") & "'"
        mtCustomerNo.SelPara = "CustomerNo"
        mtConsigneePerson.SelPara = "ConsigneePerson"

        ' Each picker gets its own SelPara key. The port and cargo-source pickers reuse the
        ' province keys with a "2" suffix.
        CtLoadProvinceNo.SelPara = "LoadingProvinceNo"
        CtLoadCityNo.SelPara = "LoadingCityNo"
        CtLoadAreaNo.SelPara = "LoadingAreaNo"
        CtDestProvinceNo.SelPara = "DeliveryProvinceNo"
        CtDestCityNo.SelPara = "DeliveryCityNo"
        CtDestAreaNo.SelPara = "DeliveryAreaNo"
        mtFinPortNo.SelPara = "LoadingProvinceNo2"
        mtCargoSource.SelPara = "DeliveryProvinceNo2"

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' This index is set before PrvCheck, which runs the permission check against the object.
        m_lInputChkIdx = 7005
        PrvCheck() '操作権限のチェック

    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim bRet As Boolean
        ' A positive m_lKeyID means an existing record; otherwise this is the first save.
        If m_lKeyID > 0 Then
            'データがあればキーより読みます.編集用
            bRet = oCRMByMail.LoadFromDB(m_lKeyID)
            If bRet = True Then
                SaveToObj()
                bRet = oCRMByMail.SaveToDB()
                If bRet = True Then
                    ViewState("VS_ObjStatus") = CType(2, SysObjStatusConstants)
                Else
                    m_strErrorMsg = "objStatus=" + CStr(oCRMByMail.ObjStatus) + "Save Data Error!" + oCRMByMail.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oCRMByMail.ErrorMessage + "Key=" + CStr(m_lKeyID)
            End If
        Else
            'データがない場合、
            SaveToObj()

            ' The quotation code is generated only here, on first save. It replaces whatever
            ' SaveToObj copied from txtOrderBillCode. The creator and date stamps likewise replace
            ' the form values.
            oCRMByMail.OrderBillCode = oCRMByMail.makeQuotedPriceCode
            oCRMByMail.MakingDate = Now()
            oCRMByMail.MakingPersonNo = G_objService.LG_GetParaStr(101)  '現在のログイン者
            bRet = oCRMByMail.SaveToDB
            If bRet = True Then
                ' After the insert, the new ID is passed on so later posts take the edit path.
                PageAfterSaveInit(CStr(oCRMByMail.ID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oCRMByMail.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' Must stay field-for-field in step with SaveToObj. A field added to only one of the two is
    ''' either never shown or never saved.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOrderBillCode.value = oCRMByMail.OrderBillCode
        txtDRCode.value = oCRMByMail.DRCode
        dtMakingDate.value = oCRMByMail.MakingDate
        mtMakingPersonNo.value = oCRMByMail.MakingPersonNo
        mtFixCarrierNo.value = oCRMByMail.FixCarrierNo
        txtShipperPersonNo.value = oCRMByMail.ShipperPersonNo
        txtShipperTel.value = oCRMByMail.ShipperTel
        txtShipper.value = oCRMByMail.Shipper
        dtFixArriveDate.value = oCRMByMail.FixArriveDate
        mtConsigneePerson.value = oCRMByMail.ConsigneePerson
        txtConsigneeTel.value = oCRMByMail.ConsigneeTel
        txtConsignee.value = oCRMByMail.Consignee
        mtCustomerNo.Value = oCRMByMail.CustomerNo
        CtLoadProvinceNo.Value = oCRMByMail.LoadProvinceNo
        CtLoadAreaNo.Value = oCRMByMail.LoadAreaNo
        CtLoadCityNo.Value = oCRMByMail.LoadCityNo
        dtCtlCCapDate.value = oCRMByMail.CtlCCapDate
        CtDestProvinceNo.Value = oCRMByMail.DestProvinceNo
        CtDestCityNo.Value = oCRMByMail.DestCityNo
        txtOrderBillNote.value = oCRMByMail.OrderBillNote
        CtDestAreaNo.Value = oCRMByMail.DestAreaNo
        txtMailContent.value = oCRMByMail.MailContent
    End Sub
    ''' <summary>
    ''' Copies every control into the object, including the code, creator and date. On an edit these
    ''' form values overwrite the stored ones.
    ''' </summary>
    Private Sub SaveToObj()
        oCRMByMail.OrderBillCode = txtOrderBillCode.value
        oCRMByMail.DRCode = txtDRCode.value
        oCRMByMail.MakingDate = dtMakingDate.value
        oCRMByMail.MakingPersonNo = mtMakingPersonNo.value
        oCRMByMail.FixCarrierNo = mtFixCarrierNo.value
        oCRMByMail.ShipperPersonNo = txtShipperPersonNo.value
        oCRMByMail.ShipperTel = txtShipperTel.value
        oCRMByMail.Shipper = txtShipper.value
        oCRMByMail.FixArriveDate = dtFixArriveDate.value
        oCRMByMail.ConsigneePerson = mtConsigneePerson.value
        oCRMByMail.ConsigneeTel = txtConsigneeTel.value
        oCRMByMail.Consignee = txtConsignee.value
        oCRMByMail.CustomerNo = mtCustomerNo.Value
        oCRMByMail.LoadProvinceNo=CtLoadProvinceNo.Value
        oCRMByMail.LoadAreaNo=CtLoadAreaNo.Value
        oCRMByMail.LoadCityNo = CtLoadCityNo.Value
        oCRMByMail.CtlCCapDate = dtCtlCCapDate.value
        oCRMByMail.DestProvinceNo = CtDestProvinceNo.Value
        oCRMByMail.DestCityNo = CtDestCityNo.Value
        oCRMByMail.OrderBillNote = txtOrderBillNote.value
        oCRMByMail.DestAreaNo = CtDestAreaNo.Value
        oCRMByMail.MailContent = txtMailContent.value
    End Sub
    Private Sub PrvCheck()
        PageChkPrvObject(0, oCRMByMail)
    End Sub
End Class
