' Saving assigns the salesperson number from mtSalesNo1 to every SvcOrderBill row whose ID appears
' in the lALLMainKey list, but only after the bill for lMainKey loads.
Imports Newtonsoft.Json

Public Class WMSSalesperson
    Inherits WelraVio.SysPageBase
    Public lALLMainKey As String = "" : Public lMainKey As String = ""

    Public oOBL As New AWSvcMain.SvcCBWholeBill

    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        DoSave()
    End Sub
    Private Function DoSave() As Boolean
        If lMainKey > 0 Then '更新单证
            If oOBL.LoadFromDB(lMainKey) Then
                '更新业务员
                Dim vSalesNo As String = mtSalesNo1.Value
                ' Single quotes are doubled so the number stays inside its SQL string literal.
                Dim vSQL As String = "Update SvcOrderBill set SalesNo='" & Replace(vSalesNo, "'", "''") & "' where OrderBillID in (" & lALLMainKey & ")"
                G_objService.DB_ExecUpdateSQL(vSQL, False)
            End If

        End If

    End Function
End Class
