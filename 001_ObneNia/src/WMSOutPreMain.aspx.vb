Imports System.Web.UI
Imports CalvoBex

''' <summary>
''' Binds one outbound pre-order object to the form's controls so it can be created or edited. On
''' the first request, Page_Load either loads the record named by m_lKeyID or fills a new object
''' with defaults, then ShowFrObj copies the object into the controls. On every request it sets
''' captions, lookup filters and tab parameters, and ends with PrvCheck, which locks the form once
''' an outbound record is linked. Saving goes from BtnSave to DoSave, which calls SaveToObj
''' (controls to object) and then SaveToDB. ShowFrObj and SaveToObj are mirror mappings and must
''' change together.
''' </summary>
Public Class WMSOutPreMainConRec : Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new instance is made on every request. It holds data only after LoadFromDB, after the
    ''' default-seeding branch, or after SaveToObj in DoSave.
    ''' </summary>
    Public oOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain
    ''' <summary>
    ''' Read from the "MainKey" request value on every request. It is separate from m_lKeyID and is
    ''' used only to decide whether the customer selector is locked.
    ''' </summary>
    Public lOutPreMainID As Integer

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bResult As Boolean
        ' The service must be attached before LoadFromDB or SaveToDB is called on the object.
        oOutPreMain.SetService(G_objService)
        lOutPreMainID = G_objService.SB_MyVal(Request("MainKey"))
        If IsPostBack = False Then
            ' A positive m_lKeyID means an existing record is being edited. Zero or less means a
            ' new one is being created.
            If m_lKeyID > 0 Then
                bResult = oOutPreMain.LoadFromDB(m_lKeyID)
                If bResult = True Then
                    ' Narrows the customer and vendor contactor lookups to the loaded customer and
                    ' buyer. Single quotes are doubled so that a quote in the number cannot end
                    ' the SQL literal; for example, O'Neil becomes O''Neil.
                    mtCustomerContactor.AttSQL = " And ObjectNo='" & Replace(oOutPreMain.PreOutCustomerNo, "'", "''") & "'"
                    mtVenderContactor.AttSQL = " And ObjectNo='" & Replace(oOutPreMain.PreBuyerNo, "'", "''") & "'"
                    ShowFrObj()
                Else
                    ' On a load failure the message is written to the response and the method
                    ' returns. Captions, lookup settings, tab parameters and the lock check below
                    ' are then skipped.
                    m_strErrorMsg = "Load Data Error!" & oOutPreMain.ErrorMessage
                    Response.Write(oOutPreMain.ErrorMessage)
                    Exit Sub
                End If
            Else
                ' A new order gets a generated order number, login-derived maker, department,
                ' person and warehouse, today's date for both dates, and the type passed as
                ' "OrderType" in the request.
                oOutPreMain.OutPreMainOrder = G_objService.FL_GenerateFlowNo(6001)
                oOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOutPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.OutPreMainDate = Now()
                oOutPreMain.MakingDate = Now()
                oOutPreMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                oOutPreMain.OutPreMainType = G_objService.SB_MyVal(Request("OrderType"))
                ShowFrObj()
            End If
        Else
            If m_lKeyID > 0 Then
                oOutPreMain.LoadFromDB(m_lKeyID)
            End If
        End If
        ' These run on every request, postbacks included, so the button text and tooltip are
        ' always reset from the caption table.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 45130
        ' Each selector gets a parameter name matching its field.
        mtPreOutCustomerNo.SelPara = "PreOutCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtPreBuyerNo.SelPara = "PreBuyerNo"
        mtBuyAgentNo.SelPara = "BuyAgentNo"
        ' The buyer lookup is limited to the selected agent only when an agent is set. On the
        ' first load this reads the value ShowFrObj has just written; for example, agent A01 gives
        ' " And ObjectNo='A01'".
        If mtBuyAgentNo.Value <> "" Then
            mtPreBuyerNo.AttSQL = " And ObjectNo='" & Replace(mtBuyAgentNo.Value, "'", "''") & "'"
        End If
        ' The customer cannot be changed when a positive MainKey was supplied.
        If lOutPreMainID > 0 Then
            mtPreOutCustomerNo.Locked = True
        End If
        CtlTabExt1.FormPageIndex = 10111
        ' The tabs receive the key ID, order bill, warehouse and customer. Appending "" turns a
        ' Nothing value into an empty string.
        CtlTabExt1.TabPara(0) = m_lKeyID
        CtlTabExt1.TabPara(1) = oOutPreMain.OrderBillID & ""
        CtlTabExt1.TabPara(2) = oOutPreMain.WareHouseNo & ""
        CtlTabExt1.TabPara(3) = oOutPreMain.PreOutCustomerNo & ""
        ' Runs last, so the lock applies after every control above has been configured.
        PrvCheck()
    End Sub

#Region " Web Form Designer Generated Code "

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        ' The result of DoSave is ignored. Failures are reported only through m_strErrorMsg.
        DoSave()
    End Sub

#End Region
    ''' <summary>
    ''' Existing records are reloaded first, so properties with no control keep their stored values.
    ''' SaveToObj then overwrites only the mapped fields before the save.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim bResult As Boolean
        If m_lKeyID > 0 Then
            bResult = oOutPreMain.LoadFromDB(m_lKeyID)
            If bResult = True Then
                SaveToObj()
                bResult = oOutPreMain.SaveToDB
                If bResult = True Then
                    ' Marks the page as editing an existing object, which is kept in ViewState for
                    ' later postbacks.
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SB_EDIT
                Else
                    ' Every failure path sets m_strErrorMsg and exits, so the ViewState status
                    ' stays unchanged.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(oOutPreMain.ObjStatus) & "Save Data Error!" & oOutPreMain.ErrorMessage
                    Exit Function
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOutPreMain.ErrorMessage & "Key=" & m_lKeyID
                Exit Function
            End If
        Else
            ' A new record is filled only from the controls. After a successful save,
            ' PageAfterSaveInit receives the ID assigned by SaveToDB.
            SaveToObj()
            bResult = oOutPreMain.SaveToDB()
            If bResult = True Then
                PageAfterSaveInit(oOutPreMain.OutPreMainID)
            Else
                m_strErrorMsg = "Save Data Error!" & oOutPreMain.ErrorMessage()
                Exit Function
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies each object property into its control. Every line here has a matching reverse line in
    ''' SaveToObj.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOutPreMainFlowNo.Value = oOutPreMain.OutPreMainFlowNo
        txtOutPreMainCode.Value = oOutPreMain.OutPreMainCode
        dtOutPreMainDate.Value = oOutPreMain.OutPreMainDate
        txtOutPreMainTime.Value = oOutPreMain.OutPreMainTime
        nmOutPreMainQuantity.Value = oOutPreMain.OutPreMainQuantity
        ctOutPreMainStatus.Value = oOutPreMain.OutPreMainStatus
        txtOutPreMainNote.Value = oOutPreMain.OutPreMainNote
        mtOutPrePersonNo.Value = oOutPreMain.OutPrePersonNo
        mtDeparmentNo.Value = oOutPreMain.DepartmentNo
        mtPreBuyerNo.Value = oOutPreMain.PreBuyerNo
        mtPreOutCustomerNo.Value = oOutPreMain.PreOutCustomerNo
        mtOutWareHouseNo.Value = oOutPreMain.WareHouseNo
        ctOutPreMainType.Value = oOutPreMain.OutPreMainType
        nmOutPreMainPkgQty.Value = oOutPreMain.OutPreMainPkgQty
        nmOutPreMainWT.Value = oOutPreMain.OutPreMainWT
        nmOutPreMainVol.Value = oOutPreMain.OutPreMainVol
        mtMakingPersonNo.Value = oOutPreMain.MakingPersonNo
        dtMakingDate.Value = oOutPreMain.MakingDate
        txtOutPreContractCode.Value = oOutPreMain.OutPreContractCode
        txtPreSendAddr.Value = oOutPreMain.PreSendAddr
        dtOrderOutDate.Value = oOutPreMain.OrderOutDate
        mtVenderContactor.Value = oOutPreMain.VenderContactor
        txtVenderTel.Value = oOutPreMain.VenderTel
        txtVenderFax.Value = oOutPreMain.VenderFax
        txtVenderEmail.Value = oOutPreMain.VenderEmail
        mtCustomerContactor.Value = oOutPreMain.CustomerContactor
        txtCustomerTel.Value = oOutPreMain.CustomerTel
        txtCustomerFax.Value = oOutPreMain.CustomerFax
        txtCustomerEmail.Value = oOutPreMain.CustomerEmail
        mtBuyAgentNo.Value = oOutPreMain.BuyAgentNo
        mtBuyAgentContactor.Value = oOutPreMain.BuyAgentContactor
        txtBuyAgentTel.Value = oOutPreMain.BuyAgentTel
        txtBuyAgentFax.Value = oOutPreMain.BuyAgentFax
        txtBuyAgentEmail.Value = oOutPreMain.BuyAgentEmail
        txtPreBuyerName.Value = oOutPreMain.PreBuyerName
        txtVenderContactorName.Value = oOutPreMain.VenderContactorName
        txtBuyAgentName.Value = oOutPreMain.BuyAgentName
        txtBuyAgentContactorName.Value = oOutPreMain.BuyAgentContactorName
        txtTruckCompanyName.Value = oOutPreMain.TruckCompanyName
        txtCustomerCode.Value = oOutPreMain.CustomerCode
        txtTransportCode.Value = oOutPreMain.TransportCode
        txtOutPreMainOrder.Value = oOutPreMain.OutPreMainOrder
        txtOutPreBarCode.Value = oOutPreMain.OutPreBarCode
        txtInvoiceCode.Value = oOutPreMain.InvoiceCode
        ctPreCommitFlag.Value = oOutPreMain.PreCommitFlag
        dtPreCommitDate.Value = oOutPreMain.PreCommitDate
        mtPreCommitPersonNo.Value = oOutPreMain.PreCommitPersonNo
        ctPreConfirmFlag.Value = oOutPreMain.PreConfirmFlag
        dtPreConfirmDate.Value = oOutPreMain.PreConfirmDate
        mtPreConfirmPersonNo.Value = oOutPreMain.PreConfirmPersonNo
        nmOutPreMainFeeWT.Value = oOutPreMain.OutPreMainFeeWT
        nmOutPreMainPalletCount.Value = oOutPreMain.OutPreMainPalletCount
        ctOutPreMainCarType.Value = oOutPreMain.OutPreMainCarType
        txtOutPreMainCarNum.Value = oOutPreMain.OutPreMainCarNum
        txtOutPreMainDriverName.Value = oOutPreMain.OutPreMainDriverName
        txtOutPreMainDriverTel.Value = oOutPreMain.OutPreMainDriverTel
        ctPickingFlag.Value = oOutPreMain.PickingFlag
        dtPickingDate.Value = oOutPreMain.PickingDate
        mtPickingPerson.Value = oOutPreMain.PickingPerson
        ctOutFeePayType.Value = oOutPreMain.OutFeePayType
        mtOutFeeGrpNo.Value = oOutPreMain.OutFeeGrpNo
        ctSelectBillStatus.Value = oOutPreMain.SelectBillStatus
    End Sub
    ''' <summary>
    ''' Copies the controls back into the object. Quantity, package count, weight and volume are
    ''' shown by ShowFrObj but are not copied back here, so they keep whatever value the object
    ''' already holds.
    ''' </summary>
    Private Sub SaveToObj()
        oOutPreMain.OutPreMainFlowNo = txtOutPreMainFlowNo.Value
        oOutPreMain.OutPreMainCode = txtOutPreMainCode.Value
        oOutPreMain.OutPreMainDate = dtOutPreMainDate.Value
        oOutPreMain.OutPreMainTime = txtOutPreMainTime.Value
        oOutPreMain.OutPreMainStatus = ctOutPreMainStatus.Value
        oOutPreMain.OutPreMainNote = txtOutPreMainNote.Value
        oOutPreMain.OutPrePersonNo = mtOutPrePersonNo.Value
        oOutPreMain.DepartmentNo = mtDeparmentNo.Value
        oOutPreMain.PreBuyerNo = mtPreBuyerNo.Value
        oOutPreMain.PreOutCustomerNo = mtPreOutCustomerNo.Value
        oOutPreMain.WareHouseNo = mtOutWareHouseNo.Value
        oOutPreMain.OutPreMainType = ctOutPreMainType.Value
        oOutPreMain.MakingPersonNo = mtMakingPersonNo.Value
        oOutPreMain.MakingDate = dtMakingDate.Value
        oOutPreMain.OutPreContractCode = txtOutPreContractCode.Value
        oOutPreMain.PreSendAddr = txtPreSendAddr.Value
        oOutPreMain.OrderOutDate = dtOrderOutDate.Value
        oOutPreMain.VenderContactor = mtVenderContactor.Value
        oOutPreMain.VenderTel = txtVenderTel.Value
        oOutPreMain.VenderFax = txtVenderFax.Value
        oOutPreMain.VenderEmail = txtVenderEmail.Value
        oOutPreMain.CustomerContactor = mtCustomerContactor.Value
        oOutPreMain.CustomerTel = txtCustomerTel.Value
        oOutPreMain.CustomerFax = txtCustomerFax.Value
        oOutPreMain.CustomerEmail = txtCustomerEmail.Value
        oOutPreMain.BuyAgentNo = mtBuyAgentNo.Value
        oOutPreMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oOutPreMain.BuyAgentTel = txtBuyAgentTel.Value
        oOutPreMain.BuyAgentFax = txtBuyAgentFax.Value
        oOutPreMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oOutPreMain.PreBuyerName = txtPreBuyerName.Value
        oOutPreMain.VenderContactorName = txtVenderContactorName.Value
        oOutPreMain.BuyAgentName = txtBuyAgentName.Value
        oOutPreMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oOutPreMain.TruckCompanyName = txtTruckCompanyName.Value
        oOutPreMain.CustomerCode = txtCustomerCode.Value
        oOutPreMain.TransportCode = txtTransportCode.Value
        oOutPreMain.OutPreMainOrder = txtOutPreMainOrder.Value
        oOutPreMain.OutPreBarCode = txtOutPreBarCode.Value
        oOutPreMain.InvoiceCode = txtInvoiceCode.Value
        oOutPreMain.PreCommitFlag = ctPreCommitFlag.Value
        oOutPreMain.PreCommitDate = dtPreCommitDate.Value
        oOutPreMain.PreCommitPersonNo = mtPreCommitPersonNo.Value
        oOutPreMain.PreConfirmFlag = ctPreConfirmFlag.Value
        oOutPreMain.PreConfirmDate = dtPreConfirmDate.Value
        oOutPreMain.PreConfirmPersonNo = mtPreConfirmPersonNo.Value
        oOutPreMain.OutPreMainFeeWT = nmOutPreMainFeeWT.Value
        oOutPreMain.OutPreMainPalletCount = nmOutPreMainPalletCount.Value
        oOutPreMain.OutPreMainCarType = ctOutPreMainCarType.Value
        oOutPreMain.OutPreMainCarNum = txtOutPreMainCarNum.Value
        oOutPreMain.OutPreMainDriverName = txtOutPreMainDriverName.Value
        oOutPreMain.OutPreMainDriverTel = txtOutPreMainDriverTel.Value
        oOutPreMain.PickingFlag = ctPickingFlag.Value
        oOutPreMain.PickingDate = dtPickingDate.Value
        oOutPreMain.PickingPerson = mtPickingPerson.Value
        oOutPreMain.OutFeePayType = ctOutFeePayType.Value
        oOutPreMain.OutFeeGrpNo = mtOutFeeGrpNo.Value
        ' Always set to 10 on every save, whatever the record held before, because no control maps
        ' this field.
        oOutPreMain.WMSInnerType = 10
        oOutPreMain.SelectBillStatus = ctSelectBillStatus.Value
    End Sub
    ''' <summary>
    ''' Locks the whole form when the object carries a positive OutMainID, meaning an outbound
    ''' record is already linked. On a postback Page_Load reloads the object from the stored record
    ''' when m_lKeyID is positive.
    ''' </summary>
    Private Sub PrvCheck()
        If oOutPreMain.OutMainID > 0 Then
            PageLockForm()
        End If
    End Sub
End Class
