Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Math
Imports Fennoza.AWFinMain
Imports System.Data.SqlClient
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex
Imports WelraVio
Partial Public Class BMSFinvoucherRec
    Inherits WelraVio.SysPageBase
    Public oVoucher As New FinVoucher
    Public MatchIndex As Integer
    Public lMainKey As Integer
    Private strTabInvisible As String = ""

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oVoucher.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oVoucher.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
            Else
                oVoucher.MakingDate = Now
                oVoucher.VoucherDate = Now
                oVoucher.MakingPersonNo = G_objService.LG_GetParaStr(101)
                ShowFrObj()
            End If
            PrvCheck()
        End If
    End Sub

    Private Function DoSave() As Boolean
        If lMainKey > 0 AndAlso Not oVoucher.LoadFromDB(lMainKey) Then
            m_strErrorMsg = "Save Data But Load Error!" & oVoucher.ErrorMessage & "Key=" & lMainKey
            Return False
        End If
        SaveToObj()
        If Not oVoucher.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        If lMainKey <= 0 Then PageAfterSaveInit(oVoucher.VoucherID)
        Return True
    End Function

    '记账(确认)
    Private Function DoOK() As Boolean
        If oVoucher.SetVoucherConfirm(lMainKey) Then
            ShowFrObj()
            Return True
        End If
        m_strErrorMsg = oVoucher.ErrorMessage
        Return False
    End Function

    ''' <summary>
    ''' Runs when the Save button posts back and hands all the work to DoSave; this handler reads no
    ''' control values itself.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Me.DoSave()
    End Sub

    Private Sub BtnOK_ServerClick(sender As Object, e As System.EventArgs) Handles BtnOK.ServerClick
        Me.DoOK()
    End Sub

    ''' <summary>
    ''' Copies every field of oVoucher into its form control. The integer business flags show as
    ''' checked only when they equal 1, so a stored 2 shows unchecked and would be written back as 0
    ''' by SaveToObj. Any new field needs a matching line here and in SaveToObj, or it will be shown
    ''' but never saved, or saved from an empty control.
    ''' </summary>
    Private Sub ShowFrObj()
        ISFMSFlag.Checked = IIf(oVoucher.ISFMSFlag = 1, True, False)
        ISWMSFlag.Checked = IIf(oVoucher.ISWMSFlag = 1, True, False)
        ISTMSFlag.Checked = IIf(oVoucher.ISTMSFlag = 1, True, False)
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

        mtVoucherBankNo.Value = oVoucher.VoucherBankNo
        txtVoucherNote.Value = oVoucher.VoucherNote
        mtDepartmentNo.Value = oVoucher.DepartmentNo
        ctVoucherBizType.Value = oVoucher.VoucherBizType
        ctVoucherFinType.Value = oVoucher.VoucherFinType
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        ' The control named mtSessionNo carries the voucher's SectionNo; SaveToObj reverses this
        ' same pairing.
        mtSessionNo.Value = oVoucher.SectionNo
        nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        ctBalanceType.Value = oVoucher.VBalanceType
        ctVBankFeeCurrType.Value = oVoucher.VBankFeeCurrType
        txtVOverCode.Value = oVoucher.VOverCode

    End Sub


    ''' <summary>
    ''' Reverses ShowFrObj by reading each control back into oVoucher, turning checkboxes into 1 or
    ''' 0 and amounts into Decimal with CDec. The steps run top to bottom, so if CDec cannot convert
    ''' a value it throws, and fields assigned before that line have already changed oVoucher.
    ''' </summary>
    Private Sub SaveToObj()
        oVoucher.ISFMSFlag = IIf(ISFMSFlag.Checked = True, 1, 0)
        oVoucher.ISWMSFlag = IIf(ISWMSFlag.Checked = True, 1, 0)
        oVoucher.ISTMSFlag = IIf(ISTMSFlag.Checked = True, 1, 0)
        oVoucher.VoucherCode = txtVoucherCode.Value
        oVoucher.VInitCurrType = ctVInitCurrType.Value
        oVoucher.VoucherStatus = ctVoucherStatus.Value
        oVoucher.VInitFeeAmount = CDec(txtVInitFeeAmount.Value)
        oVoucher.VBankFeeAmount = CDec(nmVBankFeeAmount.Value)

        oVoucher.VoucherType = ctVoucherType.Value
        oVoucher.SubVoucherCode = txtSubVoucherCode.Value
        oVoucher.MakingDate = dtMakingDate.Value

        oVoucher.VoucherObjNo = mtVoucherObjNo.Value
        oVoucher.VoucherDate = dtVoucherDate.Value
        oVoucher.MakingPersonNo = mtMakingPersonNo.Value
        oVoucher.VPayFeeAmount = CDec(nmVPayFeeAmount.Value)
        oVoucher.USDExchangRate = CDec(nmUSDExchangRate.Value)

        oVoucher.VoucherBankNo = mtVoucherBankNo.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.DepartmentNo = mtDepartmentNo.Value
        oVoucher.VoucherBizType = ctVoucherBizType.Value
        oVoucher.VoucherFinType = ctVoucherFinType.Value
        oVoucher.VCdtDbtType = ctVCdtDbtType.Value
        ' When the initial currency type is 0, this overrides the rate read from nmUSDExchangRate
        ' above and sets it to 1. For example, a currency of 0 with 7.1 entered is stored as 1.
        ' This line must stay after both the currency and the rate assignments, or it will be
        ' overwritten.
        If oVoucher.VInitCurrType = 0 Then oVoucher.USDExchangRate = 1
        oVoucher.SectionNo = mtSessionNo.Value

        oVoucher.VBankFeeAmount = CDec(nmVBankFeeAmount.Value)
        oVoucher.VBalanceType = ctBalanceType.Value
        oVoucher.VBankFeeCurrType = ctVBankFeeCurrType.Value

        oVoucher.VOverCode = txtVOverCode.Value
    End Sub

    Private Sub PrvCheck()

    End Sub

End Class
