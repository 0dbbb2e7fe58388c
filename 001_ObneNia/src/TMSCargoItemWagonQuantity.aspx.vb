''' <summary>
''' Shows and edits the damaged ("Bad") and "Small" quantity, weight and volume figures for the
''' cargo items behind a comma-separated list of stock item IDs. On first load, the ID list from the
''' request is filtered to numeric values and fed into a joined query. The grid is filled from that
''' query unless any row already has a type-1 stock detail. The grid then gets client keyup scripts.
''' On save, each grid row reloads its cargo item into one shared TrkCargoItem instance, overwrites
''' six fields and saves. It then writes the row's station date to both the order bill and the cargo
''' item, stopping at the first failed save.
''' </summary>
Public Class TMSCargoItemWagonQuantity
    Inherits WelraVio.SysPageBase
    Public lok As Integer = 0

    ''' <summary>
    ''' One instance is shared by every grid row in the save handler; each LoadFromDB call replaces
    ''' its state before SaveToDB runs.
    ''' </summary>
    Dim oTrkCargoItem As New Fennoza.AWTruckMain.TrkCargoItem
    ''' <summary>
    ''' Rebuilt on every request, postbacks included, and used only for the query.
    ''' </summary>
    Dim strTrkStockItemID As String = ""
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        oTrkCargoItem.SetService(G_objService)
        strTrkStockItemID = G_objService.SB_MyTrim(Request.Item("TrkStockItemID"))
        Dim lstItemID As New List(Of String)
        ' Appending "" turns Nothing into an empty string before Split. An empty input gives one
        ' empty entry, which then fails TryParse.
        For Each strItemID As String In (strTrkStockItemID & "").Split(","c)
            Dim lngItemID As Long
            ' Only entries that parse as Long survive, and they are re-rendered from the parsed
            ' number. For example, "12, x,7" becomes "12,7", so only numbers are concatenated into
            ' the IN clause.
            If Long.TryParse(strItemID.Trim(), lngItemID) Then lstItemID.Add(lngItemID.ToString())
        Next
        strTrkStockItemID = String.Join(",", lstItemID)
        ' The grid is filled and scripted only on the first load; on postback it keeps the user's
        ' edits for the save handler.
        If Not Page.IsPostBack Then
            Dim strSQL As String
            strSQL = ""
            Dim dtblCargoItem As DataTable = Nothing
            strSQL = ""
            strSQL += vbCrLf & "Select"
            strSQL += vbCrLf & "	 TrkStockItem.TrkCargoItemID"
            strSQL += vbCrLf & "	 ,TrkStockDetail.StockDtlInOutType"
            strSQL += vbCrLf & "	 ,TrkCargoItem.TrkCargoNo"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemCodeNo"
            strSQL += vbCrLf & "	 ,TrkCargoItem.UnNo"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemQty"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemWT"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemVol"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemBadQty"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemBadWT"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemBadVol"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemSmallQty"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemSmallWT"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemSmallVol"
            strSQL += vbCrLf & "	 ,TrkCargoItem.TrkCargoItemID"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemWagonArriveType"
            strSQL += vbCrLf & "	 ,TrkCargoItem.RailWayStationDate"
            strSQL += vbCrLf & "	 ,SvcOrderBill.OrderBillID"
            strSQL += vbCrLf & "	 ,TrkCargoItem.CargoItemPerWT"
            strSQL += vbCrLf & "From "
            strSQL += vbCrLf & "	TrkStockItem"
            strSQL += vbCrLf & "	Inner Join TrkCargoItem On TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
            strSQL += vbCrLf & "	Inner Join SvcOrderBill On TrkCargoItem.OrderBillID = SvcOrderBill.OrderBillID"
            ' A left join keeps items that have no stock detail, with a null StockDtlInOutType. An
            ' item with several detail rows appears once per detail, so one cargo item can fill
            ' several grid rows.
            strSQL += vbCrLf & "	Left Join TrkStockDetail On TrkStockItem.TrkStockItemID = TrkStockDetail.TrkStockItemID"
            strSQL += vbCrLf & "	"
            strSQL += vbCrLf & "Where "
            strSQL += vbCrLf & "	TrkStockItem.TrkStockItemID In (" & strTrkStockItemID & ")"

            dtblCargoItem = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dtblCargoItem.Rows.Count > 0 Then
                ' 已经有出库，入库信息，就不允许修改了
                Dim rowCargoItemOut As DataRow() = dtblCargoItem.Select("StockDtlInOutType=1")
                ' Exiting here also skips the script setup below, leaving an empty grid, so the
                ' save loop has no rows to process.
                If rowCargoItemOut.Length > 0 Then
                    Exit Sub
                End If
                ' Grid row index matches table row index because AddRow appends exactly one row
                ' per pass onto a grid that starts empty on first load.
                For index As Integer = 0 To dtblCargoItem.Rows.Count - 1
                    CtlGridEdit1.AddRow()
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("TrkCargoNo")) = G_objService.SB_MyTrim(dtblCargoItem.Rows(index).Item("TrkCargoNo"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemCodeNo")) = G_objService.SB_MyTrim(dtblCargoItem.Rows(index).Item("CargoItemCodeNo"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("UnNo")) = G_objService.SB_MyTrim(dtblCargoItem.Rows(index).Item("UnNo"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemQty")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemQty"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemWT")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemWT"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemVol")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemVol"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadQty")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemBadQty"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadWT")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemBadWT"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadVol")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemBadVol"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallQty")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemSmallQty"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallWT")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemSmallWT"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallVol")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemSmallVol"))
                    ' TrkCargoItemID and OrderBillID are kept in the grid so the save handler can
                    ' reload the cargo item and address its order bill.
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("TrkCargoItemID"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("RailWayStationDate")) = G_objService.DB_MyDate(dtblCargoItem.Rows(index).Item("RailWayStationDate"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("OrderBillID")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("OrderBillID"))
                    CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = G_objService.SB_MyVal(dtblCargoItem.Rows(index).Item("CargoItemPerWT"))
                Next
            End If

            ' The text before the pipe is the event name and the rest is the call, with column
            ' indexes as arguments. If the columns sat at 7, 8 and 17, it would read
            ' "onkeyup|OnGridTotalBadQty(%ROW%,7,8,17)".
            Dim strOuterEvent1 As String = "onkeyup|OnGridTotalBadQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("CargoItemBadQty") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemBadWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemBadQty")) = strOuterEvent1
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemBadWT")) = strOuterEvent1
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strOuterEvent1

            Dim strOuterEvent2 As String = "onkeyup|OnGridTotalSmallQty(%ROW%," & CtlGridEdit1.CvtColNameToIdx("CargoItemSmallQty") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemSmallWT") & "," & CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT") & ")"
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemSmallQty")) = strOuterEvent2
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemSmallWT")) = strOuterEvent2
            ' This replaces the assignment made for CargoItemPerWT above. That column ends up with
            ' one "onkeyup|" prefix followed by both calls joined by a comma, so editing the
            ' per-unit weight reruns both the bad and small totals.
            CtlGridEdit1.ColAttScript(CtlGridEdit1.CvtColNameToIdx("CargoItemPerWT")) = strOuterEvent1 & "," & strOuterEvent2.Replace("onkeyup|", "")
        End If
    End Sub

    Private Sub BtnSave_ServerClick(sender As Object, e As EventArgs) Handles BtnSave.ServerClick
        oTrkCargoItem.SetService(G_objService)
        Dim strSQL As String = ""
        For index As Integer = 0 To CtlGridEdit1.Rows - 1
            ' CInt throws on a non-numeric cell. Rows whose cargo item is not found are skipped
            ' silently.
            If oTrkCargoItem.LoadFromDB(CInt(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("TrkCargoItemID")))) Then
                ' Only the six Bad/Small fields are taken from the grid; every other field keeps
                ' the value LoadFromDB read.
                oTrkCargoItem.CargoItemBadQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadQty")))
                oTrkCargoItem.CargoItemBadWT = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadWT")))
                oTrkCargoItem.CargoItemBadVol = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemBadVol")))
                oTrkCargoItem.CargoItemSmallQty = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallQty")))
                oTrkCargoItem.CargoItemSmallWT = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallWT")))
                oTrkCargoItem.CargoItemSmallVol = G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("CargoItemSmallVol")))
                ' On the first failure, the handler logs the error, prepends a message naming the
                ' zero-based row, and exits. A failure on the third row reads "第2货物保存失败！…". Rows
                ' saved earlier stay saved, and later rows are not attempted.
                If Not oTrkCargoItem.SaveToDB() Then
                    G_objService.Sys_WriteDebug("ErrorMessage", oTrkCargoItem.ErrorMessage)
                    m_strErrorMsg = "第" & index & "货物保存失败！" & oTrkCargoItem.ErrorMessage & "," & m_strErrorMsg
                    Exit Sub
                End If
                ' Doubling single quotes lets the cell text sit inside a SQL string literal. An
                ' empty cell yields ''.
                Dim strStationDate As String = Replace(CStr(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("RailWayStationDate")) & ""), "'", "''")
                ' SB_MyVal followed by CLng ensures only a number follows OrderBillID=. The result
                ' of this update and the next one is not checked.
                G_objService.DB_ExecUpdateSQL("Update SvcOrderBill Set ArriveDate='" & strStationDate & "' Where OrderBillID=" & CLng(G_objService.SB_MyVal(CtlGridEdit1.CellData(index, CtlGridEdit1.CvtColNameToIdx("OrderBillID")))), False)
                ' The key comes from the loaded object rather than the grid cell, so this update
                ' targets the record just saved.
                G_objService.DB_ExecUpdateSQL("Update TrkCargoItem Set RailWayStationDate='" & strStationDate & "' Where TrkCargoItemID=" & oTrkCargoItem.TrkCargoItemID, False)
            End If
        Next
    End Sub
End Class
