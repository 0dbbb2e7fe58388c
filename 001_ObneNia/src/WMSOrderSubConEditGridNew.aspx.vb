Imports System.Web.UI.WebControls

Partial Public Class WMSOrderSubConEditGridNew
    Inherits WelraVio.SysPageBase

    Public lOK As Integer = 0

    Public lOBLID As Integer
    Public lHBLID As Integer
    Public lTrkID As Integer

    Public lFromType As Integer

    Public Sub New()
        AddHandler BtnSave.ServerClick, AddressOf BtnSave_ServerClick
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
End Class
