Imports System.Web.UI.WebControls

Partial Public Class WMSOrderSubConEditGridNew
    Inherits WelraVio.SysPageBase

    Public lOK As Integer = 0

    Public lOBLID As Integer
    Public lHBLID As Integer
    Public lTrkID As Integer

    Public lFromType As Integer

    Public Sub New()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        lOBLID = G_objService.SB_MyVal(Request("OBLID"))
        lHBLID = G_objService.SB_MyVal(Request("HBLID"))
        lTrkID = G_objService.SB_MyVal(Request("TrkID"))
        ' Order and house bill IDs below 1 are normalised to -1, so 0 and negatives both become
        ' -1; lTrkID is kept as read.
        If lOBLID < 1 Then lOBLID = -1
        If lHBLID < 1 Then lHBLID = -1

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        ' Same blur check as the edit page; unlike that page, no AttSQL filter is set here, so the
        ' grid gets no OrderBillID condition.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("ContainerCode")) = "onblur|" + "ChkContainerCode(%ROW%," + CtlGridEdit1.CvtColNameToIdx("ContainerCode").ToString + ")"
        PrvCheck()
    End Sub


    Private Sub PrvCheck()

    End Sub
    '每行(有柜号的)存为订单的一条柜
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        For iRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("ContainerCode"))).Length = 0 Then Continue For
            Dim oItem As New DorneZo.SvcConBill
            oItem.SetService(G_objService)
            Dim lID As Integer = CInt(G_objService.SB_MyVal(CtlGridEdit1.CellData(iRow, CtlGridEdit1.CvtColNameToIdx("ConBillID"))))
            If lID > 0 AndAlso Not oItem.LoadFromDB(lID) Then Continue For
            GridRowToObj(CtlGridEdit1, iRow, oItem)
            If lID <= 0 Then oItem.OrderBillID = lOBLID
            If Not oItem.SaveToDB() Then
                m_strErrorMsg = "Save Data Error!" & oItem.ErrorMessage
                Exit Sub
            End If
        Next
        lOK = 1
    End Sub
End Class
