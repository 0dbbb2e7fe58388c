' Extends the base stock item so that it checks new rows, rebuilds its in, out, damaged and
' loose-piece totals from TrkStockDetail, and records loading data. MakeTotal sums the detail rows
' in SQL and then passes the recalculation on to the owning TrkStock and TrkCargoItem. Both
' MakeUpCargoItem overloads load the stock item and its cargo item, write damaged and loose-piece
' figures onto a detail row, and stamp the stock header with the railway arrival number. Saving
' that detail row triggers TrkStockDetail's recalculations, which call back into MakeTotal. The
' overload taking ArriveDate derives weights from the cargo item's per-piece weight and also sets
' the order's arrival date.
Imports Fennoza.CalvoBex.SysConst
Imports ADODB
Imports System.Timers


Public Class TrkStockItem
    Inherits AWTruckBase.TrkStockItem
    ''' <summary>
    ''' New rows must name both a stock header and a cargo item; rows in any other state skip these
    ''' checks and are saved by the base class as they are.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        If ObjStatus = SysObjStatusConstants.objStatusAddOK Then
            If TrkStockID < 1 Then
                ErrorMessage = "TrkStockID不能为空!"
                Return False
            End If
            If TrkCargoItemID < 1 Then
                ErrorMessage = "TrkCargoItemID不能为空!"
                Return False
            End If
        End If
        If MyBase.SaveToDB() Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilds one stock item's stored totals from its detail rows, then passes the recalculation
    ''' to its header and cargo item; an ID below 1 is ignored silently.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkStockItemID As Integer)
        Dim oTrkStockItem As TrkStockItem
        Dim strSQL As String
        Dim oTrkStock As TrkStock
        Dim oTrkCargoItem As TrkCargoItem
        If lMyTrkStockItemID < 1 Then
            Exit Sub
        End If

        oTrkStockItem = New TrkStockItem
        oTrkStockItem.SetService(G_objService)

        strSQL = ""
        ' The item is loaded into a separate instance because its StockItemStkType filters the
        ' detail rows and its parent keys drive the later recalculations; if the load fails,
        ' nothing is updated.
        If oTrkStockItem.LoadFromDB(lMyTrkStockItemID) Then
            strSQL = "Update TrkStockItem Set "
            ' Each column is a correlated subquery over this item's detail rows of the same stock
            ' type, with StockDtlInOutType 0 counted as inbound and 1 as outbound. ISNULL turns an
            ' empty set into 0, so an item with no details is reset to zero, not NULL.
            strSQL = strSQL & vbCrLf & "StockItemInQty=(Select ISNULL(SUM(StockDtlQty),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemInWT=(Select ISNULL(SUM(StockDtlWT),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemInVol=(Select ISNULL(SUM(StockDtlVol),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemOutQty=(Select ISNULL(SUM(StockDtlQty),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemOutWT=(Select ISNULL(SUM(StockDtlWT),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemOutVol=(Select ISNULL(SUM(StockDtlVol),0) From TrkStockDetail Where StockDtlInOutType=1 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            ' The damaged and loose-piece totals, from here to the last column, sum inbound rows
            ' only; outbound rows never count toward them.
            strSQL = strSQL & vbCrLf & "StockItemBadInQty=(Select ISNULL(SUM(StockDtlBadQty),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemBadInQWT=(Select ISNULL(SUM(StockDtlBadWT),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemBadInVol=(Select ISNULL(SUM(StockDtlBadVol),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            ' The source column is spelled StickDtlSmallQty, the same as the TrkStockDetail
            ' property of that name.
            strSQL = strSQL & vbCrLf & "StockItemSmallQty=(Select ISNULL(SUM(StickDtlSmallQty),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            strSQL = strSQL & vbCrLf & "StockItemSmallWT=(Select ISNULL(SUM(StockDtlSmallWT),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & "),"
            ' The last assignment has no trailing comma because the WHERE clause follows it.
            strSQL = strSQL & vbCrLf & "StockItemSmallVol=(Select ISNULL(SUM(StockDtlSmallVol),0) From TrkStockDetail Where StockDtlInOutType=0 And StockDtlType=" & oTrkStockItem.StockItemStkType & " And TrkStockDetail.TrkStockItemID=" & lMyTrkStockItemID & ")"
            strSQL = strSQL & vbCrLf & " Where TrkStockItemID=" & lMyTrkStockItemID & ""
            ' All twelve columns are replaced in one statement, and the recalculations below run
            ' whatever this call returns.
            G_objService.DB_ExecUpdateSQL(strSQL)
            ' The header and the cargo item are recalculated only when the item holds the matching
            ' key; the tests > 0 and >= 1 are equivalent for integers.
            If oTrkStockItem.TrkStockID > 0 Then
                oTrkStock = New TrkStock
                oTrkStock.SetService(G_objService)
                oTrkStock.MakeTotal(oTrkStockItem.TrkStockID)
            End If
            If oTrkStockItem.TrkCargoItemID >= 1 Then
                oTrkCargoItem = New TrkCargoItem
                oTrkCargoItem.SetService(G_objService)
                oTrkCargoItem.MakeTotal(oTrkStockItem.TrkCargoItemID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records damaged and loose-piece figures for a stock item, using the item's stock quantity,
    ''' weight and volume as the base. Returns the final batch update's result; every earlier
    ''' failure sets ErrorMessage and returns False.
    ''' </summary>
    Public Function MakeUpCargoItem(ByVal lMyTrkStockItemID As Integer, ByRef lMyItemStkQty As Decimal, ByVal lMyItemStkWT As Decimal, ByVal lMyItemStkVol As Decimal, ByVal lMyCargoItemSmallQty As Decimal, ByVal lMyCargoItemBadQty As Decimal, ByVal lMyCargoItemBadWT As Decimal, ByVal lMyCargoItemBadVol As Decimal)
        Dim oTrkStockItem As TrkStockItem
        Dim oTrkStockDetail As TrkStockDetail
        Dim oTrkCargoItem As TrkCargoItem

        Dim lMyTrkCargoItemID As Integer
        Dim OK As Boolean
        Dim strSQL As String
        Dim oData As DataTable
        Dim dMySmallWT As Decimal
        Dim dMySmallVol As Decimal
        Dim dMyPerSmall As Decimal

        If lMyTrkStockItemID <= 0 Then
            ErrorMessage = "lMyTrkStockItemID不能为空!"
            Return False
        End If

        ' Loose plus damaged pieces may not exceed the stock quantity; for example, a stock of 10
        ' with 3 loose and 8 damaged gives 11 > 10 and is rejected.
        If lMyItemStkQty < lMyCargoItemSmallQty + lMyCargoItemBadQty Then
            ErrorMessage = "可配载件数不足！"
            Return False
        End If
        '改为 入库单可配载
        oTrkStockItem = New TrkStockItem
        oTrkStockItem.SetService(G_objService)
        oTrkStockDetail = New TrkStockDetail
        oTrkStockDetail.SetService(G_objService)
        oTrkCargoItem = New TrkCargoItem
        oTrkCargoItem.SetService(G_objService)

        ' Loose weight and volume stay 0 when no loose pieces are given.
        dMySmallWT = 0.0
        dMySmallVol = 0.0
        '如果有可配载数量 就配载最后的数据  需要把配载数据的 零股的件数 吨数 体积 算出来 并且回写订单明细
        If lMyCargoItemSmallQty > 0 Then
            dMyPerSmall = 0.0  '每小件的数量
            ' Loose weight and volume are shares of the item totals: 2 loose pieces of a stock of
            ' 10 give 0.2, so a weight of 5 yields 1 and a volume of 3 yields 0.6.
            dMyPerSmall = lMyCargoItemSmallQty / lMyItemStkQty
            dMySmallWT = lMyItemStkWT * dMyPerSmall
            dMySmallVol = lMyItemStkVol * dMyPerSmall

        End If
        lMyTrkCargoItemID = 0
        strSQL = ""
        oData = Nothing
        ' The stock item's TrkCargoItemID locates the cargo item, whose RailwayID is later used
        ' for the arrival lookup.
        If oTrkStockItem.LoadFromDB(lMyTrkStockItemID) Then
            lMyTrkCargoItemID = oTrkStockItem.TrkCargoItemID
            If oTrkCargoItem.LoadFromDB(lMyTrkCargoItemID) Then

                ' Only the first returned detail row is updated; the query has no ORDER BY, so
                ' when there are several rows, the database decides which comes first.
                strSQL = "Select TrkStockDetail.TrkStockDetailID from TrkStockDetail Where TrkStockItemID=" & lMyTrkStockItemID
                oData = G_objService.DB_ExecSelectSQLTable(strSQL)
                If oData.Rows.Count > 0 Then
                    If oTrkStockDetail.LoadFromDB(G_objService.SB_MyVal(oData.Rows(0).Item("TrkStockDetailID"))) Then
                        ' Damaged figures are stored as the caller passed them, while loose weight
                        ' and volume come from the share computed above.
                        oTrkStockDetail.StockDtlBadQty = lMyCargoItemBadQty
                        oTrkStockDetail.StockDtlBadWT = lMyCargoItemBadWT
                        oTrkStockDetail.StockDtlBadVol = lMyCargoItemBadVol
                        oTrkStockDetail.StickDtlSmallQty = lMyCargoItemSmallQty
                        oTrkStockDetail.StockDtlSmallWT = dMySmallWT
                        oTrkStockDetail.StockDtlSmallVol = dMySmallVol
                        ' TrkStockDetail.SaveToDB recalculates the transport item and this stock
                        ' item, which in turn updates TrkStock and TrkCargoItem, before the header
                        ' is stamped.
                        If oTrkStockDetail.SaveToDB Then
                            '批量入库 更新承车清单 到站有卸方式
                            '\\更新TrkStock中的到站卸货方式
                            '\\更新TrkCargoItem中的卸货方式
                            strSQL = "Select ArriveNo from WMSRailway where RailwayID=" & oTrkCargoItem.RailwayID
                            oData = G_objService.DB_ExecSelectSQLTable(strSQL)
                            If oData.Rows.Count > 0 Then
                                ' Single quotes in ArriveNo are doubled so the value stays inside
                                ' its SQL string literal.
                                strSQL = "Update TrkStock Set StockSiteNo='" & G_objService.SB_MyTrim(oData.Rows(0).Item("ArriveNo") & "").Replace("'", "''") & "' Where TrkStockID=" & oTrkStockItem.TrkStockID
                                ' Both updates go in one batch joined by ';' and sent in a single
                                ' DB_ExecUpdateSQL call; the cargo item's arrival type is set to
                                ' 1.
                                strSQL = strSQL & vbCrLf & ";Update TrkCargoItem Set CargoItemWagonArriveType=1 Where TrkCargoItemID=" & lMyTrkCargoItemID
                                OK = G_objService.DB_ExecUpdateSQL(strSQL)
                                Return OK
                            Else
                                ErrorMessage = "未查询到WMSRailway 数据！"
                                Return False
                            End If
                        Else
                            ErrorMessage = "oTrkStockDetail保存失败！" & oTrkStockDetail.ErrorMessage
                            Return False
                        End If
                    Else
                        ErrorMessage = "oTrkStockDetail加载失败！" & oTrkStockDetail.ErrorMessage
                        Return False
                    End If
                Else
                    ErrorMessage = "未查询到TrkStockDetail 数据！"
                    Return False

                End If

            Else
                ErrorMessage = "oTrkCargoItem加载失败！" & oTrkCargoItem.ErrorMessage
                Return False
            End If
        Else
            ErrorMessage = "oTrkStockItem加载失败！" & oTrkStockItem.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Follows the same flow as the overload above, but loose weight comes from the cargo item's
    ''' per-piece weight. A damaged count can be inferred from a damaged weight, and the linked
    ''' order bill's ArriveDate is updated in the same batch.
    ''' </summary>
    Public Function MakeUpCargoItem(ByVal lMyTrkStockItemID As Integer, ByRef lMyItemStkQty As Decimal, ByVal lMyItemStkWT As Decimal, ByVal lMyItemStkVol As Decimal, ByVal lMyCargoItemSmallQty As Decimal, ByVal lMyCargoItemBadQty As Decimal, ByVal lMyCargoItemBadWT As Decimal, ByVal lMyCargoItemBadVol As Decimal, ByVal ArriveDate As DateTime)
        Dim oTrkStockItem As TrkStockItem
        Dim oTrkStockDetail As TrkStockDetail
        Dim oTrkCargoItem As TrkCargoItem

        Dim lMyTrkCargoItemID As Integer
        Dim OK As Boolean
        Dim strSQL As String
        Dim oData As DataTable
        Dim dMySmallWT As Decimal
        Dim dMySmallVol As Decimal
        Dim lmyCargoItemPerWT As Decimal    '根据货物规格，算出每箱的吨数

        If lMyTrkStockItemID <= 0 Then
            ErrorMessage = "lMyTrkStockItemID不能为空!"
            Return False
        End If

        If lMyItemStkQty < lMyCargoItemSmallQty + lMyCargoItemBadQty Then
            ErrorMessage = "可配载件数不足！"
            Return False
        End If
        '改为 入库单可配载
        oTrkStockItem = New TrkStockItem
        oTrkStockItem.SetService(G_objService)
        oTrkStockDetail = New TrkStockDetail
        oTrkStockDetail.SetService(G_objService)
        oTrkCargoItem = New TrkCargoItem
        oTrkCargoItem.SetService(G_objService)

        lMyTrkCargoItemID = 0
        strSQL = ""
        oData = Nothing
        If oTrkStockItem.LoadFromDB(lMyTrkStockItemID) Then
            lMyTrkCargoItemID = oTrkStockItem.TrkCargoItemID
            If oTrkCargoItem.LoadFromDB(lMyTrkCargoItemID) Then
                ' The cargo item must be loaded first because its per-piece weight drives every
                ' weight calculation below.
                lmyCargoItemPerWT = 0
                ' CargoItemPerWT is converted to a Decimal before it is used in the checks
                ' and calculations below.
                lmyCargoItemPerWT = Convert.ToDecimal(oTrkCargoItem.CargoItemPerWT)
                '以防除数等于0
                If lmyCargoItemPerWT <= 0 Then
                    ErrorMessage = "货物规格为0，请检查订单货物规格数据！"
                    Return False
                End If


                '如果有可配载数量 就配载最后的数据  需要把配载数据的 零股的件数 吨数 体积 算出来 并且回写订单明细
                dMySmallWT = 0.0  '每小件的吨数
                ' Loose volume is never computed in this overload and is always saved as 0.
                dMySmallVol = 0.0  '每小件的体积

                If lMyCargoItemSmallQty > 0 Then
                    ' The per-piece weight is scaled by 1/1000; for example, 4 loose pieces at 250
                    ' give 4 × 250 / 1000 = 1.
                    dMySmallWT = lMyCargoItemSmallQty * lmyCargoItemPerWT / 1000
                End If

                ' A damaged count is inferred only when the caller gave a weight but no count; for
                ' example, 0.5 × 1000 / 250 = 2 pieces. The capacity check is then repeated with
                ' that count, and no rounding is applied, so the count can be fractional.
                If lMyCargoItemBadQty = 0 And lMyCargoItemBadWT > 0 Then
                    lMyCargoItemBadQty = (lMyCargoItemBadWT * 1000) / lmyCargoItemPerWT
                    If lMyItemStkQty < lMyCargoItemSmallQty + lMyCargoItemBadQty Then
                        ErrorMessage = "可配载件数不足！"
                        Return False
                    End If
                End If

                strSQL = "Select TrkStockDetail.TrkStockDetailID from TrkStockDetail Where TrkStockItemID=" & lMyTrkStockItemID
                oData = G_objService.DB_ExecSelectSQLTable(strSQL)
                If oData.Rows.Count > 0 Then
                    If oTrkStockDetail.LoadFromDB(G_objService.SB_MyVal(oData.Rows(0).Item("TrkStockDetailID"))) Then
                        oTrkStockDetail.StockDtlBadQty = lMyCargoItemBadQty
                        oTrkStockDetail.StockDtlBadWT = lMyCargoItemBadWT
                        oTrkStockDetail.StockDtlBadVol = lMyCargoItemBadVol
                        oTrkStockDetail.StickDtlSmallQty = lMyCargoItemSmallQty
                        oTrkStockDetail.StockDtlSmallWT = dMySmallWT
                        oTrkStockDetail.StockDtlSmallVol = dMySmallVol
                        If oTrkStockDetail.SaveToDB Then
                            '批量入库 更新承车清单 到站有卸方式
                            '\\更新TrkStock中的到站卸货方式
                            '\\更新TrkCargoItem中的卸货方式
                            strSQL = "Select ArriveNo from WMSRailway where RailwayID=" & oTrkCargoItem.RailwayID
                            oData = G_objService.DB_ExecSelectSQLTable(strSQL)
                            If oData.Rows.Count > 0 Then
                                strSQL = "Update TrkStock Set StockSiteNo='" & G_objService.SB_MyTrim(oData.Rows(0).Item("ArriveNo") & "").Replace("'", "''") & "' Where TrkStockID=" & oTrkStockItem.TrkStockID
                                strSQL = strSQL & vbCrLf & ";Update TrkCargoItem Set CargoItemWagonArriveType=1 Where TrkCargoItemID=" & lMyTrkCargoItemID
                                ' ArriveDate is formatted with the invariant culture so the SQL
                                ' text is the same on any machine; the subquery reaches every
                                ' order bill linked to this stock header.
                                strSQL = strSQL & vbCrLf & ";update SvcOrderBill set ArriveDate='" & ArriveDate.ToString("yyyy-MM-dd'T'HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' where OrderBillID in" & _
                                    "(select OrderBillID from TrkStock where TrkStock.TrkStockID=" & oTrkStockItem.TrkStockID & ")"
                                ' The Boolean result of the whole three-statement batch is
                                ' returned directly.
                                OK = G_objService.DB_ExecUpdateSQL(strSQL)
                                Return OK
                            Else
                                ErrorMessage = "未查询到WMSRailway 数据！"
                                Return False
                            End If
                        Else
                            ErrorMessage = "oTrkStockDetail保存失败！" & oTrkStockDetail.ErrorMessage
                            Return False
                        End If
                    Else
                        ErrorMessage = "oTrkStockDetail加载失败！" & oTrkStockDetail.ErrorMessage
                        Return False
                    End If
                Else

                    ErrorMessage = "未查询到TrkStockDetail 数据！"
                    Return False

                End If

            Else
                ErrorMessage = "oTrkCargoItem加载失败！" & oTrkCargoItem.ErrorMessage
                Return False
            End If
        Else
            ErrorMessage = "oTrkStockItem加载失败！" & oTrkStockItem.ErrorMessage
            Return False
        End If

    End Function
End Class
