Option Strict Off
Imports Fennoza.AWSysScript
Imports AWSvcMain.commonFunc
Imports CalvoBex.SysConst
Imports CalvoBex.SysBaseFunc

Public Class TMSFeeVoucherRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' A new FinVoucher is created for every request, so nothing in it survives a postback. Only
    ''' the key (VS_IDKey) and the edit status (VS_ObjStatus) are carried between requests, in
    ''' ViewState.
    ''' </summary>
    Public oVoucher As New AWSvcMain.FinVoucher
    Public lKey As Integer
 
    '===============Page_Load==================================
    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lStatus As CalvoBex.SysConst.SysObjStatusConstants
        oVoucher.SetService(G_objService)
        lStatus = 0
        If IsPostBack = False Then
            ' On first load, a MainKey above zero opens that voucher for editing. Any other value
            ' starts a new voucher.
            lKey = G_objService.SB_MyVal(Request("MainKey"))
            If Len(lKey) > 0 Then

                ViewState("VS_IDKey") = lKey
            Else
                ViewState("VS_IDKey") = ""
            End If
            If lKey > 0 Then
                ' A successful load marks the page as editing and stores that status in ViewState,
                ' which sends later saves to the edit branch of DoSave. A failed load writes the
                ' error to the response and leaves the controls empty.
                If oVoucher.LoadFromDB(lKey) = True Then
                    lStatus = SysObjStatusConstants.STATUS_INITAL_EDIT
                    ViewState("VS_ObjStatus") = CInt(lStatus)
                    ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
                    Response.Write(oVoucher.ErrorMessage)
                End If
            Else
                ' The defaults for a new voucher are set on the object before ShowFrObj so that
                ' they reach the controls. The making person and department come from login
                ' parameters 101 and 100.
                oVoucher.MakingDate = Now()
                oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
                oVoucher.DepartmentNo = G_objService.LG_GetParaStr(100)
                oVoucher.VoucherDate = Now()
                ShowFrObj()
                ' This is set after ShowFrObj because ShowFrObj overwrites ctVoucherType with the
                ' object's own VoucherType.
                ctVoucherType.Value = 4
            End If
        Else
            ' On postback the key is recovered from ViewState rather than the query string, so a
            ' key assigned by a first save is kept.
            lKey = G_GetFormIDKeyInt(ViewState("VS_IDKey"))
        End If
        CtlTabExt1.FormPageIndex = 80126
        CtlTabExt1.TabPara(0) = CStr(lKey)
        ' The object number has its single quotes doubled so it stays a single SQL string literal.
        ' The value is read from the control, which holds the object number both on first load
        ' and on postback.
        CtlTabExt1.TabPara(1) = " And SvcAccount.FeeObjectNo='" & Replace(mtVoucherObjNo.Value, "'", "''") & "'"
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        Me.BtnSave.Attributes.Item("title") = G_objService.DB_GetFieldCaption(7004009)
    End Sub
    '==========================================================
    '================Button
    ''' <summary>
    ''' 保存数据,保存前需要先判断当前的状态是新增状态还是编辑状态，新增状态则保存前重新申请一个新的费用单号
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        Dim objStatus As CalvoBex.SysConst.SysObjStatusConstants
        Dim strObjKey As String
        ' The status saved in ViewState picks the branch: a new voucher is inserted, and an
        ' existing one is reloaded and then updated.
        objStatus = G_GetFormObjStatus(ViewState("VS_ObjStatus"))
        oVoucher.SetService(G_objService)

        Select Case CInt(objStatus)
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_INITAL_NEW
                ' Form values are copied first, so a code the user typed is kept. A flow number
                ' from sequence 14 is generated only when the code is empty, and it is written to
                ' both the textbox and the object because SaveToObj already copied the empty
                ' value.
                SaveToObj()
                If txtVoucherCode.Value.Length <= 0 Then
                    txtVoucherCode.Value = G_objService.FL_GenerateFlowNo(14, "")
                    oVoucher.VoucherCode = txtVoucherCode.Value
                End If
                If oVoucher.SaveToDB() = True Then
                    ' Switching to edit and storing the new VoucherID makes the next save update
                    ' this record instead of inserting another one.
                    ViewState("VS_ObjStatus") = SysObjStatusConstants.STATUS_INITAL_EDIT
                    ViewState("VS_IDKey") = oVoucher.VoucherID

                    PageAfterSaveInit(CStr(oVoucher.VoucherID), "", 0)
                Else
                    m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_INITAL_EDIT
                strObjKey = G_GetFormIDKeyStr(ViewState("VS_IDKey"))
                ' The edit branch reloads the stored record before overlaying the form values.
                ' Properties that SaveToObj never copies, such as VPayMakeAmount, VOverFeeAmount
                ' and VPayMakeCreditAmount, therefore keep their database values; those fields are
                ' display-only.
                If oVoucher.LoadFromDB(CInt(strObjKey)) = True Then
                    SaveToObj()
                    If oVoucher.VoucherCode.Length <= 0 Then
                        oVoucher.VoucherCode = G_objService.FL_GenerateFlowNo(14, "")
                    End If
                    If oVoucher.SaveToDB() = True Then
                        ViewState("VS_ObjStatus") = SysObjStatusConstants.STATUS_INITAL_EDIT
                    Else
                        m_strErrorMsg = "objStatus=" & Convert.ToString(CInt(oVoucher.ObjStatus)) & "Save Data Error!" & oVoucher.ErrorMessage
                    End If
                Else
                    m_strErrorMsg = "Save Data But Load Error!" + oVoucher.ErrorMessage & "Key=" & strObjKey

                End If
        End Select
    End Function
    Private Function DoLog() As Boolean
        Response.Redirect("SvcAcountLog.aspx")
    End Function

    '========================Self Sub/function
    Private Sub ShowFrObj()
        '-----------------------------------
        txtVoucherCode.Value = oVoucher.VoucherCode
        ' ShowFrObj is the reverse of SaveToObj and copies every voucher property into its
        ' control, including the amounts that SaveToObj does not read back.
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
        '-----------------------------------
    End Sub
    Private Sub SaveToObj()
        '-----------------------------------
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
        oVoucher.VCdtDbtType = ctVCdtDbtType.Value
        '-----------------------------------

        If oVoucher.VCurrType = 0 Then
            oVoucher.USDExchangRate = 1
        Else
        End If
    End Sub
    ''' <summary>
    ''' GetDefTsExchRateSub returns the ExchRate of the most recent TsExchRate row, by ExchDate, for
    ''' the target currency. strAttSQL is appended straight after the CurrTo condition, so it must
    ''' be empty or begin with a clause such as " And ...". When no row matches, it returns 0.
    ''' </summary>
    Private Function GetDefTsExchRateSub(ByVal lCurrType As Integer, ByVal strAttSQL As String) As Decimal
        Dim rsCode As ADODB.Recordset
        rsCode = G_objService.DB_ExecSelectSQL("Select Top 1 ExchRate From TsExchRate Where CurrTo=" & lCurrType & strAttSQL & " Order By ExchDate Desc", False)
        If Not rsCode.EOF Then
            GetDefTsExchRateSub = G_objService.SB_MyVal(rsCode.Fields("ExchRate").Value)
        Else
            GetDefTsExchRateSub = 0
        End If
    End Function
End Class 'end class
