Imports CalvoBex

Imports WelraVio
Imports ADODB
Public Class WMSInItemMultiQuickGroup
    Inherits SysPageBase

    Private designerPlaceholderDeclaration As System.Object
    ''' <summary>
    ''' Comma-separated list of numeric in-item IDs, rebuilt in Page_Load from the InItemIDs request
    ''' value so that only whole numbers reach the SQL built from it.
    ''' </summary>
    Public strInItemIDs As String
    Public bOK As Boolean = False
    Public strAttSQL As String = ""
    Private oMakeFee As New AWSvcMain.FunMakeFee
    Public strWareHouseNo As String = ""

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '
        'CODEGEN: 该方法调用是 ASP.NET Web 窗体设计器所必需的
        '不要使用代码编辑器修改它。
        '
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs on every request. It cleans the ID list, fills the grid only on the first load, then
    ''' wires the grid's client scripts and the list-view filter.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each piece is trimmed and kept only if it parses as a Long. For example, "12, x,7"
        ' becomes "12,7".
        strInItemIDs = G_objService.SB_MyTrim(CStr(Request("InItemIDs")))
        Dim lstIDs As New List(Of String)
        For Each strID As String In (strInItemIDs & "").Split(","c)
            Dim lngID As Long
            If Long.TryParse(strID.Trim(), lngID) Then lstIDs.Add(lngID.ToString())
        Next
        strInItemIDs = String.Join(",", lstIDs)
        ' On postback the grid keeps the rows posted back from the browser, so ShowEditData runs
        ' only on the first load.
        If IsPostBack = True Then
        Else
            ShowEditData()
        End If
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InItemCargoNo")) = "MTMaterialNo',0,'%ROW%"

        ' The onkeyup handler gets the row placeholder plus the column indexes of the size,
        ' package, price, weight, volume and quantity columns. Indexes are looked up by name, so
        ' reordering grid columns does not break the script arguments.
        Dim strScript As String = "onkeyup|OnGridTotalQty(%ROW%," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemLength") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemWidth") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemHeight") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InPackageQty") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemVolumn") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemPri") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemAmount") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemWeight") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemTolWt") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemTolVol") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InQtyPerPackage") & "," & _
                                    CtlGridEdit1.CvtColNameToIdx("InItemQty") & ")"

        ' The same recalculation script is attached to both package columns, so editing either one
        ' triggers it.
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InQtyPerPackage")) = strScript
        CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("InPackageQty")) = strScript
        ' Limits the pallet-detail list view to details belonging to the selected in-item lines.
        strAttSQL = " And WMSPalletDtl.InItemID In (" & strInItemIDs & ")"
        Ctllistview1.AttSQL = strAttSQL
        Ctllistview1.DoNewUpdate = 32
        BtnSave.Value = G_objService.DB_GetFieldCaption(7004008)
        BtnSave.Attributes("title") = G_objService.DB_GetFieldCaption(7004009)
        PrvCheck()
    End Sub
    ''' <summary>
    ''' Fills the grid with one row per selected line whose palletised piece total differs from its
    ''' InItemQty. Lines that are already complete are left out.
    ''' </summary>
    Private Function ShowEditData() As Boolean

        ' Qty is the value of Fun_CanAddToPalletItem for the line. It becomes the row's quantity
        ' and the basis for its package count.
        Dim strSQL As String = "Select oInMain.Fun_CanAddToPalletItem(WMSInItem.InItemID) as Qty,WMSInItem.* From WMSInItem Where WMSInItem.InItemID in (" & strInItemIDs & ") and oInMain.Fun_TotalPalletDtlPCS(WMSInItem.InItemID)<>WMSInItem.InItemQty  "
        Dim oRs As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not oRs.EOF Then
            ' The cursor moves to the end and back so RecordCount is read after the whole result
            ' has been traversed.
            oRs.MoveLast()
            Dim iRowCount As Integer = oRs.RecordCount
            oRs.MoveFirst()
            ' Grid row i matches record i. A row is always added, but it stays empty when Qty is
            ' not positive. The save loop then skips it because its quantity is not above zero.
            For i As Integer = 0 To iRowCount - 1
                CtlGridEdit1.AddRow()
                If G_objService.SB_MyVal(oRs.Fields("Qty").Value) > 0 Then
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemID")) = G_objService.SB_MyVal(oRs.Fields("InItemID").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemCargoNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemCargoNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemStyleNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemStyleNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemCodeNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemCodeNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate")) = G_objService.DB_MyDate(oRs.Fields("ProductionDate").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")) = G_objService.SB_MyVal(oRs.Fields("Qty").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InQtyPerPackage")) = G_objService.SB_MyVal(oRs.Fields("InQtyPerPackage").Value)
                    ' Package count is rounded up. For example, Qty 25 with 10 per package gives
                    ' Ceiling(2.5) = 3.
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPackageQty")) = Math.Ceiling(G_objService.SB_MyVal(oRs.Fields("Qty").Value) / G_objService.SB_MyVal(oRs.Fields("InQtyPerPackage").Value))
                    CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")) = 0
                End If
                oRs.MoveNext()
            Next
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the grid after a save. It clears the grid first and, unlike ShowEditData, does not
    ''' exclude fully palletised lines. Those lines come back as empty rows when their Qty is no
    ''' longer positive.
    ''' </summary>
    Private Function ShowData() As Boolean

        Dim strSQL As String = "Select oInMain.Fun_CanAddToPalletItem(WMSInItem.InItemID) as Qty,WMSInItem.* From WMSInItem Where WMSInItem.InItemID  in (" & strInItemIDs & ") "
        Dim oRs As Recordset = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not oRs Is Nothing AndAlso Not oRs.EOF Then
            ' Clearing avoids duplicate rows, since the posted-back rows are still in the grid at
            ' this point.
            CtlGridEdit1.ClearGridCtl(0)
            oRs.MoveLast()
            Dim iRowCount As Integer = oRs.RecordCount
            oRs.MoveFirst()
            For i As Integer = 0 To iRowCount - 1
                CtlGridEdit1.AddRow()
                If G_objService.SB_MyVal(oRs.Fields("Qty").Value) > 0 Then
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemID")) = G_objService.SB_MyVal(oRs.Fields("InItemID").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemCargoNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemCargoNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemStyleNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemStyleNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemCodeNo")) = G_objService.SB_MyTrim(oRs.Fields("InItemCodeNo").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate")) = G_objService.DB_MyDate(oRs.Fields("ProductionDate").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")) = G_objService.SB_MyVal(oRs.Fields("Qty").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InQtyPerPackage")) = G_objService.SB_MyVal(oRs.Fields("InQtyPerPackage").Value)
                    CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InPackageQty")) = Math.Ceiling(G_objService.SB_MyVal(oRs.Fields("Qty").Value) / G_objService.SB_MyVal(oRs.Fields("InQtyPerPackage").Value))
                    CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")) = 0
                End If
                oRs.MoveNext()
            Next
        Else
            m_strErrorMsg = "已全部配货！"

        End If
    End Function

    ''' <summary>
    ''' Creates one pallet and one pallet detail per grid row with a positive quantity, all on the
    ''' chosen location. It then updates each line's dates and completion marks.
    ''' </summary>
    Private Sub BtnSave_ServerClick(sender As Object, e As System.EventArgs) Handles BtnSave.ServerClick
        Dim oPallet As New Fennoza.AWWMSMain.WMSPallet
        Dim oPalletDtl As New Fennoza.AWWMSMain.WMSPalletDtl
        Dim oRecord As New Fennoza.AWWMSMain.WMSInItem
        Dim oMTMaterial As New Fennoza.AWWMSMain.MTMaterial

        ' All four business objects share the page's service instance for database access.
        oPallet.SetService(G_objService)
        oPalletDtl.SetService(G_objService)
        oRecord.SetService(G_objService)
        oMTMaterial.SetService(G_objService)

        ' With no location chosen, nothing is saved, no message is set, the grid is not reloaded
        ' and bOK stays False.
        If mtLocationNo.Value = "" Then
            Exit Sub
        End If
        For i As Integer = 0 To CtlGridEdit1.Rows - 1
            Dim lngInItemID As Integer = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemID")))
            ' A row whose InItemID no longer loads is skipped without a message.
            If oRecord.LoadFromDB(lngInItemID) Then
                ' The material is loaded by the line's cargo number so its KeepDay can set the
                ' expiry date below.
                oMTMaterial.LoadFromDB(oRecord.InItemCargoNo)
                If G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty"))) > 0 Then
                    '增加托盘
                    oPallet.SetService(G_objService)
                    ' The same pallet object is reused for every row, so it is cleared to stop the
                    ' previous row's values carrying over.
                    oPallet.ClearData(False)
                    oPallet.InMainID = oRecord.InMainID
                    oPallet.UseCount = 1
                    oPallet.AddType = 0
                    oPallet.PalletCargoNos = oRecord.InItemCargoNo
                    oPallet.PalletCargoNames = oRecord.InItemCodeNo
                    oPallet.MakingDate = Now
                    oPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    ' The freeze flag is read from grid row 0 for every pallet, not from row i.
                    oPallet.PltFreezeFlag = G_objService.SB_MyVal(CtlGridEdit1.CellData(0, CtlGridEdit1.CvtColNameToIdx("PltFreezeFlag")))
                    oPallet.LocationNo = mtLocationNo.Value
                    If oPallet.SaveToDB(1) Then
                        oPalletDtl.SetService(G_objService)
                        oPalletDtl.ClearData(False)
                        oPalletDtl.InItemID = oRecord.InItemID
                        ' PalletID is read after SaveToDB, so the detail points at the pallet just
                        ' created.
                        oPalletDtl.PalletID = oPallet.PalletID
                        oPalletDtl.PalletInCount = G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty")))
                        ' Packages are rounded up. For example, 25 pieces at 10 per package gives
                        ' 3.
                        oPalletDtl.PackageQty = Math.Ceiling(G_objService.SB_MyVal(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("InItemQty"))) / oRecord.InQtyPerPackage)
                        If oPalletDtl.SaveToDB(-1) Then
                            ' Re-reads the palletised piece total, which now includes the detail
                            ' just saved, to decide whether the line is complete.
                            Dim oRs1 As Recordset = G_objService.DB_ExecSelectSQL("Select oInMain.Fun_TotalPalletDtlPCS(WMSInItem.InItemID) as Qty from  WMSInItem where InItemID='" & lngInItemID & "'", False)
                            ' If no total comes back, the line's dates and completion fields are
                            ' left unchanged.
                            If Not oRs1.EOF Then
                                oRecord.ProductionDate = G_objService.DB_MyDate(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate")))
                                ' Expiry is the production date from the grid plus KeepDay days.
                                ' For example, a KeepDay of 30 gives a date 30 days after
                                ' production.
                                oRecord.ExpiryDate = DateAdd(DateInterval.DayOfYear, oMTMaterial.KeepDay, G_objService.DB_MyDate(CtlGridEdit1.CellData(i, CtlGridEdit1.CvtColNameToIdx("ProductionDate"))))
                                ' Example: InItemQty 100 with 60 already palletised and 40 added
                                ' now gives a total of 100. The line is then stamped with the
                                ' current time and user.
                                If G_objService.SB_MyVal(oRs1.Fields("Qty").Value) = Convert.ToDouble(oRecord.InItemQty) Then
                                    oRecord.OverDate = Now
                                    oRecord.OverPersonNo = G_objService.LG_GetParaStr(101)
                                    oRecord.SaveToDB()
                                Else
                                    ' When the totals differ, any earlier completion stamp is
                                    ' reset to 1900-1-1 and an empty person. Both branches save,
                                    ' so the new dates are always stored.
                                    oRecord.OverDate = "1900-1-1"
                                    oRecord.OverPersonNo = ""
                                    oRecord.SaveToDB()
                                End If
                            End If
                        Else
                            ' Only the last failure message survives, and the loop continues with
                            ' the next row.
                            m_strErrorMsg = oPalletDtl.ErrorMessage
                        End If
                    Else
                        m_strErrorMsg = oPallet.ErrorMessage
                    End If
                End If
            End If
        Next
        ' Reloads from the database so the grid shows quantities remaining after this save.
        ShowData()
        ' Set once the loop ends, whatever per-row errors were stored in m_strErrorMsg.
        bOK = True
    End Sub
    Private Sub PrvCheck()
    End Sub
End Class
