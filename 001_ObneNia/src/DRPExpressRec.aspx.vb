Imports System.Drawing.Color
Imports Newtonsoft.Json
Imports WelraVio
Imports Fennoza.AWB2C

''' <summary>
''' Holds one parcel order as a B2CExpress object. On the first request Page_Load either loads the
''' record keyed by m_lKeyID or seeds defaults for a new one, then ShowFrObj copies the object into
''' the controls. On the save postback, BtnSave_ServerClick fills the object from the controls
''' through SaveToObj and writes it with SaveToDB. ShowFrObj and SaveToObj must stay field-for-field
''' mirrors of each other.
''' </summary>
Public Class DRPExpressRec
    Inherits SysPageBase

    ''' <summary>
    ''' A fresh instance is created on every request, so nothing in it survives a postback. The save
    ''' handler therefore reloads it before applying the edits.
    ''' </summary>
    Public oB2CExpress As New B2CExpress

    Dim rsSQL As ADODB.Recordset
    Public lMainKey, lOBLID, lOutPreMainID As Integer

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置使用 ASP.NET 页的用户代码
        oB2CExpress.SetService(G_objService)
        ' These are parsed with SB_MyVal on every request, postbacks included.
        lMainKey = G_objService.SB_MyVal(Request("MainKey"))
        lOBLID = G_objService.SB_MyVal(Request("OBLID"))
        lOutPreMainID = G_objService.SB_MyVal(Request("OutPreMainID"))

        ' Controls are filled only on the first request. On a postback they keep the posted
        ' values, which SaveToObj then reads.
        If Not IsPostBack Then
            ' A positive key from the base page means an existing order is being edited. Zero or
            ' less means a new order.
            If m_lKeyID > 0 Then
                If oB2CExpress.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' A load failure is recorded for the base page and also written straight into
                    ' the response.
                    m_strErrorMsg = "Load Data Error!" & oB2CExpress.ErrorMessage
                    Response.Write(oB2CExpress.ErrorMessage)
                End If
            Else
                ' New-order defaults come from the logged-in user and site parameters.
                ' DepartmentNo and CurrOpSiteNo both take parameter 100, and only CurrOpSiteNo has
                ' no control on the form.
                oB2CExpress.MakeingDate = Now
                oB2CExpress.MakeingPerson = G_objService.LG_GetParaStr(101)
                oB2CExpress.DepartmentNo = G_objService.LG_GetParaStr(100)
                oB2CExpress.CurrOpSiteNo = G_objService.LG_GetParaStr(100)
                oB2CExpress.WareHouseNo = G_objService.LG_GetParaStr(110)
                oB2CExpress.B2CCustomerNo = G_objService.DB_GetSystemValue(21070)
                ' The default exchange rate for today is rounded to two decimals, so 6.83456
                ' becomes 6.83.
                oB2CExpress.FeeExchRate = Math.Round(G_objService.SV_GetDefTsExchRate(1, 0, Today()), 2)
                oB2CExpress.BookingDate = Now

                ShowFrObj()
            End If
        Else
        End If

        ' The tab setup runs on every request, not only the first. For a new order its key is 0
        ' until the order is saved.
        Me.CtlTabExt1.FormPageIndex = 19000

        Me.CtlTabExt1.TabPara(0) = m_lKeyID

        ' Each address lookup gets its own selection parameter. These are reapplied on every
        ' request like the tab settings.
        mtB2CFromProvinceNo.SelPara = "B2CFromProvinceNo"
        mtB2CFromCityNo.SelPara = "B2CFromCityNo"
        mtB2CFromAreaNo.SelPara = "B2CFromAreaNo"

        mtB2CToProvinceNo.SelPara = "B2CToProvinceNo"
        mtB2CToCityNo.SelPara = "B2CToCityNo"
        mtB2CToAreaNo.SelPara = "B2CToAreaNo"

        ' Set last in Page_Load, after the controls are filled or posted back.
        m_lInputChkIdx = 45600
    End Sub

    ''' <summary>
    ''' Handles both update and insert. Which one runs depends only on whether m_lKeyID is positive.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim strSQL As String
        Dim r As ADODB.Recordset

        ' In edit mode the stored record is reloaded first. Properties the form does not show,
        ' such as CurrOpSiteNo, keep their saved values, and only form fields are overwritten.
        If m_lKeyID > 0 Then
            '编辑状态
            If oB2CExpress.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                ' On success the edit path sets no message and does not call PageAfterSaveInit.
                If oB2CExpress.SaveToDB() Then

                Else
                    ' The numeric ObjStatus is put in front of the error text to help tell failure
                    ' states apart.
                    m_strErrorMsg = "objStatus=" & CInt(oB2CExpress.ObjStatus) & "Save Data Error!" & oB2CExpress.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oB2CExpress.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            '新增时按提单号唯一性检查
            strSQL = "SELECT * FROM B2CExpress where B2CTraceCode='" & Replace(txtB2CTraceCode.Value, "'", "''") & "'"
            ' The tracking code lookup runs only on the add path, before anything is saved. Single
            ' quotes are doubled first, so O'Neil is sent as O''Neil, and any matching row stops
            ' the save.
            r = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not r.EOF Then
                r.Close()
                m_strErrorMsg = "该订单编号已存在" & oB2CExpress.ErrorMessage
                Exit Sub
            Else
                r.Close()
                SaveToObj()
                oB2CExpress.CurrOpSiteNo = G_objService.LG_GetParaStr(100)

                If oB2CExpress.SaveToDB() Then
                    ' After a successful insert, ExpressID is handed to the base page's post-save
                    ' step as the new key.
                    PageAfterSaveInit(oB2CExpress.ExpressID, "", 0)
                Else
                    m_strErrorMsg = "Save Data Error!" & oB2CExpress.ErrorMessage
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies every order property into its control. A property added here needs its reverse line
    ''' in SaveToObj, or edits to it are lost on save.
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
        ' ShopID -1 means no shop and is shown as an empty field. SaveToObj turns an empty field
        ' back into -1.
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
        ' The control is declared as nmFeeRecv2Amoun in the designer file, so the name must stay
        ' exactly as it is.
        nmFeeRecv2Amoun.Value = oB2CExpress.FeeRecv2Amount
        nmFeeRecv3Amount.Value = oB2CExpress.FeeRecv3Amount
        ' The totals are shown as stored and are not recomputed from the four amounts.
        nmFeeRecvTotal.Value = oB2CExpress.FeeRecvTotal
        nmFeeCost1Amount.Value = oB2CExpress.FeeCost1Amount
        nmFeeCost2Amount.Value = oB2CExpress.FeeCost2Amount
        nmFeeCost3Amount.Value = oB2CExpress.FeeCost3Amount
        nmFeeRecv4Amount.Value = oB2CExpress.FeeRecv4Amount
        nmFeeCost4Amount.Value = oB2CExpress.FeeCost4Amount
        nmFeeCostTotal.Value = oB2CExpress.FeeCostTotal
    End Sub

    ''' <summary>
    ''' Copies the controls back into the object and overwrites whatever LoadFromDB or the defaults
    ''' put there. It must run after any reload and before SaveToDB.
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
        ' Without Option Strict in this file, the text is converted to an integer at runtime. A
        ' non-numeric value throws InvalidCastException instead of saving.
        If mtShopID.Value <> "" Then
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
        ' Totals are taken as entered on the form, so nothing here makes them equal the sum of the
        ' amounts.
        oB2CExpress.FeeRecvTotal = nmFeeRecvTotal.Value
        oB2CExpress.FeeCost1Amount = nmFeeCost1Amount.Value
        oB2CExpress.FeeCost2Amount = nmFeeCost2Amount.Value
        oB2CExpress.FeeCost3Amount = nmFeeCost3Amount.Value
        oB2CExpress.FeeCostTotal = nmFeeCostTotal.Value
        oB2CExpress.FeeRecv4Amount = nmFeeRecv4Amount.Value
        oB2CExpress.FeeCost4Amount = nmFeeCost4Amount.Value
    End Sub

    ''' <summary>
    ''' Runs the base page's permission checks with index 0, first for the order object and then for
    ''' the form.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(0, oB2CExpress)
        PageChkPrvForm(0)

    End Sub


End Class
