Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports CalvoBex

Partial Public Class FinOtherVoucherRec
    Inherits WelraVio.SysPageBase ''//这里的继承名称应该与@page里的名称相同，否则有些CtlXXXX建立自动绑定功能，无效
    ''' <summary>
    ''' Voucher business object that the page fills from and reads back into its controls.
    ''' </summary>
    Public oVoucher As New Fennoza.AWFinMain.FinVoucher
    ''' <summary>
    ''' Key of the voucher being shown. An Integer field starts at zero, so the copy button reports
    ''' a missing key until something assigns a positive value.
    ''' </summary>
    Public lMainKey As Integer

    Public Sub New()
        ' Page_Load is attached here rather than by a Handles clause, so it runs on every Load of
        ' the page.
        AddHandler Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oVoucher.SetService(G_objService)
        lMainKey = m_lKeyID
        If Not IsPostBack Then
            If m_lKeyID > 0 Then
                If oVoucher.LoadFromDB(m_lKeyID) Then ShowFrObj() Else m_strErrorMsg = "Load Data Error!" & oVoucher.ErrorMessage
            End If
            PrvCheck()
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub

    Private Sub BtnOK_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnOK.ServerClick
        DoOK()
    End Sub

    Private Sub BtnCopy_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCopy.ServerClick
        If lMainKey > 0 Then
            ' Starts at -1 so that the window below opens only if CopyFin leaves a positive key in
            ' it.
            Dim lCopyMainKey As Integer = -1
            If Not oVoucher.CopyFin(lMainKey, lCopyMainKey) Then
                ' A failed copy shows the voucher's error message in a browser alert and stops.
                Response.Write("<script>alert('" & (oVoucher.ErrorMessage & "").Replace("\", "\\").Replace("'", "\'").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("</", "<\/") & "');</script>")
                Exit Sub
            End If
            If lCopyMainKey > 0 Then
                ' GetLeftPart(Path) drops the current query string. For example, when key 5 is
                ' copied to key 9, the new window opens this same page with ?MainKey=9.
                Response.Write("<script>window.open('" & System.Web.HttpUtility.JavaScriptStringEncode(Request.Url.GetLeftPart(UriPartial.[Path]).ToString()) & _
                                "?MainKey=" & lCopyMainKey & "','');</script>")
            End If
        Else
            Response.Write("<script>alert('主键值不存在!');</script>")
        End If
    End Sub

    ''' <summary>
    ''' Copies every voucher property into its matching control. SaveToObj is the exact reverse.
    ''' </summary>
    Private Sub ShowFrObj()
        dtMakingDate.Value = oVoucher.MakingDate
        mtMakingPersonNo.Value = oVoucher.MakingPersonNo
        dtVoucherDate.Value = oVoucher.VoucherDate
        txtVoucherCode.Value = oVoucher.VoucherCode
        txtVoucherNote.Value = oVoucher.VoucherNote
        ctVoucherType.Value = oVoucher.VoucherType
        ctVOverFlag.Value = oVoucher.VOverFlag
        dtVOverDate.Value = oVoucher.VOverDate
        mtVOverPersonNo.Value = oVoucher.VOverPersonNo
        ' Amounts are held as Decimal on the voucher but passed to the number controls as Double.
        nmVPayMakeAmount.Value = CDbl(oVoucher.VPayMakeAmount)
        nmVPayMakeCreditAmount.Value = CDbl(oVoucher.VPayMakeCreditAmount)
        ctVConfirmFlag.Value = oVoucher.VConfirmFlag
        mtVConfirmPersonNo.Value = oVoucher.VConfirmPersonNo
        dtVConfirmDate.Value = oVoucher.VConfirmDate
    End Sub

    Private Sub SaveToObj()
        oVoucher.MakingDate = dtMakingDate.Value
        oVoucher.MakingPersonNo = mtMakingPersonNo.Value
        oVoucher.VoucherDate = dtVoucherDate.Value
        oVoucher.VoucherCode = txtVoucherCode.Value
        oVoucher.VoucherNote = txtVoucherNote.Value
        oVoucher.VoucherType = ctVoucherType.Value
        oVoucher.VOverFlag = ctVOverFlag.Value
        oVoucher.VOverDate = dtVOverDate.Value
        oVoucher.VOverPersonNo = mtVOverPersonNo.Value
        ' Converts the control's number back to Decimal, reversing the CDbl in ShowFrObj.
        oVoucher.VPayMakeAmount = CDec(nmVPayMakeAmount.Value)
        oVoucher.VPayMakeCreditAmount = CDec(nmVPayMakeCreditAmount.Value)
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
