' Applies one unit type name to one or more invoice fee records whose IDs come comma-separated in
' MainKey. Page_Load rereads the IDs on every request and first shows the first record's name; the
' save click writes the entered name to each record and sets lOK to 1 or 0.
Imports System.Web
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports CalvoBex
Imports RenveTor
Imports Fennoza.AWFinMain
Imports Newtonsoft.Json

Partial Public Class BMSUnitType
    Inherits WelraVio.SysPageBase

    Private linvoiceFeeid As String = ""
    ''' <summary>
    ''' Starts at -1, not the Integer default of 0.
    ''' </summary>
    Public lOK As Integer = -1
    Private lmyinvoID As Integer


    ''' <summary>
    ''' Created with each page instance; Web Forms builds a new page per request, so each request
    ''' gets its own instance.
    ''' </summary>
    Protected objInvoiceFee As New Fennoza.AWFinMain.SvcInvoiceFee

    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    '可传入多个费用ID(逗号隔开)，统一修改单位
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        objInvoiceFee.SetService(G_objService)
        linvoiceFeeid = G_objService.SB_MyTrim(Request("MainKey"))
        ' With MainKey "12,15", item 1 is "12", so only record 12 fills the text box.
        If Not IsPostBack AndAlso objInvoiceFee.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(linvoiceFeeid, 1, ","))) Then
            lmyinvoID = objInvoiceFee.InvoiceID
            txtUnitTypeName.Value = objInvoiceFee.UnitTypeName
        End If
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        lOK = 1
        ' Items are numbered from 1; a failed load or save sets lOK to 0, but later IDs are still
        ' processed.
        For i As Integer = 1 To G_objService.SB_SeperateGetCount(linvoiceFeeid, ",")
            If objInvoiceFee.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(linvoiceFeeid, i, ","))) Then
                objInvoiceFee.UnitTypeName = txtUnitTypeName.Value
                If Not objInvoiceFee.SaveToDB() Then lOK = 0
            Else
                lOK = 0
            End If
        Next
        ' Only the ErrorMessage from the last record loaded is appended.
        If lOK = 0 Then m_strErrorMsg = "Save Data Error!" & objInvoiceFee.ErrorMessage
    End Sub

End Class
