Imports System.Data.SqlClient

''' <summary>
''' Finds the order id, then fills the edit grid with ten blank rows and wires client scripts for
''' material lookup and row totals. The id comes from OMSLSID, or from the house bill's linked order
''' when HBID is given. The save button hands posting to SaveEditGrid.
''' </summary>
Public Class FMSLSCargoQuick
    Inherits WelraVio.SysPageBase

    '该调用是 Web 窗体设计器所必需的。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    '注意: 以下占位符声明是 Web 窗体设计器所必需的。
    Private designerPlaceholderDeclaration As System.Object

    Public lOMSLSID As Integer
    Public oLSItem As New DorneZo.OMSLSOrderItem
    Private oLS As New DorneZo.OMSLSOrder
    Public lOK As Integer = 0

    Private Sub Page_Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '此调用是 Web 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim lCount As Integer
        lOMSLSID = G_objService.SB_MyVal(Request("OMSLSID"))
        Dim lHBillID As Object = G_objService.SB_MyVal(Request("HBID"))

        ' A positive HBID overrides OMSLSID. If that bill fails to load, the page exits with no
        ' rows or scripts.
        If lHBillID > 0 Then
            Dim oHBL As New DorneZo.SvcCBPartBill
            oHBL.SetService(G_objService)
            If oHBL.LoadFromDB(lHBillID) Then
                lOMSLSID = oHBL.Obj_HBill.OMSLSOrderID
            Else
                Exit Sub
            End If
        End If
        ' Rows 0 to 9 are added, each with CurrencyType set to 1.
        For lCount = 0 To 9
            CtlGridEdit1.AddRow()
            CtlGridEdit1.CellData(lCount, CtlGridEdit1.CvtColNameToIdx("CurrencyType")) = 1
        Next
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("MatnrNo")) = "MTMaterialNo',0,'%ROW%"

        ' The handler is built from the column indices. For example, indices 3, 4 and 5 give
        ' onkeyup|OnGridTotalFee(%ROW%,3,4,5), with %ROW% kept literal.
        Dim strProductScript As String = "onkeyup|OnGridTotalFee(%ROW%," & CtlGridEdit1.CvtColNameToIdx("UnitPrice") _
            & "," & CtlGridEdit1.CvtColNameToIdx("OrderQty") & "," & CtlGridEdit1.CvtColNameToIdx("Amount") & ")"
        ' Price and quantity share one handler, so a key-up in either triggers the total.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("UnitPrice")) = strProductScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("OrderQty")) = strProductScript
    End Sub

    Private Sub BtnSave_ServerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        SaveEditGrid()
    End Sub

    '每行(有料号的)存为物流订单的一条明细
    Private Sub SaveEditGrid()
        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("MatnrNo"))).Length = 0 Then Continue For
            Dim oItem As New DorneZo.OMSLSOrderItem
            oItem.SetService(G_objService)
            Dim lID As Integer = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("OMSLSOrderItemID"))))
            If lID > 0 AndAlso Not oItem.LoadFromDB(lID) Then Continue For
            GridRowToObj(CtlGridEdit1, iRow, oItem)
            oItem.OMSLSOrderID = lOMSLSID
            If Not oItem.SaveToDB() Then
                m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
                Exit Sub
            End If
        Next
        lOK = 1
    End Sub
End Class
