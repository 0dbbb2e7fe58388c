' Extends the base transport-item class with save, delete, total and fee logic that keeps related
' records in step. Saving or deleting an item triggers recalculation of its cargo-item and
' transport-bill totals. MakeTotal rebuilds an item's quantity, weight and volume fields from its
' stock detail rows, split into inbound and outbound. MakeUnpacking shrinks the item's one inbound
' and one outbound detail by the same amounts. MakeOrderCarBillFee and MakeCarBillFee turn
' fee-template lines into finance fee records, one per item and template line. Every helper object
' is given the shared G_objService through SetService before use, and failures are reported
' through ErrorMessage.
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysSysFunc
Imports CalvoBex.SysBaseModellibs
Imports AWWMSMain

Public Class TrkTransItem
    Inherits AWTruckBase.TrkTransItem

#Region "Databases"
    '****************************************************************************
    '功能：保存到数据库
    '返回：布尔成功标志
    '备注：
    '历史：
    '**   2006-09-16 09:16:31 SysManual.SB_MakeSaveToDBFunc 生成 Edited
    '****************************************************************************
    Public Function SaveToDB() As Boolean

        ' Only a new object must carry a transport bill id. An item that already exists skips this
        ' check. For example, a new item with TrkTransBillID 0 is rejected before anything is
        ' written.
        If ObjStatus = SysObjStatusConstants.sysObjStatusNew Then
            If TrkTransBillID < 1 Then
                ErrorMessage = "TransBillID不能为空!"
                SaveToDB = False
                Exit Function
            End If
        End If

        ' The base class writes the row. Totals are recomputed only after that write succeeds.
        SaveToDB = MyBase.SaveToDB

        If SaveToDB = True Then

            ' Ids below 1 mean no link. The cargo item is re-totalled first and the transport bill
            ' second, so both see the saved row.
            If TrkCargoItemID >= 1 Then
                Dim myItem As New TrkCargoItem

                myItem.SetService(G_objService)
                myItem.MakeTotal(TrkCargoItemID)
            End If

            If TrkTransBillID >= 1 Then
                Dim myBill As New TrkTransBill

                myBill.SetService(G_objService)
                myBill.MakeTotal(TrkTransBillID)
            End If
            ' The result depends only on the base save. Nothing is checked from the total
            ' refreshes.
            Return True
        Else

            Return False
        End If

    End Function
    ''' <summary>
    ''' Deletes only while the car bill status is below 35; at 35 and above the goods count as
    ''' loaded. An item whose transport bill is on no car bill yet is deleted without that check.
    ''' </summary>
    Public Function SubJudge(ByVal lMyTrkTransItemID As Integer) As Boolean

        ' The inner joins yield no row when the item or its transport bill is missing, and then
        ' the status check is skipped. Only the first row's status is read. For example, status 34
        ' goes on to Delete, while 35 is refused.
        Dim dataTab As DataTable
        Dim strSQL As String = "select TrkCarBill.CarBillStatus " _
                               & " from TrkTransItem " _
                               & " inner join TrkTransBill on TrkTransBill.TrkTransBillID=TrkTransItem.TrkTransBillID" _
                               & " inner join TrkCarBill on TrkCarBill.TrkCarBillID=trktransbill.TrkCarBillID" _
                               & " where TrkTransItem.TrkTransItemID=" & lMyTrkTransItemID
        dataTab = G_objService.DB_ExecSelectSQLTable(strSQL, False)

        If dataTab.Rows.Count > 0 AndAlso G_objService.SB_MyVal(dataTab.Rows(0).Item("CarBillStatus")) >= 35 Then

            ErrorMessage = "已经装货完成，不可删除!"
            Return False
        End If
        ' Delete does its own checks beyond the status test here.
        Return Me.Delete(lMyTrkTransItemID)

    End Function
    Public Function Delete(ByVal lMyTrkTransItemID As Integer) As Boolean
        '****************************************************************************
        '功能：删除，不论状态
        '参数：lMyTrkTransItemID，需要删除的对象ID
        '返回：布尔成功标志
        '备注：
        '历史：
        '**   2006-08-10 14:55:31 SysManual.SB_MakeDelete 生成
        '****************************************************************************
        Dim strSQL As String = ""

        ''2015-01-07 增加发布入库取消
        strSQL = "Select"
        ' Finds the stock header behind this item's inbound detail (StockDtlInOutType 0) so that
        ' the stock-in can be cancelled before the item is removed.
        strSQL = strSQL + VbCrLf + "    TrkStock.TrkStockID"
        strSQL = strSQL + VbCrLf + "From"
        strSQL = strSQL + VbCrLf + "    TrkStockDetail Inner Join TrkStockItem On TrkStockDetail.TrkStockItemID=TrkStockItem.TrkStockItemID"
        strSQL = strSQL + VbCrLf + "    And TrkStockDetail.StockDtlInOutType=0"
        strSQL = strSQL + VbCrLf + "    Inner Join TrkStock On TrkStockItem.TrkStockID=TrkStock.TrkStockID"
        strSQL = strSQL + VbCrLf + "Where TrkTransItemID=" & lMyTrkTransItemID

        Dim OrderData As Recordset
        OrderData = New ADODB.Recordset
        OrderData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Only the first stock header found is cancelled. The cancel runs before LoadFromDB, so
        ' the item is read as the database holds it after that call.
        If Not OrderData.EOF Then
            Dim MyStock As TrkStock
            MyStock = New TrkStock
            MyStock.SetService(G_objService)
            MyStock.MakeStkInStockCancel(OrderData.Fields("TrkStockID").Value)
        End If


        ''2014-11-06 增加入库清除，及出库清除
        If LoadFromDB(lMyTrkTransItemID) = True Then
            ' Any arrived quantity above zero blocks the delete, even after the cancel above has
            ' run.
            If TransArriQty > 0 Then
                ErrorMessage = "已经站点卸货，请先取消入库!"
                Return False
            End If
            Dim mi_TransBillID As Integer
            ' The bill id is kept in a local while the item is loaded. It is needed after the item
            ' row is deleted, to re-total the bill and possibly remove it.
            mi_TransBillID = TrkTransBillID
            Dim MyDetail As New TrkStockDetail
            MyDetail.SetService(G_objService)
            ' Every stock detail of the item, inbound and outbound, is deleted one at a time. The
            ' first failure stops the loop and passes on that detail's message, and details
            ' deleted before it are not restored here.
            Dim strStkDtlSQL As String = "Select TrkStockDetailID From TrkStockDetail Where TrkTransItemID=" & lMyTrkTransItemID
            Dim dtStkDtlData As Recordset = G_objService.DB_ExecSelectSQL(strStkDtlSQL, False)
            Do While Not dtStkDtlData.EOF
                If MyDetail.Delete(dtStkDtlData.Fields("TrkStockDetailID").Value) = False Then
                    ErrorMessage = MyDetail.ErrorMessage
                    Return False
                End If

                dtStkDtlData.MoveNext()
            Loop

            ' The base class removes the item row itself. The bill follow-up runs only when that
            ' succeeds.
            If MyBase.Delete(lMyTrkTransItemID) Then
                If mi_TransBillID >= 1 Then
                    Dim myBill As New TrkTransBill

                    myBill.SetService(G_objService)
                    myBill.MakeTotal(mi_TransBillID)

                    ' The recordset variable is reused to see whether the bill still has items. If
                    ' it has none, the bill is deleted as well, and the result of that delete is
                    ' not checked.
                    dtStkDtlData = G_objService.DB_ExecSelectSQL("Select TrkTransItemID From TrkTransItem Where TrkTransBillID=" & mi_TransBillID, False)
                    If dtStkDtlData.EOF Then
                        myBill.Delete(mi_TransBillID)
                    End If
                End If
                Return True
            End If
        End If

        ' Reached when the item cannot be loaded or the base delete fails.
        Return False


    End Function
    ''' <summary>
    ''' Recalculates a stored item's totals from its stock detail rows, then saves it and re-totals
    ''' its transport bill. Ids below 1 are ignored without error.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkTransItemID As Integer)

        If lMyTrkTransItemID < 1 Then
            Exit Sub
        End If
        ' Works on a fresh instance, so the fields of the object this is called on are left as
        ' they were.
        Dim myItem As New TrkTransItem

        myItem.SetService(G_objService)

        Dim strSQL As String = ""
        If myItem.LoadFromDB(lMyTrkTransItemID) Then

            Dim lngTrkTransItemQty As Double = 0
            Dim lngTrkTransItemWT As Double = 0
            Dim lngTrkTransItemVol As Double = 0

            Dim lngStockDtlQty As Double = 0
            Dim lngStockDtlVol As Double = 0
            Dim lngStockDtlWT As Double = 0

            Dim lngStockDtlBadQty As Double = 0
            Dim lngStockDtlBadVol As Double = 0
            Dim lngStockDtlBadWT As Double = 0

            Dim lngStickDtlSmallQty As Double = 0
            Dim lngStockDtlSmallVol As Double = 0
            Dim lngStockDtlSmallWT As Double = 0

            ' The join with TrkStock keeps only details whose stock header exists. The ordering by
            ' direction has no effect on the sums.
            strSQL = "Select"
            strSQL = strSQL + VbCrLf + "    StockDtlQty,StockDtlWT,StockDtlVol"
            strSQL = strSQL + VbCrLf + "    ,StockDtlBadQty,StockDtlBadWT,StockDtlBadVol"
            strSQL = strSQL + VbCrLf + "    ,StickDtlSmallQty,StockDtlSmallWT,StockDtlSmallVol"
            strSQL = strSQL + VbCrLf + "    ,StockDtlInOutType"
            strSQL = strSQL + VbCrLf + "From"
            strSQL = strSQL + VbCrLf + "     TrkStockDetail,TrkStock"
            strSQL = strSQL + VbCrLf + "Where"
            strSQL = strSQL + VbCrLf + "    TrkStockDetail.TrkStockID=TrkStock.TrkStockID And"
            strSQL = strSQL + VbCrLf + "    TrkStockDetail.TrkTransItemID=" & lMyTrkTransItemID
            strSQL = strSQL + VbCrLf + "Order By "
            strSQL = strSQL + VbCrLf + "    StockDtlInOutType"

            Dim itemData As Recordset
            itemData = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Inbound rows (type 0) add to the arrived, bad and small totals, and every other type
            ' adds to the item's own quantity, weight and volume. For example, inbound quantities
            ' 10 and 5 with an outbound 12 give TransArriQty 15 and TransItemQty 12.
            Do While itemData.EOF = False

                '----------------------------------------------Begining-------------------------------------------- --
                If G_objService.SB_MyVal(itemData.Fields("StockDtlInOutType").Value) = 0 Then '//入
                    '------------------------------------以下是需要修改的部分-------------------------------------- --
                    lngStockDtlQty = lngStockDtlQty + G_objService.SB_MyVal(itemData.Fields("StockDtlQty").Value)
                    lngStockDtlWT = lngStockDtlWT + G_objService.SB_MyVal(itemData.Fields("StockDtlWT").Value)
                    lngStockDtlVol = lngStockDtlVol + G_objService.SB_MyVal(itemData.Fields("StockDtlVol").Value)

                    lngStockDtlBadQty = lngStockDtlBadQty + G_objService.SB_MyVal(itemData.Fields("StockDtlBadQty").Value)
                    lngStockDtlBadWT = lngStockDtlBadWT + G_objService.SB_MyVal(itemData.Fields("StockDtlBadWT").Value)
                    lngStockDtlBadVol = lngStockDtlBadVol + G_objService.SB_MyVal(itemData.Fields("StockDtlBadVol").Value)

                    lngStickDtlSmallQty = lngStickDtlSmallQty + G_objService.SB_MyVal(itemData.Fields("StickDtlSmallQty").Value)
                    lngStockDtlSmallWT = lngStockDtlSmallWT + G_objService.SB_MyVal(itemData.Fields("StockDtlSmallWT").Value)
                    lngStockDtlSmallVol = lngStockDtlSmallVol + G_objService.SB_MyVal(itemData.Fields("StockDtlSmallVol").Value)
                    '------------------------------------结束修改的部分(可以删除下面见的注释)----------------------------- --
                Else '//出

                    '------------------------------------以下是需要修改的部分-------------------------------------- --
                    lngTrkTransItemQty = lngTrkTransItemQty + G_objService.SB_MyVal(itemData.Fields("StockDtlQty").Value)
                    lngTrkTransItemWT = lngTrkTransItemWT + G_objService.SB_MyVal(itemData.Fields("StockDtlWT").Value)
                    lngTrkTransItemVol = lngTrkTransItemVol + G_objService.SB_MyVal(itemData.Fields("StockDtlVol").Value)

                    '------------------------------------结束修改的部分(可以删除下面见的注释)----------------------------- --
                End If
                '----------------------------------------------Ending--------------------------------------------
                itemData.MoveNext()
            Loop
            ' All twelve fields are overwritten, so an item with no matching detail rows ends up
            ' with zeros everywhere.
            myItem.TransItemQty = lngTrkTransItemQty
            myItem.TransItemWT = lngTrkTransItemWT
            myItem.TransItemVol = lngTrkTransItemVol
            myItem.TransArriQty = lngStockDtlQty
            myItem.TransArriWT = lngStockDtlWT
            myItem.TransArriVol = lngStockDtlVol
            myItem.TransItemBadQty = lngStockDtlBadQty
            myItem.TransItemBadWT = lngStockDtlBadWT
            myItem.TransItemBadVol = lngStockDtlBadVol
            myItem.TransItemSmallQty = lngStickDtlSmallQty
            myItem.TransItemSmallWT = lngStockDtlSmallWT
            myItem.TransItemSmallVol = lngStockDtlSmallVol

            ' This is this class's SaveToDB, which also re-totals the cargo item and bill. Its
            ' result is not checked, and the bill is re-totalled once more just below.
            myItem.SaveToDB()

            If myItem.TrkTransBillID > 0 Then
                Dim myBill As New TrkTransBill

                myBill.SetService(G_objService)
                myBill.MakeTotal(myItem.TrkTransBillID)
            End If
        End If


    End Sub
#End Region

    ''' <summary>
    ''' Takes the given quantity, weight and volume off both the item's inbound detail and its
    ''' outbound detail, so the two stay equal to each other.
    ''' </summary>
    Public Function MakeUnpacking(ByVal lMyTrkTransItemID As Integer, _
                                  ByVal lMyUnQty As Decimal, _
                                  ByVal lMyUnWT As Decimal, _
                                  ByVal lMyUnVol As Decimal) As Boolean

        ' Ids of zero or below are refused before any query runs.
        If lMyTrkTransItemID <= 0 Then
            ErrorMessage = "TrkTransItemID不能为空!"
            Return False
        End If

        Dim tmpTrkStockDetail As New TrkStockDetail
        tmpTrkStockDetail.SetService(G_objService)
        Dim OutDetailID As Integer = 0 '按库位出库
        Dim InDetailID As Integer = 0
        Dim strSQL As String = ""

        strSQL = ""
        strSQL = strSQL + vbCrLf + "Select"
        strSQL = strSQL + vbCrLf + "	TrkStock.OrderBillID,"
        strSQL = strSQL + vbCrLf + "	TrkStockDetail.TrkStockDetailID,"
        strSQL = strSQL + vbCrLf + "	TrkStock.StockSiteNo,"
        strSQL = strSQL + vbCrLf + "	TrkStockDetail.StockDtlInOutType,"
        strSQL = strSQL + vbCrLf + "	(TrkStockItem.StockItemInQty-TrkStockItem.StockItemOutQty) AS StkQty "
        strSQL = strSQL + vbCrLf + "	,TrkStockItem.StockItemOutQty"
        strSQL = strSQL + vbCrLf + "From  "
        strSQL = strSQL + vbCrLf + "	TrkStockDetail Inner Join TrkStockItem On TrkStockDetail.TrkStockItemID=TrkStockItem.TrkStockItemID"
        strSQL = strSQL + vbCrLf + "	Inner Join  TrkStock On TrkStock.TrkStockID = TrkStockItem.TrkStockID"
        strSQL = strSQL + vbCrLf + "Where  "
        strSQL = strSQL + vbCrLf + "	TrkStockDetail.TrkTransItemID=" & lMyTrkTransItemID


        Dim dTable As DataTable = Nothing
        dTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If dTable.Rows.Count > 0 Then
            ' Refuses when any inbound detail's stock item has already shipped a positive
            ' quantity.
            Dim OutRows() As DataRow = dTable.Select("StockDtlInOutType=0 And StockItemOutQty>0")
            If OutRows.Length > 0 Then
                ErrorMessage = "该运输零件已存在出库，不可进行退包操作！"
                Return False
            Else
                ' Exactly one inbound detail is required. Zero or several give the same message.
                Dim InRows() As DataRow = dTable.Select("StockDtlInOutType=0")
                If InRows.Length = 1 Then
                    ' Exactly one outbound detail (type 1) is required. For example, none or two
                    ' type-1 rows both end in the "multiple outbound" error.
                    Dim outRows1() As DataRow = dTable.Select("StockDtlInOutType=1  ")

                    ' The inbound id is taken before the outbound count is checked, but it is used
                    ' only after that check passes.
                    InDetailID = InRows(0)("TrkStockDetailID")
                    If outRows1.Length = 1 Then
                        OutDetailID = outRows1(0)("TrkStockDetailID")
                        ' One detail object is reused: it is loaded, reduced and saved for the
                        ' inbound id, then reloaded for the outbound id. If the second step fails,
                        ' the inbound reduction has already been saved.
                        If tmpTrkStockDetail.LoadFromDB(InDetailID) Then
                            ' The amounts are subtracted as given, with no comparison to the
                            ' stored values. For example, stored quantity 20 and lMyUnQty 3 give
                            ' 17, while lMyUnQty 25 would give -5.
                            tmpTrkStockDetail.StockDtlQty = tmpTrkStockDetail.StockDtlQty - lMyUnQty
                            tmpTrkStockDetail.StockDtlWT = tmpTrkStockDetail.StockDtlWT - lMyUnWT
                            tmpTrkStockDetail.StockDtlVol = tmpTrkStockDetail.StockDtlVol - lMyUnVol
                            If tmpTrkStockDetail.SaveToDB Then
                                If tmpTrkStockDetail.LoadFromDB(OutDetailID) Then
                                    tmpTrkStockDetail.StockDtlQty = tmpTrkStockDetail.StockDtlQty - lMyUnQty
                                    tmpTrkStockDetail.StockDtlWT = tmpTrkStockDetail.StockDtlWT - lMyUnWT
                                    tmpTrkStockDetail.StockDtlVol = tmpTrkStockDetail.StockDtlVol - lMyUnVol
                                    If tmpTrkStockDetail.SaveToDB = False Then
                                        ErrorMessage = "修改出库数据失败！" & tmpTrkStockDetail.ErrorMessage
                                        Return False
                                    Else
                                        Return True
                                    End If

                                Else
                                    ErrorMessage = "出库库存数据失败！" & tmpTrkStockDetail.ErrorMessage
                                    Return False
                                End If
                            Else
                                ErrorMessage = "修改入库数据失败！" & tmpTrkStockDetail.ErrorMessage
                                Return False
                            End If
                        Else
                            ErrorMessage = "货物入库库存数据失败！" & tmpTrkStockDetail.ErrorMessage
                            Return False
                        End If
                    Else
                        ErrorMessage = "该运输零件存在多条出库，不可进行退包操作！"
                        Return False
                    End If
                Else
                    ErrorMessage = "该运输零件存在多条入库或未入库，不可进行退包操作！"
                    Return False
                End If
            End If
        Else
            ErrorMessage = "获取零件数据失败！"
            Return False
        End If
    End Function

    '派车单费用
    Public Function MakeOrderCarBillFee(ByVal lMyOrderBillID As Integer, _
                                        ByVal lMyCreditDebitType As Integer)
        ' Finds every car bill with a status of at least 200 that carries a transport bill of this
        ' order.
        Dim strSQL As String = ""
        Dim OrderCarBill As DataTable = Nothing
        strSQL = "Select"
        strSQL = strSQL + vbCrLf + "	TrkCarBill.TrkCarBillID "
        strSQL = strSQL + vbCrLf + "From "
        strSQL = strSQL + vbCrLf + "	TrkTransBill Inner Join TrkCarBill On TrkTransBill.TrkCarBillID=TrkCarBill.TrkCarBillID"
        strSQL = strSQL + vbCrLf + " Where "
        strSQL = strSQL + vbCrLf + "	TrkCarBill.CarBillStatus>=200 And TrkTransBill.OrderBillID=" & lMyOrderBillID

        OrderCarBill = G_objService.DB_ExecSelectSQLTable(strSQL, False)
        If OrderCarBill.Rows.Count > 0 Then
            Dim i As Integer
            ' Fees are built per car bill, and the loop stops at the first failure. Fees already
            ' saved for earlier car bills stay, and the failing call's ErrorMessage is kept.
            For i = 0 To OrderCarBill.Rows.Count - 1
                If Not MakeCarBillFee(OrderCarBill.Rows(i).Item("TrkCarBillID"), lMyCreditDebitType) Then
                    Return False
                End If
            Next

        Else
            ' No qualifying car bill counts as failure.
            Me.ErrorMessage = "未查询到派车单数据！"
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Builds fee records for every transport item on one car bill. Items are priced from template
    ''' lines whose band contains the item's weight, and the direction is chosen by
    ''' lMyCreditDebitType.
    ''' </summary>
    Public Function MakeCarBillFee(ByVal lMyTrkCarBillID As Integer, _
                                   ByVal lMyCreditDebitType As Integer) As Boolean
        ' One fee object serves every fee created below. It is cleared and marked new before each
        ' one.
        Dim myFinFee As New Fennoza.AWFinMain.FinFee
        myFinFee.SetService(G_objService)

        Dim SvcTrkCarBill As New TrkCarBill
        SvcTrkCarBill.SetService(G_objService)
        ' The car bill is loaded only to confirm it exists. Its fields are not used afterwards.
        If SvcTrkCarBill.LoadFromDB(lMyTrkCarBillID) = False Then
            Me.ErrorMessage = "TrkCarBill数据加载失败！" & Me.ErrorMessage
            Return False
        End If

        Dim strSQL As String = ""
        Dim dtTrkTransItem As DataTable = Nothing
        Dim dtMTFeeItem As DataTable = Nothing

        Try

            Dim mi_OrderBillID As Integer = -1
            Dim mTransItemWT As Decimal = 0, mSignWT As Decimal = 0, mUnit As Decimal = 0

            Dim TruckCarrierNo As String = "", CusAgentNo As String = ""

            strSQL = ""
            strSQL = strSQL + vbCrLf + "Select"
            strSQL = strSQL + vbCrLf + "	TrkCarBill.TrkCarBillID"
            strSQL = strSQL + vbCrLf + "	,TrkTransBill.OrderBillID"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TrkTransItemID"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TrkCargoItemID"
            ' The weight is net of bad and small weight. The grouping includes the item id and
            ' every other selected column, so each transport item gives one row.
            strSQL = strSQL + vbCrLf + "	,sum(TrkTransItem.TransItemWT-TransItemBadWT-TransItemSmallWT) As 'TransItemWT'"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TransItemSignWT"
            strSQL = strSQL + vbCrLf + "	,TrkCarBill.TruckCarrierNo"
            strSQL = strSQL + vbCrLf + "	,SvcOrderCustomer.CustomerNo"
            strSQL = strSQL + vbCrLf + "	,SvcOrderCustomer.SubCustomerNo"
            strSQL = strSQL + vbCrLf + "	,TrkCarBill.OPNote"
            strSQL = strSQL + vbCrLf + "	,SvcOrderBill.CusAgentNo"
            strSQL = strSQL + vbCrLf + "From "
            strSQL = strSQL + vbCrLf + "	TrkCarBill Inner Join TrkTransBill On TrkCarBill.TrkCarBillID = TrkTransBill.TrkCarBillID"
            strSQL = strSQL + vbCrLf + "	Inner Join TrkTransItem On TrkTransBill.TrkTransBillID = TrkTransItem.TrkTransBillID"
            strSQL = strSQL + vbCrLf + "	Inner Join SvcOrderBill On TrkTransBill.OrderBillID = SvcOrderBill.OrderBillID"
            strSQL = strSQL + vbCrLf + "	Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
            strSQL = strSQL + vbCrLf + "Where"
            strSQL = strSQL + vbCrLf + "	TrkCarBill.TrkCarBillID=" & lMyTrkCarBillID
            strSQL = strSQL + vbCrLf + "Group by "
            strSQL = strSQL + vbCrLf + "	TrkCarBill.TrkCarBillID"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TrkTransItemID"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TransItemSignWT"
            strSQL = strSQL + vbCrLf + "	,TrkTransBill.OrderBillID"
            strSQL = strSQL + vbCrLf + "	,TrkCarBill.CarTotalWT"
            strSQL = strSQL + vbCrLf + "	,TrkCarBill.TruckCarrierNo"
            strSQL = strSQL + vbCrLf + "	,SvcOrderCustomer.CustomerNo"
            strSQL = strSQL + vbCrLf + "	,TrkCarBill.OPNote"
            strSQL = strSQL + vbCrLf + "	,SvcOrderBill.CusAgentNo"
            strSQL = strSQL + vbCrLf + "	,TrkTransItem.TrkCargoItemID"
            strSQL = strSQL + vbCrLf + "	,SvcOrderCustomer.SubCustomerNo"

            dtTrkTransItem = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            '创建费用
            If dtTrkTransItem.Rows.Count > 0 Then


                ' Each item row is priced on its own. A failure on a later row leaves the fees
                ' saved for earlier rows in place.
                For zzk = 0 To dtTrkTransItem.Rows.Count - 1

                    mTransItemWT = G_objService.SB_MyVal(dtTrkTransItem.Rows(zzk).Item("TransItemWT"))
                    mSignWT = G_objService.SB_MyVal(dtTrkTransItem.Rows(zzk).Item("TransItemSignWT"))
                    mi_OrderBillID = G_objService.SB_MyVal(dtTrkTransItem.Rows(zzk).Item("OrderBillID"))

                    ' Type 0 charges the car bill's carrier and takes the template number from the
                    ' car bill's OPNote. Any other type charges the order's sub-customer, using
                    ' the order's CusAgentNo as the template.
                    If lMyCreditDebitType = 0 Then
                        TruckCarrierNo = G_objService.SB_MyTrim(dtTrkTransItem.Rows(zzk).Item("TruckCarrierNo"))
                        CusAgentNo = G_objService.SB_MyTrim(dtTrkTransItem.Rows(zzk).Item("OPNote"))
                    Else
                        TruckCarrierNo = G_objService.SB_MyTrim(dtTrkTransItem.Rows(zzk).Item("SubCustomerNo"))
                        CusAgentNo = G_objService.SB_MyTrim(dtTrkTransItem.Rows(zzk).Item("CusAgentNo"))
                    End If

                    ' An empty template number stops the whole run with an error, whichever branch
                    ' supplied it.
                    If CusAgentNo.Length <= 0 Then
                        Me.ErrorMessage = "未查询到费用模板信息，请核对数据！"
                        Return False
                    End If

                    ' A positive signed weight overrides the computed net weight. For example, net
                    ' 4.2 with signed 0 gives 4.2, and signed 4.5 gives 4.5.
                    If mSignWT > 0 Then
                        mUnit = mSignWT
                    Else
                        mUnit = mTransItemWT
                    End If

                    '查找派车单模板运费

                    strSQL = ""
                    ' Selects fee-group type 3 template lines whose band holds the weight,
                    ' excluding the lower bound and including the upper one. A band from 0 to 5
                    ' matches 4.2 and 5 but not 0. No match means no fee for that item and no
                    ' error.
                    strSQL = strSQL + vbCrLf + "Select DISTINCT"
                    strSQL = strSQL + vbCrLf + "	MTFeeGroup.CustomerNo"
                    strSQL = strSQL + vbCrLf + "	,TsInputFee.FeeTypeNo"
                    strSQL = strSQL + vbCrLf + "	,TsInputFee.UnitType"
                    strSQL = strSQL + vbCrLf + "    ,TsInputFee.UnitPrice"
                    strSQL = strSQL + vbCrLf + "    ,TsInputFee.UnitPriceCC"
                    strSQL = strSQL + vbCrLf + "    ,TsInputFee.MinFee"
                    strSQL = strSQL + vbCrLf + "    ,TsInputFee.TaxAmount"
                    strSQL = strSQL + vbCrLf + "From "
                    strSQL = strSQL + vbCrLf + "	MTFeeGroup Inner Join TsInputFee On MTFeeGroup.FeeGroupNo=TsInputFee.FeeGroupNo"
                    strSQL = strSQL + vbCrLf + "Where "
                    strSQL = strSQL + vbCrLf + "    FeeGroupType=3 "
                    strSQL = strSQL + vbCrLf + "    And MTFeeGroup.FeeGroupNo='" & CusAgentNo.Replace("'", "''") & "'"
                    strSQL = strSQL + vbCrLf + "	And (StkToDayCount >=  " & mUnit & " and StkFromDayCount <  " & mUnit & ")"

                    dtMTFeeItem = G_objService.DB_ExecSelectSQLTable(strSQL, False)

                    '创建费用
                    If dtMTFeeItem.Rows.Count > 0 Then
                        ' Each matching template line becomes one fee record for this item.
                        For si = 0 To dtMTFeeItem.Rows.Count - 1
                            myFinFee.SetService(G_objService)
                            myFinFee.ClearData()
                            myFinFee.ObjStatus = SysObjStatusConstants.sysObjStatusNew

                            ' The fee and account halves get the same order and car bill ids, so
                            ' the two records stay linked to one source.
                            myFinFee.Obj_Fee.OrderBillID = mi_OrderBillID
                            myFinFee.Obj_Acc.OrderBillID = mi_OrderBillID
                            myFinFee.Obj_Fee.TrkCarBillID = lMyTrkCarBillID
                            myFinFee.Obj_Acc.CarBillID = lMyTrkCarBillID
                            '设置公共属性
                            myFinFee.Obj_Acc.InnerType = 100
                            myFinFee.Obj_Acc.SectionNo = G_objService.LG_GetParaStr(111)
                            myFinFee.Obj_Acc.LatestDate = Now
                            myFinFee.Obj_Acc.LatestPersonNo = G_objService.LG_GetParaStr(101)
                            myFinFee.Obj_Acc.MakingDate = Now
                            myFinFee.Obj_Acc.MakingPersonNo = "System"
                            myFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)
                            myFinFee.Obj_Fee.LatestDate = Now
                            myFinFee.Obj_Fee.LatestPersonNo = G_objService.LG_GetParaStr(101)
                            myFinFee.Obj_Fee.MakingDate = Now
                            myFinFee.Obj_Fee.MakingPersonNo = "System"
                            myFinFee.Obj_Acc.DepartmentNo = G_objService.LG_GetParaStr(100)


                            ' Direction and fee object are copied to both halves, so they always
                            ' agree.
                            myFinFee.Obj_Acc.CreditDebitType = lMyCreditDebitType
                            myFinFee.Obj_Fee.CreditDebitType = lMyCreditDebitType
                            myFinFee.Obj_Fee.FeeObjectNo = TruckCarrierNo
                            myFinFee.Obj_Acc.FeeObjectNo = TruckCarrierNo

                            ' Out3ID and Out4ID tie the fee back to the transport item and cargo
                            ' item of this row.
                            myFinFee.Obj_Fee.Out3ID = G_objService.SB_MyVal(dtTrkTransItem.Rows(zzk).Item("TrkTransItemID"))
                            myFinFee.Obj_Fee.Out4ID = G_objService.SB_MyVal(dtTrkTransItem.Rows(zzk).Item("TrkCargoItemID"))

                            myFinFee.Obj_Fee.FeeTypeNo = G_objService.SB_MyTrim(dtMTFeeItem.Rows(si).Item("FeeTypeNo"))
                            myFinFee.Obj_Acc.FeeTypeNo = G_objService.SB_MyTrim(dtMTFeeItem.Rows(si).Item("FeeTypeNo"))

                            ' Unit type 3 charges a flat amount with a unit of 1, and other types
                            ' multiply by the weight. In both cases UnitPrice is used when
                            ' positive, otherwise UnitPriceCC.
                            If G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitType")) = 3 Then
                                If G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice")) > 0 Then
                                    myFinFee.Obj_Acc.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice"))
                                    myFinFee.Obj_Fee.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice"))
                                Else
                                    myFinFee.Obj_Acc.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPriceCC"))
                                    myFinFee.Obj_Fee.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPriceCC"))
                                End If
                                myFinFee.Obj_Acc.Unit = 1
                                myFinFee.Obj_Fee.Unit = 1
                            Else
                                If G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice")) > 0 Then
                                    myFinFee.Obj_Acc.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice"))
                                    myFinFee.Obj_Fee.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPrice"))
                                Else
                                    myFinFee.Obj_Acc.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPriceCC"))
                                    myFinFee.Obj_Fee.UnitPrice = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("UnitPriceCC"))
                                End If
                                ' For example, unit type 1 with UnitPrice 0, UnitPriceCC 80 and
                                ' weight 4.2 gives a unit of 4.2 and an amount of 336.00.
                                myFinFee.Obj_Acc.Unit = mUnit
                                myFinFee.Obj_Fee.Unit = mUnit
                            End If

                            ' FormatNumber rounds the product to two decimals as text, which is
                            ' converted back on assignment.
                            myFinFee.Obj_Acc.TotalFeeAmount = FormatNumber((myFinFee.Obj_Acc.Unit * (myFinFee.Obj_Acc.UnitPrice)), 2)
                            myFinFee.Obj_Fee.FeeAmount = FormatNumber((myFinFee.Obj_Fee.Unit * (myFinFee.Obj_Fee.UnitPrice)), 2)

                            ' A positive MinFee acts as a floor on both amounts. For example,
                            ' 336.00 against MinFee 400 becomes 400.00.
                            If G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("MinFee")) > 0 Then
                                If myFinFee.Obj_Acc.TotalFeeAmount < G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("MinFee")) Then
                                    myFinFee.Obj_Acc.TotalFeeAmount = FormatNumber(G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("MinFee")), 2)
                                    myFinFee.Obj_Fee.FeeAmount = FormatNumber(G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("MinFee")), 2)
                                End If
                            End If

                            myFinFee.Obj_Acc.TaxRateType = G_objService.SB_MyVal(dtMTFeeItem.Rows(si).Item("TaxAmount"))

                            If myFinFee.Obj_Acc.TaxRateType > 0 Then
                                ' The tax-exclusive amount is the total divided by
                                ' TaxRateType/1000, and the tax is the remainder. For example, 100
                                ' with TaxRateType 1130 gives 88.50 and 11.50.
                                myFinFee.Obj_Acc.TotalTaxAmount = FormatNumber(CDbl(myFinFee.Obj_Acc.TotalFeeAmount) / (myFinFee.Obj_Acc.TaxRateType / 1000), 2)
                                myFinFee.Obj_Acc.TaxAmount = FormatNumber(myFinFee.Obj_Acc.TotalFeeAmount - myFinFee.Obj_Acc.TotalTaxAmount, 2)
                            End If

                            ' The first failed save stops the run with a fixed message, and fees
                            ' saved before it remain.
                            If myFinFee.SaveToDBNew = False Then
                                Me.ErrorMessage = "费用保存失败"
                                Return False
                            End If

                        Next
                    End If
                Next

            End If
        Catch ex As Exception
            ' Any exception ends the run as a failure, with its message appended. Records written
            ' before it are left as they are.
            Me.ErrorMessage = "费用分摊保存异常！" & ex.Message
            Return False
        End Try

        ' Also returned when the car bill has no item rows, in which case no fee is created.
        Return True

    End Function

End Class
