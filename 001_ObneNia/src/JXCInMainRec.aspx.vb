''' <summary>
''' Edits one stock receipt through the oInMain object, which is created fresh for each request; the
''' object is filled from the database, or from defaults, only on the first visit, and form values
''' are copied back into it on save.
''' </summary>
Public Class JXCInMainRec : Inherits WelraVio.SysPageBase
    Public oInMain As New Fennoza.AWWMSMain.MMSInMain

    ''' <summary>
    ''' Page_Load runs before BtnSave_ServerClick, so on a save postback the tab, caption and lock
    ''' setup below is already in place when DoSave runs.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面
        oInMain.SetService(G_objService)
        If Not IsPostBack = True Then
            ' A positive m_lKeyID means an existing receipt is opened; zero or less starts a new
            ' one with defaults.
            If m_lKeyID > 0 Then
                If oInMain.LoadFromDB(m_lKeyID) Then
                    ShowFrObj()
                Else
                    ' The error text is kept in m_strErrorMsg and also written straight into the
                    ' response.
                    m_strErrorMsg = "Load Data Error!" & oInMain.ErrorMessage
                    Response.Write(oInMain.ErrorMessage)
                End If
            Else
                ' New receipts take their department, persons and warehouse from system
                ' parameters; parameter 101 fills both the making person and the in person, and
                ' both dates start at the current time.
                oInMain.DepartmentNo = G_objService.LG_GetParaStr(100)
                oInMain.MakingDate = Now
                oInMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oInMain.InPersonNo = G_objService.LG_GetParaStr(101)
                oInMain.InMainDate = Now
                oInMain.WareHouseNo = G_objService.LG_GetParaStr(110)
                oInMain.InCustomerNo = G_objService.DB_GetSystemValue(21500)
                ShowFrObj()
            End If
        End If
        ' The tab control is given the receipt key, which is "0" for a new receipt.
        CtlTabExt1.FormPageIndex = 10800
        CtlTabExt1.TabPara(0) = CStr(m_lKeyID)
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        mtInCustomerNo.SelPara = "InCustomerNo"
        mtCustomerContactor.SelPara = "CustomerContactor"
        mtVenderNo.SelPara = "VenderNo"
        m_lInputChkIdx = 47000    '如果需要在PageBase中处理CheckObj，此值为非零，在Page_load中,在PrvCheck之前
        PrvCheck()
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    ''' <summary>
    ''' For an existing receipt, the record is reloaded before the form values are copied over it,
    ''' so fields that SaveToObj does not set keep their database values.
    ''' </summary>
    Private Function DoSave() As Boolean
        Dim bFlag As Boolean

        If m_lKeyID > 0 Then
            bFlag = oInMain.LoadFromDB(m_lKeyID)
            If bFlag = True Then
                SaveToObj()
                bFlag = oInMain.SaveToDB(-1)
                If bFlag = True Then
                    ' After a successful update, ViewState marks the object as loaded.
                    ViewState("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.AWSysLoaded
                Else
                    m_strErrorMsg = "objStatus=" & CStr(CInt(oInMain.ObjStatus)) & "Save Data Error!" & oInMain.ErrorMessage
                End If
            Else
                ' Nothing is saved if the reload fails, and the key is added to the message.
                m_strErrorMsg = "Save Data But Load Error!" & oInMain.ErrorMessage & "Key=" & CStr(m_lKeyID)
            End If
        Else
            SaveToObj()
            bFlag = oInMain.SaveToDB(-1)
            If bFlag = True Then
                ' After an insert, the page is given the new InMainID from the saved object.
                PageAfterSaveInit(CStr(oInMain.InMainID), "", 0)
            Else
                m_strErrorMsg = "Save Data Error!" & oInMain.ErrorMessage
            End If
        End If
    End Function
    Private Sub ShowFrObj()
        txtInMainCode.Value = oInMain.InMainCode
        ctInMainType.Value = oInMain.InMainType
        dtInMainDate.Value = oInMain.InMainDate
        txtInMainNote.Value = oInMain.InMainNote
        dtMakingDate.Value = oInMain.MakingDate
        mtMakingPersonNo.Value = oInMain.MakingPersonNo
        mtInPersonNo.Value = oInMain.InPersonNo
        mtDepartmentNo.Value = oInMain.DepartmentNo
        txtInMainFlowNo.Value = oInMain.InMainFlowNo
        mtWareHouseNo.Value = oInMain.WareHouseNo
        mtVenderNo.Value = oInMain.VenderNo
        mtInCustomerNo.Value = oInMain.InCustomerNo
        mtCustomerContactor.Value = oInMain.CustomerContactor
        txtCustomerTel.Value = oInMain.CustomerTel
        txtCustomerFax.Value = oInMain.CustomerFax
        txtCustomerEmail.Value = oInMain.CustomerEmail
        txtCustomerCode.Value = oInMain.CustomerCode
        ' Amount and quantity are only shown here; SaveToObj never writes them back.
        nmInMainAmount.Value = CDbl(oInMain.InMainAmount)
        nmInMainQty.Value = CDbl(oInMain.InMainQty)
    End Sub
    ''' <summary>
    ''' Copies every editable field except amount and quantity into oInMain, so those two keep
    ''' whatever the object already held.
    ''' </summary>
    Private Sub SaveToObj()
        oInMain.InMainCode = txtInMainCode.Value
        oInMain.InMainType = ctInMainType.Value
        oInMain.InMainDate = dtInMainDate.Value
        oInMain.InMainNote = txtInMainNote.Value
        oInMain.MakingDate = dtMakingDate.Value
        oInMain.MakingPersonNo = mtMakingPersonNo.Value
        oInMain.InPersonNo = mtInPersonNo.Value
        oInMain.DepartmentNo = mtDepartmentNo.Value
        oInMain.InMainFlowNo = txtInMainFlowNo.Value
        oInMain.WareHouseNo = mtWareHouseNo.Value
        oInMain.VenderNo = mtVenderNo.Value
        oInMain.InCustomerNo = mtInCustomerNo.Value
        oInMain.CustomerContactor = mtCustomerContactor.Value
        oInMain.CustomerTel = txtCustomerTel.Value
        oInMain.CustomerFax = txtCustomerFax.Value
        oInMain.CustomerEmail = txtCustomerEmail.Value
        oInMain.CustomerCode = txtCustomerCode.Value
    End Sub

    Private Sub PrvCheck()
        ' The lock needs a receipt with a positive ID whose commit or confirm flag is set; either
        ' flag alone is enough.
        If oInMain.InMainID > 0 Then
            If oInMain.CommitFlag > 0 Or oInMain.ConfirmFlag > 0 Then
                PageLockForm()
            End If
        End If
    End Sub
End Class
