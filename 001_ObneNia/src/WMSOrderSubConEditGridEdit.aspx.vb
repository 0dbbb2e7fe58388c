Imports System.Web.UI.WebControls

Partial Public Class WMSOrderSubConEditGridEdit
    Inherits WelraVio.SysPageBase

    Public lOK As Integer = 0

    Public lOBLID As Integer
    Public lHBLID As Integer


    Public lFromType As Integer

    Public Sub New()
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' SB_MyVal turns the OBLID query value into an Integer, so only a number is appended to
        ' the grid's filter clause below.
        lOBLID = G_objService.SB_MyVal(Request("OBLID"))

        CtlGridEdit1.AttSQL = " And SvcConBill.OrderBillID=" + lOBLID.ToString
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        ' Attaches a client onblur handler to the ContainerCode column in the form event|script;
        ' if that column is index 3, the script reads ChkContainerCode(%ROW%,3).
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
