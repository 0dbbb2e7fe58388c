Imports CalvoBex
Imports WelraVio.CustomControls

Imports Fennoza.AWWMSMain
''' <summary>
''' Binds one WMSOutMain record to the form. Page_Load fills the object from the database, or seeds
''' it with defaults, and pushes it into the controls through ShowFrObj. BtnSave posts back, and
''' DoSave pulls the control values into the object through SaveToObj before calling SaveToDB.
''' PrvCheck then applies the permission and lock rules at the end of every request.
''' </summary>
Public Class WMSOutMainRec
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Controls prefixed txt, dt, nm and ct hold plain values copied field by field in ShowFrObj
    ''' and SaveToObj. The mt controls are selectors that Page_Load also gives a SelPara name and,
    ''' for some of them, an AttSQL filter fragment.
    ''' </summary>
    Protected WithEvents txtOutMainFlowNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtOutMainCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTransportCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtOutMainOrder As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtOutPreBarCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtOutWareHouseNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtPreOutCustomerNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDeparmentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctOutMainStatus As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctOutMainType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCustomerContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtCustomerTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtBuyAgentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtOutPreContractCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtOutPrePersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtOutMainTime As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtOrderOutDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtBuyAgentName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtBuyAgentContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtBuyAgentContactorName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtPreBuyerNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtPreSendAddr As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtPreBuyerName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtVenderContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtVenderContactorName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtOutMainDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtInvoiceCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    ''' <summary>
    ''' ShowFrObj writes this control, but SaveToObj never reads it, so the quantity shown here is
    ''' not copied back to the object on save.
    ''' </summary>
    Protected WithEvents nmOutMainQuantity As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmOutMainPkgQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmOutMainWT As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmOutMainVol As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctPreCommitFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtPreCommitDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtPreCommitPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctPreConfirmFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtPreConfirmDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtPreConfirmPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents nmOutMainFeeWT As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmOutMainPalletCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctOutPreMainCarType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtOutMainCarNum As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtOutMainDriverName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtOutMainDriverTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctPickingFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtPickingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtPickingPerson As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents dtStatusDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtStatusPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctOutFeePayType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtOutFeeGrpNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctWMSInnerType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents nmBillCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmMaxBillCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents ctSelectBillStatus As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtPreVenderNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtOutMainNote As Global.WelraVio.CustomControls.CtlText
    ''' <summary>
    ''' Page_Load gives this tab control a fixed FormPageIndex and two TabPara values: the record
    ''' key and the order's OrderBillID.
    ''' </summary>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Created anew on every request. Page_Load loads a stored order on every request, and DoSave
    ''' reloads it before saving.
    ''' </summary>
    Public oOutMain As New WMSOutMain
    Public oWMSOutPreItem As New WMSOutPreItem
    ''' <summary>
    ''' Parsed from the MainKey request value with SB_MyVal. It is used only to lock the customer
    ''' selector, while loading and saving are driven by m_lKeyID instead.
    ''' </summary>
    Public lOutMainID As Integer

    ''' <summary>
    ''' The order matters: set the services, fill the controls on the first request only, apply
    ''' settings needed on every request, then run PrvCheck last so its permission and lock rules
    ''' override anything set earlier.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Both business objects must hold G_objService before any LoadFromDB or SaveToDB call, so
        ' this runs first on every request, postbacks included.
        oWMSOutPreItem.SetService(G_objService)
        oOutMain.SetService(G_objService)
        lOutMainID = G_objService.SB_MyVal(Request("MainKey"))
        ' On a postback ShowFrObj is not called again, so it cannot overwrite what the user
        ' entered before DoSave copies the controls into the object.
        If Not IsPostBack Then '第一次调入
            ' A positive m_lKeyID opens an existing order; zero or a negative value starts a new
            ' one.
            If m_lKeyID > 0 Then
                If oOutMain.LoadFromDB(m_lKeyID) = True Then
                    ' Limits the two contact selectors to contacts of the order's own customer and
                    ' buyer. Single quotes are doubled so the number stays inside the SQL string
                    ' literal; for example O'K becomes O''K.
                    mtCustomerContactor.AttSQL = " And ObjectNo='" & Replace(oOutMain.OutCustomerNo, "'", "''") & "'"
                    mtVenderContactor.AttSQL = " And ObjectNo='" & Replace(oOutMain.BuyerNo, "'", "''") & "'"
                    ShowFrObj()
                Else
                    ' On a failed load the message goes both into m_strErrorMsg and straight into
                    ' the response, and ShowFrObj is skipped, so the controls keep their initial
                    ' state.
                    m_strErrorMsg = "Load Data Error!" + oOutMain.ErrorMessage
                    Response.Write(oOutMain.ErrorMessage)
                End If
            Else
                ' New-order defaults exist only in the object until ShowFrObj displays them, and
                ' nothing is written until Save. MakingPersonNo and OutPersonNo both take login
                ' parameter 101, the department takes 100 and the warehouse takes 110. Both dates
                ' get the current server time.
                oOutMain.OutMainOrder = G_objService.FL_GenerateFlowNo(6001, "")
                oOutMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOutMain.DepartmentNo = G_objService.LG_GetParaStr(100)
                oOutMain.OutPersonNo = G_objService.LG_GetParaStr(101)
                oOutMain.OutMainDate = Now()
                oOutMain.MakingDate = Now()
                oOutMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                ' OrderType comes from the query string and passes through SB_MyVal, the same
                ' conversion used for MainKey.
                oOutMain.OutMainType = G_objService.SB_MyVal(Request("OrderType"))
                ShowFrObj()
            End If
        ElseIf m_lKeyID > 0 Then
            oOutMain.LoadFromDB(m_lKeyID)
        End If
        ' Caption and tooltip are looked up again on every request, including postbacks.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        mtPreOutCustomerNo.SelPara = "PreOutCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtPreBuyerNo.SelPara = "PreBuyerNo"
        mtBuyAgentNo.SelPara = "BuyAgentNo"
        ' On a postback the agent selector holds the submitted agent, so the buyer list follows
        ' the current choice; agent A01 gives " And ObjectNo='A01'". When no agent is chosen, this
        ' line leaves the buyer filter untouched.
        If mtBuyAgentNo.Value <> "" Then
            mtPreBuyerNo.AttSQL = " And ObjectNo='" + Replace(mtBuyAgentNo.Value, "'", "''") + "'"
        End If
        ' Once an existing order is opened through MainKey, its customer can no longer be changed
        ' from this page.
        If lOutMainID > 0 Then
            mtPreOutCustomerNo.Locked = True
        End If
        CtlTabExt1.FormPageIndex = 10120
        ' For a new order this passes the key as text, for example "0". On a postback OrderBillID
        ' is read from the order loaded above.
        CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        CtlTabExt1.TabPara(1) = CStr(oOutMain.OrderBillID)
        PrvCheck()
    End Sub
    ''' <summary>
    ''' Runs after Page_Load, so the services are already set on oOutMain when DoSave uses it.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' Failures are reported through m_strErrorMsg instead of exceptions. The edit path reloads the
    ''' stored record first, so fields this form never writes keep their stored values; the control
    ''' values are then copied over it.
    ''' </summary>
    Private Function DoSave() As Boolean
        If m_lKeyID > 0 Then
            ' This reload gives the object its stored state and identity before the form values
            ' are applied, because the object is new on every request and Page_Load loaded it only
            ' on the first one.
            If oOutMain.LoadFromDB(m_lKeyID) = True Then
                SaveToObj()
                If oOutMain.SaveToDB() = True Then
                    ' Marks the page state as saved in ViewState after a successful update of an
                    ' existing order.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.DataSaved
                Else
                    ' Includes the object's ObjStatus as an integer so the failure message shows
                    ' what state SaveToDB found the object in.
                    m_strErrorMsg = "objStatus=" + Convert.ToString(CInt(oOutMain.ObjStatus)) + "Save Data Error!" + oOutMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oOutMain.ErrorMessage + "Key=" & m_lKeyID
            End If
        Else
            ' A new order starts from the freshly constructed object, so fields SaveToObj does not
            ' set, such as OutMainQuantity, keep whatever the constructor gave them.
            SaveToObj()
            If oOutMain.SaveToDB() = True Then
                ' Hands the generated OutMainID, as text, to PageAfterSaveInit together with an
                ' empty string and 0.
                PageAfterSaveInit(CStr(oOutMain.OutMainID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oOutMain.ErrorMessage
            End If
        End If
    End Function
    ''' <summary>
    ''' Copies the object into the controls one field at a time, as the reverse of SaveToObj. A
    ''' field added to the page needs a line in both methods, or it will be shown but not saved, or
    ''' saved but not shown.
    ''' </summary>
    Private Sub ShowFrObj()
        txtOutMainFlowNo.Value = oOutMain.OutMainFlowNo
        txtOutMainCode.Value = oOutMain.OutMainCode
        dtOutMainDate.Value = oOutMain.OutMainDate
        txtOutMainTime.Value = oOutMain.OutMainTime
        nmOutMainQuantity.Value = oOutMain.OutMainQuantity
        ctOutMainStatus.Value = oOutMain.OutMainStatus
        txtOutMainNote.Value = oOutMain.OutMainNote
        mtOutPrePersonNo.Value = oOutMain.OutPersonNo
        mtDeparmentNo.Value = oOutMain.DepartmentNo
        mtPreBuyerNo.Value = oOutMain.BuyerNo
        mtPreOutCustomerNo.Value = oOutMain.OutCustomerNo
        mtOutWareHouseNo.Value = oOutMain.WareHouseNo
        ctOutMainType.Value = oOutMain.OutMainType
        nmOutMainPkgQty.Value = oOutMain.OutMainPkgQty
        nmOutMainWT.Value = oOutMain.OutMainWT
        nmOutMainVol.Value = oOutMain.OutMainVol
        mtMakingPersonNo.Value = oOutMain.MakingPersonNo
        dtMakingDate.Value = oOutMain.MakingDate

        txtOutPreContractCode.Value = oOutMain.OutContractCode

        txtPreSendAddr.Value = oOutMain.SendAddr
        mtVenderContactor.Value = oOutMain.VenderContactor
        txtVenderTel.Value = oOutMain.VenderTel
        txtVenderFax.Value = oOutMain.VenderFax
        txtVenderEmail.Value = oOutMain.VenderEmail

        mtCustomerContactor.Value = oOutMain.CustomerContactor
        txtCustomerTel.Value = oOutMain.CustomerTel
        txtCustomerFax.Value = oOutMain.CustomerFax
        txtCustomerEmail.Value = oOutMain.CustomerEmail

        mtBuyAgentNo.Value = oOutMain.BuyAgentNo
        mtBuyAgentContactor.Value = oOutMain.BuyAgentContactor
        txtBuyAgentTel.Value = oOutMain.BuyAgentTel
        txtBuyAgentFax.Value = oOutMain.BuyAgentFax
        txtBuyAgentEmail.Value = oOutMain.BuyAgentEmail

        txtPreBuyerName.Value = oOutMain.BuyerName
        txtVenderContactorName.Value = oOutMain.VenderContactorName
        txtBuyAgentName.Value = oOutMain.BuyAgentName
        txtBuyAgentContactorName.Value = oOutMain.BuyAgentContactorName
        txtTruckCompanyName.Value = oOutMain.TruckCompanyName

        txtCustomerCode.Value = oOutMain.CustomerCode
        txtTransportCode.Value = oOutMain.TransportCode
        txtOutMainOrder.Value = oOutMain.OutMainOrder
        txtOutPreBarCode.Value = oOutMain.OutBarCode
        txtInvoiceCode.Value = oOutMain.InvoiceCode
        ctPreCommitFlag.Value = oOutMain.CommitFlag
        dtPreCommitDate.Value = oOutMain.CommitDate
        mtPreCommitPersonNo.Value = oOutMain.CommitPersonNo
        ctPreConfirmFlag.Value = oOutMain.ConfirmFlag
        dtPreConfirmDate.Value = oOutMain.ConfirmDate
        mtPreConfirmPersonNo.Value = oOutMain.ConfirmPersonNo
        nmOutMainFeeWT.Value = oOutMain.OutMainFeeWT
        nmOutMainPalletCount.Value = oOutMain.OutMainPalletCount
        ctOutPreMainCarType.Value = oOutMain.OutMainCarType
        txtOutMainCarNum.Value = oOutMain.OutMainCarNum
        txtOutMainDriverName.Value = oOutMain.OutMainDriveName
        txtOutMainDriverTel.Value = oOutMain.OutMainDriveTel

        ctOutFeePayType.Value = oOutMain.OutFeePayType
        mtOutFeeGrpNo.Value = oOutMain.OutFeeGrpNo
        ctWMSInnerType.Value = oOutMain.WMSInnerType
    End Sub
    '显示CtlText内容到对象，不做合法性检查，不合法的内容在检查时提示

    Private Sub SaveToObj()
        ' Mirrors ShowFrObj field for field, except OutMainQuantity. On the edit path that value
        ' therefore keeps what LoadFromDB read.
        oOutMain.OutMainFlowNo = txtOutMainFlowNo.Value
        oOutMain.OutMainCode = txtOutMainCode.Value
        oOutMain.OutMainDate = dtOutMainDate.Value
        oOutMain.OutMainTime = txtOutMainTime.Value

        ' Status, commit and confirm flags, their dates and their persons are taken exactly as the
        ' controls hold them. Whatever those controls contain at post time is what SaveToDB
        ' receives.
        oOutMain.OutMainStatus = ctOutMainStatus.Value
        oOutMain.OutMainNote = txtOutMainNote.Value
        oOutMain.OutPersonNo = mtOutPrePersonNo.Value
        oOutMain.DepartmentNo = mtDeparmentNo.Value
        oOutMain.BuyerNo = mtPreBuyerNo.Value
        oOutMain.OutCustomerNo = mtPreOutCustomerNo.Value
        oOutMain.WareHouseNo = mtOutWareHouseNo.Value
        oOutMain.OutMainType = ctOutMainType.Value
        oOutMain.OutMainPkgQty = nmOutMainPkgQty.Value
        oOutMain.OutMainWT = nmOutMainWT.Value
        oOutMain.OutMainVol = nmOutMainVol.Value
        oOutMain.MakingPersonNo = mtMakingPersonNo.Value
        oOutMain.MakingDate = dtMakingDate.Value

        oOutMain.OutContractCode = txtOutPreContractCode.Value

        oOutMain.SendAddr = txtPreSendAddr.Value
        oOutMain.VenderContactor = mtVenderContactor.Value
        oOutMain.VenderTel = txtVenderTel.Value
        oOutMain.VenderFax = txtVenderFax.Value
        oOutMain.VenderEmail = txtVenderEmail.Value

        oOutMain.CustomerContactor = mtCustomerContactor.Value
        oOutMain.CustomerTel = txtCustomerTel.Value
        oOutMain.CustomerFax = txtCustomerFax.Value
        oOutMain.CustomerEmail = txtCustomerEmail.Value

        oOutMain.BuyAgentNo = mtBuyAgentNo.Value
        oOutMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oOutMain.BuyAgentTel = txtBuyAgentTel.Value
        oOutMain.BuyAgentFax = txtBuyAgentFax.Value
        oOutMain.BuyAgentEmail = txtBuyAgentEmail.Value

        oOutMain.BuyerName = txtPreBuyerName.Value
        oOutMain.VenderContactorName = txtVenderContactorName.Value
        oOutMain.BuyAgentName = txtBuyAgentName.Value
        oOutMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oOutMain.TruckCompanyName = txtTruckCompanyName.Value

        oOutMain.CustomerCode = txtCustomerCode.Value
        oOutMain.TransportCode = txtTransportCode.Value
        ' The order number generated for a new order reaches the object only through this control,
        ' because the object itself is recreated on the save postback.
        oOutMain.OutMainOrder = txtOutMainOrder.Value
        oOutMain.OutBarCode = txtOutPreBarCode.Value
        oOutMain.InvoiceCode = txtInvoiceCode.Value
        oOutMain.CommitFlag = ctPreCommitFlag.Value
        oOutMain.CommitDate = dtPreCommitDate.Value
        oOutMain.CommitPersonNo = mtPreCommitPersonNo.Value
        oOutMain.ConfirmFlag = ctPreConfirmFlag.Value
        oOutMain.ConfirmDate = dtPreConfirmDate.Value
        oOutMain.ConfirmPersonNo = mtPreConfirmPersonNo.Value
        oOutMain.OutMainFeeWT = nmOutMainFeeWT.Value
        oOutMain.OutMainPalletCount = nmOutMainPalletCount.Value
        ' Vehicle type, plate, driver name and driver phone are copied as entered; the driver
        ' control names differ from the object's Drive property names.
        oOutMain.OutMainCarType = ctOutPreMainCarType.Value
        oOutMain.OutMainCarNum = txtOutMainCarNum.Value
        oOutMain.OutMainDriveName = txtOutMainDriverName.Value
        oOutMain.OutMainDriveTel = txtOutMainDriverTel.Value

        oOutMain.OutFeePayType = ctOutFeePayType.Value
        oOutMain.OutFeeGrpNo = mtOutFeeGrpNo.Value
        oOutMain.WMSInnerType = ctWMSInnerType.Value
    End Sub

    ''' <summary>
    ''' Runs the object-level and the form-level permission check under the same code, 7500012, then
    ''' locks the form for any record with a positive OutMainID.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(7500012, oOutMain)
        PageChkPrvForm(7500012)
        ' On the first request for an existing order, OutMainID comes from LoadFromDB, so saved
        ' orders open locked. On a postback the object has not been reloaded by this point, so the
        ' lock depends on the value it was constructed with.
        If oOutMain.OutMainID > 0 Then
            PageLockForm()
        End If
    End Sub


End Class
