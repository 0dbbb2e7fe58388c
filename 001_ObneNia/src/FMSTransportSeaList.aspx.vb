Imports CalvoBex.DataViewService
Imports CalvoBex.DataViewDAL
Imports CalvoBex.ServiceMotionClass
Public Class FMSTransportSeaList : Inherits WelraVio.SysPageBase

    ''' <summary>
    ''' Filled on every load from the HBillID value in the page address, before the list filter is
    ''' built.
    ''' </summary>
    Public HBillID As Integer
    Private Sub Page_Init(sender As Object, e As EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

#Region " Web 窗体设计器生成的代码 "

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private designerPlaceholderDeclaration As System.Object

#End Region

    Private Sub Page_Load(sender As Object, e As EventArgs) Handles Me.Load
        HBillID = CInt(G_objService.SB_MyVal(Request("HBillID")))
        ' The filter joins TrkOpType 0 with this bill; HBillID is an Integer, so only its digits
        ' reach the SQL text.
        Me.Ctllistview1.AttSQL = " And SvcTruckBill.TrkOpType=0 And SvcTruckBill.HBillID=" & HBillID
    End Sub

End Class
