Partial Public Class FMSPOCargoQuick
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
    Public lOMSCusID As Integer
    Public oCusItem As New DorneZo.OMSCusOrderItem
    Public oCus As New DorneZo.OMSCusOrder
    Public lOK As Integer = 0
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The customer order ID is read again on every request.
        lOMSCusID = G_objService.SB_MyVal(Request("OMSCusID"))


        Dim k As Integer = 0
        ' The first load appends ten rows and sets CurrencyType to 1 in rows 0 to 9. This assumes the
        ' Kth AddRow call creates row K.
        If Not IsPostBack Then
            For k = 0 To 9
                CtlGridEdit1.AddRow()
                CtlGridEdit1.CellData(k, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = 1
            Next
        End If

        ' Unlike the other script strings, this one has no "event|" prefix. It is a quoted
        ' argument fragment with %ROW% left literal.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("MatnrNo")) = "MTMaterialNo',0,'%ROW%"
        Dim stAttr As String

        ' The handler passes the row plus the UnitPrice, OrderQty and Amount column indexes. If
        ' those indexes are 4, 5 and 6, the string becomes "onkeyup|OnGridTotalFee(%ROW%,4,5,6)".
        stAttr = "onkeyup|OnGridTotalFee(%ROW%," & CtlGridEdit1.CvtColNameToIdx("UnitPrice") & "," & CtlGridEdit1.CvtColNameToIdx("OrderQty") & _
                 "," & CtlGridEdit1.CvtColNameToIdx("Amount") & ")"
        ' The same handler goes on both price and quantity, so a keystroke in either column
        ' recomputes Amount.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = stAttr
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OrderQty")) = stAttr

    End Sub

    ''' <summary>
    ''' Saving is left entirely to SaveEditGrid. The page adds no checks before it.
    ''' </summary>
    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveEditGrid()
    End Sub

    '每行(有料号的)存为客户订单的一条明细
    Private Sub SaveEditGrid()
        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("MatnrNo"))).Length = 0 Then Continue For
            Dim oItem As New DorneZo.OMSCusOrderItem
            oItem.SetService(G_objService)
            Dim lID As Integer = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("OMSOrderItemID"))))
            If lID > 0 AndAlso Not oItem.LoadFromDB(lID) Then Continue For
            GridRowToObj(CtlGridEdit1, iRow, oItem)
            oItem.OMSOrderID = lOMSCusID
            If Not oItem.SaveToDB() Then
                m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
                Exit Sub
            End If
        Next
        lOK = 1
    End Sub
End Class
