Imports System.Data.SqlClient
Partial Public Class FMSPartPackRec
    Inherits WelraVio.SysPageBase
  #Region " Web Form 设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: Web 窗体设计器要求该调用。
        InitializeComponent()
    End Sub

  #End Region

    ''' <summary>
    ''' Page_Load is attached to the Load event here in the constructor, because it has no Handles
    ''' clause.
    ''' </summary>
    Public Sub New()
        AddHandler Load, AddressOf Page_Load
    End Sub

    Public oCon As New DorneZo.SvcConBill
    Public lMainKey, lOrderBillID, lConBillID As Integer
    Public tQty, tWt, tVol As Decimal
    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        oCon.SetService(G_objService)
        lMainKey = m_lKeyID
        lOrderBillID = G_objService.SB_MyVal(Request("lOrderBillID"))
        lConBillID = G_objService.SB_MyVal(Request("lConBillID"))
        If Not IsPostBack Then
            ShowFrObj()
            PrvCheck()
        End If
    End Sub
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Call DoSave()
    End Sub

    Private Function DoSave() As Boolean
        ' AddTMSDetail receives the bill IDs, a literal 0, the quantity, weight and volume, then
        ' the HS code and cargo name. A False return takes the error branch.
        If oCon.AddTMSDetail(lConBillID, lOrderBillID, 0, nmConQty.Value, nmConWt.Value, nmConVol.Value, txtHSCODE.Value, txtCargoNameC.Value) = False Then

            ' The outcome is shown by writing an inline script alert into the response. On failure
            ' the alert includes oCon.ErrorMessage.
            Response.Write("<script>alert('Save Data Error!" & oCon.ErrorMessage & "');</script>")
        Else
            ' No Return value is set, so DoSave yields False on both paths. The click handler
            ' discards the result anyway.
            Response.Write("<script>alert('装箱成功！');</script>")
        End If
   

    End Function

    Private Sub ShowFrObj()
       
    End Sub

    Private Sub SaveToObj()

    End Sub
    Private Sub PrvCheck()
       
    End Sub
End Class
