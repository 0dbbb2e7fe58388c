Option Strict Off

Imports WelraVio.CustomControls
Imports Fennoza.AWFinMain

Partial Public Class FMSFinVoucherSFRec
    Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Holds the voucher for this page instance; ShowFrObj copies it into the controls, and
    ''' SaveToObj copies control values back into it.
    ''' </summary>
    Public oVoucher As New FinVoucher()
    Public lMainKey As Integer

    ''' <summary>
    ''' Hooks Page_Load to the Load event here rather than with a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If lMainKey > 0 Then
                If oVoucher.LoadFromDB(lMainKey) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    ''' <summary>
    ''' Save and confirm clicks only hand off to DoSave and DoOK.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Me.DoSave()
    End Sub

    Private Sub BtnOK_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.ServerClick
        Me.DoOK()
    End Sub

    ''' <summary>
    ''' Fills every control from oVoucher. VoucherCode, VOverDate and both amounts are displayed
    ''' here but SaveToObj never copies them back, so edits to those controls never reach oVoucher.
    ''' </summary>
    Private Sub ShowFrObj()
        txtVoucherCode.Value = oVoucher.VoucherCode
        dtMakingDate.Value = oVoucher.MakingDate
        dtVoucherDate.Value = oVoucher.VoucherDate
        mtMakingPersonNo.Value = oVoucher.MakingPersonNo
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        txtVoucherNote.Value = oVoucher.VoucherNote
        ctVOverFlag.Value = oVoucher.VOverFlag
        dtVOverDate.Value = oVoucher.VOverDate
        mtVOverPersonNo.Value = oVoucher.VOverPersonNo
        nmVPayMakeAmount.Value = oVoucher.VPayMakeAmount
        txtVPayMakeCreditAmount.Value = oVoucher.VPayMakeCreditAmount
        mtDepartmentNo.Value = oVoucher.DepartmentNo
        ctVCdtDbtType.Value = oVoucher.VCdtDbtType
        ctVConfirmFlag.Value = oVoucher.VConfirmFlag
        mtVConfirmPersonNo.Value = oVoucher.VConfirmPersonNo
        dtVConfirmDate.Value = oVoucher.VConfirmDate
    End Sub

    ''' <summary>
    ''' Copies the editable controls into oVoucher; Option Strict Off lets each control value be
    ''' assigned with implicit runtime conversion.
    ''' </summary>
    Private Sub SaveToObj()
        oVoucher.MakingDate = dtMakingDate.Value
        oVoucher.VoucherDate = dtVoucherDate.Value
        oVoucher.MakingPersonNo = mtMakingPersonNo.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.VOverFlag = ctVOverFlag.Value
        oVoucher.VOverPersonNo = mtVOverPersonNo.Value
        oVoucher.DepartmentNo = mtDepartmentNo.Value
        oVoucher.VCdtDbtType = ctVCdtDbtType.Value
        oVoucher.VConfirmFlag = ctVConfirmFlag.Value
        oVoucher.VConfirmPersonNo = mtVConfirmPersonNo.Value
        oVoucher.VConfirmDate = dtVConfirmDate.Value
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
