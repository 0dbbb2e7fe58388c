Imports Newtonsoft.Json
Imports System.Data.OleDb
Imports CalvoBex.ModuleDefine
Imports CalvoBex.EnumDefine
Imports AWSvcMain
Imports WelraVio
Imports Fennoza.AWWMSMain
Imports System.Web
Imports ADODB
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports CalvoBex

''' <summary>
''' Lets staff put the unpalletized part of one received item onto new pallets at chosen locations.
''' On the first request the item's remaining quantity seeds a single grid row. On save, each grid
''' row with a quantity and a location becomes a WMSPallet plus a WMSPalletDtl that links it to the
''' item. After each detail is saved, the palletized total is compared with the item quantity to set
''' or clear the item's completion stamp, and the grid is refreshed. The list view shows this item's
''' pallet details on every request.
''' </summary>
Public Class WMSInItemQuickGroup
    Inherits WelraVio.SysPageBase

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Ctllistview1 As WelraVio.CustomControls.CtlListView
    Protected WithEvents BtnSave1 As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnBack As WelraVio.CustomControls.CtlButton
    Protected WithEvents BtnSave As System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents CtlGridEdit1 As WelraVio.CustomControls.CtlGridEdit

    Private designerPlaceholderDeclaration As System.Object

    ''' <summary>
    ''' Read on every request, postbacks included, because the save handler and the list filter both
    ''' need it; values below 1 make the grid loaders return without doing anything.
    ''' </summary>
    Public lInItemID As Integer '主记录ID
    Public lOK As Integer = 0

    ''' <summary>
    ''' Filter clause for the list view, rebuilt on each request from lInItemID.
    ''' </summary>
    Public strAttSQL As String = ""

    Private oMakeFee As New AWSvcMain.FunMakeFee '自动产生费用

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(sender As Object, e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它
        InitializeComponent()
    End Sub

    Private Sub Page_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        lInItemID = G_objService.SB_MyVal(Request("InItemID"))
        ' The grid is seeded only on the first request, so a postback keeps the user's edits for
        ' the save handler to read.
        If Not IsPostBack Then
            ShowEditData()
        Else

        End If
        strAttSQL = " And WMSPalletDtl.InItemID=" & lInItemID

        Ctllistview1.AttSQL = strAttSQL
        Ctllistview1.DoNewUpdate = 32

        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)

        PrvCheck()
    End Sub
    '编辑时,显示更新数据}
    Private Function ShowEditData() As Boolean

        If lInItemID < 1 Then Exit Function

        Dim rs As ADODB.Recordset
        ' Qty is what Fun_CanAddToPalletItem returns for the item, used here as the quantity still
        ' free to palletize.
        rs = G_objService.DB_ExecSelectSQL("Select oInMain.Fun_CanAddToPalletItem(WMSInItem.InItemID) as Qty,WMSInItem.* from  WMSInItem where InItemID='" & lInItemID & "'", False)

        If Not rs.EOF Then
            ' When Qty is 0 or less no row is added, so the grid stays empty and saving creates
            ' nothing.
            If G_objService.SB_MyVal(rs.Fields("Qty").Value) > 0 Then
                ' The new row is index 0, which the save handler's cap and freeze flag also read.
                CtlGridEdit1.AddRow() '增加行，即第一行
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemCargoNo")) = G_objService.SB_MyTrim(rs.Fields("InItemCargoNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemStyleNo")) = G_objService.SB_MyTrim(rs.Fields("InItemStyleNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemCodeNo")) = G_objService.SB_MyTrim(rs.Fields("InItemCodeNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemQty")) = G_objService.SB_MyVal(rs.Fields("Qty").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")) = 0
            End If
        Else

        End If

    End Function
    '编辑时,显示更新数据}
    Private Function ShowData() As Boolean

        If lInItemID < 1 Then Exit Function

        Dim rs As ADODB.Recordset
        rs = G_objService.DB_ExecSelectSQL("Select oInMain.Fun_CanAddToPalletItem(WMSInItem.InItemID) as Qty,WMSInItem.* from  WMSInItem where InItemID='" & lInItemID & "'", False)

        If Not rs.EOF Then
            If G_objService.SB_MyVal(rs.Fields("Qty").Value) > 0 Then
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemCargoNo")) = G_objService.SB_MyTrim(rs.Fields("InItemCargoNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemStyleNo")) = G_objService.SB_MyTrim(rs.Fields("InItemStyleNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemCodeNo")) = G_objService.SB_MyTrim(rs.Fields("InItemCodeNo").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("InItemQty")) = G_objService.SB_MyVal(rs.Fields("Qty").Value)
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")) = 0
                ' Blanking the location means the next pallet needs a location chosen again.
                CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("LocationNo")) = ""
            Else
                CtlGridEdit1.ClearGridCtl(0)
            End If
        Else
        End If
    End Function

    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oPallet As New WMSPallet  '板
        Dim oPalletDtl As New WMSPalletDtl '板明细
        oPallet.SetService(G_objService)
        oPalletDtl.SetService(G_objService)

        Dim oInItem As New WMSInItem
        oInItem.SetService(G_objService)

        ' If the item cannot be loaded, nothing is saved and no error message is set.
        If oInItem.LoadFromDB(lInItemID) Then
            For i As Integer = 0 To CtlGridEdit1.Rows - 1
                Dim rs As ADODB.Recordset
                ' Queried again on each pass, so the remainder reflects pallets saved in earlier
                ' iterations.
                rs = G_objService.DB_ExecSelectSQL("Select oInMain.Fun_CanAddToPalletItem(WMSInItem.InItemID) as Qty,WMSInItem.* from  WMSInItem where InItemID='" & lInItemID & "'", False)

                If Not rs.EOF Then

                    ' Caps this row's quantity at the remainder. For example, if 50 is entered and
                    ' Qty is 30, then 30 is stored and palletized.
                    If CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")) > G_objService.SB_MyVal(rs.Fields("Qty").Value) Then
                        CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")) = G_objService.SB_MyVal(rs.Fields("Qty").Value)
                    End If

                End If
                ' Rows lacking a positive quantity or a non-blank location are skipped without a
                ' message.
                If (G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty"))) > 0 And G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocationNo"))) <> "") Then
                    oPallet.SetService(G_objService)
                    ' The same objects are reused for every row, so ClearData resets them before
                    ' each new pallet and detail.
                    oPallet.ClearData(False)
                    oPallet.InMainID = oInItem.InMainID
                    oPallet.UseCount = 1
                    oPallet.AddType = 0
                    oPallet.PalletCargoNos = oInItem.InItemCargoNo
                    oPallet.PalletCargoNames = oInItem.InItemCargoName

                    oPallet.MakingDate = Now()
                    oPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    oPallet.PltFreezeFlag = G_objService.SB_MyVal(CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")))
                    oPallet.LocationNo = G_objService.SB_MyTrim(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("LocationNo")))
                    ' PalletID is read after this save to link the detail row.
                    If oPallet.SaveToDB(1) Then
                        oPalletDtl.SetService(G_objService)
                        oPalletDtl.ClearData(False)
                        oPalletDtl.InItemID = oInItem.InItemID
                        oPalletDtl.PalletID = oPallet.PalletID
                        oPalletDtl.PalletInCount = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")))
                        ' Rounds partial packages up. For example, 25 pieces at 10 per package
                        ' gives 2.5, which becomes 3.
                        oPalletDtl.PackageQty = Math.Ceiling(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty"))) / oInItem.InQtyPerPackage)
                        oPalletDtl.PalletDtlStatus = oInItem.InItemStatus
                        ' A failed detail save leads to the pallet just saved being deleted, so no
                        ' empty pallet is left behind.
                        If oPalletDtl.SaveToDB(-1) Then

                            ' Sums the pieces already on pallets for this item, including the
                            ' detail just saved.
                            rs = G_objService.DB_ExecSelectSQL("Select oInMain.Fun_TotalPalletDtlPCS(WMSInItem.InItemID) as Qty from  WMSInItem where InItemID='" & lInItemID & "'", False)

                            If Not rs.EOF Then
                                ' Only an exact match marks the item complete. With InItemQty 100,
                                ' a total of 100 stamps the current time and person; a total of 80
                                ' resets the date to 1900-1-1 and blanks the person, so the item
                                ' reads as open.
                                If G_objService.SB_MyVal(rs.Fields("Qty").Value) = oInItem.InItemQty Then
                                    oInItem.OverDate = Now()
                                    oInItem.OverPersonNo = G_objService.LG_GetParaStr(101)
                                    oInItem.SaveToDB()
                                Else
                                    oInItem.OverDate = "1900-1-1"
                                    oInItem.OverPersonNo = ""
                                    oInItem.SaveToDB()
                                End If

                            End If
                            ' Reloads row 0 so the remaining quantity matches what is now on
                            ' pallets.
                            ShowData()
                        Else
                            Dim strSQL As String
                            strSQL = "Delete from WMSPallet where PalletID =" & oPallet.PalletID
                            G_objService.DB_ExecUpdateSQL(strSQL, False)
                            ' The detail's error is kept in m_strErrorMsg, and later rows still
                            ' run.
                            m_strErrorMsg = oPalletDtl.ErrorMessage
                        End If
                    Else
                        m_strErrorMsg = oPallet.ErrorMessage
                    End If
                End If
            Next
        End If

    End Sub
    Private Sub PrvCheck()

    End Sub
End Class
