Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Imports CalvoBex
Imports AWSysSystem
Imports CalvoBex.Common
Imports AWSysDataManage
Imports AWSysSysDoc
Imports WelraVio

Imports Fennoza.AWFinMain
Imports CalvoBex.Objects.OWSvrExplorer

Imports Fennoza.AWUserLogin
Imports WelraVio.CustomControls
Imports Fennoza.BelneTo
Imports Fennoza.CalvoBex.Interface
Imports Fennoza.AWSvcMain

Partial Public Class TMSFeeVoucherNewRec
    Inherits WelraVio.SysPageBase
    ''' <summary>
    ''' The voucher shared by ShowFrObj, which reads its properties into the controls, and
    ''' SaveToObj, which writes the control values back into it; a new one is created with each page
    ''' instance.
    ''' </summary>
    Public oVoucher As New FinVoucher
    Public lMainKey As Integer

    ''' <summary>
    ''' Page_Load is attached with AddHandler when the page is built rather than through a Handles
    ''' clause, so it runs on every request, including the postbacks raised by the save and confirm
    ''' buttons.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    ''' <summary>
    ''' Binds oVoucher to the service; the first request shows the stored record (MainKey) or the blank new one.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService)
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oVoucher.LoadFromDB(m_lKeyID) Then
                    Call ShowFrObj()
                Else
                    m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
                End If
            Else
                Call ShowFrObj()
            End If
        End If
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        Call PrvCheck()
    End Sub

    ''' <summary>
    ''' Runs on the postback from the save button; all saving work is left to DoSave.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        Me.DoSave()
    End Sub

    ''' <summary>
    ''' The confirm button's postback is passed straight to DoOK.
    ''' </summary>
    Private Sub BtnOK_ServerClick(sender As Object, e As EventArgs) Handles BtnOK.ServerClick
        Me.DoOK()
    End Sub

    ''' <summary>
    ''' 实现从对象到界面显示
    ''' </summary>

    Private Sub ShowFrObj()
        ' Copies each voucher property into its matching control, with no formatting or conversion
        ' done here.
        Me.txtVoucherCode.Value = oVoucher.VoucherCode
        Me.ctVInitCurrType.Value = oVoucher.VInitCurrType
        Me.ctVoucherStatus.Value = oVoucher.VoucherStatus
        Me.txtVInitFeeAmount.Value = oVoucher.VInitFeeAmount
        Me.nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        Me.ctVoucherType.Value = oVoucher.VoucherType
        Me.txtSubVoucherCode.Value = oVoucher.SubVoucherCode
        Me.dtMakingDate.Value = oVoucher.MakingDate
        Me.mtVoucherObjNo.Value = oVoucher.VoucherObjNo
        Me.dtVoucherDate.Value = oVoucher.VoucherDate
        Me.mtMakingPersonNo.Value = oVoucher.MakingPersonNo
        Me.nmVPayFeeAmount.Value = oVoucher.VPayFeeAmount
        Me.nmUSDExchangRate.Value = oVoucher.USDExchangRate
        Me.ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        Me.nmVOverFeeAmount.Value = oVoucher.VOverFeeAmount
        Me.mtVoucherBankNo.Value = oVoucher.VoucherBankNo
        Me.txtVoucherNote.Value = oVoucher.VoucherNote
        Me.mtDepartmentNo.Value = oVoucher.DepartmentNo

        Me.ctVoucherBizType.Value = oVoucher.VoucherBizType
        Me.ctVoucherFinType.Value = oVoucher.VoucherFinType
        Me.ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        ' The session control is bound to the voucher's SectionNo property, and SaveToObj writes
        ' it back to the same property, so the value round-trips.
        Me.mtSessionNo.Value = oVoucher.SectionNo
        Me.nmVBankFeeAmount.Value = oVoucher.VBankFeeAmount
        Me.ctBalanceType.Value = oVoucher.VBalanceType
        Me.ctVBankFeeCurrType.Value = oVoucher.VBankFeeCurrType
    End Sub

    ''' <summary>
    ''' 实现从界面到对象
    ''' </summary>

    Private Sub SaveToObj()
        ' Mirrors ShowFrObj field by field, but VOverFeeAmount is shown there and not copied back
        ' here, so edits to that control do not reach the voucher.
        oVoucher.VoucherCode = Me.txtVoucherCode.Value
        oVoucher.VInitCurrType = Me.ctVInitCurrType.Value
        oVoucher.VoucherStatus = Me.ctVoucherStatus.Value
        oVoucher.VInitFeeAmount = Me.txtVInitFeeAmount.Value
        oVoucher.VBankFeeAmount = Me.nmVBankFeeAmount.Value
        oVoucher.VoucherType = Me.ctVoucherType.Value
        oVoucher.SubVoucherCode = Me.txtSubVoucherCode.Value
        oVoucher.MakingDate = Me.dtMakingDate.Value
        oVoucher.VoucherObjNo = Me.mtVoucherObjNo.Value
        oVoucher.VoucherDate = Me.dtVoucherDate.Value
        oVoucher.MakingPersonNo = Me.mtMakingPersonNo.Value
        oVoucher.VPayFeeAmount = Me.nmVPayFeeAmount.Value
        oVoucher.USDExchangRate = Me.nmUSDExchangRate.Value
        oVoucher.VoucherBankNo = Me.mtVoucherBankNo.Value
        oVoucher.VoucherNote = Me.txtVoucherNote.Value
        oVoucher.DepartmentNo = Me.mtDepartmentNo.Value

        oVoucher.VoucherBizType = Me.ctVoucherBizType.Value
        oVoucher.VoucherFinType = Me.ctVoucherFinType.Value
        oVoucher.VCdtDbtType = Me.ctVCdtDbtType.Value
        ' Runs after the rate was copied from nmUSDExchangRate, so for currency type 0 it
        ' overrides the typed value: a rate of 7.2 entered with type 0 is stored as 1. Moving this
        ' check above the rate assignment would let the typed value win.
        If oVoucher.VInitCurrType = 0 Then
            oVoucher.USDExchangRate = 1
        End If
        oVoucher.SectionNo = Me.mtSessionNo.Value
        oVoucher.VBankFeeAmount = Me.nmVBankFeeAmount.Value
        oVoucher.VBalanceType = Me.ctBalanceType.Value
        oVoucher.VBankFeeCurrType = Me.ctVBankFeeCurrType.Value
    End Sub

    Private Sub PrvCheck()

    End Sub


    Private Function DoSave() As Boolean
        oVoucher.SetService(G_objService)
        If m_lKeyID > 0 AndAlso Not oVoucher.LoadFromDB(m_lKeyID) Then
            m_strErrorMsg = "Save Data But Load Error!" & oVoucher.ErrorMessage & "Key=" & m_lKeyID
            Return False
        End If
        SaveToObj()
        If Not oVoucher.SaveToDB() Then
            m_strErrorMsg = "Save Data Error!" & oVoucher.ErrorMessage
            Return False
        End If
        If m_lKeyID <= 0 Then PageAfterSaveInit(oVoucher.VoucherID)
        Return True
    End Function

    Private Function DoOK() As Boolean
        If oVoucher.SetVoucherConfirm(m_lKeyID) Then
            ShowFrObj()
            Return True
        End If
        m_strErrorMsg = oVoucher.ErrorMessage
        Return False
    End Function
End Class
