Imports System.IO
Imports Fennoza.AWTruckBase
Imports CalvoBex.SysConst
Imports ADODB
Imports LanleTec
Imports Fennoza.AWFinMain


Partial Public Class TrkCarBill
    Inherits Fennoza.AWTruckBase.TrkCarBill


    ''' <summary>
    ''' Fills in the identifiers a new waybill needs, then lets the base class write it and
    ''' refreshes the stored totals. Returns the base save's result. MakeTotal runs only when that
    ''' save succeeds, so a failed save leaves the totals untouched.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        ' Numbers are generated only for objects still marked new. An edited waybill keeps the
        ' flow number and barcode it already has, even when they are blank.
        If Me.ObjStatus = SysObjStatusConstants.ObjStatusNew Then
            ' A caller may preset either value. Generation fills only empty strings, so a supplied
            ' flow number is kept and no number is drawn for it.
            If Me.CarBillFlowNo.Length = 0 Then
                ' The flow number and the barcode come from separate generator codes, 1301 and
                ' 1321, so each is produced independently of the other.
                Me.CarBillFlowNo = Me.G_objService.FL_GenerateFlowNo(1301, "")
            End If
            If Me.CarBillBarCode.Length = 0 Then
                Me.CarBillBarCode = Me.G_objService.FL_GenerateFlowNo(1321, "")
            End If
        End If

        ' MakeTotal has to run after the base save, because it reloads the waybill by TrkCarBillID
        ' and sums the goods rows already linked to it in the database.
        If MyBase.SaveToDB Then
            MakeTotal(Me.TrkCarBillID)
            Return True
        End If

        Return False

    End Function
	
	''' <summary>
	''' Deletes a waybill only when nothing still hangs off it. The checks run in this order:
	''' pushed-out waybill, loaded goods, fees. The first one that hits returns False with
	''' ErrorMessage set, and nothing is removed.
	''' </summary>
	Public Function Delete(ByVal lMyTrkCarBillID As Integer) As Boolean
		' IDs below 1 are rejected before any query runs.
		If lMyTrkCarBillID < 1 Then
			Me.ErrorMessage = "TrkCarBillID错误!"
			Return False
		End If
		
        Dim strSQL As String = ""
        Dim tblT As DataTable = Nothing
        strSQL = ""
        ' Matches the waybill only if it has CarAirSeaType 1 and a non-empty CarBillCode. Such a
        ' waybill is refused and has to be unapproved first.
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + " TrkCarBill  "
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
        strSQL += vbCrLf + vbTab + "And CarAirSeaType=1"
        strSQL += vbCrLf + vbTab + "And CarBillCode<>''"
        tblT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If tblT.Rows.Count > 0 Then
            Me.ErrorMessage = "运单已推送至示例客户，前先弃审运单！！"
            Return False
        End If


        ' Any TrkTransBill that still points at this waybill means goods are loaded, and that
        ' blocks deletion.
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL("Select TrkTransBillID From TrkTransBill Where TrkCarBillID=" & lMyTrkCarBillID, False)
        If Not rs.EOF Then
            Me.ErrorMessage = "此运单下有货物，不可删除!"
            Return False
        End If

        ' SvcOrderFee rows tied to the waybill also block deletion. They have to be removed first,
        ' for example through CarBillChangeConfirmFlag or UnlockCarBillFee.
        rs = Me.G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where TrkCarBillID=" & lMyTrkCarBillID, False)
        If Not rs.EOF Then
            Me.ErrorMessage = "此运单下有费用，不可删除!"
            Return False
        End If

        ' Dependent rows are cleared only after the base delete succeeds, so a failed delete
        ' leaves nodes, route stops and verify rows intact.
        If MyBase.Delete(lMyTrkCarBillID) Then
            ' Removes the node, route-stop and verify rows keyed by this waybill. Their results
            ' are not checked, so the method returns True even if one of these statements fails.
            Me.G_objService.DB_ExecUpdateSQL("Delete SvcOrderNode Where TrkCarBillID=" & lMyTrkCarBillID, False)
            Me.G_objService.DB_ExecUpdateSQL("Delete TrkCarLiner Where TrkCarBillID=" & lMyTrkCarBillID, False)
            Me.G_objService.DB_ExecUpdateSQL("Delete TrkCarVerify Where TrkCarBillID=" & lMyTrkCarBillID, False)
            ' Detaches linked outbound plans by setting HBillID to -1. The HBillID>1 condition
            ' leaves plans whose HBillID is 1 or less untouched.
            Me.G_objService.DB_ExecUpdateSQL("Update WMSOutPreMain Set HBillID =-1 where HBillID>1 And HBillID =" & lMyTrkCarBillID, False)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Recomputes the waybill's quantity, weight and volume totals and its CarSealCode from the
    ''' goods below it. Goods reach the waybill through TrkTransBill (one per order) and
    ''' TrkTransItem (one per cargo item), so both tables are joined. Does nothing for IDs below 1
    ''' or when the waybill cannot be loaded.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkCarBillID As Integer)
        If lMyTrkCarBillID < 1 Then Exit Sub

        ' Loads a separate TrkCarBill instance so the current object's fields are not overwritten.
        ' Here the load only confirms that the waybill exists.
        Dim objCarBill As New TrkCarBill()
        objCarBill.SetService(Me.G_objService)

        Dim strSQL As String = ""
        If objCarBill.LoadFromDB(lMyTrkCarBillID) Then

            strSQL = ""
            ' Sums twelve columns in one pass: total, bad, small and signed amounts, each as
            ' quantity, weight and volume. Example: two items of 10 and 5 pieces give TotalQty 15.
            strSQL += vbCrLf + "Select "
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemQty) AS TotalQty,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemWT) AS TotalWT, "
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemVol) AS TotalVol,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemBadQty) AS BadQty,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemBadWT) AS BadWT, "
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemBadVol) AS BadVol,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSmallQty) AS SmallQty,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSmallWT) AS SmallWT, "
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSmallVol) AS SmallVol,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSignQty) AS SignQty,"
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSignWT) AS SignWT, "
            strSQL += vbCrLf + vbTab + "SUM(TrkTransItem.TransItemSignVol) AS SignVol"
            strSQL += vbCrLf + "From "
            strSQL += vbCrLf + vbTab + "TrkTransItem,TrkTransBill "
            strSQL += vbCrLf + "Where "
            strSQL += vbCrLf + vbTab + "TrkTransItem.TrkTransBillID=TrkTransBill.TrkTransBillID"
            strSQL += vbCrLf + "    And TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID
            Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Each sum passes through SB_MyVal before it is written, so when no goods are loaded
            ' and SUM yields NULL, the stored totals take whatever SB_MyVal returns for that.
            If Not rs.EOF Then
                strSQL = "Update TrkCarBill  "
                strSQL += vbCrLf + "Set"
                strSQL += vbCrLf + "    CarTotalQty=" & Me.G_objService.SB_MyVal(rs.Fields("TotalQty").Value) & ""
                strSQL += vbCrLf + "    ,CarTotalWT=" & Me.G_objService.SB_MyVal(rs.Fields("TotalWT").Value) & ""
                strSQL += vbCrLf + "    ,CarTotalVol=" & Me.G_objService.SB_MyVal(rs.Fields("TotalVol").Value) & ""
                strSQL += vbCrLf + "    ,CarBillBadQty=" & Me.G_objService.SB_MyVal(rs.Fields("BadQty").Value) & ""
                strSQL += vbCrLf + "    ,CarBillBadWT=" & Me.G_objService.SB_MyVal(rs.Fields("BadWT").Value) & ""
                strSQL += vbCrLf + "    ,CarBillBadVol=" & Me.G_objService.SB_MyVal(rs.Fields("BadVol").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSmallQty=" & Me.G_objService.SB_MyVal(rs.Fields("SmallQty").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSmallWT=" & Me.G_objService.SB_MyVal(rs.Fields("SmallWT").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSmallVol=" & Me.G_objService.SB_MyVal(rs.Fields("SmallVol").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSignQty=" & Me.G_objService.SB_MyVal(rs.Fields("SignQty").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSignWT=" & Me.G_objService.SB_MyVal(rs.Fields("SignWT").Value) & ""
                strSQL += vbCrLf + "    ,CarBillSignVol=" & Me.G_objService.SB_MyVal(rs.Fields("SignVol").Value) & ""
                strSQL += vbCrLf + "Where"
                strSQL += vbCrLf + "    TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
                Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
            End If

            '处理装载货物信息
            strSQL = ""
            ' FOR XML PATH('') concatenates every non-empty CargoItemCodeNo, each followed by a
            ' space, into one value in the first row and column. Example: codes A1 and B2 give "A1
            ' B2 ", which is trimmed before it is stored.
            strSQL += vbCrLf + "Select  "
            strSQL += vbCrLf + vbTab + "TrkCargoItem.CargoItemCodeNo+' ' "
            strSQL += vbCrLf + "From "
            strSQL += vbCrLf + vbTab + "TrkCarBill Inner join TrkTransBill On TrkCarBill.TrkCarBillID=TrkTransBill.TrkCarBillID "
            strSQL += vbCrLf + vbTab + "Inner join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            strSQL += vbCrLf + vbTab + "Inner join TrkCargoItem On TrkTransItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
            ' The empty-code filter sits in the join condition, so items without a code drop out
            ' and add no extra spaces to the string.
            strSQL += vbCrLf + vbTab + "And TrkCargoItem.CargoItemCodeNo!=''"
            strSQL += vbCrLf + "where "
            strSQL += vbCrLf + vbTab + "TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID
            strSQL += vbCrLf + "for xml path ('')"

            Dim tblT As DataTable = Nothing
            tblT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If tblT.Rows.Count > 0 Then
                ' The concatenated codes replace CarSealCode on every recompute.
                Me.G_objService.DB_ExecUpdateSQL("Update TrkCarBill set CarSealCode='" & Replace(Me.G_objService.SB_MyTrim(tblT.Rows(0).Item(0)), "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID, False)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes an order-bill log entry for the waybill through G_MakeLogTMS. The service parameter
    ''' shadows the field of the same name. lTrkProcessID and lTrkTruckBillID are forwarded as
    ''' given.
    ''' </summary>
    Public Sub MakeG_MakeLogTMSOrderBill(ByVal G_objService As CalvoBex.SysServer, ByVal strMsg As String, ByVal lMyOrderBillID As Integer, ByVal lMyTrkCarBillID As Integer, ByVal lTrkProcessID As Integer, ByVal lTrkTruckBillID As Integer)
        G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, strMsg, lMyOrderBillID, lMyTrkCarBillID, lTrkProcessID, lTrkTruckBillID)
    End Sub

    ''' <summary>
    ''' Loads a quantity of one stock item onto a waybill and returns the waybill ID, or -1 with
    ''' ErrorMessage set. In order, it creates or reuses the TrkTransBill for the item's order, the
    ''' TrkTransItem for its cargo item and an outgoing TrkStockDetail, then adds the amounts to
    ''' that detail. A negative dQty, dWT or dVol asks for the value to be derived from the stock
    ''' item's proportions.
    ''' </summary>
    Public Function SubMakeCarStockItem(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Integer
        ' Zero is refused. A negative quantity passes because it asks for the value to be derived
        ' further down.
        If dQty = 0 Then
            Me.ErrorMessage = "入库数量错误！"
            Return -1
        End If

        If lMyTrkCarBillID < 1 Then
            Me.ErrorMessage = "TrkCarBillID错误！"
            Return -1
        End If

        Dim objStockItem As New TrkStockItem
        objStockItem.SetService(Me.G_objService)
        If objStockItem.LoadFromDB(lMyTrkStockItemID) Then

            ' Available quantity is in minus out minus bad minus small. Example: in 100, out 30,
            ' bad 5 and small 5 leave 60, so a request of 70 is refused. A negative request always
            ' passes this check.
            If dQty > (objStockItem.StockItemInQty - objStockItem.StockItemOutQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty) Then
                Me.ErrorMessage = "配车数量不能大于库存数量！"
                Return -1
            End If

            ' Same limit for weight. StockItemBadInQWT is the stock item's bad-weight column.
            If dWT > (objStockItem.StockItemInWT - objStockItem.StockItemOutWT - objStockItem.StockItemBadInQWT - objStockItem.StockItemSmallWT) Then
                Me.ErrorMessage = "配车重量不能大于库存重量！"
                Return -1
            End If

            ' One join collects the order, stock site, cargo and order-class data for the stock
            ' item. A missing link in any of the four tables returns no row, and the call fails.
            Dim strMySQL As String = "Select TrkStock.OrderBillID,TrkStock.StockSiteNo,TrkStock.StockSiteType,TrkCargoItem.TrkCargoNo,CargoItemPerWT,CargoItemPerVol,SvcOrderBill.ClassNo,SvcOrderBill.SubDepNo From TrkStockItem,TrkStock,TrkCargoItem,SvcOrderBill "
            strMySQL += " Where TrkStock.OrderBillID=SvcOrderBill.OrderBillID And TrkStockItem.TrkStockID = TrkStock.TrkStockID And TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID And TrkStockItem.TrkStockItemID = " & lMyTrkStockItemID
            Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

            If rs.EOF Then
                Me.ErrorMessage = "未找到对应订单，数据错误!"
                Return -1
            End If

            ' 获取站点信息
            Dim StockSiteNo As String = Me.G_objService.SB_MyTrim(rs.Fields("StockSiteNo").Value)
            Dim BillProperty As String = Me.G_objService.SB_MyTrim(rs.Fields("ClassNo").Value)
            Dim SubDepNo As String = Me.G_objService.SB_MyTrim(rs.Fields("SubDepNo").Value)


            Dim lOrderBillID As Integer = Me.G_objService.SB_MyTrim(rs.Fields("OrderBillID").Value)
            Dim strCargoNo As String = Me.G_objService.SB_MyTrim(rs.Fields("TrkCargoNo").Value)

            Dim dCargoItemPerWT As Double = Me.G_objService.SB_MyVal(rs.Fields("CargoItemPerWT").Value)
            Dim dCargoItemPerVol As Double = Me.G_objService.SB_MyVal(rs.Fields("CargoItemPerVol").Value)
            Dim lStockSiteType As Integer = Me.G_objService.SB_MyVal(rs.Fields("StockSiteType").Value)

            Dim lTrkCarTransID As Integer = 1
            Dim lTrkTransItemID As Integer = 1
            ' 创建TransBill单据数据
            strMySQL = "Select TrkTransBillID From TrkTransBill Where OrderBillID=" & lOrderBillID & " And TrkCarBillID=" & lMyTrkCarBillID
            rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)
            ' Reuses the waybill's existing TrkTransBill for this order when there is one. Several
            ' items of the same order loaded onto one waybill therefore share a single
            ' TrkTransBill.
            If rs.EOF Then
                Dim objTrkTransBill As New TrkTransBill()
                objTrkTransBill.SetService(Me.G_objService)
                With Me
                    objTrkTransBill.OrderBillID = lOrderBillID
                    objTrkTransBill.TrkCarBillID = lMyTrkCarBillID
                    objTrkTransBill.TransBillType = 0
                    ' A new TrkTransBill takes its site from system parameter 112 and its maker
                    ' from parameter 101, with TransBillType fixed at 0. A failed save ends the
                    ' call with -1.
                    objTrkTransBill.TransSiteNo = Me.G_objService.LG_GetParaStr(112)
                    objTrkTransBill.MakingDate = Now
                    objTrkTransBill.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                End With
                If objTrkTransBill.SaveToDB() = False Then
                    Me.ErrorMessage = objTrkTransBill.ErrorMessage
                    Return -1
                End If

                lTrkCarTransID = objTrkTransBill.TrkTransBillID
            Else
                lTrkCarTransID = Me.G_objService.SB_MyVal(rs.Fields("TrkTransBillID").Value)
            End If

            ' 创建TrkTransItem数据
            strMySQL = "Select TrkTransItemID From TrkTransItem Where TrkTransBillID=" & lTrkCarTransID & " And TrkCargoItemID=" & objStockItem.TrkCargoItemID
            rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)
            If rs.EOF Then
                Dim objTrkTransItem As New TrkTransItem()
                objTrkTransItem.SetService(Me.G_objService)
                With objTrkTransItem
                    .TrkTransBillID = lTrkCarTransID
                    .TrkCargoItemID = objStockItem.TrkCargoItemID
                    .MakingDate = Now
                    .MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                End With
                objTrkTransItem.SaveToDB()

                lTrkTransItemID = objTrkTransItem.TrkTransItemID
            Else
                lTrkTransItemID = Me.G_objService.SB_MyVal(rs.Fields("TrkTransItemID").Value)
            End If


            Dim objStockDetail As New TrkStockDetail()
            objStockDetail.SetService(Me.G_objService)

            ' An outgoing detail (StockDtlInOutType 1) is matched on cargo item, transport item
            ' and stock item. A repeat load of the same stock item therefore adds to the existing
            ' detail instead of creating a row.
            strMySQL = "Select TrkStockDetailID From TrkStockDetail Where StockDtlInOutType=1 And TrkCargoItemID=" & objStockItem.TrkCargoItemID & " And TrkTransItemID=" & lTrkTransItemID & " And TrkStockItemID=" & lMyTrkStockItemID

            rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)
            If rs.EOF Then
                ' A new detail copies the stock item's type and starts with StockCvtFlag 0. Its
                ' amounts are increased below from the object's initial values.
                With objStockDetail
                    .TrkTransItemID = lTrkTransItemID
                    .TrkCargoItemID = objStockItem.TrkCargoItemID
                    .TrkStockItemID = lMyTrkStockItemID
                    .TrkStockID = objStockItem.TrkStockID
                    .StockDtlInOutType = 1
                    .StockDtlType = objStockItem.StockItemStkType
                    .StockCvtFlag = 0
                    .MakingDate = Now
                    .MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                End With
            Else
                objStockDetail.LoadFromDB(rs.Fields("TrkStockDetailID").Value)
            End If

            ' A negative quantity is derived from the weight, in proportion to usable stock, which
            ' excludes bad and small goods. Example: usable stock of 100 pieces and 500 kg with
            ' dWT 200 gives dQty = 100 × 200 / 500 = 40. When the weight is negative too, the whole
            ' available quantity is taken.
            If dQty < 0 Then
                If dWT < 0 Then
                    dQty = (objStockItem.StockItemInQty - objStockItem.StockItemOutQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty)
                Else
                    dQty = (objStockItem.StockItemInQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty) * (dWT / (objStockItem.StockItemInWT - objStockItem.StockItemBadInQWT - objStockItem.StockItemSmallWT))
                End If
            End If
            ' Any result that is still negative is clamped to zero.
            If dQty < 0 Then dQty = 0

            ' A negative weight is derived from the quantity in the same way, but only when the
            ' stock item's in-quantity is positive. Example: 500 kg usable over 100 pieces with
            ' dQty 40 gives dWT 200.
            If dWT < 0 And objStockItem.StockItemInQty > 0 Then
                dWT = (objStockItem.StockItemInWT - objStockItem.StockItemBadInQWT - objStockItem.StockItemSmallWT) * (dQty / (objStockItem.StockItemInQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty))
            End If
            If dWT < 0 Then dWT = 0


            ' A negative volume is first derived from the quantity ratio. If usable weight is
            ' positive, it is then overwritten by the weight ratio, so the weight-based value wins
            ' when both apply. Example: usable volume 10 and weight 500 with dWT 200 give dVol 4.
            If dVol < 0 Then
                If (objStockItem.StockItemInQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty) > 0 Then
                    dVol = (objStockItem.StockItemInVol - objStockItem.StockItemBadInVol - objStockItem.StockItemSmallVol) * (dQty / (objStockItem.StockItemInQty - objStockItem.StockItemBadInQty - objStockItem.StockItemSmallQty))
                End If

                If (objStockItem.StockItemInWT - objStockItem.StockItemBadInQWT - objStockItem.StockItemSmallWT) > 0 Then
                    dVol = (objStockItem.StockItemInVol - objStockItem.StockItemBadInVol - objStockItem.StockItemSmallVol) * (dWT / (objStockItem.StockItemInWT - objStockItem.StockItemBadInQWT - objStockItem.StockItemSmallWT))
                End If

            End If
            If dVol < 0 Then dVol = 0


            ' Amounts are added rather than assigned, so each call increases the detail by the
            ' share just loaded.
            objStockDetail.StockDtlQty += dQty
            objStockDetail.StockDtlWT += dWT
            objStockDetail.StockDtlVol += dVol

            ' On success the method returns the waybill ID rather than True. Callers treat any
            ' positive value as success.
            If objStockDetail.SaveToDB() Then


                strMySQL = "Select CarBillType From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
                rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

                Return lMyTrkCarBillID
            Else
                Return -1
            End If


        Else
            ' Reached when the stock item ID cannot be loaded.
            Me.ErrorMessage = "装载TransItem数据错误!"
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Copies the stations of route strMyLinerNo from TsLinerSite into TrkCarLiner rows for the
    ''' waybill, in LinerSiteIdx order. It only inserts, so the caller clears earlier rows first
    ''' (see MakeDefLiner). An empty route number does nothing.
    ''' </summary>
    Private Sub SubMakeDefSite(ByVal lMyTrkCarBillID As Integer, ByVal strMyLinerNo As String)
        If strMyLinerNo.Length = 0 Then Exit Sub

        Dim objCarLiner As New TrkCarLiner
        objCarLiner.SetService(Me.G_objService)

        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL("Select * From TsLinerSite Where LinerNo='" & Replace(strMyLinerNo, "'", "''") & "' Order By LinerSiteIdx", False)

        Do While Not rs.EOF
            ' One TrkCarLiner object is reused for every station. ClearData resets it before each
            ' row so fields from the previous station do not carry over.
            objCarLiner.ClearData(False)

            objCarLiner.TrkCarBillID = lMyTrkCarBillID

            objCarLiner.LinerSiteNo = Me.G_objService.SB_MyTrim(rs.Fields("LinerSiteNo").Value)
            objCarLiner.LinerSiteIdx = Me.G_objService.SB_MyVal(rs.Fields("LinerSiteIdx").Value)
            ' The source column LinerSiteType feeds the property named LinerkSiteType.
            objCarLiner.LinerkSiteType = Me.G_objService.SB_MyVal(rs.Fields("LinerSiteType").Value)

            objCarLiner.MakingDate = Now
            objCarLiner.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)

            objCarLiner.SaveToDB()
            rs.MoveNext()

        Loop
    End Sub

    ''' <summary>
    ''' Loads one stock item onto a waybill after several checks: the item still has stock, it
    ''' belongs to an order of OBLInnerType 182, it lies at a stock site whose type is not 11, and
    ''' the waybill status is below 35. SubMakeCarStockItem does the loading. On success the waybill
    ''' note is rebuilt and a log entry is written.
    ''' </summary>
    Public Function MakeStowageStockItem(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer, _
                                         ByVal strMyNextSiteNo As String, _
                                         ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Boolean
        If lMyTrkCarBillID < 1 Then
            Me.ErrorMessage = "TrkCarBillID不能为空！"
            Return False
        End If
        Dim lOrderBillID As Integer = -1

        Dim strSQL As String = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + vbTab + "SvcOrderBill.OrderBillID"
        strSQL += vbCrLf + vbTab + ",SvcOrderBill.MakingDate"
        ' The order's age in hours is selected along with its ID, but only OrderBillID is read
        ' below.
        strSQL += vbCrLf + vbTab + ",datediff(HH,SvcOrderBill.MakingDate,GETDATE()) As 'NowDate'"
        strSQL += vbCrLf + "From" + vbTab
        strSQL += vbCrLf + vbTab + "TrkStockItem Inner Join TrkCargoItem On TrkStockItem.TrkCargoItemID = TrkCargoItem.TrkCargoItemID"
        ' These conditions sit in the join clauses. A stock item with nothing left (in minus out
        ' at or below zero) therefore empties the whole result.
        strSQL += vbCrLf + vbTab + "And (StockItemInQty-StockItemOutQty)>0 "
        strSQL += vbCrLf + vbTab + "And TrkStockItem.TrkStockItemID=" & lMyTrkStockItemID
        strSQL += vbCrLf + vbTab + "Inner Join SvcOrderBill On TrkCargoItem.OrderBillID=SvcOrderBill.OrderBillID"
        strSQL += vbCrLf + vbTab + "And SvcOrderBill.OBLInnerType=182"
        strSQL += vbCrLf + vbTab + "Inner Join TrkStock On SvcOrderBill.OrderBillID = TrkStock.OrderBillID"
        strSQL += vbCrLf + vbTab + "And TrkStockItem.TrkStockID = TrkStock.TrkStockID"
        strSQL += vbCrLf + vbTab + "And TrkStock.StockSiteType!=11"
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strSQL, False)

        If rs.EOF Then
            Me.ErrorMessage = "未找到对应订单，数据错误!"
            Return False
        End If

        Dim strMySQL As String = "select CarBillStatus from TrkCarBill where TrkCarBillID=" & lMyTrkCarBillID
        Dim tblTemp As DataTable
        tblTemp = Me.G_objService.DB_ExecSelectSQLTable(strMySQL, False)
        ' Status 35 or above blocks further loading; the same threshold blocks MakeStatusDepart.
        ' Example: a waybill at 30 can still be loaded, one at 35 cannot.
        If Me.G_objService.SB_MyVal(tblTemp.Rows(0).Item("CarBillStatus")) >= 35 Then
            Me.ErrorMessage = "已经装货完成，不可配载!"
            Return False
        End If

        lOrderBillID = Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)

        ' An empty next-site number falls back to system parameter 112.
        If strMyNextSiteNo.Length = 0 Then strMyNextSiteNo = Me.G_objService.LG_GetParaStr(112)


        Dim lStockResult As Integer = -1

        Dim objStock As New TrkStock()
        objStock.SetService(Me.G_objService)

        ' Quantity, weight and volume pass through unchanged, so -1 values ask SubMakeCarStockItem
        ' to derive them.
        Dim iRet As Integer = SubMakeCarStockItem(lMyTrkCarBillID, lMyTrkStockItemID, dQty, dWT, dVol)
        ' SubMakeCarStockItem returns the waybill ID or -1. Any positive result counts as success
        ' here.
        If iRet > 0 Then
            Me.MakeCarBillNote(lMyTrkCarBillID)
            ' The log text states whole or partial loading from the sign of dWT and includes the
            ' weight value passed in. The order ID is the value SubGetStockItemOBLID returns for
            ' the stock item.
            G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_CarBill, "库存货物配载," & IIf(dWT < 0, "全部数量配载  ", "部分数量配载  ") & "重量=" & dWT, SubGetStockItemOBLID(Me.G_objService, lMyTrkStockItemID), lMyTrkCarBillID, -1, -1)
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Creates stock-in records for a waybill through TrkStock.MakeStkInCarBill. The receiving site
    ''' number and stock type are chosen from the row in rs and from the waybill's type. rs must
    ''' carry VANTYPE and FixDocIndex columns. Every path except VANTYPE 3 loads the waybill into
    ''' the current object, replacing its fields.
    ''' </summary>
    Public Sub MakeInStorage(ByVal rs As Recordset, ByVal lMyTrkCarBillID As Integer, _
                             ByVal strMyNextSiteNo As String, ByVal lMyOrderBillID As Integer)
        Dim objStock As New TrkStock()
        objStock.SetService(Me.G_objService)


        ' VANTYPE 3 goes straight to site "0002" with stock type 11 and skips the waybill lookup.
        If Me.G_objService.SB_MyVal(rs.Fields("VANTYPE").Value) = 3 Then
            '采用自有车辆
            strMyNextSiteNo = "0002"
            objStock.MakeStkInCarBill(strMyNextSiteNo, 11, lMyTrkCarBillID, 1)
        Else
            ' 获取运单信息
            Dim strMySQL As String
            Me.SetService(Me.G_objService)
            Me.LoadFromDB(lMyTrkCarBillID)

            ' CarBillType 0 always uses stock type 13; only the site varies. With FixDocIndex 1
            ' the waybill's LocDestNo is used, and an empty LocDestNo falls back to "0002". Any
            ' other FixDocIndex uses "0002".
            If Me.CarBillType = 0 Then
                ' 整柜运输模式
                If Me.G_objService.SB_MyVal(rs.Fields("FixDocIndex").Value) = 1 Then
                    ' 获取下一站站点
                    strMyNextSiteNo = Me.LocDestNo
                    If strMyNextSiteNo.Length > 0 Then
                        objStock.MakeStkInCarBill(strMyNextSiteNo, 13, lMyTrkCarBillID, 1)
                    Else
                        strMyNextSiteNo = "0002"
                        objStock.MakeStkInCarBill(strMyNextSiteNo, 13, lMyTrkCarBillID, 1)
                    End If
                Else
                    strMyNextSiteNo = "0002"
                    objStock.MakeStkInCarBill(strMyNextSiteNo, 13, lMyTrkCarBillID, 1)
                End If
            Else
                ' 零担运输模式
                strMySQL = "Select TrkStockID From TrkStock Where OrderBillID=" & lMyOrderBillID & " And StockSiteNo='" & Replace(strMyNextSiteNo, "'", "''") & "' And StockSiteType=12 And TrkStock.StockInQty>0 And TrkStock.StockOutQty>0 "

                ' 中转
                rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)
                If rs.EOF Then
                    objStock.MakeStkInCarBill(strMyNextSiteNo, 12, lMyTrkCarBillID, 1)
                Else
                    strMyNextSiteNo = "0002"
                    objStock.MakeStkInCarBill(strMyNextSiteNo, 11, lMyTrkCarBillID, 1)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Loads every stock item of one TrkStock that still has stock onto the waybill, each in full
    ''' (quantity, weight and volume all -1), through MakeStowageStockItem. It stops at the first
    ''' failure, writes a debug line and returns False. Items loaded before the failure stay on the
    ''' waybill.
    ''' </summary>
    Public Function MakeStowageStock(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockID As Integer, ByVal strMyNextSiteNo As String) As Boolean
        If lMyTrkCarBillID < 1 Then
            Me.ErrorMessage = "TrkCarBillID不能为空！"
            Return False
        End If

        Dim strSQL As String = ""
        strSQL += vbCrLf + "Select "
        strSQL += vbCrLf + vbTab + "TrkStock.OrderBillID,"
        strSQL += vbCrLf + vbTab + "TrkStockItemID "
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "TrkStockItem Inner Join TrkStock  on TrkStockItem.TrkStockID=TrkStock.TrkStockID"
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + "   (StockItemInQty-StockItemOutQty)>0"
        strSQL += vbCrLf + "    And (TrkStock.TrkStockID=" & lMyTrkStockID & ")"
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row means the stock has nothing left to load.
        If rs.EOF Then
            Me.ErrorMessage = "未找到库存!"
            Return False
        End If

        Dim lOrderBillID As Integer = -1

        Do While Not rs.EOF
            lOrderBillID = Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)

            If Not MakeStowageStockItem(lMyTrkCarBillID, Me.G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value), strMyNextSiteNo, -1, -1, -1) Then
                Me.G_objService.Sys_WriteDebug("MakeStkInCargoItem", Me.ErrorMessage & " StockID=" & lMyTrkStockID & " StockItemID=" & Me.G_objService.SB_MyVal(rs.Fields("TrkStockItemID").Value))
                Return False
            End If

            rs.MoveNext()
        Loop
        ' One whole-bill log entry is written after all items succeed, tagged with the order of
        ' the last row read.
        G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_CarBill, "整票配载", lOrderBillID, lMyTrkCarBillID, -1, -1)
  
        Return True
    End Function

    ''' <summary>
    ''' Moves the waybill to CarStowage. Every MakeStatus method here follows the same pattern: read
    ''' the current status, refuse with the status name in ErrorMessage when it is at or above a
    ''' ceiling (5 here), otherwise call SubMakeCarBillStatusChg. A missing waybill gives a load
    ''' error.
    ''' </summary>
    Public Function MakeStatusStowage(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            ' The ceiling depends on the target: 5 stowage, 10 ready, 20 end-load, 25 verify, 30
            ' begin-load, 35 depart, 50 in-transit, 80 transit, 85 arrive, 90 unload, 200
            ' send-sign, 215 over. Example: status 20 passes MakeStatusVerify (below 25) but fails
            ' MakeStatusEndLoad (not below 20).
            If iCarBillStatus >= 5 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarStowage, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarVerify when its status is below 25.
    ''' </summary>
    Public Function MakeStatusVerify(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 25 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarVerify, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarDepart when its status is below 35. First it stamps CarActDepartDate
    ''' with the service time and, if a trace object is supplied, saves a waybill-side copy of it.
    ''' </summary>
    Public Function MakeStatusDepart(ByVal lMyTrkCarBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim iCarBillType As Integer = 0

        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus,CarBillType,CarBillSiteNo From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            Dim sCarBillSiteNo As String = Me.G_objService.SB_MyTrim(rs.Fields("CarBillSiteNo").Value)
            If iCarBillStatus >= 35 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            ' The departure time is written before the status change, so it stays recorded even if
            ' the status update fails afterwards.
            strMySQL = "Update TrkCarBill Set CarActDepartDate='" & Me.G_objService.SB_GetTimeNow & "' Where TrkCarBillID=" & lMyTrkCarBillID
            Me.G_objService.DB_ExecUpdateSQL(strMySQL, False)

            ' The trace records the status held before departure, because SubMakeTrace runs before
            ' SubMakeCarBillStatusChg.
            If oTrace IsNot Nothing Then SubMakeTrace(oTrace, lMyTrkCarBillID, iCarBillStatus)

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarDepart, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves the waybill to CarInTransit when its status is below 50. Beforehand it sets
    ''' CarOverFlag to 1 and stamps CarOverDate and CarOverPersonNo (parameter 101), the same fields
    ''' MakeStatusOver writes.
    ''' </summary>
    Public Function MakeStatusInTransit(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 50 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If


            strMySQL = "Update TrkCarBill Set CarOverFlag=1,CarOverDate='" & Me.G_objService.SB_GetTimeNow & "',CarOverPersonNo='" & Me.G_objService.LG_GetParaStr(101) & "' Where TrkCarBillID=" & lMyTrkCarBillID
            Me.G_objService.DB_ExecUpdateSQL(strMySQL, False)

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarInTransit, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
	
    ''' <summary>
    ''' Moves the waybill to CarArrive when its status is below 85, after checking the orders' trace
    ''' data and stamping CarActArrDate.
    ''' </summary>
    Public Function MakeStatusArrive(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim iCarBillType As Integer = 0

        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus,CarBillType From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 85 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If
            '20150602 修改到点判断
            Dim rs2 As DataTable
            Dim strSQl2 As String
            strSQl2 = ""
            ' Counts the distinct orders on the waybill that have a TrkTrace row with
            ' CurrCBLStatus above 500. The call is refused when that count is zero.
            strSQl2 = " select count(distinct TrkTrace.OrderBillID) as num"
            strSQl2 += " from TrkTransBill"
            strSQl2 += " inner join TrkTrace on TrkTrace.OrderBillID=TrkTransBill.OrderBillID "
            strSQl2 += " where TrkTransBill.TrkCarBillID=" & lMyTrkCarBillID
            strSQl2 += " and CurrCBLStatus>500"
            rs2 = Me.G_objService.DB_ExecSelectSQLTable(strSQl2, False)
            If rs2.Rows.Count < 1 OrElse Me.G_objService.SB_MyVal(rs2.Rows(0).Item("num")) < 1 Then
                Me.ErrorMessage = "运单下存在无行程跟踪信息的订单，不可操作!"
                Return False
            End If

            iCarBillType = Me.G_objService.SB_MyVal(rs.Fields("CarBillType").Value)

            ' Stamps CarActArrDate with the service's current time before the status change.
            strMySQL = "Update TrkCarBill Set CarActArrDate='" & Me.G_objService.SB_GetTimeNow & "' Where TrkCarBillID=" & lMyTrkCarBillID
            rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

            If iCarBillType = 0 Then
                '整柜入库
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarArrive, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarUnload when its status is below 90.
    ''' </summary>
    Public Function MakeStatusUnload(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 90 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarUnload, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only checks that the status is below 200 and returns True. Unlike the other MakeStatus
    ''' methods, it writes no status, time or log.
    ''' </summary>
    Public Function MakeStatusSendSign(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 200 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return True
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarOver when its status is below 215, setting CarOverFlag, CarOverDate
    ''' and CarOverPersonNo first.
    ''' </summary>
    Public Function MakeStatusOver(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 215 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            strMySQL = "Update TrkCarBill Set CarOverFlag=1,CarOverDate='" & Me.G_objService.SB_GetTimeNow & "',CarOverPersonNo='" & Me.G_objService.LG_GetParaStr(101) & "' Where TrkCarBillID=" & lMyTrkCarBillID
            Me.G_objService.DB_ExecUpdateSQL(strMySQL, False)

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarOver, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ' 生成运单，根据StockID
    Public Function MakeCarStock(ByVal strTrkStockIDs As String) As Integer
        ' Builds a new waybill from a comma-separated list of TrkStockID values and loads every
        ' listed stock onto it in full. Returns the new waybill ID, or -1 with ErrorMessage set.
        Dim strSQL As String = ""

        Dim lNo As Integer
        ' Each list entry becomes an OR term, and entries whose value is 1 or less are skipped.
        ' Example: "12,x,15" yields " Or  TrkStock.TrkStockID=12 Or  TrkStock.TrkStockID=15".
        For lNo = 1 To Me.G_objService.SB_SeperateGetCount(strTrkStockIDs, ",")
            Dim lMyStockID As Integer = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strTrkStockIDs, lNo, ","))

            If lMyStockID > 1 Then strSQL += " Or  TrkStock.TrkStockID=" & lMyStockID
        Next

        If strSQL.Length > 0 Then
            ' Right drops the leading four characters " Or ", and the rest is wrapped as an AND
            ' clause: " And ( TrkStock.TrkStockID=12 Or  TrkStock.TrkStockID=15)". With no usable
            ' ID the call fails before any query.
            strSQL = " And (" & Right(strSQL, strSQL.Length - 4) + ")"
        Else
            Me.ErrorMessage = "未找到对应的StockID!"
            Return -1
        End If

        ' Only stock items with remaining quantity count, and at least one is needed before a
        ' waybill is created.
        Dim strMySQL As String = "Select TrkStockItemID,TrkStock.TrkStockID,TrkStock.OrderBillID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (StockItemInQty-StockItemOutQty)>0 " & strSQL
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If rs.EOF Then
            Me.ErrorMessage = "未找到库存!"
            Return -1
        End If

        Dim lNewTrkCarBillID As Integer = -1
        ' The new waybill is created from the order of the first returned row, using this object's
        ' CarBillType. A non-positive order ID leaves the ID at -1, and the call fails.
        If Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value) > 0 Then
            lNewTrkCarBillID = SubMakeCarBillFromOBL(Me.G_objService, Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), Me.CarBillType)
        End If
        If lNewTrkCarBillID < 1 Then
            Me.ErrorMessage = "生成运单错误!"
            Return -1
        End If


        ' This second query lists the listed stocks that still have quantity left. Each
        ' stock's SubDepNo becomes the next site passed to MakeStowageStock.
        strMySQL = "Select TrkStock.TrkStockID,SubDepNo,SvcOrderBill.OrderBillID,SvcOrderBill.StatusOrderBillType From TrkStock,SvcOrderBill Where TrkStock.OrderBillID=SvcOrderBill.OrderBillID And TrkStock.TrkStockID In (Select TrkStockItem.TrkStockID From TrkStockItem Where (StockItemInQty-StockItemOutQty)>0) " + strSQL
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        ' The first stock that fails to load ends the call with -1. The waybill already created
        ' and the stocks already loaded remain.
        Do While Not rs.EOF
            If Not MakeStowageStock(lNewTrkCarBillID, Me.G_objService.SB_MyVal(rs.Fields("TrkStockID").Value), Me.G_objService.SB_MyTrim(rs.Fields("SubDepNo").Value)) Then
                Me.G_objService.Sys_WriteDebug("MakeCarStock", Me.ErrorMessage & " StockID=" & Me.G_objService.SB_MyVal(rs.Fields("TrkStockID").Value))
                Return -1
            End If

            rs.MoveNext()
        Loop

        G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "多票订单生成新运单(TrkStockID=" & strTrkStockIDs & ")", -1, lNewTrkCarBillID, -1, -1)

        Return lNewTrkCarBillID
    End Function

    ' 生成运单，根据StockItemID
    Public Function MakeCarStockItems(ByVal strTrkStockItemIDs As String, ByVal strQtys As String, ByVal strWTs As String, ByVal strVols As String) As Integer
        ' Builds a new waybill from parallel comma lists of stock item IDs, quantities, weights
        ' and volumes, matched by position, and loads each item with its own amounts. Returns the
        ' new waybill ID. Input or stock errors return 0, while a failed waybill creation returns
        ' -1.
        Dim strSQL As String = ""

        Dim lNo As Integer
        For lNo = 1 To Me.G_objService.SB_SeperateGetCount(strTrkStockItemIDs, ",")
            Dim lMyStockItemID As Integer = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strTrkStockItemIDs, lNo, ","))

            If lMyStockItemID > 1 Then strSQL += " Or TrkStockItem.TrkStockItemID=" & lMyStockItemID

            ' Every position's quantity must be positive, including positions whose ID is skipped.
            ' The first zero or negative entry ends the call with 0.
            Dim dItemQty As Decimal = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strQtys, lNo, ","))
            If dItemQty <= 0 Then
                Me.ErrorMessage = "数量不能为零!"
                Return 0
            End If

        Next

        If strSQL.Length > 0 Then
            strSQL = " And (" & Right(strSQL, strSQL.Length - 4) + ")"
        Else
            Me.ErrorMessage = "未找到对应的StockItemID!"
            Return 0
        End If


        Dim strMySQL As String = "Select TrkStockItemID,TrkStock.TrkStockID,TrkStock.OrderBillID From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID And (StockItemInQty-StockItemOutQty)>0 " & strSQL
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If rs.EOF Then
            Me.ErrorMessage = "未找到库存!"
            Return 0
        End If

        Dim lNewTrkCarBillID As Integer = -1
        ' As in MakeCarStock, the order of the first matching row seeds the new waybill.
        If Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value) > 0 Then
            lNewTrkCarBillID = SubMakeCarBillFromOBL(Me.G_objService, Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value), Me.CarBillType)
        End If
        If lNewTrkCarBillID < 1 Then
            Me.ErrorMessage = "生成运单错误!"
            Return -1
        End If

        Dim i As Integer = 1
        Dim lTrkStockItemID As Integer
        Dim dQty As Decimal
        Dim dVol As Decimal
        Dim dWT As Decimal

        For i = 1 To Me.G_objService.SB_SeperateGetCount(strTrkStockItemIDs, ",")
            lTrkStockItemID = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strTrkStockItemIDs, i, ","))
            If lTrkStockItemID > 1 Then

                dQty = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strQtys, i, ","))

                dWT = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strWTs, i, ","))
                ' A weight or volume of 0, which includes a missing list entry, becomes -1 so that
                ' SubMakeCarStockItem derives it from the quantity. Example: qty 40 with weight 0,
                ' on stock of 100 pieces and 500 kg, gives 200 kg.
                If dWT = 0 Then dWT = -1
                dVol = Me.G_objService.SB_MyVal(Me.G_objService.SB_SeperateGetItem(strVols, i, ","))
                If dVol = 0 Then dVol = -1
                ' The next site is passed empty, so MakeStowageStockItem falls back to parameter
                ' 112.
                If Not MakeStowageStockItem(lNewTrkCarBillID, lTrkStockItemID, "", dQty, dWT, dVol) Then
                    Me.G_objService.Sys_WriteDebug("MakeCarStockItems", Me.ErrorMessage & " StockItemID=" & lTrkStockItemID)
                    Return 0
                End If
            End If

        Next


        G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "多个货物生成新运单(TrkStockItemID=" & strTrkStockItemIDs & ")", -1, lNewTrkCarBillID, -1, -1)
        Return lNewTrkCarBillID
    End Function

    ''' <summary>
    ''' Rebuilds the waybill's route stops from its CarBillLinerNo. It loads the waybill into this
    ''' object, deletes the existing TrkCarLiner rows, then inserts the route's stations. Deleting
    ''' first keeps stops from being duplicated. A waybill with no route number, or one that fails
    ''' to load, returns False.
    ''' </summary>
    Public Function MakeDefLiner(ByVal lMyTrkCarBillID As Integer, ByVal lOpType As Integer) As Boolean
        If Me.LoadFromDB(lMyTrkCarBillID) Then
            If Me.CarBillLinerNo.Length > 0 Then
                Dim strSQL As String
                strSQL = "Delete TrkCarLiner Where TrkCarBillID=" & lMyTrkCarBillID
                Me.G_objService.DB_ExecUpdateSQL(strSQL, False)

                SubMakeDefSite(lMyTrkCarBillID, Me.CarBillLinerNo)

                Return True
            End If
        End If

        Me.ErrorMessage = "数据错误，请检查!"
        Return False
    End Function

    ''' <summary>
    ''' Writes lMyStatus to CarBillStatus with no ordering check, so callers must enforce the status
    ''' ceilings themselves. On success it calls UpdateNode with the new status and logs the status
    ''' name. On failure ErrorMessage is copied from the service.
    ''' </summary>
    Public Function SubMakeCarBillStatusChg(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As SysConst.TMSCarBillStatus, ByVal strDate As String, ByVal bMakeTrace As Boolean) As Boolean
        Dim strMySQL As String = "Update TrkCarBill Set CarBillStatus=" & lMyStatus & " Where TrkCarBillID=" & lMyTrkCarBillID
        If Me.G_objService.DB_ExecUpdateSQL(strMySQL, False) Then
            UpdateNode(lMyTrkCarBillID, lMyStatus)

            G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "运单状态操作至" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, lMyStatus), -1, lMyTrkCarBillID, -1, -1)
            Return True
        Else
            Me.ErrorMessage = Me.G_objService.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves the waybill to CarReady when its status is below 10.
    ''' </summary>
    Public Function MakeStatusReady(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 10 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarReady, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves the waybill to CarBeginLoad when its status is below 30.
    ''' </summary>
    Public Function MakeStatusBeginLoad(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 30 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarBeginLoad, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarEndLoad when its status is below 20.
    ''' </summary>
    Public Function MakeStatusEndLoad(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 20 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarEndLoad, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Moves the waybill to CarTransit when its status is below 80.
    ''' </summary>
    Public Function MakeStatusTransit(ByVal lMyTrkCarBillID As Integer) As Boolean
        Dim strMySQL As String
        Dim rs As Recordset

        strMySQL = "Select CarBillStatus From TrkCarBill Where TrkCarBillID=" & lMyTrkCarBillID
        rs = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)

        If Not rs.EOF Then
            Dim iCarBillStatus As Integer = Me.G_objService.SB_MyVal(rs.Fields("CarBillStatus").Value)
            If iCarBillStatus >= 80 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(AllConstants.TMSCarBillStatus, iCarBillStatus) & ",不可操作!"
                Return False
            End If

            Return SubMakeCarBillStatusChg(lMyTrkCarBillID, SysConst.TMSCarBillStatus.CarTransit, "", False)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Saves a waybill-side copy of a caller's TrkTrace, giving the copy this waybill ID, the given
    ''' status and TraceFromType 1. Any exception, including a failed cast of oTrace, is caught and
    ''' written to the debug log, so departure continues without a trace.
    ''' </summary>
    Private Sub SubMakeTrace(ByVal oTrace As Object, ByVal lMyTrkCarBillID As Integer, ByVal lMyCarBillStatus As Integer)
        Try
            Dim objTrace As TrkTrace = CType(oTrace, TrkTrace)


            Dim objCarTrace As New TrkTrace()
            objCarTrace.SetService(Me.G_objService)

            ' MakeCopy fills the new object from the passed trace. The ID and status are set
            ' afterwards so the copy does not overwrite them.
            objCarTrace.MakeCopy(objTrace, objCarTrace)
            objCarTrace.TrkCarBillID = lMyTrkCarBillID
            objCarTrace.CurrCBLStatus = lMyCarBillStatus


            objCarTrace.TraceFromType = 1
            objCarTrace.SaveToDB()
        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("CarBill_SubMakeCarTrace", ex.Message)
        End Try
    End Sub

    Public Function MakeLoading(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer, _
                                ByVal strMyNextSiteNo As String, ByVal dQty As Double, _
                                ByVal dWT As Double, ByVal dVol As Double) As Integer
        Dim strMySQL As String = ""

        strMySQL = "Select"
        strMySQL += vbCrLf + "    distinct TrkStock.OrderBillID"
        strMySQL += vbCrLf + "From"
        strMySQL += vbCrLf + "    TrkStockItem Inner join TrkStock on TrkStockItem.TrkStockID=TrkStock.TrkStockID"
        strMySQL += vbCrLf + "    And TrkStockItem.TrkStockItemID=" & lMyTrkStockItemID

        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strMySQL, False)
        Dim lOrderBillID As Integer = 0
        If Not rs.EOF Then
            lOrderBillID = Me.G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        End If

        Return -1
    End Function

    ''' <summary>
    ''' Creates fees for an order from a fee template chosen by route and carrier. The order comes
    ''' from TrkStock by the passed ID, and the route name is built from the order's load and
    ''' destination provinces. The template must match that route and the waybill's TruckCarrierNo.
    ''' Returns True once a template is found, whatever the individual saves return.
    ''' </summary>
    Public Function GenerateFee(ByVal lMyTrkCarBillID As Integer, ByVal lMyTrkStockItemID As Integer) As Boolean
        Dim objFunFee As New FunMakeFee()
        objFunFee.SetService(Me.G_objService)
        Dim lMyOrderBillID As Integer = -1
        Dim strPrac As String
        strPrac = "select OrderBillID from TrkStock where  TrkStock.TrkStockID=" & lMyTrkStockItemID

        Dim rs4 As Recordset = Me.G_objService.DB_ExecSelectSQL(strPrac, False)
        If rs4.EOF Then
            Me.ErrorMessage = "未找到对应订单，数据错误!"
            Return False
        End If
        lMyOrderBillID = Me.G_objService.SB_MyVal(rs4.Fields("OrderBillID").Value)

        Dim rs As Recordset
        Dim rs0 As Recordset
        Dim strSQL As String
        Dim strSQL2 As String
        Dim strInfo1 As String = ""
        '获取运输起始地
        strSQL2 = "select destprovince.PROVINCENAMEC  as 'begin', DELIVERYPNO.PROVINCENAMEC as 'end'   from SvcOrderBill "
        strSQL2 += " left join SvcOrderPort on SVCORDERBILL.ORDERPORTID=SVCORDERPORT.ORDERPORTID"
        strSQL2 += " left join MTProvince as destprovince on SvcOrderPort.LoadProvinceNo   =destprovince .PROVINCENO"
        strSQL2 += " left join MTPROVINCE AS DELIVERYPNO on SVCORDERPORT.DESTPROVINCENO = DELIVERYPNO.PROVINCENO where orderbillid='" & lMyOrderBillID & "'"
        rs = Me.G_objService.DB_ExecSelectSQL(strSQL2, False)

        If Not rs.EOF Then
            '获取运输起始
            strInfo1 = strInfo1 & "'" & Replace(rs.Fields("begin").Value & "-" & rs.Fields("end").Value, "'", "''") & "'"
        End If
        ' Takes the first fee group whose LinerNo is the route named above and whose CustomerNo is
        ' the waybill's carrier.
        strSQL = "select top 1 FeeGroupNo from MTFeeGroup "
        strSQL = strSQL & "where LinerNo=(select LinerNo from MTLiner where LinerNameC=" & strInfo1 & ")"
        strSQL = strSQL & "and MTFeeGroup.CustomerNo=(select TruckCarrierNo from TrkCarBill where TrkCarBillID='" & lMyTrkCarBillID & "')"
        rs0 = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs0.EOF Then
            '获取的到费用模板
            objFunFee.LoadFromFMSFeeGroup(rs0.Fields("FeeGroupNo").Value, SvcTabShareTypeConstants.SvcTabShareOrderBill, lMyOrderBillID, 0)  '费用模板
            Dim objFee As New FinFee()
            objFee.SetService(Me.G_objService)
            With objFunFee
                ' One FinFee object is reused, and ClearData at the start of each item keeps
                ' values from the previous item out of the next. Account and fee parts are filled
                ' with the same values.
                For i As Integer = 0 To .PriceFeeItems.Count - 1
                    objFee.ClearData()
                    objFee.Obj_Acc.OrderBillID = lMyOrderBillID

                    objFee.Obj_Fee.OrderBillID = lMyOrderBillID

                    ' 应付对象
                    If .PriceFeeItems(i).FeeObjectNo >= 0 Then
                        objFee.Obj_Acc.FeeObjectNo = .PriceFeeItems(i).FeeObjectNo
                        objFee.Obj_Fee.FeeObjectNo = .PriceFeeItems(i).FeeObjectNo
                    End If

                    ' 费用类型
                    If .PriceFeeItems(i).FeeTypeNo >= 0 Then
                        objFee.Obj_Acc.FeeTypeNo = .PriceFeeItems(i).FeeTypeNo
                        objFee.Obj_Fee.FeeTypeNo = .PriceFeeItems(i).FeeTypeNo
                    End If

                    ' 价格
                    If .PriceFeeItems(i).UnitPrice >= 0 Then
                        objFee.Obj_Acc.UnitPrice = .PriceFeeItems(i).UnitPrice
                        objFee.Obj_Fee.UnitPrice = .PriceFeeItems(i).UnitPrice
                    End If


                    ' 单位
                    If .PriceFeeItems(i).Unit >= 0 Then
                        objFee.Obj_Acc.Unit = .PriceFeeItems(i).Unit
                        objFee.Obj_Fee.Unit = .PriceFeeItems(i).Unit
                    End If

                    ' 金额
                    If .PriceFeeItems(i).FeeAmount >= 0 Then
                        objFee.Obj_Acc.TotalFeeAmount = .PriceFeeItems(i).FeeAmount
                        objFee.Obj_Fee.FeeAmount = .PriceFeeItems(i).FeeAmount
                    End If

                    ' 币种
                    If .PriceFeeItems(i).CurrencyType >= 0 Then
                        objFee.Obj_Acc.CurrencyType = .PriceFeeItems(i).CurrencyType
                        objFee.Obj_Fee.CurrencyType = .PriceFeeItems(i).CurrencyType
                    End If

                    ' 账目类型
                    If .PriceFeeItems(i).AccountType >= 0 Then
                        objFee.Obj_Acc.AccountType = .PriceFeeItems(i).AccountType
                        objFee.Obj_Fee.AccountType = .PriceFeeItems(i).AccountType
                    End If

                    ' 账目说明
                    If .PriceFeeItems(i).FeeNote.Length >= 0 Then
                        objFee.Obj_Acc.AccountNote = .PriceFeeItems(i).FeeNote
                        objFee.Obj_Fee.FeeNote = .PriceFeeItems(i).FeeNote
                    End If

                    If .PriceFeeItems(i).FeePayType >= 0 Then
                        objFee.Obj_Fee.FeePayType = .PriceFeeItems(i).FeePayType
                    End If

                    If .PriceFeeItems(i).ClassNo.Length >= 0 Then
                        objFee.Obj_Fee.ClassNo = .PriceFeeItems(i).ClassNo
                    End If

                    If .PriceFeeItems(i).TaxAmount >= 0 Then
                        objFee.Obj_Acc.TaxAmount = .PriceFeeItems(i).TaxAmount
                    End If


                    If .PriceFeeItems(i).UnitType <> 0 Then
                        objFee.Obj_Acc.UnitType = .PriceFeeItems(i).UnitType
                    End If

                    ' Looks up the exchange rate for the item's currency against parameter 100 at
                    ' the current time, and stores it only when it is zero or more.
                    If FinFee.GetExchRate(Me.G_objService, 0, .PriceFeeItems(i).CurrencyType, Now, Me.G_objService.LG_GetParaStr(100)) >= 0 Then
                        objFee.Obj_Acc.ExchangeRate = FinFee.GetExchRate(Me.G_objService, 0, .PriceFeeItems(i).CurrencyType, Now, Me.G_objService.LG_GetParaStr(100))
                    End If

                    If .PriceFeeItems(i).ProfitCenterNo.Length >= 0 Then
                        objFee.Obj_Acc.Costcenter = .PriceFeeItems(i).ProfitCenterNo
                    End If

                    ' Objects not marked new are saved directly. New ones get maker, time and
                    ' department first, and are saved only with a non-zero total and a non-empty
                    ' fee object, fee type and cost centre. Other items are skipped silently.
                    If objFee.Obj_Acc.ObjStatus <> SysObjStatusConstants.ObjStatusNew Then
                        If objFee.SaveToDBNew Then

                        End If
                    Else

                        objFee.Obj_Acc.MakingDate = Now
                        objFee.Obj_Acc.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                        objFee.Obj_Acc.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
                        If objFee.Obj_Acc.TotalFeeAmount <> 0 And Len(objFee.Obj_Acc.FeeObjectNo) > 0 And Len(objFee.Obj_Acc.FeeTypeNo) > 0 And Len(objFee.Obj_Acc.Costcenter) > 0 Then

                            If objFee.SaveToDBNew Then

                            End If
                        End If

                    End If

                Next
            End With
            Return True

        Else
            ' Without a matching template nothing is created, and the message goes to both the
            ' debug log and ErrorMessage.
            Me.G_objService.Sys_WriteDebug("没有合适的费用模板", "没有合适的费用模板")
            Me.ErrorMessage = "没有合适的费用模板"
            Return False
        End If

    End Function

    ''' <summary>
    ''' 修改运单运输公司后，更新到订单的行程状态记录
    ''' </summary>
    ''' <param name="lMyTrkCarBillID">运单ID</param>
    ''' <param name="TruckCarrierNo1">修改前运输公司</param>
    ''' <param name="TruckCarrierNo2">修改后运输公司</param>
    Public Function AddLog1(ByVal lMyTrkCarBillID As Integer, ByVal TruckCarrierNo1 As Integer, ByVal TruckCarrierNo2 As Integer) As Boolean
        ' Logs a carrier change on every order loaded onto the waybill, using carrier names from
        ' MTObject. A number with no match leaves its name empty in the message. Always returns
        ' True.
        Dim TruckCarrier1 As String = ""
        Dim TruckCarrier2 As String = ""
        Dim strSQL As String = "select ObjectNameC from MTObject where ObjectNo =" & TruckCarrierNo1
        Dim rs As Recordset = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs.EOF Then
            TruckCarrier1 = rs.Fields("ObjectNameC").Value
        End If
        strSQL = "select ObjectNameC from MTObject where ObjectNo =" & TruckCarrierNo2
        rs = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rs.EOF Then
            TruckCarrier2 = rs.Fields("ObjectNameC").Value
        End If

        strSQL = "select OrderBillID from TrkTransBill where TrkCarBillID=" & lMyTrkCarBillID
        Dim tbl As DataTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If tbl.Rows.Count > 0 Then
            For i As Integer = 0 To tbl.Rows.Count - 1 Step 1
                Dim OrderBillID As Integer = tbl.Rows(i).Item(0)
                G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "运单下运输公司已从" & TruckCarrier1 & "更改为" & TruckCarrier2, OrderBillID, lMyTrkCarBillID, -1, -1)
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' 分摊物流费用
    ''' </summary>
    ''' <param name="lMyTrkCarBillID"></param>
    Public Function ShareCarBillFee(ByVal lMyTrkCarBillID As Integer, Optional ByVal lMyUnit As Decimal = 0) As Boolean
        ' Splits a freight fee for the waybill across its orders by weight and saves one FinFee
        ' per order and fee type. The template comes from OPNote when it is set, otherwise from
        ' route, carrier and receipt type, and the weight band picks the row. Each share is
        ' rounded to cents, and the last order absorbs the rounding difference. Returns False at
        ' the first failed check or save.
        Dim objFinFee As New Fennoza.AWFinMain.FinFee()
        objFinFee.SetService(Me.G_objService)

        Dim lMyOrderBillID As Integer = -1
        Dim dCarTotalWT As Decimal = 0
        Dim sLinerNo As String = ""
        Dim sTruckCarrierNo As String = ""
        Dim iReceiptType As Integer = -1
        Dim iCarTypeNo As Integer = -1

        Dim OPNoteInfo As String = ""

        If lMyTrkCarBillID <= 0 Then
            Me.ErrorMessage = "费用分摊失败，请指定运单号！"
            Return False
        End If

        ' Fields are read from this object after loading. If the load fails they keep their empty
        ' defaults, and the checks below fail.
        If Me.LoadFromDB(lMyTrkCarBillID) = True Then
            dCarTotalWT = Me.CarTotalWT
            sLinerNo = Me.CarBillLinerNo
            sTruckCarrierNo = Me.TruckCarrierNo
            iReceiptType = Me.ReceiptType
            iCarTypeNo = Me.CarTypeNo
            OPNoteInfo = Me.OPNote
        End If
        Dim strSQL2 As String = ""
        Dim rs2 As New DataTable()
        ' The weight stored on the waybill is replaced by the sum over its TrkTransBill rows, net
        ' of bad and small weight. This is the same basis used for each order's share below.
        strSQL2 = "Select sum(TransBillWT-TansBillBadWT-TransBillSmallWT) As Wt From TrkTransBill Where TrkCarBillID= " & lMyTrkCarBillID
        rs2 = Me.G_objService.DB_ExecSelectSQLTable(strSQL2, False)
        If rs2.Rows.Count > 0 Then
            dCarTotalWT = Me.G_objService.SB_MyVal(rs2.Rows(0).Item("Wt"))
        End If
        ' A route is required only when OPNote is empty, because a non-empty OPNote names the fee
        ' group directly; MakeCarBillLiner fills it.
        If OPNoteInfo.Length <= 0 Then
            If sLinerNo.Length <= 0 Then
                Me.ErrorMessage = "费用分摊失败，请指定运单线路！"
                Return False
            End If
        End If
       
        If sTruckCarrierNo.Length <= 0 Then
            Me.ErrorMessage = "费用分摊失败，请指定运单物流商信息！"
            Return False
        End If

        ' Zero or negative net weight means there is nothing to split, and the call ends.
        If dCarTotalWT > 0 Then

            Dim strSQLMB As String = ""
            Dim rs As DataTable = Nothing
            Dim iFeeNo As Integer = 0
            Dim dMyTotalFeeAmount As Decimal = 0
            Dim dMyTotalFeeAmountCC As Decimal = 0
            Dim stkFeeTypeNo As String = ""

            Dim dDayTrkStockWT As Decimal = 0
            Dim iTaxAmount As Integer = 0

            Dim UnitPrice As Decimal = 0

            dDayTrkStockWT = dCarTotalWT
            ' A positive lMyUnit replaces the weight as the charge basis, both for the band lookup
            ' and for the amount. Order shares are still weight ratios.
            If lMyUnit > 0 Then dDayTrkStockWT = lMyUnit

            strSQLMB = ""
            strSQLMB += vbCrLf + "Select DISTINCT"
            strSQLMB += vbCrLf + vbTab + "TsInputFee.FeeTypeNo"
            strSQLMB += vbCrLf + "    ,TsInputFee.UnitPrice"
            strSQLMB += vbCrLf + "    ,TsInputFee.UnitPriceCC"
            strSQLMB += vbCrLf + "    ,TsInputFee.MinFee"
            strSQLMB += vbCrLf + "    ,TsInputFee.TaxAmount"
            strSQLMB += vbCrLf + "From "
            strSQLMB += vbCrLf + vbTab + "MTFeeGroup Inner Join TsInputFee On MTFeeGroup.FeeGroupNo=TsInputFee.FeeGroupNo"
            strSQLMB += vbCrLf + "Where "
            strSQLMB += vbCrLf + "    FeeGroupType=3 "
            ' With OPNote set, the fee group is chosen by number alone. Otherwise route, carrier,
            ' InnerType equal to the waybill's ReceiptType must all match.
            If OPNoteInfo.Length > 0 Then
                strSQLMB += vbCrLf + "   And MTFeeGroup.FeeGroupNo='" + Replace(OPNoteInfo, "'", "''") + "'"
            Else
                strSQLMB += vbCrLf + vbTab + "And MTFeeGroup.LinerNo='" & Replace(sLinerNo, "'", "''") & "' And MTFeeGroup.CustomerNo='" & Replace(sTruckCarrierNo, "'", "''") & "'"
                strSQLMB += vbCrLf + "    And MTFeeGroup.InnerType=" & iReceiptType
            End If
            ' A row applies when StkFromDayCount < basis <= StkToDayCount. Example: a basis of
            ' 5000 matches a 3000–5000 band but not a 5000–8000 band.
            strSQLMB += vbCrLf + vbTab + "And (StkToDayCount >=  " & dDayTrkStockWT & " and StkFromDayCount <  " & dDayTrkStockWT & ")"
            rs = Me.G_objService.DB_ExecSelectSQLTable(strSQLMB, False)

            If Not rs Is Nothing Then
                If rs.Rows.Count > 0 Then
                    For i As Integer = 0 To rs.Rows.Count - 1
                        ' UnitPrice is used when positive, otherwise UnitPriceCC. The product with
                        ' the basis is raised to MinFee when it falls below it. Example: basis 2
                        ' at 30 per unit gives 60, which is raised to a minimum fee of 100.
                        If rs.Rows(i).Item("UnitPrice") > 0 Then
                            dMyTotalFeeAmount = dDayTrkStockWT * rs.Rows(i).Item("UnitPrice")
                            UnitPrice = rs.Rows(i).Item("UnitPrice")
                        Else
                            dMyTotalFeeAmount = dDayTrkStockWT * rs.Rows(i).Item("UnitPriceCC")
                            UnitPrice = rs.Rows(i).Item("UnitPriceCC")
                        End If

                        If dMyTotalFeeAmount < rs.Rows(i).Item("MinFee") Then
                            dMyTotalFeeAmount = rs.Rows(i).Item("MinFee")
                        End If

                        iTaxAmount = rs.Rows(i).Item("TaxAmount")

                        stkFeeTypeNo = rs.Rows(i).Item("FeeTypeNo")

                        ' These totals are declared inside the fee-row loop, so dAmount restarts
                        ' at zero for each fee type.
                        Dim dCarBillWT As Decimal = 0
                        Dim dCarBillAmount As Decimal = 0
                        Dim dAmount As Decimal = 0
                        Dim stkOrderBillID As Integer = 0

                        Dim strSQLOBL As String = ""
                        Dim rs1 As DataTable = Nothing

                        strSQLOBL = ""
                        strSQLOBL += vbCrLf + "Select"
                        strSQLOBL += vbCrLf + vbTab + "TrkTransBill.TransBillWT"
                        strSQLOBL += vbCrLf + vbTab + ",TrkTransBill.TansBillBadWT"
                        strSQLOBL += vbCrLf + vbTab + ",TrkTransBill.TransBillSmallWT"
                        strSQLOBL += vbCrLf + vbTab + ",TrkTransBill.OrderBillID"
                        strSQLOBL += vbCrLf + "From "
                        strSQLOBL += vbCrLf + vbTab + "TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID=TrkTransBill.TrkCarBillID"
                        strSQLOBL += vbCrLf + "Where "
                        strSQLOBL += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
                        rs1 = Me.G_objService.DB_ExecSelectSQLTable(strSQLOBL, False)

                        If Not rs1 Is Nothing Then
                            If rs1.Rows.Count > 0 Then
                                For j As Integer = 0 To rs1.Rows.Count - 1
                                    stkOrderBillID = rs1.Rows(j).Item("OrderBillID")

                                    ' Each order's share is its net weight divided by the
                                    ' waybill's net weight, and the amount is rounded to two
                                    ' places by FormatNumber. Example: 100.00 over three orders of
                                    ' equal weight gives 33.33 each.
                                    dCarBillWT = (rs1.Rows(j).Item("TransBillWT") - rs1.Rows(j).Item("TansBillBadWT") - rs1.Rows(j).Item("TransBillSmallWT")) / dCarTotalWT
                                    dCarBillAmount = FormatNumber((dMyTotalFeeAmount * dCarBillWT), 2)

                                    dAmount += dCarBillAmount

                                    ' On the last order, the running total is compared with the
                                    ' full fee and the difference is added to that order. Example:
                                    ' 33.33 × 3 = 99.99, so the last order gets 33.34 and the
                                    ' shares sum to exactly 100.00.
                                    If j = rs1.Rows.Count - 1 Then
                                        If dAmount <> dMyTotalFeeAmount Then
                                            dCarBillAmount = dCarBillAmount + (dMyTotalFeeAmount - dAmount)
                                        End If
                                    End If

                                    objFinFee.SetService(Me.G_objService)

                                    ' The shared FinFee object is cleared and marked new for every
                                    ' order, so each save creates a row.
                                    objFinFee.ClearData()
                                    objFinFee.ObjStatus = SysConst.SysObjStatusConstants.ObjStatusNew

                                    objFinFee.Obj_Fee.OrderBillID = stkOrderBillID
                                    objFinFee.Obj_Fee.TrkCarBillID = lMyTrkCarBillID
                                    objFinFee.Obj_Acc.OrderBillID = stkOrderBillID
                                    ' Each shared fee gets InnerType 100 and section parameter
                                    ' 111. The carrier becomes the fee object, MakingPersonNo is
                                    ' fixed to "System", and LatestPersonNo is the current user.
                                    objFinFee.Obj_Acc.InnerType = 100
                                    objFinFee.Obj_Acc.SectionNo = Me.G_objService.LG_GetParaStr(111)
                                    objFinFee.Obj_Acc.FeeObjectNo = sTruckCarrierNo
                                    objFinFee.Obj_Acc.FeeTypeNo = stkFeeTypeNo

                                    objFinFee.Obj_Fee.FeeObjectNo = sTruckCarrierNo
                                    objFinFee.Obj_Fee.FeeTypeNo = stkFeeTypeNo

                                    objFinFee.Obj_Acc.LatestDate = Now
                                    objFinFee.Obj_Acc.LatestPersonNo = Me.G_objService.LG_GetParaStr(101)
                                    objFinFee.Obj_Acc.MakingDate = Now
                                    objFinFee.Obj_Acc.MakingPersonNo = "System"
                                    objFinFee.Obj_Acc.DepartmentNo = Me.G_objService.LG_GetParaStr(100)

                                    objFinFee.Obj_Fee.LatestDate = Now
                                    objFinFee.Obj_Fee.LatestPersonNo = Me.G_objService.LG_GetParaStr(101)
                                    objFinFee.Obj_Fee.MakingDate = Now
                                    objFinFee.Obj_Fee.MakingPersonNo = "System"

                                    objFinFee.Obj_Acc.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
                                    objFinFee.Obj_Acc.CreditDebitType = 0
                                    objFinFee.Obj_Acc.UnitPrice = UnitPrice
                                    ' Unit is the order's part of the charge basis, so unit price
                                    ' times unit matches the share before rounding. Example: basis
                                    ' 300 with share 1/3 gives 100 units.
                                    objFinFee.Obj_Acc.Unit = (dDayTrkStockWT * dCarBillWT)
                                    objFinFee.Obj_Acc.TotalFeeAmount = dCarBillAmount

                                    objFinFee.Obj_Fee.CreditDebitType = 0
                                    objFinFee.Obj_Fee.UnitPrice = UnitPrice
                                    objFinFee.Obj_Fee.Unit = (dDayTrkStockWT * dCarBillWT)
                                    objFinFee.Obj_Fee.FeeAmount = dCarBillAmount

                                    objFinFee.Obj_Acc.TaxRateType = iTaxAmount
                                    ' Tax figures treat TaxRateType in thousandths. Example:
                                    ' TaxRateType 1060 and a total of 106.00 give TotalTaxAmount
                                    ' 106 / 1.06 = 100 and TaxAmount 6.
                                    If objFinFee.Obj_Acc.TaxRateType > 0 Then
                                        objFinFee.Obj_Acc.TotalTaxAmount = objFinFee.Obj_Acc.TotalFeeAmount / (objFinFee.Obj_Acc.TaxRateType / 1000)
                                        objFinFee.Obj_Acc.TaxAmount = objFinFee.Obj_Acc.TotalFeeAmount - objFinFee.Obj_Acc.TotalTaxAmount
                                    End If

                                    ' Every order's fee keeps the full amount before splitting in
                                    ' InitAmount.
                                    objFinFee.Obj_Fee.InitAmount = dMyTotalFeeAmount

                                    ' A failed save ends the call. Fees already saved for earlier
                                    ' orders or fee types stay.
                                    If objFinFee.SaveToDBNew = False Then
                                        Me.ErrorMessage = "费用分摊保存失败"
                                        Return False
                                    End If

                                Next
                            End If
                        End If

                    Next
                Else
                    Me.ErrorMessage = "费用分摊失败，未找到对应的费用模板！"
                    Return False
                End If
            End If
        Else
            Me.ErrorMessage = "费用分摊失败，运单下无货物明细！不可分摊费用信息"
            Return False
        End If

        Return True
    End Function
    ''' <summary>
    ''' 营运费用确认操作，将相应的费用信息状态从待确认更改为已确认
    ''' </summary>
    Public Function CarBillChangeConfirmFlag(ByVal lMyTrkCarBillID As Integer, ByVal strMyFeeTypeName As String, ByVal strMyFeeObjName As String, ByVal lMyChangeConfirmFlag As Integer) As Boolean
        ' Confirms, unconfirms or deletes the fees of one fee type and one fee object on a
        ' waybill, together with the matching fees on the waybill's own order. Names are resolved
        ' to numbers first. Flag 3 deletes; any other flag is passed to FinFee.ChangeConfirmFlag.
        ' ErrorMessage starts with an action prefix that failures append to, so it stays set after
        ' success.
        If lMyChangeConfirmFlag = 0 Then
            Me.ErrorMessage = "费用确定 "
        ElseIf lMyChangeConfirmFlag = 3 Then
            Me.ErrorMessage = "费用删除 "
        Else
            Me.ErrorMessage = "费用取消确定 "
        End If
        If lMyTrkCarBillID <= 0 Then
            Me.ErrorMessage += "，请确定运单ID！"
            Return False
        End If
        Dim strSQL As String = ""
        Dim rs As DataTable = Nothing
        Dim objFinFee As New Fennoza.AWFinMain.FinFee()
        objFinFee.SetService(Me.G_objService)

        Dim strFeeType As String = ""
        Dim strFeeObj As String = ""
        ' Names are matched after CR+LF pairs are removed from the stored name and the input is
        ' trimmed. Only entries with ValidFlag 1 count, and the first match is used.
        strSQL = "Select ObjectNo From MTObject where ValidFlag=1 And replace(ObjectNameC,char(13)+char(10),'')='" & Replace(Me.G_objService.SB_MyTrim(strMyFeeObjName), "'", "''") & "'"
        rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If rs IsNot Nothing Then
            If rs.Rows.Count > 0 Then
                strFeeObj = Me.G_objService.SB_MyTrim(rs.Rows(0).Item("ObjectNo"))
            End If
        End If
        strSQL = "Select MTFeeType.FeeTypeNo From MTFeeType where ValidFlag=1  And replace(FeeTypeNameC,char(13)+char(10),'')='" & Replace(Me.G_objService.SB_MyTrim(strMyFeeTypeName), "'", "''") & "'"
        rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If rs IsNot Nothing Then
            If rs.Rows.Count > 0 Then
                strFeeType = Me.G_objService.SB_MyTrim(rs.Rows(0).Item("FeeTypeNo"))
            End If
        End If
        If strFeeObj.Length <= 0 Then
            Me.ErrorMessage += "未查询到费用对象信息，请联系系统管理员！"
            Return False
        End If
        If strFeeType.Length <= 0 Then
            Me.ErrorMessage += "未查询到费用名称信息，请联系系统管理员！"
            Return False
        End If
        ' Selects the fees on this waybill whose account has the resolved fee type and fee object.
        ' An empty result fails the call.
        strSQL = "Select"
        strSQL += vbCrLf + vbTab + "SvcAccount.AccountID,"
        strSQL += vbCrLf + vbTab + "SvcOrderFee.OrderFeeID,"
        strSQL += vbCrLf + vbTab + "SvcAccount.FeeObjectNo,"
        strSQL += vbCrLf + vbTab + "SvcAccount.FeeTypeNo,"
        strSQL += vbCrLf + vbTab + "SvcAccount.ConfirmFlag"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "SvcOrderFee inner join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID"
        strSQL += vbCrLf + "    And SvcOrderFee.TrkCarBillID=" & lMyTrkCarBillID
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeTypeNo='" & Replace(strFeeType, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeObjectNo='" & Replace(strFeeObj, "'", "''") & "'"

        rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If rs IsNot Nothing Then
            If rs.Rows.Count > 0 Then
                If lMyChangeConfirmFlag = 3 Then
                    Dim drRows() As DataRow
                    ' Deletion is refused if any matching fee is already confirmed (ConfirmFlag
                    ' 1), so either all matching fees can be deleted or none.
                    drRows = rs.Select(" ConfirmFlag=1")
                    If drRows.Length > 0 Then
                        Me.ErrorMessage += "费用信息已确认，无法删除！"
                        Return False
                    End If

                    For i As Integer = 0 To rs.Rows.Count - 1 Step 1

                        If Not objFinFee.Delete(Me.G_objService.SB_MyVal(rs.Rows(i).Item("OrderFeeID"))) Then
                            Me.ErrorMessage += objFinFee.ErrorMessage
                            Return False
                        End If
                    Next
                    Dim strSQLp = ""
                    Dim rsp As DataTable = Nothing
                    '需要删除订单费用
                    strSQLp = "Select"
                    strSQLp += vbCrLf + vbTab + "SvcOrderFee.OrderFeeID"
                    strSQLp += vbCrLf + "From "
                    strSQLp += vbCrLf + vbTab + "TrkCarBill Inner Join SvcOrderBill On TrkCarBill.OrderBillID=SvcOrderBill.OrderBillID"
                    strSQLp += vbCrLf + vbTab + "Inner Join SvcOrderFee On SvcOrderBill.OrderBillID=SvcOrderFee.OrderBillID"
                    strSQLp += vbCrLf + vbTab + "Inner Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID"
                    strSQLp += vbCrLf + "Where "
                    strSQLp += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
                    strSQLp += vbCrLf + vbTab + "And SvcAccount.FeeTypeNo='" & Replace(strFeeType, "'", "''") & "'"
                    strSQLp += vbCrLf + vbTab + "And SvcAccount.FeeObjectNo='" & Replace(strFeeObj, "'", "''") & "'"
                    rsp = Me.G_objService.DB_ExecSelectSQLTable(strSQLp, False)

                    If rsp IsNot Nothing Then
                        If rsp.Rows.Count > 0 Then
                            For i As Integer = 0 To rsp.Rows.Count - 1 Step 1
                                If Not objFinFee.Delete(Me.G_objService.SB_MyVal(rsp.Rows(i).Item("OrderFeeID"))) Then
                                    Me.ErrorMessage += objFinFee.ErrorMessage
                                    Return False
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Flag 1 needs at least one unconfirmed fee and fails when all are already
                    ' confirmed. Other flags skip this check.
                    If lMyChangeConfirmFlag = 1 Then
                        Dim drRows As DataRow() = rs.Select(" ConfirmFlag=0")
                        If drRows.Length = 0 Then
                            Me.ErrorMessage += "费用信息已确认。无法重复确认！"
                            Return False
                        End If
                    End If

                    ' Each waybill fee is changed first, then the matching order fees. A failure
                    ' part-way leaves the earlier rows already changed.
                    For i As Integer = 0 To rs.Rows.Count - 1 Step 1
                        If Not objFinFee.ChangeConfirmFlag(Me.G_objService.SB_MyVal(rs.Rows(i).Item("OrderFeeID")), lMyChangeConfirmFlag) Then
                            Me.ErrorMessage = Me.ErrorMessage & "ID " & Me.G_objService.SB_MyVal(rs.Rows(i).Item("AccountID")) & "," & Me.ErrorMessage & "失败！" & objFinFee.ErrorMessage
                            Return False
                        End If
                    Next
                    Dim strSQLp = ""
                    Dim rsp As DataTable = Nothing
                    '需要删除订单费用
                    strSQLp = "Select"
                    strSQLp += vbCrLf + vbTab + "SvcOrderFee.OrderFeeID,"
                    strSQLp += vbCrLf + vbTab + "SvcAccount.AccountID"
                    strSQLp += vbCrLf + "From "
                    strSQLp += vbCrLf + vbTab + "TrkCarBill Inner Join SvcOrderBill On TrkCarBill.OrderBillID=SvcOrderBill.OrderBillID"
                    strSQLp += vbCrLf + vbTab + "Inner Join SvcOrderFee On SvcOrderBill.OrderBillID=SvcOrderFee.OrderBillID"
                    strSQLp += vbCrLf + vbTab + "Inner Join SvcAccount on SvcOrderFee.AccountID=SvcAccount.AccountID"
                    strSQLp += vbCrLf + "Where "
                    strSQLp += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
                    strSQLp += vbCrLf + vbTab + "And SvcAccount.FeeTypeNo='" & Replace(strFeeType, "'", "''") & "'"
                    strSQLp += vbCrLf + vbTab + "And SvcAccount.FeeObjectNo='" & Replace(strFeeObj, "'", "''") & "'"
                    rsp = Me.G_objService.DB_ExecSelectSQLTable(strSQLp, False)

                    If rsp IsNot Nothing Then
                        If rsp.Rows.Count > 0 Then
                            For i As Integer = 0 To rsp.Rows.Count - 1 Step 1
                                If Not objFinFee.ChangeConfirmFlag(Me.G_objService.SB_MyVal(rsp.Rows(i).Item("OrderFeeID")), lMyChangeConfirmFlag) Then
                                    Me.ErrorMessage = Me.ErrorMessage & "ID " & Me.G_objService.SB_MyVal(rsp.Rows(i).Item("AccountID")) & "," & Me.ErrorMessage & "失败！" & objFinFee.ErrorMessage
                                    Return False
                                End If
                            Next
                        End If
                    End If
                End If
            Else
                Me.ErrorMessage += "未查询到费用信息！"
                Return False
            End If
        Else
            Me.ErrorMessage += "查询费用信息失败！"
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' 根据订单状态修改运单状态
    ''' </summary>
    ''' <param name="lMyTrkCarBillID"></param>
    Public Function UpdateCarBillStatus(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As Integer) As Boolean
        If lMyTrkCarBillID < 0 Then
            Me.ErrorMessage = "请指定运单号！"
            Return False
        End If
        If Me.LoadFromDB(lMyTrkCarBillID) = True Then
            If Me.CarBillType = 0 Then

            ElseIf Me.CarBillType = 1 Then

            End If
        End If
        Return True
    End Function


    ''' <summary>
    ''' Returns the SiteNameC of a site number, or an empty string when the number is empty or not
    ''' found.
    ''' </summary>
    Public Function SubSiteNamec(ByVal strMySiteNo As String) As String
        Dim strRet As String = ""

        Dim strSQL As String = ""
        Dim tbl As DataTable = Nothing

        If strMySiteNo.Length > 0 Then
            strSQL = "Select" + vbTab + "SiteNameC from MTSite where SiteNo='" & Replace(strMySiteNo, "'", "''") & "'"
            tbl = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If tbl IsNot Nothing Then
                If tbl.Rows.Count > 0 Then
                    strRet = Me.G_objService.SB_MyTrim(tbl.Rows(0).Item("SiteNameC"))
                End If
            End If
        End If


        Return strRet
    End Function
    ''' <summary>
    ''' 营运费用账单解锁
    ''' </summary>
    ''' <param name="lMyTrkCarBillID"></param>
    ''' <param name="lMyAccountID"></param>
    Public Function UnlockCarBillFee(ByVal lMyTrkCarBillID As Integer, ByVal lMyAccountID As Integer) As Boolean

        ' Unlocks a confirmed freight fee by resetting FinCloseFlag and ConfirmFlag to 0 and
        ' deleting the fee rows, first on the order side and then for the given account. The
        ' account is loaded to get its order, maker, fee object, unit price and fee type, which
        ' identify the matching rows. Returns False at the first failure.
        If lMyTrkCarBillID <= 0 Then
            Me.ErrorMessage = "运单ID异常，请刷新页面！"
            Return False
        End If
        If lMyAccountID <= 0 Then
            Me.ErrorMessage = "账单ID异常，请刷新页面！"
            Return False
        End If
        Dim objFinFee As New Fennoza.AWFinMain.FinFee()
        objFinFee.SetService(Me.G_objService)
        Dim objAcc As New Fennoza.AWFinMain.SvcAccount()
        objAcc.SetService(Me.G_objService)
        If objAcc.LoadFromDB(lMyAccountID) = False Then
            Me.ErrorMessage = "未查询到账单信息！"
            Return False
        End If
        Dim strSQL As String = ""
        Dim rs As DataTable = Nothing

        ' If the account's order holds more than one fee with the same maker, fee object, unit
        ' price and fee type, the call stops as a duplicate. Zero or one match proceeds.
        strSQL = ""
        strSQL += vbCrLf + "Select "
        strSQL += vbCrLf + vbTab + "SvcOrderFee.OrderFeeID"
        strSQL += vbCrLf + vbTab + ",SvcAccount.AccountID"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "SvcOrderFee Inner Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID"
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + vbTab + "SvcOrderFee.OrderBillID=" & objAcc.OrderBillID
        strSQL += vbCrLf + vbTab + "And SvcAccount.MakingPersonNo='" & Replace(objAcc.MakingPersonNo, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeObjectNo='" & Replace(objAcc.FeeObjectNo, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And SvcAccount.UnitPrice=" & objAcc.UnitPrice
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeTypeNo='" & Replace(objAcc.FeeTypeNo, "'", "''") & "'"

        Try
            rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If rs.Rows.Count > 1 Then
                Me.ErrorMessage = "账单存在重复数据，请联系管理员！"
                Return False
            End If
        Catch ex As Exception
            Me.ErrorMessage = "查询重复账单异常！" + ex.Message
            Return False
        End Try

        ' Matches waybill fees whose ConfirmPersonNo equals the account's MakingPersonNo and whose
        ' fee object, unit price and fee type are the same.
        strSQL = ""
        strSQL += vbCrLf + "Select "
        strSQL += vbCrLf + vbTab + "SvcOrderFee.OrderFeeID"
        strSQL += vbCrLf + vbTab + ",SvcAccount.AccountID"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "SvcOrderFee Inner Join SvcAccount On SvcOrderFee.AccountID=SvcAccount.AccountID"
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + vbTab + "SvcOrderFee.TrkCarBillID=" & lMyTrkCarBillID
        strSQL += vbCrLf + vbTab + "And SvcAccount.ConfirmPersonNo='" & Replace(objAcc.MakingPersonNo, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeObjectNo='" & Replace(objAcc.FeeObjectNo, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And SvcAccount.UnitPrice=" & objAcc.UnitPrice
        strSQL += vbCrLf + vbTab + "And SvcAccount.FeeTypeNo='" & Replace(objAcc.FeeTypeNo, "'", "''") & "'"
        Try
            rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If Not rs Is Nothing Then
                If rs.Rows.Count > 0 Then
                    For i As Integer = 0 To rs.Rows.Count - 1 Step 1
                        ' Each match is unlocked and then its fee row is deleted through
                        ' FinFee.Delete. The unlock happens first and stays in place if the delete
                        ' fails.
                        If Not Me.G_objService.DB_ExecUpdateSQL("Update SvcAccount set FinCloseFlag=0,ConfirmFlag=0 Where AccountID=" & Me.G_objService.SB_MyVal(rs.Rows(i).Item("AccountID")), False) Then
                            Me.ErrorMessage = "订单账单解锁失败！"
                            Return False
                        End If

                        If Not objFinFee.Delete(Me.G_objService.SB_MyVal(rs.Rows(i).Item("OrderFeeID"))) Then
                            Me.ErrorMessage = "订单操作，" + objFinFee.ErrorMessage
                            Return False
                        End If
                    Next
                    Try
                        ' The given account is then unlocked, and the first fee row pointing at it
                        ' is deleted. An account with no fee row is left as it is.
                        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where AccountID=" & lMyAccountID
                        rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
                        If rs.Rows.Count > 0 Then
                            If Not Me.G_objService.DB_ExecUpdateSQL("Update SvcAccount set FinCloseFlag=0,ConfirmFlag=0 Where AccountID=" & lMyAccountID, False) Then
                                Me.ErrorMessage = "运单账单解锁失败！"
                                Return False
                            End If

                            If Not objFinFee.Delete(Me.G_objService.SB_MyVal(rs.Rows(0).Item("OrderFeeID"))) Then
                                Me.ErrorMessage = "运单操作，" + objFinFee.ErrorMessage
                                Return False
                            End If
                        End If
                    Catch ex As Exception
                        Me.ErrorMessage = "运单费用操作异常！" + ex.Message
                        Return False
                    End Try
                Else
                    ' With no matching waybill fees, the given account is still unlocked and its
                    ' fee deleted, but the call then returns False with a not-found message.
                    Try
                        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where AccountID=" & lMyAccountID
                        rs = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
                        If rs.Rows.Count > 0 Then
                            If Not Me.G_objService.DB_ExecUpdateSQL("Update SvcAccount set FinCloseFlag=0,ConfirmFlag=0 Where AccountID=" & lMyAccountID, False) Then
                                Me.ErrorMessage = "运单账单解锁失败！"
                                Return False
                            End If

                            If Not objFinFee.Delete(Me.G_objService.SB_MyVal(rs.Rows(0).Item("OrderFeeID"))) Then
                                Me.ErrorMessage = "运单操作，" + objFinFee.ErrorMessage
                                Return False
                            End If
                        End If
                    Catch ex As Exception
                        Me.ErrorMessage = "运单费用操作异常！" + ex.Message
                        Return False
                    End Try

                    Me.ErrorMessage = "未查询到订单账单信息！"
                    Return False
                End If
            Else
                Me.ErrorMessage = "查询订单账单信息失败！"
                Return False
            End If
        Catch ex As Exception
            Me.ErrorMessage = "订单费用操作异常！" + ex.Message
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Moves a signed waybill to status 215 through TrkCarBill_Status.MakeCarStowage. With lMyType
    ''' 0 it first requires payable records (getCarbillChangeNew); other types skip that check. The
    ''' loaded status must be 200.
    ''' </summary>
    Public Function SubCarBillClose(ByVal lTrkCarBillID As Integer, ByVal lMyType As Integer) As Boolean
        ' 判断运单是否提交财务确认    
        If lMyType = 0 Then
            If getCarbillChangeNew(lTrkCarBillID) = False Then
                Return False
            End If
        End If

        If Me.LoadFromDB(lTrkCarBillID) Then


            ' A stored status of 220 is rewritten to 215 in the table before the status check
            ' below.
            If Me.CarBillStatus = 220 Then
                Dim strSql As String
                strSql = "update TrkCarBill set CarBillStatus=215 where TrkCarBillID=" & lTrkCarBillID
                If Not Me.G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    Me.ErrorMessage = "运输完成失败！"
                    Return False
                End If
            End If

            ' Only a loaded status of exactly 200 continues; any other value returns False.
            If Not Me.CarBillStatus = 200 Then
                Me.ErrorMessage = "当前状态不为签收，不能修改为已完成"
                Return False
            End If


        Else
            Me.ErrorMessage = "KeyID错误,请选择正确的数据！"
            Return False
        End If

        Dim objBill As New TrkCarBill_Status()
        objBill.SetService(Me.G_objService)

        If Not objBill.MakeCarStowage(lTrkCarBillID, 215) Then
            Me.ErrorMessage = objBill.ErrorMessage
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns False when the ID is below 1 or when the waybill's order has no SvcAccount rows.
    ''' Returns True otherwise, including when the query returns Nothing.
    ''' </summary>
    Public Function getCarbillChangeNew(ByVal lMyTrkCarBillID As Integer) As Boolean
        If lMyTrkCarBillID < 1 Then
            Me.ErrorMessage = "TrkCarBill错误！"
            Return False
        End If

        Dim strSQL As String = ""
        Dim tblT As DataTable = Nothing

        strSQL = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + vbTab + "TrkCarBill.TrkCarBillID"
        strSQL += vbCrLf + vbTab + ",SvcAccount.AccountID"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "TrkCarBill Inner join SvcAccount On TrkCarBill.OrderBillID=SvcAccount.OrderBillID"
        strSQL += vbCrLf + "Where TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
        tblT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If tblT IsNot Nothing Then
            If tblT.Rows.Count <= 0 Then
                Me.ErrorMessage = "当前运单应付未存在费用记录，是否要继续完成操作？！"
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Rebuilds CarBillNote from the orders on the waybill. For each order with a pickup or
    ''' delivery note, it forms a line with the order code and those notes, then writes the note
    ''' back. Returns the update result, or True when the waybill has no orders.
    ''' </summary>
    Public Function MakeCarBillNote(ByVal lMyTrkCarBillID As Integer)
        Dim strSQL As String = ""
        Dim tblT As DataTable = Nothing

        Dim strCarBillNote As String = "", strStockNote As String = "", strMBLNote As String = ""

        strSQL = ""
        strSQL += vbCrLf + "Select"
        strSQL += vbCrLf + vbTab + "SvcOrderBill.OrderBillID"
        strSQL += vbCrLf + vbTab + ",SvcOrderBill.OrderBillCode"
        strSQL += vbCrLf + vbTab + ",SvcOrderStock.StockNote"
        strSQL += vbCrLf + vbTab + ",SvcOrderBill.MBLNote"
        strSQL += vbCrLf + vbTab + ",TrkCarBill.CarBillNote"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "TrkTransBill Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
        ' Because these are inner joins, only orders with an SvcOrderStock row appear.
        strSQL += vbCrLf + vbTab + "Inner join SvcOrderStock On SvcOrderBill.OrderStockID = SvcOrderStock.OrderStockID"
        strSQL += vbCrLf + vbTab + "Inner join TrkCarBill On TrkTransBill.TrkCarBillID = TrkCarBill.TrkCarBillID"
        strSQL += vbCrLf + "Where"
        strSQL += vbCrLf + "    TrkTransBill.TrkCarBillID= " & lMyTrkCarBillID
        tblT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If tblT.Rows.Count > 0 Then
            For i As Integer = 0 To tblT.Rows.Count - 1 Step 1

                strStockNote = tblT.Rows(i).Item("StockNote")
                strMBLNote = tblT.Rows(i).Item("MBLNote")

                ' Labels are added only to non-empty notes. An order whose two notes are both
                ' empty adds no line.
                If strStockNote.Length > 0 Then strStockNote = " 提货要求:" & strStockNote
                If strMBLNote.Length > 0 Then strMBLNote = " 送货货要求:" & strMBLNote

                If strStockNote.Length > 0 Or strMBLNote.Length > 0 Then
                    ' When a note already exists, the line is appended after a CR+LF and "/";
                    ' otherwise the line starts the note.
                    If strCarBillNote.Length > 0 Then
                        strCarBillNote = strCarBillNote & vbCrLf & "/委托单号为：" & Me.G_objService.SB_MyTrim(tblT.Rows(i).Item("OrderBillCode")) & strStockNote & strMBLNote
                    Else
                        strCarBillNote = "委托单号为：" & Me.G_objService.SB_MyTrim(tblT.Rows(i).Item("OrderBillCode")) & strStockNote & strMBLNote
                    End If
                End If

            Next

            Return Me.G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillNote='" & Replace(strCarBillNote, "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID, False)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Loads goods identified by a sub-order code and a material barcode onto a waybill, then sets
    ''' the waybill's route and fee group from that order through MakeCarBillLiner. Weight must be
    ''' positive; quantity and volume may be -1 so they are derived. Any exception becomes
    ''' ErrorMessage and a False return.
    ''' </summary>
    Public Function MakeStowageCargoItem(ByVal lMyTrkCarBillID As Integer, ByVal strSubOrderBillCode As String, ByVal strMaterialBarCode As String, ByVal dQty As Double, ByVal dWT As Double, ByVal dVol As Double) As Boolean
        If lMyTrkCarBillID < 1 Then
            Me.ErrorMessage = "TrkCarBillID不能为空！"
            Return False
        End If

        If dWT <= 0 Then
            Me.ErrorMessage = "运输重量不能为空！"
            Return False
        End If


        Dim strSQL As String = ""
        Dim tabTemp As DataTable = Nothing

        strSQL = ""
        strSQL += vbCrLf + "Select "
        strSQL += vbCrLf + vbTab + "TrkStockItem.TrkStockItemID"
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "SvcOrderBill  "
        strSQL += vbCrLf + vbTab + "Inner Join TrkCargoItem On SvcOrderBill.OrderBillID = TrkCargoItem.OrderBillID"
        strSQL += vbCrLf + vbTab + "Inner Join MTMaterial On TrkCargoItem.TrkCargoNo = MTMaterial.MaterialNo"
        strSQL += vbCrLf + vbTab + "Inner Join TrkStockItem On TrkCargoItem.TrkCargoItemID = TrkStockItem.TrkCargoItemID"
        strSQL += vbCrLf + vbTab + "Inner Join TrkStock On TrkStockItem.TrkStockID = TrkStock.TrkStockID"
        ' Only stock at sites of type 0 or 10 is searched. The barcode is matched through
        ' MTMaterial, whose MaterialNo equals the cargo's TrkCargoNo.
        strSQL += vbCrLf + vbTab + "And TrkStock.StockSiteType in (0,10)"
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + vbTab + "SubOrderBillCode='" & Replace(strSubOrderBillCode, "'", "''") & "'"
        strSQL += vbCrLf + vbTab + "And MTMaterial.MaterialBarCode='" & Replace(strMaterialBarCode, "'", "''") & "'"
        strSQL += vbCrLf + ""

        Try
            tabTemp = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If tabTemp.Rows.Count <= 0 Then
                Me.ErrorMessage = "查询数据失败。"
                Return False
            End If


            ' The first matching stock item is used, and the next site is passed empty.
            If Not MakeStowageStockItem(lMyTrkCarBillID, Me.G_objService.SB_MyVal(tabTemp.Rows(0).Item("TrkStockItemID")), "", dQty, dWT, dVol) Then
                Me.ErrorMessage = "出库失败！" + Me.ErrorMessage
                Return False
            End If

            ' Runs only after loading succeeds, and its outcome does not change the return value.
            MakeCarBillLiner(lMyTrkCarBillID, strSubOrderBillCode)

        Catch ex As Exception
            Me.ErrorMessage = "数据操作异常！" + ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Copies the waybill's vehicle number, DriverNo and driver mobile into the warehouse outbound
    ''' plan whose OutPreMainFlowNo equals the waybill's CarBillCode. DriverNo goes into the
    ''' driver-name column. Fails when the waybill cannot be loaded, no plan matches, or the update
    ''' fails.
    ''' </summary>
    Public Function MakeWMSCarCode(ByVal lMyTrkCarBillID As Integer) As Boolean
        If LoadFromDB(lMyTrkCarBillID) Then


            Dim strSQL As String = ""
            Dim tabT As DataTable = Nothing

            strSQL = ""
            strSQL += vbCrLf + "Select "
            strSQL += vbCrLf + vbTab + "OutPreMainID"
            strSQL += vbCrLf + vbTab + ",OutPreMainCarNum"
            strSQL += vbCrLf + vbTab + ",OutPreMainDriverName"
            strSQL += vbCrLf + vbTab + ",OutPreMainDriverTel "
            strSQL += vbCrLf + "From "
            strSQL += vbCrLf + vbTab + "WMSOutPreMain "
            strSQL += vbCrLf + "Where "
            ' The selected columns are not read; the query only proves that a plan exists. Every
            ' plan with this flow number is updated.
            strSQL += vbCrLf + vbTab + "OutPreMainFlowNo='" & Replace(Me.CarBillCode, "'", "''") & "'"

            tabT = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If tabT.Rows.Count > 0 Then
                strSQL = ""
                strSQL += vbCrLf + "Update "
                strSQL += vbCrLf + vbTab + "WMSOutPreMain "
                strSQL += vbCrLf + "Set "
                strSQL += vbCrLf + vbTab + "OutPreMainCarNum='" & Replace(Me.CarCode, "'", "''") & "'"
                strSQL += vbCrLf + vbTab + ",OutPreMainDriverName='" & Replace(Me.DriverNo, "'", "''") & "'"
                strSQL += vbCrLf + vbTab + ",OutPreMainDriverTel='" & Replace(Me.DriverMobile, "'", "''") & "' "
                strSQL += vbCrLf + "Where OutPreMainFlowNo='" & Replace(Me.CarBillCode, "'", "''") & "'"

                If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    Return True
                Else
                    Me.ErrorMessage = "推送失败！"
                    Return False
                End If
            Else
                Me.ErrorMessage = "为查询到出库计划！"
                Return False
            End If
        Else
            Me.ErrorMessage = "数据加载失败！"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Sets the waybill's route (CarBillLinerNo) and fee group (OPNote) from a sub-order. The route
    ''' is Notifier2 on the order's shipper record. The fee group is the first MTFeeGroup with
    ''' CreditDebitType 0 and FeeGroupType 3 for the waybill's carrier and that route.
    ''' ShareCarBillFee later reads OPNote as the fee group.
    ''' </summary>
    Public Sub MakeCarBillLiner(ByVal lMyTrkCarBillID As Integer, ByVal strSubOrderBillCode As String)
        '根据物料分拨码，通过配置的物料分拨计划，获取对应的目的站点,查询对应的运输路线
        Dim strSQL As String = ""
        Dim tbl As DataTable = Nothing
        Dim strTrace As String = ""
        ' The waybill is loaded into this object because TruckCarrierNo is needed for the
        ' fee-group lookup.
        If Not Me.LoadFromDB(lMyTrkCarBillID) Then
            Exit Sub
        End If

        Dim strMyLinerNo As String = ""
        Dim strOPNote As String = ""
        strSQL = ""
        strSQL += vbCrLf + "Select "
        strSQL += vbCrLf + vbTab + "Notifier2 "
        strSQL += vbCrLf + "From "
        strSQL += vbCrLf + vbTab + "SvcOrderBill Inner Join SvcOrderShipper On SvcOrderBill.OrderShipperID = SvcOrderShipper.OrderShipperID"
        strSQL += vbCrLf + "Where "
        strSQL += vbCrLf + vbTab + "SubOrderBillCode='" & Replace(strSubOrderBillCode, "'", "''") & "'"
        tbl = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
        ' A sub-order with no shipper row leaves both route and fee group empty and records the
        ' reason as a trace below.
        If tbl.Rows.Count <= 0 Then
            strTrace = "未找到订单的运输线路信息"
        Else
            strMyLinerNo = Me.G_objService.SB_MyTrim(tbl.Rows(0).Item("Notifier2"))

            strSQL = ""
            strSQL += vbCrLf + "Select"
            strSQL += vbCrLf + "    Top 1 FeeGroupNo "
            strSQL += vbCrLf + "From "
            strSQL += vbCrLf + vbTab + "MTFeeGroup "
            strSQL += vbCrLf + "where "
            strSQL += vbCrLf + "    CreditDebitType=0 and FeeGroupType=3 And "
            strSQL += vbCrLf + vbTab + "CustomerNo='" & Replace(Me.TruckCarrierNo, "'", "''") & "'"
            strSQL += vbCrLf + vbTab + "And LinerNo='" & Replace(strMyLinerNo, "'", "''") & "'"
            tbl = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' With a route but no fee group, the route is kept, OPNote stays empty, and the reason
            ' is traced below.
            If tbl.Rows.Count <= 0 Then
                strTrace = "未找运输线路下的费用模板信息！"
            Else
                strOPNote = Me.G_objService.SB_MyTrim(tbl.Rows(0).Item("FeeGroupNo"))

                ' When the update succeeds the method ends here, without a trace.
                If Me.G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillLinerNo='" & Replace(strMyLinerNo, "'", "''") & "',OPNote='" & Replace(strOPNote, "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID, False) = True Then
                    Exit Sub
                End If

                ' strTrace is still empty in this branch, so a failed update also ends without a
                ' trace.
                If Not strTrace.Length > 0 Then Exit Sub
            End If
        End If

        ' The reason text goes into TraceAddress, and both the order and waybill statuses on the
        ' trace are set to 0.
        Dim objTrkTrace As New TrkTrace
        objTrkTrace.SetService(Me.G_objService)
        objTrkTrace.ClearData(False)
        objTrkTrace.TrkCarBillID = lMyTrkCarBillID
        objTrkTrace.TraceAddress = strTrace
        objTrkTrace.MakingDate = Now
        objTrkTrace.ShowDate = Now
        objTrkTrace.CurrOBLStatus = 0
        objTrkTrace.CurrCBLStatus = 0
        objTrkTrace.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
        objTrkTrace.SaveToDB()


        ' Writes the route and fee group found so far even when they are incomplete; values not
        ' found are written as empty strings.
        Me.G_objService.DB_ExecUpdateSQL("Update TrkCarBill Set CarBillLinerNo='" & Replace(strMyLinerNo, "'", "''") & "',OPNote='" & Replace(strOPNote, "'", "''") & "' Where TrkCarBillID=" & lMyTrkCarBillID, False)
    End Sub
    ''' <summary>
    ''' 运单状态对应的运单节点：装车(30)记第3节点，发车(50)记第4、5节点；其它状态不记节点。
    ''' </summary>
    Private Sub UpdateNode(ByVal lMyTrkCarBillID As Integer, ByVal lMyStatus As Integer)
        Dim objNode As New SvcOrderNode
        objNode.SetService(Me.G_objService)
        Select Case lMyStatus
            Case 30
                objNode.MakeEachSave(-1, lMyTrkCarBillID, 3, Now)
            Case 50
                objNode.MakeEachSave(-1, lMyTrkCarBillID, 4, Now)
                objNode.MakeEachSave(-1, lMyTrkCarBillID, 5, Now)
        End Select
    End Sub

End Class
