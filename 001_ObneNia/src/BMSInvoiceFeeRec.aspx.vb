' Edits the unit, unit price and fee amount of one invoice fee record. On the first request with a
' positive key, Page_Load fills the three numeric fields from the stored record. On save, the
' record is reloaded by the same key, overwritten from the fields, stamped with the current time
' and person, and stored.
Imports System.Web.UI
Imports Fennoza
Imports Newtonsoft.Json
Imports CalvoBex
Imports System.Web.UI.WebControls

Partial Public Class BMSInvoiceFeeRec
    Inherits Global.WelraVio.SysPageBase

    Dim linvoiceFeeid As Integer = 0
    ''' <summary>
    ''' Save result: -1 before any save attempt, 0 on failure (the error message is set), 1 on
    ''' success.
    ''' </summary>
    Public lOK As Integer = -1
    ''' <summary>
    ''' A new service object is created with each page instance, so every request, postbacks
    ''' included, gets its own.
    ''' </summary>
    Protected objInvoiceFee As New Fennoza.AWFinMain.SvcInvoiceFee

    ''' <summary>
    ''' Attaching Page_Load here means it runs on every Load event, postbacks included.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        objInvoiceFee.SetService(G_objService)
        ' The key is copied on every load, postbacks included, so BtnSave_ServerClick, which runs
        ' after Load, has it.
        linvoiceFeeid = m_lKeyID
        If Not IsPostBack AndAlso linvoiceFeeid > 0 Then
            If objInvoiceFee.LoadFromDB(linvoiceFeeid) Then
                nmUnit.Value = objInvoiceFee.Unit
                nmUnitPrice.Value = objInvoiceFee.UnitPrice
                nmFeeAmount.Value = objInvoiceFee.FeeAmount
            Else
                m_strErrorMsg = "Load Data Error!" & objInvoiceFee.ErrorMessage
            End If
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 0
        ' The stored record is reloaded so that values not on the form keep their stored values; a
        ' failed load leaves lOK at 0.
        If objInvoiceFee.LoadFromDB(linvoiceFeeid) Then
            objInvoiceFee.Unit = CDec(nmUnit.Value)
            objInvoiceFee.UnitPrice = CDec(nmUnitPrice.Value)
            objInvoiceFee.FeeAmount = CDec(nmFeeAmount.Value)
            objInvoiceFee.LatestDate = Now
            objInvoiceFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
            If objInvoiceFee.SaveToDB() Then lOK = 1
        End If
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & objInvoiceFee.ErrorMessage
    End Sub

End Class
