Imports Fennoza.AWFinMain
''' <summary>
''' Page that sets a new fee name on each invoice fee whose ID is in the comma-separated MainKeys
''' request value, then closes its dialog.
''' </summary>
Public Class FMSChangeInvoiceFeeName
    Inherits WelraVio.SysPageBase
    Protected oInv As New SvcInvoice
    Protected strMainKeys As String

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oInv.SetService(G_objService)
    End Sub

    ''' <summary>
    ''' 保存按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        strMainKeys = G_objService.SB_MyTrim(Request("MainKeys"))
        Dim i As Integer
        Dim iInvFee As Integer
        Dim strTypeName As String
        ' Looks up the display text (Language0) of the constant chosen in ctFeeName; single quotes
        ' are doubled so the value stays a valid SQL literal.
        Dim strSql = "select Language0 from SysConst where ListIdx =7000103 and ConstValue='" & Replace(CStr(ctFeeName.Value), "'", "''") & "'"
        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' With no matching row, txtFeeName keeps its posted value, so a typed name is used
        ' instead.
        If Not rs.EOF Then
            txtFeeName.Value = G_objService.SB_MyTrim(rs.Fields("Language0").Value)
        End If
        strTypeName = txtFeeName.Value
        ' Items are 1-based: MainKeys "12,15" gives a count of 2, then fees 12 and 15 in turn.
        For i = 1 To G_objService.SB_SeperateGetCount(strMainKeys, ",")
            iInvFee = G_objService.SB_SeperateGetItem(strMainKeys, i, ",")
            oInv.ChangeInvoiceFeeName(iInvFee, strTypeName)

            ' Parameter 101 is read on every pass; only when it equals "JYJ_ZT" is the same
            ' ctTaxAmount value written to each fee.
            If G_objService.LG_GetParaStr(101) = "JYJ_ZT" Then
                G_objService.DB_ExecUpdateSQL("Update svcinvoicefee set TaxAmount='" & Replace(CStr(ctTaxAmount.Value), "'", "''") & "' where invoicefeeID=" & iInvFee, False)
            End If

        Next
        ' The script is written only after every fee has been updated.
        Response.Write("<script>G_DialogClose();</script>")
    End Sub
End Class
