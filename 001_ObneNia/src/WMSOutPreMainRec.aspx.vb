Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Imports AlleVel
Imports WelraVio.CustomControls
Partial Public Class WMSOutPreMainRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' Business object shared by every method on this page. A new instance is made on each request,
    ''' so it holds only what this request has loaded or copied into it.
    ''' </summary>
    Public oOutPreMain As New Fennoza.AWWMSMain.WMSOutPreMain
    ''' <summary>
    ''' Numeric form of the MainKey request value. It only decides whether the customer selector is
    ''' locked, and it is separate from m_lKeyID, which decides between loading and creating.
    ''' </summary>
    Public lOutPreMainID As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The object must get the service before LoadFromDB, SaveToDB or any other call that needs
        ' it, so this runs first on every request.
        oOutPreMain.SetService(G_objService)
        lOutPreMainID = G_objService.SB_MyVal(Request("MainKey"))
        ' Controls are filled only on the first request. On a postback they keep the posted
        ' values, which SaveToObj then reads as the user's edits.
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If (oOutPreMain.LoadFromDB(m_lKeyID)) Then
                    ' Limits the customer contact lookup to the loaded customer. Each quote is
                    ' doubled, so a number such as O'K becomes O''K and stays inside the SQL
                    ' string literal.
                    Me.mtCustomerContactor.AttSQL = " And ObjectNo='" & Replace(oOutPreMain.PreOutCustomerNo, "'", "''") & "'"
                    ' The vendor contact lookup is filtered by PreBuyerNo, not by the vendor
                    ' number, so its choices follow the buyer.
                    Me.mtVenderContactor.AttSQL = " And ObjectNo='" & Replace(oOutPreMain.PreBuyerNo, "'", "''") & "'"
                    Call ShowFrObj()
                Else
                    ' On a failed load the error is kept for the page and also written straight to
                    ' the response, and no controls are filled.
                    m_strErrorMsg = "Load Data Error!" & oOutPreMain.ErrorMessage
                    Response.Write(oOutPreMain.ErrorMessage)
                End If
            Else
                ' A new record gets defaults: a generated flow number, the login parameters for
                ' people, department and warehouse, the current time for both dates, and the type
                ' from the OrderType request value. Parameter 101 fills both the maker and the
                ' planner.
                oOutPreMain.OutPreMainOrder = G_objService.FL_GenerateFlowNo(6001, "")
                oOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOutPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.OutPreMainDate = Now
                oOutPreMain.MakingDate = Now
                oOutPreMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                oOutPreMain.OutPreMainType = G_objService.SB_MyVal(Request("OrderType"))
                Call ShowFrObj()
            End If
        End If
        ' Button captions are set on every request, postbacks included.
        Me.BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        m_lInputChkIdx = 45110

        Me.mtPreOutCustomerNo.SelPara = "PreOutCustomerNo"
        Me.mtCustomerContactor.SelPara = "CustomerContactor"

        Me.mtPreBuyerNo.SelPara = "PreBuyerNo"
        Me.mtBuyAgentNo.SelPara = "BuyAgentNo"
        ' ShowFrObj has already run at this point on a first load, so this value is the loaded
        ' agent; on a postback it is the posted one. An empty agent leaves the buyer lookup
        ' unfiltered, and the quote doubling works as for the contact filters.
        If Me.mtBuyAgentNo.Value <> "" Then
            Me.mtPreBuyerNo.AttSQL = " And ObjectNo='" & Replace(Me.mtBuyAgentNo.Value, "'", "''") & "'"
        End If

        ' Once MainKey is positive, the customer can no longer be changed from this page.
        If lOutPreMainID > 0 Then
            Me.mtPreOutCustomerNo.Locked = True
        End If

        Me.CtlTabExt1.FormPageIndex = 10110

        ' Keys handed to the tabbed sub-pages: the record key, the order bill ID, the warehouse
        ' and the customer, in that fixed index order.
        Me.CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        Me.CtlTabExt1.TabPara(1) = CStr(Me.oOutPreMain.OrderBillID)
        Me.CtlTabExt1.TabPara(2) = Me.oOutPreMain.WareHouseNo
        Me.CtlTabExt1.TabPara(3) = Me.oOutPreMain.PreOutCustomerNo

        ' Runs last, so locking applies after every other control setting above.
        Call PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub
    ''' <summary>
    ''' For an existing key the record is reloaded first and then overwritten with form values.
    ''' Fields that SaveToObj does not touch therefore keep their stored values.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim blnFound As Boolean
        If m_lKeyID > 0 Then
            blnFound = oOutPreMain.LoadFromDB(m_lKeyID)
            If blnFound Then
                Call SaveToObj()
                blnFound = oOutPreMain.SaveToDB()
                If blnFound Then
                    ' Marks the page's object status as normal after a successful update.
                    Me.ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                Else
                    ' The message puts the object's status, as an integer, ahead of the save
                    ' error.
                    m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oOutPreMain.ObjStatus)) & "Save Data Error!" & oOutPreMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOutPreMain.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For a new record the object is fresh on this postback, so its values come only from
            ' the form plus the fixed values set in SaveToObj.
            Call SaveToObj()
            blnFound = oOutPreMain.SaveToDB()
            If blnFound Then
                ' Passes the new OutPreMainID as text to the base page's after-save setup.
                Call PageAfterSaveInit(CStr(oOutPreMain.OutPreMainID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOutPreMain.ErrorMessage
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies the object into the controls. When a field is added, it must also be added to
    ''' SaveToObj, or its edits will not be saved.
    ''' </summary>
    Private Sub ShowFrObj()
        Me.txtOutPreMainFlowNo.Value = oOutPreMain.OutPreMainFlowNo
        Me.txtOutPreMainCode.Value = oOutPreMain.OutPreMainCode
        Me.dtOutPreMainDate.Value = oOutPreMain.OutPreMainDate
        Me.txtOutPreMainTime.Value = oOutPreMain.OutPreMainTime
        ' Quantity is displayed here, but SaveToObj never writes it back. On an update it
        ' therefore keeps the value reloaded from the database.
        Me.nmOutPreMainQuantity.Value = oOutPreMain.OutPreMainQuantity
        Me.ctOutPreMainStatus.Value = oOutPreMain.OutPreMainStatus
        Me.txtOutPreMainNote.Value = oOutPreMain.OutPreMainNote
        Me.mtOutPrePersonNo.Value = oOutPreMain.OutPrePersonNo
        Me.mtDeparmentNo.Value = oOutPreMain.DepartmentNo
        Me.mtPreBuyerNo.Value = oOutPreMain.PreBuyerNo
        Me.mtPreOutCustomerNo.Value = oOutPreMain.PreOutCustomerNo
        Me.mtOutWareHouseNo.Value = oOutPreMain.WareHouseNo
        Me.ctOutPreMainType.Value = oOutPreMain.OutPreMainType
        Me.nmOutPreMainPkgQty.Value = oOutPreMain.OutPreMainPkgQty
        Me.nmOutPreMainWT.Value = oOutPreMain.OutPreMainWT
        Me.nmOutPreMainVol.Value = oOutPreMain.OutPreMainVol
        Me.mtMakingPersonNo.Value = oOutPreMain.MakingPersonNo
        Me.dtMakingDate.Value = oOutPreMain.MakingDate
        Me.txtOutPreContractCode.Value = oOutPreMain.OutPreContractCode
        Me.txtPreSendAddr.Value = oOutPreMain.PreSendAddr
        Me.dtOrderOutDate.Value = oOutPreMain.OrderOutDate


        ' Vendor, customer and agent contacts come next. The number fields feed the filtered
        ' lookups; the name fields are plain text.
        Me.mtVenderContactor.Value = oOutPreMain.VenderContactor
        Me.txtVenderTel.Value = oOutPreMain.VenderTel
        Me.txtVenderFax.Value = oOutPreMain.VenderFax
        Me.txtVenderEmail.Value = oOutPreMain.VenderEmail
        Me.mtCustomerContactor.Value = oOutPreMain.CustomerContactor
        Me.txtCustomerTel.Value = oOutPreMain.CustomerTel
        Me.txtCustomerFax.Value = oOutPreMain.CustomerFax
        Me.txtCustomerEmail.Value = oOutPreMain.CustomerEmail
        Me.mtBuyAgentNo.Value = oOutPreMain.BuyAgentNo
        Me.mtBuyAgentContactor.Value = oOutPreMain.BuyAgentContactor
        Me.txtBuyAgentTel.Value = oOutPreMain.BuyAgentTel
        Me.txtBuyAgentFax.Value = oOutPreMain.BuyAgentFax
        Me.txtBuyAgentEmail.Value = oOutPreMain.BuyAgentEmail
        Me.txtPreBuyerName.Value = oOutPreMain.PreBuyerName
        Me.txtVenderContactorName.Value = oOutPreMain.VenderContactorName
        Me.txtBuyAgentName.Value = oOutPreMain.BuyAgentName
        Me.txtBuyAgentContactorName.Value = oOutPreMain.BuyAgentContactorName
        Me.txtTruckCompanyName.Value = oOutPreMain.TruckCompanyName
        Me.txtCustomerCode.Value = oOutPreMain.CustomerCode
        Me.txtTransportCode.Value = oOutPreMain.TransportCode
        Me.txtOutPreMainOrder.Value = oOutPreMain.OutPreMainOrder

        Me.txtOutPreBarCode.Value = oOutPreMain.OutPreBarCode
        Me.txtInvoiceCode.Value = oOutPreMain.InvoiceCode
        Me.ctPreCommitFlag.Value = oOutPreMain.PreCommitFlag
        Me.dtPreCommitDate.Value = oOutPreMain.PreCommitDate
        Me.mtPreCommitPersonNo.Value = oOutPreMain.PreCommitPersonNo
        Me.ctPreConfirmFlag.Value = oOutPreMain.PreConfirmFlag
        Me.dtPreConfirmDate.Value = oOutPreMain.PreConfirmDate
        Me.mtPreConfirmPersonNo.Value = oOutPreMain.PreConfirmPersonNo
        Me.nmOutPreMainFeeWT.Value = oOutPreMain.OutPreMainFeeWT
        Me.nmOutPreMainPalletCount.Value = oOutPreMain.OutPreMainPalletCount
        Me.ctOutPreMainCarType.Value = oOutPreMain.OutPreMainCarType
        Me.txtOutPreMainCarNum.Value = oOutPreMain.OutPreMainCarNum
        Me.txtOutPreMainDriverName.Value = oOutPreMain.OutPreMainDriverName
        Me.txtOutPreMainDriverTel.Value = oOutPreMain.OutPreMainDriverTel
        Me.ctPickingFlag.Value = oOutPreMain.PickingFlag
        Me.dtPickingDate.Value = oOutPreMain.PickingDate
        Me.mtPickingPerson.Value = oOutPreMain.PickingPerson
        Me.ctOutFeePayType.Value = oOutPreMain.OutFeePayType
        Me.mtOutFeeGrpNo.Value = oOutPreMain.OutFeeGrpNo
        Me.ctSelectBillStatus.Value = oOutPreMain.SelectBillStatus
    End Sub
    ''' <summary>
    ''' Copies control values into the object. Option Strict Off lets each control value convert
    ''' implicitly to the property's type, and a value that does not convert fails at run time.
    ''' </summary>
    Private Sub SaveToObj()
        oOutPreMain.OutPreMainFlowNo = Me.txtOutPreMainFlowNo.Value
        oOutPreMain.OutPreMainCode = Me.txtOutPreMainCode.Value
        oOutPreMain.OutPreMainDate = Me.dtOutPreMainDate.Value
        oOutPreMain.OutPreMainTime = Me.txtOutPreMainTime.Value
        oOutPreMain.OutPreMainStatus = Me.ctOutPreMainStatus.Value
        oOutPreMain.OutPreMainNote = Me.txtOutPreMainNote.Value
        oOutPreMain.OutPrePersonNo = Me.mtOutPrePersonNo.Value
        oOutPreMain.DepartmentNo = Me.mtDeparmentNo.Value
        oOutPreMain.PreBuyerNo = Me.mtPreBuyerNo.Value
        oOutPreMain.PreOutCustomerNo = Me.mtPreOutCustomerNo.Value
        oOutPreMain.WareHouseNo = Me.mtOutWareHouseNo.Value
        oOutPreMain.OutPreMainType = Me.ctOutPreMainType.Value
        oOutPreMain.MakingPersonNo = Me.mtMakingPersonNo.Value
        oOutPreMain.MakingDate = Me.dtMakingDate.Value
        oOutPreMain.OutPreContractCode = Me.txtOutPreContractCode.Value
        oOutPreMain.PreSendAddr = Me.txtPreSendAddr.Value
        oOutPreMain.OrderOutDate = Me.dtOrderOutDate.Value
        oOutPreMain.VenderContactor = Me.mtVenderContactor.Value
        oOutPreMain.VenderTel = Me.txtVenderTel.Value
        oOutPreMain.VenderFax = Me.txtVenderFax.Value
        oOutPreMain.VenderEmail = Me.txtVenderEmail.Value
        oOutPreMain.CustomerContactor = Me.mtCustomerContactor.Value
        oOutPreMain.CustomerTel = Me.txtCustomerTel.Value
        oOutPreMain.CustomerFax = Me.txtCustomerFax.Value
        oOutPreMain.CustomerEmail = Me.txtCustomerEmail.Value
        oOutPreMain.BuyAgentNo = Me.mtBuyAgentNo.Value
        oOutPreMain.BuyAgentContactor = Me.mtBuyAgentContactor.Value
        oOutPreMain.BuyAgentTel = Me.txtBuyAgentTel.Value
        oOutPreMain.BuyAgentFax = Me.txtBuyAgentFax.Value
        oOutPreMain.BuyAgentEmail = Me.txtBuyAgentEmail.Value
        oOutPreMain.PreBuyerName = Me.txtPreBuyerName.Value
        oOutPreMain.VenderContactorName = Me.txtVenderContactorName.Value
        oOutPreMain.BuyAgentName = Me.txtBuyAgentName.Value
        oOutPreMain.BuyAgentContactorName = Me.txtBuyAgentContactorName.Value
        oOutPreMain.TruckCompanyName = Me.txtTruckCompanyName.Value
        oOutPreMain.CustomerCode = Me.txtCustomerCode.Value
        oOutPreMain.TransportCode = Me.txtTransportCode.Value
        oOutPreMain.OutPreMainOrder = Me.txtOutPreMainOrder.Value
        oOutPreMain.OutPreBarCode = Me.txtOutPreBarCode.Value
        oOutPreMain.InvoiceCode = Me.txtInvoiceCode.Value
        oOutPreMain.PreCommitFlag = Me.ctPreCommitFlag.Value
        oOutPreMain.PreCommitDate = Me.dtPreCommitDate.Value
        oOutPreMain.PreCommitPersonNo = Me.mtPreCommitPersonNo.Value
        oOutPreMain.PreConfirmFlag = Me.ctPreConfirmFlag.Value
        oOutPreMain.PreConfirmDate = Me.dtPreConfirmDate.Value
        oOutPreMain.PreConfirmPersonNo = Me.mtPreConfirmPersonNo.Value
        oOutPreMain.OutPreMainFeeWT = Me.nmOutPreMainFeeWT.Value
        oOutPreMain.OutPreMainPalletCount = Me.nmOutPreMainPalletCount.Value
        oOutPreMain.OutPreMainCarType = Me.ctOutPreMainCarType.Value
        oOutPreMain.OutPreMainCarNum = Me.txtOutPreMainCarNum.Value
        oOutPreMain.OutPreMainDriverName = Me.txtOutPreMainDriverName.Value
        oOutPreMain.OutPreMainDriverTel = Me.txtOutPreMainDriverTel.Value
        oOutPreMain.PickingFlag = Me.ctPickingFlag.Value
        oOutPreMain.PickingDate = Me.dtPickingDate.Value
        oOutPreMain.PickingPerson = Me.mtPickingPerson.Value
        oOutPreMain.OutFeePayType = Me.ctOutFeePayType.Value
        oOutPreMain.OutFeeGrpNo = Me.mtOutFeeGrpNo.Value
        ' Written on every save whatever the form shows, so this type value is never taken from
        ' user input.
        oOutPreMain.WMSInnerType = 10
        oOutPreMain.SelectBillStatus = Me.ctSelectBillStatus.Value
    End Sub
    ''' <summary>
    ''' Locks the whole form once the object carries an outbound order ID greater than zero; a zero
    ''' or negative ID leaves it editable.
    ''' </summary>
    Private Sub PrvCheck()
        If oOutPreMain.OutMainID > 0 Then
            Call PageLockForm()
        End If
    End Sub
End Class
