''' <summary>
''' Each request builds one B2CExpress object and moves data between it and the form controls.
''' Page_Load fills it on the first request, either from the database or with defaults. ShowFrObj
''' copies it into the controls. On save, SaveToObj copies the posted controls back before SaveToDB.
''' </summary>
Public Class DRPExpressRetRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Created fresh for every request, so it holds nothing from earlier requests until LoadFromDB
    ''' or the default assignments below fill it. Page_Load hands it the service first, before any
    ''' load or save touches it.
    ''' </summary>
    Public oB2CExpress As New Fennoza.AWB2C.B2CExpress
    Dim rsSQL As ADODB.Recordset
    Public lMainKey As Integer
    Public lOBLID As Integer
    Public lOutPreMainID As Integer
    ''' <summary>
    ''' ASP.NET raises Load before postback events such as BtnSave.ServerClick, so the service is
    ''' already attached when the save handler runs. Loading and defaults happen only on the first
    ''' request. On a postback the controls keep their posted values, and those are what SaveToObj
    ''' reads.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oB2CExpress.SetService(G_objService)
        lMainKey = G_objService.SB_MyVal(Request("MainKey")) '获取旧出仓单ID
        lOBLID = G_objService.SB_MyVal(Request("OBLID"))
        lOutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID")) '获取出库预报ID

        If Not Page.IsPostBack Then
            ' m_lKeyID comes from the base page. A positive key means an existing record is being
            ' edited; zero or less starts a new one. Both branches end in ShowFrObj so the
            ' controls match the object.
            If m_lKeyID > 0 Then
                If oB2CExpress.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' On a failed load the message goes both to m_strErrorMsg and straight into
                    ' the response. ShowFrObj is skipped, so the controls keep their markup
                    ' values.
                    m_strErrorMsg = "Load Data Error!" & oB2CExpress.ErrorMessage
                    Response.Write(oB2CExpress.ErrorMessage)
                End If
            Else
                ' New-record defaults come from the session parameters. DepartmentNo feeds both
                ' DepartmentNo and CurrOpSiteNo, and the customer comes from the system value
                ' DefB2CCustomerNo.
                oB2CExpress.MakeingDate = Now
                oB2CExpress.MakeingPerson = G_objService.LG_GetParaStr(101)
                oB2CExpress.DepartmentNo = G_objService.LG_GetParaStr(100)
                oB2CExpress.CurrOpSiteNo = G_objService.LG_GetParaStr(100)
                oB2CExpress.WareHouseNo = G_objService.LG_GetParaStr(110)
                oB2CExpress.B2CCustomerNo = G_objService.DB_GetSystemValue(21070)
                ' The default rate is rounded to two places before it is stored and shown, so a
                ' returned 7.1268 is displayed as 7.13.
                oB2CExpress.FeeExchRate = Math.Round(G_objService.SV_GetDefTsExchRate(1, 0, Now.Today), 2)
                oB2CExpress.BookingDate = Now


                ShowFrObj()
            End If
        Else
        End If
        ' These settings sit outside the IsPostBack test, so they are applied on every request.
        ' TabPara(0) receives the current key, which is 0 while the record is still new.
        CtlTabExt1.FormPageIndex = 19002
        CtlTabExt1.TabPara(0) = m_lKeyID
        ' Sender and recipient each have their own province, city and area selectors, and each
        ' selector gets its own SelPara string.
        mtB2CFromProvinceNo.SelPara = "B2CFromProvinceNo"
        mtB2CFromCityNo.SelPara = "B2CFromCityNo"
        mtB2CFromAreaNo.SelPara = "B2CFromAreaNo"

        mtB2CToProvinceNo.SelPara = "B2CToProvinceNo"
        mtB2CToCityNo.SelPara = "B2CToCityNo"
        mtB2CToAreaNo.SelPara = "B2CToAreaNo"
        ' The button caption and tooltip are read on every request, so they are set again after a
        ' postback as well.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 4001
    End Sub
    ''' <summary>
    ''' Editing and creating take different paths. Only a new record is checked for a duplicate
    ''' trace code before saving.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        If m_lKeyID > 0 Then
            ' The stored record is reloaded before the form values are applied. Properties with no
            ' control therefore keep their saved values instead of the object's initial ones,
            ' while every bound property is overwritten by SaveToObj.
            If oB2CExpress.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                ' A successful edit does nothing more here, and the page renders again with the
                ' posted values.
                If oB2CExpress.SaveToDB Then

                Else
                    ' ObjStatus is included in the message to show the object's state when
                    ' SaveToDB failed.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oB2CExpress.ObjStatus) & "Save Data Error!" & oB2CExpress.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oB2CExpress.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            Dim strSQL, strSQL1 As String
            Dim rsTmp As ADODB.Recordset
            ' Single quotes in the typed code are doubled so the value stays inside the SQL string
            ' literal: O'12 becomes 'O''12'.
            strSQL = "SELECT * FROM B2CExpress where B2CTraceCode=" & "'" & Replace(txtB2CTraceCode.Value, "'", "''") & "'"
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Any existing row with the same trace code ends the save with the message "this order
            ' number already exists", and nothing is written. Edits never reach this check.
            If Not rsTmp.EOF Then
                rsTmp.Close()
                m_strErrorMsg = "该订单编号已存在" & oB2CExpress.ErrorMessage
                Return
            End If
            rsTmp.Close()

            ' On this postback the object was never loaded or given defaults. Apart from the site
            ' taken from the session below, everything it saves comes from the posted controls,
            ' including the defaults that ShowFrObj displayed on the first request.
            SaveToObj()
            oB2CExpress.CurrOpSiteNo = G_objService.LG_GetParaStr(100)
            If oB2CExpress.SaveToDB() Then
                ' The ExpressID the object holds after SaveToDB is passed to PageAfterSaveInit.
                PageAfterSaveInit(oB2CExpress.ExpressID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oB2CExpress.ErrorMessage
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies each bound property into its control. Every property here has a matching line in
    ''' SaveToObj. If a property were shown but not read back, an edit would keep its loaded value
    ''' and a new record would save it at the object's initial value.
    ''' </summary>
    Private Sub ShowFrObj()
        chkB2CType.Value = oB2CExpress.B2CType
        ctB2CStatus.Value = oB2CExpress.B2CStatus
        txtB2CNote.Value = oB2CExpress.B2CNote
        txtB2CFromPsn.Value = oB2CExpress.B2CFromPsn
        txtB2CFromAddr.Value = oB2CExpress.B2CFromAddr
        txtB2CFromCompany.Value = oB2CExpress.B2CFromCompany
        txtB2CFromZIP.Value = oB2CExpress.B2CFromZIP
        txtB2CFromMobile.Value = oB2CExpress.B2CFromMobile
        txtB2CToPsn.Value = oB2CExpress.B2CToPsn
        txtB2CToAddr.Value = oB2CExpress.B2CToAddr
        txtB2CToZIP.Value = oB2CExpress.B2CToZIP
        txtB2CToMobile.Value = oB2CExpress.B2CToMobile
        nmB2CStockQty.Value = oB2CExpress.B2CStockQty
        nmB2CStockWt.Value = oB2CExpress.B2CStockWt
        nmB2CStockVol.Value = oB2CExpress.B2CStockVol
        txtB2CTraceCode.Value = oB2CExpress.B2CTraceCode
        txtB2CDistributeNote.Value = oB2CExpress.B2CDistributeNote
        ctB2CPayType.Value = oB2CExpress.B2CPayType
        txtB2CBarCode.Value = oB2CExpress.B2CBarCode
        dtMakeingDate.Value = oB2CExpress.MakeingDate
        mtMakeingPerson.Value = oB2CExpress.MakeingPerson
        mtDepartmentNo.Value = oB2CExpress.DepartmentNo
        txtB2CExpressNo.Value = oB2CExpress.B2CExpressNo
        txtB2CFromPhone.Value = oB2CExpress.B2CFromPhone
        txtB2CToPhone.Value = oB2CExpress.B2CToPhone
        txtB2CServiceNote.Value = oB2CExpress.B2CServiceNote
        ctB2CPayMethod.Value = oB2CExpress.B2CPayMethod
        ctReturnStatus.Value = oB2CExpress.ReturnStatus
        ' -1 marks a record with no shop and is shown as an empty selector. SaveToObj maps empty
        ' back to -1, so the value survives the round trip: -1 becomes "" then -1 again, and 12
        ' becomes "12" then 12.
        If oB2CExpress.ShopID <> -1 Then
            mtShopID.Value = oB2CExpress.ShopID.ToString
        Else
            mtShopID.Value = ""
        End If
        mtExpressCorpNo.Value = oB2CExpress.ExpressCorpNo
        mtNomiExpressCorpNo.Value = oB2CExpress.NomiExpressCorpNo
        ctUrgenType.Value = oB2CExpress.UrgenType
        dtBookingDate.Value = oB2CExpress.BookingDate
        mtB2CSaleNo.Value = oB2CExpress.B2CSaleNo

        mtB2CFromProvinceNo.Value = oB2CExpress.B2CFromProvinceNo
        mtB2CFromCityNo.Value = oB2CExpress.B2CFromCityNo
        mtB2CFromAreaNo.Value = oB2CExpress.B2CFromAreaNo
        txtB2CFromVillageNo.Value = oB2CExpress.B2CFromVillageNo

        mtB2CToProvinceNo.Value = oB2CExpress.B2CToProvinceNo
        mtB2CToCityNo.Value = oB2CExpress.B2CToCityNo
        mtB2CToAreaNo.Value = oB2CExpress.B2CToAreaNo
        txtB2CToVillageNo.Value = oB2CExpress.B2CToVillageNo


        txtBarCode.Value = oB2CExpress.BarCode
        mtCustomerNo.Value = oB2CExpress.B2CCustomerNo
        mtWareHouseNo.Value = oB2CExpress.WareHouseNo
        mtPlatformNo.Value = oB2CExpress.PlatformNo
        nmFeeExchRate.Value = oB2CExpress.FeeExchRate

        txtBuyerName.Value = oB2CExpress.BuyerName
        txtBuyerTel.Value = oB2CExpress.BuyerTel
        txtBuyerEmail.Value = oB2CExpress.BuyerEmail
        txtBuyerCode.Value = oB2CExpress.BuyerCode
        ctBuyerPaperType.Value = oB2CExpress.BuyerPaperType
        txtBuyerPaperCode.Value = oB2CExpress.BuyerPaperCode
        txtBuyerAddress.Value = oB2CExpress.BuyerAddress
        nmFeeRecv1Amount.Value = oB2CExpress.FeeRecv1Amount
        ' The control is named nmFeeRecv2Amoun, but it carries FeeRecv2Amount both here and in
        ' SaveToObj.
        nmFeeRecv2Amoun.Value = oB2CExpress.FeeRecv2Amount
        nmFeeRecv3Amount.Value = oB2CExpress.FeeRecv3Amount
        nmFeeRecvTotal.Value = oB2CExpress.FeeRecvTotal
        nmFeeCost1Amount.Value = oB2CExpress.FeeCost1Amount
        nmFeeCost2Amount.Value = oB2CExpress.FeeCost2Amount
        nmFeeCost3Amount.Value = oB2CExpress.FeeCost3Amount
        nmFeeRecv4Amount.Value = oB2CExpress.FeeRecv4Amount
        nmFeeCost4Amount.Value = oB2CExpress.FeeCost4Amount
        nmFeeCostTotal.Value = oB2CExpress.FeeCostTotal

    End Sub
    ''' <summary>
    ''' Only copies control values into the object and writes nothing to the database. The caller
    ''' decides whether SaveToDB follows.
    ''' </summary>
    Private Sub SaveToObj()
        oB2CExpress.B2CType = chkB2CType.Value
        oB2CExpress.B2CStatus = ctB2CStatus.Value
        oB2CExpress.B2CNote = txtB2CNote.Value
        oB2CExpress.B2CFromPsn = txtB2CFromPsn.Value
        oB2CExpress.B2CFromAddr = txtB2CFromAddr.Value
        oB2CExpress.B2CFromCompany = txtB2CFromCompany.Value
        oB2CExpress.B2CFromZIP = txtB2CFromZIP.Value
        oB2CExpress.B2CFromMobile = txtB2CFromMobile.Value
        oB2CExpress.B2CToPsn = txtB2CToPsn.Value
        oB2CExpress.B2CToAddr = txtB2CToAddr.Value
        oB2CExpress.B2CToZIP = txtB2CToZIP.Value
        oB2CExpress.B2CToMobile = txtB2CToMobile.Value
        oB2CExpress.B2CStockQty = nmB2CStockQty.Value
        oB2CExpress.B2CStockWt = nmB2CStockWt.Value
        oB2CExpress.B2CStockVol = nmB2CStockVol.Value
        oB2CExpress.B2CTraceCode = txtB2CTraceCode.Value
        oB2CExpress.B2CDistributeNote = txtB2CDistributeNote.Value
        oB2CExpress.B2CPayType = ctB2CPayType.Value
        oB2CExpress.B2CBarCode = txtB2CBarCode.Value
        oB2CExpress.MakeingDate = dtMakeingDate.Value
        oB2CExpress.MakeingPerson = mtMakeingPerson.Value
        oB2CExpress.DepartmentNo = mtDepartmentNo.Value
        oB2CExpress.B2CExpressNo = txtB2CExpressNo.Value
        oB2CExpress.B2CFromPhone = txtB2CFromPhone.Value
        oB2CExpress.B2CToPhone = txtB2CToPhone.Value
        oB2CExpress.B2CServiceNote = txtB2CServiceNote.Value
        oB2CExpress.B2CPayMethod = ctB2CPayMethod.Value
        oB2CExpress.ReturnStatus = ctReturnStatus.Value
        If mtShopID.Value <> "" Then
            ' The selector's text is assigned to ShopID with Visual Basic's implicit conversion.
            oB2CExpress.ShopID = mtShopID.Value
        Else
            oB2CExpress.ShopID = -1
        End If
        oB2CExpress.ExpressCorpNo = mtExpressCorpNo.Value
        oB2CExpress.NomiExpressCorpNo = mtNomiExpressCorpNo.Value
        oB2CExpress.UrgenType = ctUrgenType.Value
        oB2CExpress.BookingDate = dtBookingDate.Value
        oB2CExpress.B2CSaleNo = mtB2CSaleNo.Value

        oB2CExpress.B2CFromProvinceNo = mtB2CFromProvinceNo.Value
        oB2CExpress.B2CFromCityNo = mtB2CFromCityNo.Value
        oB2CExpress.B2CFromAreaNo = mtB2CFromAreaNo.Value
        oB2CExpress.B2CFromVillageNo = txtB2CFromVillageNo.Value

        oB2CExpress.B2CToProvinceNo = mtB2CToProvinceNo.Value
        oB2CExpress.B2CToCityNo = mtB2CToCityNo.Value
        oB2CExpress.B2CToAreaNo = mtB2CToAreaNo.Value
        oB2CExpress.B2CToVillageNo = txtB2CToVillageNo.Value

        oB2CExpress.BarCode = txtBarCode.Value
        oB2CExpress.B2CCustomerNo = mtCustomerNo.Value
        oB2CExpress.WareHouseNo = mtWareHouseNo.Value
        oB2CExpress.PlatformNo = mtPlatformNo.Value
        oB2CExpress.FeeExchRate = nmFeeExchRate.Value

        oB2CExpress.BuyerName = txtBuyerName.Value
        oB2CExpress.BuyerTel = txtBuyerTel.Value
        oB2CExpress.BuyerEmail = txtBuyerEmail.Value
        oB2CExpress.BuyerCode = txtBuyerCode.Value
        oB2CExpress.BuyerPaperType = ctBuyerPaperType.Value
        oB2CExpress.BuyerPaperCode = txtBuyerPaperCode.Value
        oB2CExpress.BuyerAddress = txtBuyerAddress.Value
        oB2CExpress.FeeRecv1Amount = nmFeeRecv1Amount.Value
        oB2CExpress.FeeRecv2Amount = nmFeeRecv2Amoun.Value
        oB2CExpress.FeeRecv3Amount = nmFeeRecv3Amount.Value
        oB2CExpress.FeeRecvTotal = nmFeeRecvTotal.Value
        oB2CExpress.FeeCost1Amount = nmFeeCost1Amount.Value
        oB2CExpress.FeeCost2Amount = nmFeeCost2Amount.Value
        oB2CExpress.FeeCost3Amount = nmFeeCost3Amount.Value
        oB2CExpress.FeeCostTotal = nmFeeCostTotal.Value
        oB2CExpress.FeeRecv4Amount = nmFeeRecv4Amount.Value
        oB2CExpress.FeeCost4Amount = nmFeeCost4Amount.Value
    End Sub


    ''' <summary>
    ''' Passes oB2CExpress, in whatever state it has at the call, to the object check, then runs the
    ''' form check. Both calls use index 0.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oB2CExpress)
        PageChkPrvForm(0)
    End Sub

End Class
