''' <summary>
''' Edits one pre-outbound order record held in oOutPreMain, shown and read back through the form
''' controls. On first load Page_Load either loads an existing record by m_lKeyID or fills defaults
''' from session and system values, then ShowFrObj copies the object onto the controls. On save,
''' DoSave reloads the stored record when a key exists, overlays the form values with SaveToObj and
''' writes it back. Every request also sets captions, selector parameters and tab parameters, and
''' PrvCheck locks the form once the record has an outbound order.
''' </summary>
Public Class WMSJXCOurPreMainRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new page instance is created for each request, so this object starts empty every time and
    ''' only holds data once LoadFromDB runs or values are assigned.
    ''' </summary>
    Public oOutPreMain As New Fennoza.AWWMSMain.MMSOutPreMain


    '***********************************************************
    '***子类Web程序员在下面加入初始化页面的程序
    '***********************************************************
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The service must be attached before LoadFromDB or SaveToDB are called, here and in
        ' DoSave.
        oOutPreMain.SetService(G_objService)

        If IsPostBack = False Then
            ' A key above zero means an existing record; zero or below starts a new order with
            ' defaults.
            If m_lKeyID > 0 Then
                If (oOutPreMain.LoadFromDB(m_lKeyID)) Then
                    ShowFrObj()
                Else
                    ' The error is kept in m_strErrorMsg and also written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oOutPreMain.ErrorMessage
                    Response.Write(oOutPreMain.ErrorMessage)
                End If
            Else
                ' The maker and pre-outbound person both take session parameter 101, the
                ' department takes 100 and the warehouse takes 110.
                oOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.DeparmentNo = G_objService.LG_GetParaStr(100)
                oOutPreMain.OutPrePersonNo = G_objService.LG_GetParaStr(101)
                oOutPreMain.OutPreMainDate = Now()
                oOutPreMain.MakingDate = Now()
                oOutPreMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                oOutPreMain.PreOutCustomerNo = G_objService.DB_GetSystemValue(21500)
                ShowFrObj()
            End If
        Else
            If m_lKeyID > 0 Then
                oOutPreMain.LoadFromDB(m_lKeyID)
            End If
        End If

        ' These settings run on postbacks too, so the button caption, tooltip and selector
        ' parameters are set on every request.
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        m_lInputChkIdx = 47010
        mtPreOutCustomerNo.SelPara = "PreOutCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtPreBuyerNo.SelPara = "PreBuyerNo"

        ' On a postback Page_Load runs before BtnSave_ServerClick, so the object checked here holds
        ' the stored record, not the form values.
        PrvCheck()

        Me.CtlTabExt1.FormPageIndex = 10810
        Me.CtlTabExt1.TabPara(0) = m_lKeyID
        ' Passes the record key and its OrderBillID to the tab control.
        Me.CtlTabExt1.TabPara(1) = oOutPreMain.OrderBillID
    End Sub


    '***********************************************************
    '***保存按钮的事件
    '***子类Web程序员可以根据业务需求设置按钮关闭
    '***********************************************************
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick

        DoSave()

    End Sub

    '***********************************************************
    '***保存按下以后的程序,子类不允许修改
    '***********************************************************

    Private Function DoSave() As Boolean
        Dim blnRet As Boolean
        ' An existing record is reloaded first so that fields the form does not write back keep
        ' their stored values. Quantity and amount are shown by ShowFrObj but not copied by
        ' SaveToObj.
        If m_lKeyID > 0 Then
            blnRet = oOutPreMain.LoadFromDB(m_lKeyID)
            If blnRet Then
                SaveToObj()
                blnRet = oOutPreMain.SaveToDB()
                If blnRet Then
                    ' OutPreMainID is passed so the page continues with the saved record's key.
                    PageAfterSaveInit(oOutPreMain.OutPreMainID, "", 0)

                Else
                    ' ObjStatus is added to the message to show the object's state when the save
                    ' failed.
                    m_strErrorMsg = "objStatus=" & System.Convert.ToString(oOutPreMain.ObjStatus) & "Save Data Error!" & oOutPreMain.ErrorMessage
                End If
            Else
                m_strErrorMsg = "Save Data But Load Error!" & oOutPreMain.ErrorMessage & "Key=" & m_lKeyID
            End If
        Else
            ' For a new record the object is still fresh from this request, so only the fields in
            ' SaveToObj carry form values.
            SaveToObj()
            blnRet = oOutPreMain.SaveToDB()
            If blnRet Then
                PageAfterSaveInit(oOutPreMain.OutPreMainID, "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oOutPreMain.ErrorMessage
            End If
        End If
    End Function

    '***********************************************************
    '***显示数据
    '***********************************************************
    Private Sub ShowFrObj()
        txtOutPreMainCode.Value = oOutPreMain.OutPreMainCode
        dtOutPreMainDate.Value = oOutPreMain.OutPreMainDate
        nmOutPreMainQuantity.Value = oOutPreMain.OutPreMainQuantity
        txtOutPreMainNote.Value = oOutPreMain.OutPreMainNote
        mtOutPrePersonNo.Value = oOutPreMain.OutPrePersonNo
        mtDeparmentNo.Value = oOutPreMain.DeparmentNo
        mtOutWareHouseNo.Value = oOutPreMain.WareHouseNo
        mtPreBuyerNo.Value = oOutPreMain.PreBuyerNo
        txtOutPreMainFlowNo.Value = oOutPreMain.OutPreMainFlowNo
        dtMakingDate.Value = oOutPreMain.MakingDate
        mtMakingPersonNo.Value = oOutPreMain.MakingPersonNo
        mtPreOutCustomerNo.Value = oOutPreMain.PreOutCustomerNo
        mtCustomerContactor.Value = oOutPreMain.CustomerContactor
        txtCustomerTel.Value = oOutPreMain.CustomerTel
        txtCustomerFax.Value = oOutPreMain.CustomerFax
        txtCustomerEmail.Value = oOutPreMain.CustomerEmail
        nmOutPreMainAmount.Value = oOutPreMain.OutPreMainAmount
        txtCustomerCode.Value = oOutPreMain.CustomerCode

    End Sub

    '***********************************************************
    '***设置数据
    '***********************************************************
    Private Sub SaveToObj()
        oOutPreMain.OutPreMainCode = txtOutPreMainCode.Value
        oOutPreMain.OutPreMainDate = dtOutPreMainDate.Value
        oOutPreMain.OutPreMainNote = txtOutPreMainNote.Value
        oOutPreMain.OutPrePersonNo = mtOutPrePersonNo.Value
        oOutPreMain.DeparmentNo = mtDeparmentNo.Value
        oOutPreMain.WareHouseNo = mtOutWareHouseNo.Value
        oOutPreMain.PreBuyerNo = mtPreBuyerNo.Value
        oOutPreMain.OutPreMainFlowNo = txtOutPreMainFlowNo.Value
        oOutPreMain.MakingDate = dtMakingDate.Value
        oOutPreMain.MakingPersonNo = mtMakingPersonNo.Value
        oOutPreMain.PreOutCustomerNo = mtPreOutCustomerNo.Value
        oOutPreMain.CustomerContactor = mtCustomerContactor.Value
        oOutPreMain.CustomerTel = txtCustomerTel.Value
        oOutPreMain.CustomerFax = txtCustomerFax.Value
        oOutPreMain.CustomerEmail = txtCustomerEmail.Value
        oOutPreMain.CustomerCode = txtCustomerCode.Value

    End Sub


    Private Sub PrvCheck()
        ' An OutMainID above zero means an outbound order already exists for this record.
        If oOutPreMain.OutMainID > 0 Then
            PageLockForm()      '有出库单锁定
        End If
    End Sub
End Class
