Imports System.Data.SqlClient
Partial Public Class FMSPakingRec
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
    Public lOK As Integer = 0
    Private lOBLID As Integer
    Private lHBLID As Integer
    Public oCon As New DorneZo.SvcConBill
    Public oOBL As New DorneZo.SvcCBWholeBill
    ''' <summary>
    ''' Both bill IDs come from the request on every load, postbacks included.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lOBLID = G_objService.SB_MyVal(Request("lOrderBillID"))
        lHBLID = G_objService.SB_MyVal(Request("lHBillID"))

        ' Any value below 1 becomes -1, so 0 or a negative ID gives -1 while 5 stays 5. Later code
        ' sees one value for "no bill".
        If lOBLID < 1 Then lOBLID = -1
        If lHBLID < 1 Then lHBLID = -1
        ' This builds the same onblur container-code check as the packing list page. The
        ' ContainerCode column index is resolved by name.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("ContainerCode")) = "onblur|ChkContainerCode(%ROW%," & CtlGridEdit1.CvtColNameToIdx("ContainerCode") & ")"
        ' This appends " And ConInnerType=0 " to the container-type column's lookup condition.
        CtlGridEdit1.ColAttSQL(CtlGridEdit1.CvtColNameToIdx("ContainerTypeNo")) = " And ConInnerType=0 "

    End Sub

    '保存:箱号不为空的每一行加入(或更新)本单的箱
    Private Sub BtnSave_ServerClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnSave.ServerClick
        Dim nContainerCol As Integer = CtlGridEdit1.CvtColNameToIdx("ContainerCode")
        Dim lCol As Integer
        lOK = 1
        For lRow As Integer = 0 To CtlGridEdit1.Rows - 1
            If G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, nContainerCol)).Length > 0 Then
                oCon = New DorneZo.SvcConBill
                oCon.SetService(G_objService)
                If G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, 0)) > 0 Then oCon.LoadFromDB(G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, 0)))
                oCon.HBillID = lHBLID
                oCon.OrderBillID = lOBLID
                For Each strField As String In New String() {"ContainerCode", "ContainerTypeNo", "SealCode", "ConBillNote", "TotalQty", "TotalWt", "TotalVol", "ConWt"}
                    lCol = CtlGridEdit1.CvtColNameToIdx(strField)
                    If lCol >= 0 Then CallByName(oCon, strField, CallType.Let, IIf(strField Like "Total*" Or strField = "ConWt", G_objService.SB_MyVal(CtlGridEdit1.CellData(lRow, lCol)), G_objService.SB_MyTrim(CtlGridEdit1.CellData(lRow, lCol))))
                Next
                If Not oCon.SaveToDB() Then
                    lOK = 0
                    m_strErrorMsg = "Save Data Error!" & oCon.ErrorMessage
                End If
            End If
        Next
    End Sub

End Class
