Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports Fennoza
Imports Fennoza.AWWMSMain

''' <summary>
''' Shows and edits one inbound receipt held in a WMSInMain object. On the first request,
''' Page_Load either loads the stored receipt whose key m_lKeyID is above zero or fills a new
''' object with defaults, and ShowFrObj then copies the object into the form controls. On
''' postbacks the controls carry their own posted values, and a stored receipt is loaded into the
''' object during Load without being shown. Clicking BtnSave runs DoSave, which reloads the stored receipt when one exists, lets
''' SaveToObj copy every control back into the object, and writes it with SaveToDB. Every
''' request ends Page_Load by configuring pickers and detail tabs and running PrvCheck, which
''' applies the rights checks and locks the form once the receipt's ConfirmFlag is 1.
''' </summary>
Public Class WMSInMainRec
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' The controls from here to BtnSave map one-to-one onto WMSInMain properties: ShowFrObj
    ''' fills them from oInMain and SaveToObj reads them back, so a control added here needs a
    ''' line in both methods.
    ''' </summary>
    Protected WithEvents txtInMainFlowNo As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTransportCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainOrder As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInBarCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInvoiceCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtInFeeGrpNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtInCustomerNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtDepartmentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctInMainType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtCustomerContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtCustomerTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtCustomerEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtVenderNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents dtMakingDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtMakingPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtVenderName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtWareHouseNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtVenderContactorName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtVenderEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtBuyAgentNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents mtInPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents dtInMainDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtBuyAgentName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtTruckCompanyName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentContactorName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentFax As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtBuyAgentEmail As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainCarNum As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents ctInMainCarType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents txtInMainDriverName As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainDriverTel As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainNote As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents nmInMainPkgQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInMainPalletCount As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInMainQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInMainVol As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents nmInMainWT As Global.WelraVio.CustomControls.CtlNumber
    ''' <summary>
    ''' Detail tab strip; Page_Load sets its FormPageIndex and four TabPara values on every
    ''' request, passing the receipt key, the object's OrderBillID, its WMSInnerType and the
    ''' constant 5.
    ''' </summary>
    Protected WithEvents CtlTabExt1 As Global.WelraVio.CustomControls.CtlTabExt
    Protected WithEvents ctWMSInnerType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctInFeePayType As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents mtVenderContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents txtInMainTime As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInMainPOCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents mtBuyAgentContactor As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents nmInMainOutQty As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents mtCommitPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctConfirmFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtConfirmDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtConfirmPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents ctInMainStatus As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents ctCommitFlag As Global.WelraVio.CustomControls.CtlConst
    Protected WithEvents dtCommitDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents txtOBLCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents txtInContractCode As Global.WelraVio.CustomControls.CtlText
    Protected WithEvents dtStatusDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtStatusPersonNo As Global.WelraVio.CustomControls.CtlMT
    Protected WithEvents nmInMainFeeWT As Global.WelraVio.CustomControls.CtlNumber
    Protected WithEvents dtFeeStartDate As Global.WelraVio.CustomControls.CtlDate
    Protected WithEvents mtInCostGrpNo As Global.WelraVio.CustomControls.CtlMT
    ''' <summary>
    ''' Save button; its caption and tooltip come from DB_GetFieldCaption in Page_Load, and its
    ''' server click runs DoSave.
    ''' </summary>
    Protected WithEvents BtnSave As Global.System.Web.UI.HtmlControls.HtmlInputButton

    ''' <summary>
    ''' Receipt object for the current request; it is a new instance on each request and is
    ''' filled from the database in Page_Load for a stored receipt and again inside DoSave.
    ''' </summary>
    Public oInMain As New AWWMSMain.WMSInMain '单件
    ''' <summary>
    ''' Both IDs start at -1 and are replaced from the OBLID and HBLID request values at the top
    ''' of every Page_Load, before SaveToObj copies them into the object.
    ''' </summary>
    Public lOBLID As Integer = -1
    Public lHBLID As Integer = -1

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lOBLID = CInt(G_objService.SB_MyVal(Request("OBLID")))     '代理订舱单ID
        lHBLID = CInt(G_objService.SB_MyVal(Request("HBLID")))     '海运提单ID
        ' oInMain gets the shared service object before any load or save call is made on it in
        ' this request.
        oInMain.SetService(G_objService)
        ' Only the first request fills the form; on postbacks ShowFrObj is not called, so the
        ' values the user posted are not overwritten by stored data.
        If Not IsPostBack Then
            ' A key above zero means a stored receipt; zero or less starts a new one with
            ' defaults.
            If m_lKeyID > 0 Then
                If oInMain.LoadFromDB(m_lKeyID) Then
                    ' The contactor pickers are narrowed by an extra clause matching ObjectNo
                    ' to the loaded customer or supplier number; SqlLiteralText doubles
                    ' quotes, so a number such as AB'1 ends up as 'AB''1' inside the clause.
                    mtCustomerContactor.AttSQL = " And ObjectNo='" & SqlLiteralText(oInMain.InCustomerNo) & "'"
                    ' The customer of a stored receipt cannot be changed on this page;
                    ' PrvCheck locks the picker again for confirmed receipts.
                    mtInCustomerNo.Locked = True
                    mtVenderContactor.AttSQL = " And ObjectNo='" & SqlLiteralText(oInMain.VenderNo) & "'"
                    ShowFrObj()
                Else
                    ' On a failed load the message is kept in m_strErrorMsg and also written
                    ' straight into the response, and the form controls are left unfilled.
                    m_strErrorMsg = "Load Data Error!" + oInMain.ErrorMessage
                    Response.Write(oInMain.ErrorMessage)
                End If
            Else
                oInMain.SetService(G_objService)
                ' Defaults for a new receipt: department, warehouse and both person fields
                ' come from LG_GetParaStr with keys 100, 110 and 101, where key 101 fills both
                ' the maker and the receiving person, and both dates take the current server
                ' time.
                oInMain.DepartmentNo = G_objService.LG_GetParaStr(100)
                oInMain.MakingDate = Now()
                oInMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oInMain.InPersonNo = G_objService.LG_GetParaStr(101)
                oInMain.InMainDate = Now()
                oInMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                ShowFrObj()
            End If
        Else
            If m_lKeyID > 0 Then
                oInMain.LoadFromDB(m_lKeyID)
            End If
        End If
        ' Caption and tooltip are set on every request, postbacks included, so they never
        ' depend on view state.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Each picker gets a SelPara equal to the name of the receipt field it edits.
        mtInCustomerNo.SelPara = "InCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtVenderNo.SelPara = "VenderNo"
        mtBuyAgentNo.SelPara = "BuyAgentNo"
        m_lInputChkIdx = 45020
        CtlTabExt1.FormPageIndex = 10020
        ' On a postback of a stored receipt oInMain has already been loaded above, so
        ' TabPara(1) and TabPara(2) come from the stored receipt.
        CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        CtlTabExt1.TabPara(1) = CStr(oInMain.OrderBillID)
        CtlTabExt1.TabPara(2) = CStr(oInMain.WMSInnerType)
        CtlTabExt1.TabPara(3) = CStr(5)
        ' The rights and lock check runs last, after the object and controls are set up, so on
        ' a first request it sees the loaded ConfirmFlag.
        PrvCheck()
    End Sub

    ''' <summary>
    ''' Returns the value as text with each single quote doubled, for use inside a quoted SQL
    ''' literal; Nothing gives an empty string, and O'Neil becomes O''Neil.
    ''' </summary>
    Private Shared Function SqlLiteralText(ByVal value As Object) As String
        If value Is Nothing Then Return ""
        Return CStr(value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Runs after Page_Load on the postback, so the form controls already hold the posted
    ''' values when DoSave reads them.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    ''' <summary>
    ''' Both branches copy the form into oInMain and call SaveToDB(-1); on success the ViewState
    ''' status becomes Edited and PageAfterSaveInit receives the saved InMainID, and on failure
    ''' only m_strErrorMsg is set.
    ''' </summary>
    Private Function DoSave() As Boolean
        If m_lKeyID > 0 Then
            ' A stored receipt is reloaded first, so the object carries its stored ID and
            ' state before the posted values overwrite it; if this reload fails, nothing is
            ' saved.
            If oInMain.LoadFromDB(m_lKeyID) Then
                SaveToObj()
                If oInMain.SaveToDB(-1) Then
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Edited
                    PageAfterSaveInit(CStr(oInMain.InMainID), "", 0)
                Else
                    ' The error text starts with the object's ObjStatus as an integer,
                    ' followed by the object's own message.
                    m_strErrorMsg = "objStatus=" + Convert.ToString(CInt(oInMain.ObjStatus)) + "Save Data Error!" + oInMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" + oInMain.ErrorMessage + "Key=" + CStr(m_lKeyID)
            End If
        Else
            ' A new receipt is saved from a fresh object, so every field comes from the form
            ' and the bill IDs come from the request values.
            SaveToObj()
            If oInMain.SaveToDB(-1) Then
                ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.Edited
                PageAfterSaveInit(CStr(oInMain.InMainID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" + oInMain.ErrorMessage
            End If
        End If
    End Function

    ''' <summary>
    ''' Copies every receipt property into its matching control; it runs only on first requests,
    ''' after either a successful load or the new-receipt defaults.
    ''' </summary>
    Private Sub ShowFrObj()
        ctInMainStatus.Value = oInMain.InMainStatus
        ctCommitFlag.Value = oInMain.CommitFlag
        dtCommitDate.Value = oInMain.CommitDate
        mtCommitPersonNo.Value = oInMain.CommitPersonNo
        ctConfirmFlag.Value = oInMain.ConfirmFlag
        dtConfirmDate.Value = oInMain.ConfirmDate
        mtConfirmPersonNo.Value = oInMain.ConfirmPersonNo
        txtOBLCode.Value = oInMain.OBLCode
        txtInContractCode.Value = oInMain.InContractCode
        dtStatusDate.Value = oInMain.StatusDate
        mtStatusPersonNo.Value = oInMain.StatusPersonNo
        nmInMainFeeWT.Value = oInMain.InMainFeeWT
        mtInFeeGrpNo.Value = oInMain.InFeeGrpNo
        dtFeeStartDate.Value = oInMain.FeeStartDate
        mtInCostGrpNo.Value = oInMain.InCostGrpNo
        ctInFeePayType.Value = oInMain.InFeePayType
        nmInMainPkgQty.Value = oInMain.InMainPkgQty
        txtInMainCode.Value = oInMain.InMainCode
        ctInMainType.Value = oInMain.InMainType
        dtInMainDate.Value = oInMain.InMainDate
        txtInMainTime.Value = oInMain.InMainTime
        nmInMainQty.Value = oInMain.InMainQty
        txtInMainNote.Value = oInMain.InMainNote
        dtMakingDate.Value = oInMain.MakingDate
        mtMakingPersonNo.Value = oInMain.MakingPersonNo
        mtInPersonNo.Value = oInMain.InPersonNo
        mtDepartmentNo.Value = oInMain.DepartmentNo
        txtInMainFlowNo.Value = oInMain.InMainFlowNo
        mtWareHouseNo.Value = oInMain.WareHouseNo
        mtVenderNo.Value = oInMain.VenderNo
        mtInCustomerNo.Value = oInMain.InCustomerNo
        mtVenderContactor.Value = oInMain.VenderContactor
        txtVenderTel.Value = oInMain.VenderTel
        txtVenderFax.Value = oInMain.VenderFax
        txtVenderEmail.Value = oInMain.VenderEmail
        mtCustomerContactor.Value = oInMain.CustomerContactor
        txtCustomerTel.Value = oInMain.CustomerTel
        txtCustomerFax.Value = oInMain.CustomerFax
        txtCustomerEmail.Value = oInMain.CustomerEmail
        ctInMainCarType.Value = oInMain.InMainCarType
        txtInMainCarNum.Value = oInMain.InMainCarNum
        nmInMainPalletCount.Value = oInMain.InMainPalletCount
        nmInMainWT.Value = oInMain.InMainWT
        nmInMainVol.Value = oInMain.InMainVol
        nmInMainOutQty.Value = oInMain.InMainOutQty
        txtInMainDriverName.Value = oInMain.InMainDriverName
        txtInMainDriverTel.Value = oInMain.InMainDriverTel
        txtInMainPOCode.Value = oInMain.InMainPOCode
        mtBuyAgentNo.Value = oInMain.BuyAgentNo
        mtBuyAgentContactor.Value = oInMain.BuyAgentContactor
        txtBuyAgentTel.Value = oInMain.BuyAgentTel
        txtBuyAgentFax.Value = oInMain.BuyAgentFax
        txtBuyAgentEmail.Value = oInMain.BuyAgentEmail
        txtVenderName.Value = oInMain.VenderName
        txtVenderContactorName.Value = oInMain.VenderContactorName
        txtBuyAgentName.Value = oInMain.BuyAgentName
        txtBuyAgentContactorName.Value = oInMain.BuyAgentContactorName
        txtTruckCompanyName.Value = oInMain.TruckCompanyName
        txtCustomerCode.Value = oInMain.CustomerCode
        txtTransportCode.Value = oInMain.TransportCode
        txtInMainOrder.Value = oInMain.InMainOrder
        txtInBarCode.Value = oInMain.InBarCode
        txtInvoiceCode.Value = oInMain.InvoiceCode
        mtInFeeGrpNo.Value = oInMain.InFeeGrpNo
    End Sub

    Private Sub SaveToObj()
        ' The comparison uses the object's code before it is overwritten below, so
        ' AW_WMSInItem runs with mode 3 and the receipt ID only when the posted receipt code
        ' differs from the object's. This call comes before SaveToDB, so it has already run by
        ' the time the save succeeds or fails.
        If oInMain.InMainCode <> txtInMainCode.Value Then
            G_objService.DB_ExecSelectSQL("exec AW_WMSInItem 3," & CStr(oInMain.InMainID), False)
        End If
        oInMain.InMainStatus = ctInMainStatus.Value
        oInMain.CommitFlag = ctCommitFlag.Value
        oInMain.CommitDate = dtCommitDate.Value
        oInMain.CommitPersonNo = mtCommitPersonNo.Value
        oInMain.ConfirmFlag = ctConfirmFlag.Value
        oInMain.ConfirmDate = dtConfirmDate.Value
        oInMain.ConfirmPersonNo = mtConfirmPersonNo.Value
        oInMain.OBLCode = txtOBLCode.Value
        oInMain.InContractCode = txtInContractCode.Value
        oInMain.StatusDate = dtStatusDate.Value
        oInMain.StatusPersonNo = mtStatusPersonNo.Value
        ' Number controls go through CDec before assignment; all other controls are assigned
        ' as they are.
        oInMain.InMainFeeWT = CDec(nmInMainFeeWT.Value)
        oInMain.InFeeGrpNo = mtInFeeGrpNo.Value
        oInMain.FeeStartDate = dtFeeStartDate.Value
        oInMain.InCostGrpNo = mtInCostGrpNo.Value
        oInMain.InFeePayType = ctInFeePayType.Value
        oInMain.InMainCode = txtInMainCode.Value
        oInMain.InMainType = ctInMainType.Value
        oInMain.InMainDate = dtInMainDate.Value
        oInMain.InMainTime = txtInMainTime.Value
        oInMain.InMainQty = CDec(nmInMainQty.Value)
        oInMain.InMainNote = txtInMainNote.Value
        oInMain.MakingDate = dtMakingDate.Value
        oInMain.MakingPersonNo = mtMakingPersonNo.Value
        oInMain.InPersonNo = mtInPersonNo.Value
        oInMain.DepartmentNo = mtDepartmentNo.Value
        oInMain.InMainFlowNo = txtInMainFlowNo.Value
        oInMain.WareHouseNo = mtWareHouseNo.Value
        oInMain.VenderNo = mtVenderNo.Value
        oInMain.InCustomerNo = mtInCustomerNo.Value
        oInMain.InMainPkgQty = CDec(nmInMainPkgQty.Value)
        oInMain.VenderContactor = mtVenderContactor.Value
        oInMain.VenderTel = txtVenderTel.Value
        oInMain.VenderFax = txtVenderFax.Value
        oInMain.VenderEmail = txtVenderEmail.Value
        oInMain.CustomerContactor = mtCustomerContactor.Value
        oInMain.CustomerTel = txtCustomerTel.Value
        oInMain.CustomerFax = txtCustomerFax.Value
        oInMain.CustomerEmail = txtCustomerEmail.Value
        oInMain.InMainCarType = ctInMainCarType.Value
        oInMain.InMainCarNum = txtInMainCarNum.Value
        oInMain.InMainOutQty = CDec(nmInMainOutQty.Value)
        oInMain.InMainDriverName = txtInMainDriverName.Value
        oInMain.InMainDriverTel = txtInMainDriverTel.Value
        oInMain.InMainPOCode = txtInMainPOCode.Value
        oInMain.BuyAgentNo = mtBuyAgentNo.Value
        oInMain.BuyAgentContactor = mtBuyAgentContactor.Value
        oInMain.BuyAgentTel = txtBuyAgentTel.Value
        oInMain.BuyAgentFax = txtBuyAgentFax.Value
        oInMain.BuyAgentEmail = txtBuyAgentEmail.Value
        oInMain.VenderName = txtVenderName.Value
        oInMain.VenderContactorName = txtVenderContactorName.Value
        oInMain.BuyAgentName = txtBuyAgentName.Value
        oInMain.BuyAgentContactorName = txtBuyAgentContactorName.Value
        oInMain.TruckCompanyName = txtTruckCompanyName.Value
        oInMain.CustomerCode = txtCustomerCode.Value
        oInMain.TransportCode = txtTransportCode.Value
        oInMain.OrderBillID = lOBLID
        oInMain.HBillID = lHBLID
        oInMain.InMainOrder = txtInMainOrder.Value
        oInMain.InBarCode = txtInBarCode.Value
        oInMain.InvoiceCode = txtInvoiceCode.Value
        oInMain.InFeeGrpNo = mtInFeeGrpNo.Value
    End Sub

    ''' <summary>
    ''' Calls the base-class rights checks with code 7500110, first against the receipt object
    ''' and then for the form itself.
    ''' </summary>
    Private Sub PrvCheck()
        PageChkPrvObject(7500110, oInMain)
        PageChkPrvForm(7500110)
        ' Only a stored receipt with ConfirmFlag 1 is locked; new and unconfirmed receipts
        ' stay editable, and the customer picker is locked explicitly alongside PageLockForm.
        If oInMain.InMainID > 0 Then
            If oInMain.ConfirmFlag = 1 Then
                PageLockForm()
                mtInCustomerNo.Locked = True
            End If
        End If
    End Sub
End Class
