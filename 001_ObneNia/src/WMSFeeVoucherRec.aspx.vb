Partial Public Class WMSFeeVoucherRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new, empty voucher object is created on every request; only the key and the load status
    ''' survive between postbacks, in ViewState as VS_IDKey and VS_ObjStatus.
    ''' </summary>
    Public oVoucher As New AWSvcMain.FinVoucher
    Public lKey As Integer
    ''' <summary>
    ''' The service must be attached before LoadFromDB or SaveToDB is called on oVoucher, so it is
    ''' done first on every request.
    ''' </summary>
    Protected Sub Page_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        oVoucher.SetService(G_objService)

        Dim objStatus As CalvoBex.SysConst.SysObjStatusConstants = 0
        If Not IsPostBack Then
            lKey = G_objService.SB_MyVal(Request.Item("MainKey"))
            If Len(lKey) > 0 Then
                Me.ViewState.Item("VS_IDKey") = lKey
            Else
                Me.ViewState.Item("VS_IDKey") = ""
            End If
            ' A positive key opens that record, e.g. MainKey=25 loads voucher 25 and marks it
            ' loaded; a missing or zero key starts a new voucher with defaults.
            If lKey > 0 Then
                If oVoucher.LoadFromDB(lKey) Then
                    objStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_OSV_LOADED
                    Me.ViewState.Item("VS_ObjStatus") = objStatus
                    ShowFrObj()
                Else
                    ' On a failed load, ShowFrObj is skipped and the controls are not filled from
                    ' a voucher.
                    m_strErrorMsg = "Load Data Error!" + oVoucher.ErrorMessage
                    Response.Write(oVoucher.ErrorMessage)
                End If
            Else
                ' Defaults are written to the object before ShowFrObj, so they reach the form
                ' through the same copy as a loaded voucher.
                oVoucher.MakingDate = Now()
                oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)
                oVoucher.VoucherDate = Now()
                ShowFrObj()
            End If
        Else
            ' On postback the key is read back from ViewState and a stored voucher is loaded
            ' again without being shown.
            lKey = G_GetFormIDKeyInt(Me.ViewState.Item("VS_IDKey"))
            If lKey > 0 Then
                oVoucher.LoadFromDB(lKey)
            End If
        End If

        CtlTabExt1.FormPageIndex = 10504
        CtlTabExt1.TabPara(0) = lKey
        ' On postback of a stored voucher oVoucher has already been loaded above, so this reads
        ' the stored value.
        CtlTabExt1.TabPara(1) = oVoucher.VoucherObjNo

        '设置按钮标题
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        ' The tooltip gets a caption of its own, separate from the button text.
        BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        ' The status kept in ViewState chooses between inserting and reloading-then-updating; any
        ' other status matches no Case and nothing is saved.
        Dim objStatus As CalvoBex.SysConst.SysObjStatusConstants = G_GetFormObjStatus(Me.ViewState.Item("VS_ObjStatus"))
        Dim lKey As String

        oVoucher.SetService(G_objService)
        Select Case objStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OSV_NONE
                SaveToObj()
                If oVoucher.SaveToDB() Then
                    ' Storing LOADED and the new VoucherID means the next click takes the
                    ' reload-and-update branch, e.g. a first save returning ID 40 makes the second
                    ' click reload 40 instead of inserting again.
                    Me.ViewState.Item("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SB_OSV_LOADED
                    Me.ViewState.Item("VS_IDKey") = oVoucher.VoucherID
                    PageAfterSaveInit(oVoucher.VoucherID, "", 0)
                    DoSave = True
                Else
                    ' ViewState is left unchanged here, so another click tries the insert again.
                    m_strErrorMsg = "Save Data Error!" + oVoucher.ErrorMessage
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_OSV_LOADED
                ' The key is read back as a string here, while Page_Load passes an Integer to
                ' LoadFromDB.
                lKey = G_GetFormIDKeyStr(Me.ViewState.Item("VS_IDKey"))
                ' The stored record is loaded first and the form values are laid over it, so any
                ' property SaveToObj does not set keeps its stored value.
                If oVoucher.LoadFromDB(lKey) Then
                    SaveToObj()
                    If oVoucher.SaveToDB() Then
                        Me.ViewState.Item("VS_ObjStatus") = CalvoBex.SysConst.SysObjStatusConstants.SB_OSV_LOADED
                        DoSave = True
                    Else
                        m_strErrorMsg = "objStatus=" + Convert.ToString(oVoucher.ObjStatus) + "Save Data Error!" + oVoucher.ErrorMessage
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" + oVoucher.ErrorMessage + "Key=" + lKey

                End If
        End Select
        Return DoSave
    End Function
    Private Function DoLog() As Boolean
        Response.Redirect("SvcAcountLog.aspx")
    End Function
    ''' <summary>
    ''' Copies every shown voucher property into its control; it runs only on the first request,
    ''' after oVoucher has been loaded or given defaults.
    ''' </summary>
    Private Sub ShowFrObj()

        '初始化付款单ID号

        txtVoucherCode.Value = oVoucher.VoucherCode
        ctVInitCurrType.Value = oVoucher.VInitCurrType
        ctVoucherStatus.Value = oVoucher.VoucherStatus
        txtVInitFeeAmount.Value = oVoucher.VInitFeeAmount
        nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        ctVoucherType.Value = oVoucher.VoucherType
        txtSubVoucherCode.Value = oVoucher.SubVoucherCode
        dtMakingDate.Value = oVoucher.MakingDate
        mtVoucherObjNo.Value = oVoucher.VoucherObjNo
        dtVoucherDate.Value = oVoucher.VoucherDate
        mtMakingPersonNo.Value = oVoucher.MakingPersonNo
        nmVPayFeeAmount.Value = oVoucher.VPayFeeAmount
        nmUSDExchangRate.Value = oVoucher.USDExchangRate
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        nmVOverFeeAmount.Value = oVoucher.VOverFeeAmount
        nmVPayMakeAmount.Value = oVoucher.VPayMakeAmount
        mtVoucherBankNo.Value = oVoucher.VoucherBankNo
        txtVoucherNote.Value = oVoucher.VoucherNote
        ctVPayType.Value = oVoucher.VPayType
        txtVOverCode.Value = oVoucher.VOverCode
        ctVOverFlag.Value = oVoucher.VOverFlag
        dtVOverDate.Value = oVoucher.VOverDate
        mtVOverPersonNo.Value = oVoucher.VOverPersonNo
        mtDepartmentNo.Value = oVoucher.DepartmentNo
        txtVPayMakeCreditAmount.Value = oVoucher.VPayMakeCreditAmount
        ctVoucherBizType.Value = oVoucher.VoucherBizType
        ctVoucherFinType.Value = oVoucher.VoucherFinType
    End Sub
    ''' <summary>
    ''' This copy is narrower than ShowFrObj: VCdtDbtType, VOverFeeAmount, VPayMakeAmount and
    ''' VPayMakeCreditAmount are displayed but not read back, so they keep the loaded or default
    ''' values.
    ''' </summary>
    Private Sub SaveToObj()
        oVoucher.VoucherCode = txtVoucherCode.Value
        oVoucher.VInitCurrType = ctVInitCurrType.Value
        oVoucher.VoucherStatus = ctVoucherStatus.Value
        oVoucher.VInitFeeAmount = txtVInitFeeAmount.Value
        oVoucher.VBankFeeAmount = nmVBankFeeAmount.Value
        oVoucher.VoucherType = ctVoucherType.Value
        oVoucher.SubVoucherCode = txtSubVoucherCode.Value
        oVoucher.MakingDate = dtMakingDate.Value
        oVoucher.VoucherObjNo = mtVoucherObjNo.Value
        oVoucher.VoucherDate = dtVoucherDate.Value
        oVoucher.MakingPersonNo = mtMakingPersonNo.Value
        oVoucher.VPayFeeAmount = nmVPayFeeAmount.Value
        oVoucher.USDExchangRate = nmUSDExchangRate.Value
        oVoucher.VoucherBankNo = mtVoucherBankNo.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.VPayType = ctVPayType.Value
        oVoucher.VOverCode = txtVOverCode.Value
        oVoucher.VOverFlag = ctVOverFlag.Value
        oVoucher.VOverDate = dtVOverDate.Value
        oVoucher.VOverPersonNo = mtVOverPersonNo.Value
        oVoucher.DepartmentNo = mtDepartmentNo.Value
        oVoucher.VoucherBizType = ctVoucherBizType.Value
        oVoucher.VoucherFinType = ctVoucherFinType.Value
        ' Runs after the rate is copied at 411 so it overrides it, e.g. an entered rate of 7.1 is
        ' saved as 1 whenever VCurrType is 0.
        If (oVoucher.VCurrType = 0) Then
            oVoucher.USDExchangRate = 1
        End If
    End Sub
    '===================================================================================
    ' 名     称：Private Function GetDefTsExchRateSub
    ' 功     能：根据外币类型CurrTo，获取当前汇率兑换比率ExchRate(如果没有找到，那么返回0)
    ' 输入参数：lCurrType：币制；strAttSQL：附加查询条件
    ' 编制日期：2013-12-05
    ' 3.主 题：特殊条件的汇率查询
    '===================================================================================
    Private Function GetDefTsExchRateSub(ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim orsSet As ADODB.Recordset
        ' Takes the row with the latest ExchDate for the currency; strAttSQL is appended directly
        ' after the CurrTo condition, so any extra condition must begin with its own And.
        orsSet = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" + CStr(lCurrType) + strAttSQL + " Order By ExchDate Desc", False)
        If Not orsSet.EOF Then
            GetDefTsExchRateSub = G_objService.SB_MyVal(orsSet.Fields("ExchRate").Value)
        Else
            ' No matching rate gives 0 rather than an error, as the header comment states.
            GetDefTsExchRateSub = 0
        End If
    End Function

End Class
