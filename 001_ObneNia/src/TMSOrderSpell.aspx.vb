' Writes one shared OP2No onto several order bills whose keys come comma-separated in the MainKey
' request value. On first load the box shows the first order's OP2No. Saving copies the box value
' into each order and collects any save errors in strMsg.
Imports CalvoBex
Imports AWSvcMain
Partial Public Class TMSOrderSpell
    Inherits WelraVio.SysPageBase
    Private strMainKey As String = ""
	Private oOrderBill As New SvcOrderBill
	Public strMsg As String = ""

    ''' <summary>
    ''' Page_Load is attached in the constructor instead of through a Handles clause.
    ''' </summary>
    Public Sub New()
        AddHandler Me.Load, AddressOf Page_Load
    End Sub

    '拼单:所选订单(MainKey,逗号隔开)写入同一拼单号
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oOrderBill.SetService(G_objService)
        ' This runs on postbacks too, so the save handler can use strMainKey, which is not kept
        ' between requests.
        strMainKey = G_objService.SB_MyTrim(Request("MainKey"))
        ' Only item 1 fills the box: for "5,8" it shows order 5's OP2No.
        If Not IsPostBack AndAlso oOrderBill.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strMainKey, 1, ","))) Then txtOP2No.Value = oOrderBill.OP2No
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        For i As Integer = 1 To G_objService.SB_SeperateGetCount(strMainKey, ",")
            If oOrderBill.LoadFromDB(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strMainKey, i, ","))) Then
                oOrderBill.OP2No = txtOP2No.Value
                ' A failed save does not stop the loop. Later orders are still saved and their
                ' messages are appended.
                If Not oOrderBill.SaveToDB() Then strMsg &= oOrderBill.ErrorMessage
            End If
        Next
        If strMsg.Length = 0 Then strMsg = "保存成功！"
    End Sub
End Class
