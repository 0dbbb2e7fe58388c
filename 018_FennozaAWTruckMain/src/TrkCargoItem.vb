' Adds business rules to the cargo items of an order bill and keeps dependent records in step:
' order totals, stock detail rows at the configured stock site, and transport items. SaveToDB and
' Delete wrap the base operations, then recompute the order bill through TrkOrderBill.MakeTotal.
' MakeTotal rolls stock item quantities up into the item row, and MakeUpdateQty changes quantity,
' weight and volume after the fact and pushes them to stock and transport rows. Each helper object
' gets G_objService through SetService before use.
Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.AWSvcMain
Imports Fennoza.AWTruckBase


Public Class TrkCargoItem
    Inherits Fennoza.AWTruckBase.TrkCargoItem

    Public Function SaveToDB() As Boolean
        ' Status is captured before MyBase.SaveToDB so the branch after the save still knows
        ' whether the item entered as new.
        Dim lMyStatus As SysObjStatusConstants

        lMyStatus = Me.ObjStatus
        ' Order ID and positive quantity are checked only for new items; updates skip these
        ' checks.
        If Me.ObjStatus = SysObjStatusConstants.Status_New Then
            If Me.OrderBillID < 1 Then
                Me.ErrorMessage = "订单ID不能为空!"
                Return False
            End If

            If Me.CargoItemQty <= 0 Then
                Me.ErrorMessage = "数量不能为空!"
                Return False
            End If
        End If


        ' If the base save fails, the function ends without a Return and yields False.
        If MyBase.SaveToDB() = True Then

            ' Order totals are recomputed only when the item belongs to an order (ID 1 or more).
            If Me.OrderBillID >= 1 Then
                Dim lObject As New TrkOrderBill

                Call lObject.SetService(G_objService)
                Call lObject.MakeTotal(Me.OrderBillID)
            End If

            '新增配载子单时出库，更新子单中转站的入库信息
            Dim oStock As New TrkStock

            Call oStock.SetService(G_objService)
            ' A new item is passed to TrkStock.SubMakeStkInCargoItem with the site from system
            ' value 26000; an existing item instead has its stock detail row at that site
            ' overwritten.
            If lMyStatus = SysObjStatusConstants.Status_New Then
                Call oStock.SubMakeStkInCargoItem(G_objService.DB_GetSystemValue(26000), 0, Me.TrkCargoItemID, -1, -1, -1, -1)
            Else
                Dim lObject As New TrkStockDetail

                Call lObject.SetService(G_objService)

                Dim lRs As ADODB.Recordset
                Dim strMySql As String

                ' The match is by order and item, and only the first row found is updated.
                ' That row is overwritten with this item's quantity, weight and volume.
                strMySql = "Select TrkStockDetail.TrkStockDetailID,TrkStockDetail.TrkStockID From TrkStockDetail,TrkStock Where TrkStockDetail.TrkStockID=TrkStock.TrkStockID " & " And TrkStock.StockSiteNo='" & G_objService.DB_GetSystemValue(26000) & "' And TrkStock.OrderBillID=" & CStr(Me.OrderBillID) & " And TrkStockDetail.TrkCargoItemID=" & CStr(Me.TrkCargoItemID)
                lRs = G_objService.DB_ExecSelectSQL(strMySql, False)
                If lRs.EOF = False Then
                    If lObject.LoadFromDB(lRs.Fields("TrkStockDetailID").Value) = True Then
                        lObject.StockDtlQty = Me.CargoItemQty
                        lObject.StockDtlWT = Me.CargoItemWT
                        lObject.StockDtlVol = Me.CargoItemVol

                        Call lObject.SaveToDB()

                    End If
                Else
                    ' Without a stock record only a debug entry is written, and the save still
                    ' returns True.
                    G_objService.Sys_WriteDebug("客户提货仓异常", "无入库记录 OrderBillID=" & CStr(Me.OrderBillID))
                End If
            End If

            Return True
        End If

    End Function

    Public Function Delete(ByVal lMyTrkCargoItemID As Integer) As Boolean

        Dim lMyOrderBillID As Integer

        If Me.LoadFromDB(lMyTrkCargoItemID) = True Then
            ' Any picked-up quantity above 0 blocks deletion.
            If Me.CargoItemGetQty > 0 Then
                Me.ErrorMessage = "已提货，不可删除!"
                Return False
            End If

            ' The order ID is kept before the base delete so the order totals can still be
            ' recomputed afterwards.
            lMyOrderBillID = Me.OrderBillID

            If MyBase.Delete(lMyTrkCargoItemID) = True Then

                Call Me.MakeTotal(lMyTrkCargoItemID)

                Dim lObject As New TrkOrderBill

                Call lObject.SetService(G_objService)
                Call lObject.MakeTotal(lMyOrderBillID)

                Return True
            End If


        End If

    End Function

    ''' <summary>
    ''' Uses a separate TrkCargoItem so Me's loaded fields are left untouched; IDs below 1 exit, and
    ''' nothing is written unless the row loads.
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyTrkCargoItemID As Integer)

        Dim lMySQL As String
        Dim lMyTrkCargoItem As New TrkCargoItem

        Call lMyTrkCargoItem.SetService(G_objService)
        If lMyTrkCargoItemID < 1 Then Exit Sub

        lMySQL = ""
        If lMyTrkCargoItem.LoadFromDB(lMyTrkCargoItemID) = True Then
            ' One UPDATE sets both counters from subqueries, and ISNULL turns no matching rows
            ' into 0. Example: stock items at the 26000 site with out quantities 3 and 2 give
            ' CargoItemGetQty 5, while CargoItemOverQty sums in-quantities at the 26001 site.
            lMySQL = "Update TrkCargoItem Set "

            '更新已出库子单件数
            lMySQL = lMySQL & "CargoItemGetQty=(Select ISNULL(SUM(StockItemOutQty),0) From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID " & " And TrkStock.StockSiteNo='" & G_objService.DB_GetSystemValue(26000) & "' And (TrkStockItem.TrkCargoItemID=" & CStr(lMyTrkCargoItemID) & ")),"
            '更新已入溢包裹数
            lMySQL = lMySQL & "CargoItemOverQty=(Select ISNULL(SUM(StockItemInQty),0) From TrkStockItem,TrkStock Where TrkStockItem.TrkStockID=TrkStock.TrkStockID " & " And TrkStock.StockSiteNo='" & G_objService.DB_GetSystemValue(26001) & "' And (TrkStockItem.TrkCargoItemID=" & CStr(lMyTrkCargoItemID) & "))"

            lMySQL = lMySQL & " Where TrkCargoItemID=" & CStr(lMyTrkCargoItemID)
            Call G_objService.DB_ExecUpdateSQL(lMySQL, False)

        End If
    End Sub

    Public Function MakeUpdateQty(ByVal lMyTrkCargoItemID As Integer, ByVal lMyQty As Decimal, ByVal lMyWT As Decimal, ByVal lMyVol As Decimal) As Boolean

        Dim bMyQty As Boolean = False
        Dim bMyVol As Boolean = False
        Dim bMyWT As Boolean = False
        Dim strMyMsg As String
        Dim strMySql As String

        strMyMsg = ""
        If Me.LoadFromDB(lMyTrkCargoItemID) = True Then

            ' A negative argument keeps the current value, so (id, -1, 12.5, -1) changes only the
            ' weight. The function returns False when nothing differs, when barcodes or split
            ' stock or transport rows disagree, or when load or save fails.
            If lMyQty < 0 Then lMyQty = Me.CargoItemQty
            If lMyWT < 0 Then lMyWT = Me.CargoItemWT
            If lMyVol < 0 Then lMyVol = Me.CargoItemVol

            If Me.CargoItemQty <> lMyQty Then bMyQty = True
            If Me.CargoItemWT <> lMyWT Then bMyWT = True
            If Me.CargoItemVol <> lMyVol Then bMyVol = True


            If bMyQty = False And bMyWT = False And bMyVol = False Then
                Me.ErrorMessage = "数量没有改变!"
                Return False
            End If

            Dim lMyOrderBillID As Integer
            Dim lRs As ADODB.Recordset
            Dim lRs1 As ADODB.Recordset
            Dim lRs2 As ADODB.Recordset


            strMySql = ""
            strMyMsg = ""
            lMyOrderBillID = Me.OrderBillID

            '检查货物件数是否于条码数量一致
            '检查入库件数是否与子单件数一致
            '检查运输件数是否与子单件数一致


            If bMyQty = True Then
                ' The barcode count binds only a changed quantity, and only when barcodes exist:
                ' with 5 barcodes a new quantity of 6 is refused, and with none any quantity
                ' passes.
                strMySql = "Select Count(*) From TrkCargoBarCode Where TrkCargoItemID=" & CStr(lMyTrkCargoItemID)
                lRs = G_objService.DB_ExecSelectSQL(strMySql, False)
                If lRs.EOF = False Then
                    If G_objService.SB_MyVal(lRs.Fields(0).Value) > 0 Then
                        '已有条码
                        '数量和条码数量不一致
                        If lMyQty <> G_objService.SB_MyVal(lRs.Fields(0).Value) Then
                            Me.ErrorMessage = "数量和条码数量不一致!"
                            Return False
                        End If
                    End If
                End If
            End If

            strMySql = "Select * From TrkStockDetail Where TrkCargoItemID=" & CStr(lMyTrkCargoItemID)
            lRs1 = New ADODB.Recordset
            Call G_objService.DB_GetRecordSet(lRs1, strMySql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' Each stock detail row must still carry the item's current quantity; a differing row
            ' means the item was split, and the update is refused.
            Do Until lRs1.EOF
                '数量不一致，不可更新
                If G_objService.SB_MyVal(lRs1.Fields("StockDtlQty").Value) <> Me.CargoItemQty Then
                    Me.ErrorMessage = "入库出库货物拆分，不可操作!"
                    Return False
                End If

                lRs1.MoveNext()

            Loop

            strMySql = "Select * From TrkTransItem Where TrkCargoItemID=" & CStr(lMyTrkCargoItemID)
            lRs2 = New ADODB.Recordset
            Call G_objService.DB_GetRecordSet(lRs2, strMySql, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
            ' The same rule applies to transport rows; both checks compare against the quantity
            ' before the change.
            Do Until lRs2.EOF
                '数量不一致，不可更新
                If G_objService.SB_MyVal(lRs2.Fields("TransItemQty").Value) <> Me.CargoItemQty Then
                    Me.ErrorMessage = "运输货物拆分，不可操作!"
                    Return False
                End If

                lRs2.MoveNext()

            Loop

            ' The old values are captured for the log before the properties are overwritten.
            strMyMsg = "原来：件=" & Me.CargoItemQty & " 重=" & Me.CargoItemWT & " 体=" & Me.CargoItemVol

            Me.CargoItemQty = lMyQty
            Me.CargoItemWT = lMyWT
            Me.CargoItemVol = lMyVol

            strMyMsg = strMyMsg & " 更新为：件=" & Me.CargoItemQty & " 重=" & Me.CargoItemWT & " 体=" & Me.CargoItemVol

            ' MyBase.SaveToDB bypasses this class's override, so its stock handling and
            ' order-total recompute do not run here; the rows read during the checks are updated
            ' directly below instead.
            If MyBase.SaveToDB() = True Then

                Dim lObjStockDetail As TrkStockDetail
                Dim lObjTransItem As TrkTransItem

                '更新入库货物
                lObjStockDetail = New TrkStockDetail

                Call lObjStockDetail.SetService(G_objService)
                ' The static cursor lets the recordset read during the checks be rewound; BOF is
                ' False only when rows exist, so MoveFirst runs only then.
                If lRs1.BOF = False Then lRs1.MoveFirst()
                Do Until lRs1.EOF
                    If lObjStockDetail.LoadFromDB(lRs1.Fields("TrkStockDetailID").value) = True Then
                        lObjStockDetail.StockDtlQty = lMyQty
                        lObjStockDetail.StockDtlWT = lMyWT
                        lObjStockDetail.StockDtlVol = lMyVol

                        Call lObjStockDetail.SaveToDB()

                    End If

                    lRs1.MoveNext()
                Loop


                '更新运输货物
                lObjTransItem = New TrkTransItem

                Call lObjTransItem.SetService(G_objService)
                If lRs2.BOF = False Then lRs2.MoveFirst()
                Do Until lRs2.EOF
                    If lObjTransItem.LoadFromDB(lRs2.Fields("TrkTransItemID").value) = True Then
                        lObjTransItem.TransItemQty = lMyQty
                        lObjTransItem.TransItemWT = lMyWT
                        lObjTransItem.TransItemVol = lMyVol

                        Call lObjTransItem.SaveToDB()

                    End If

                    lRs2.MoveNext()
                Loop


                '日志
                G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "事后更新订单件重体," & strMyMsg, Me.OrderBillID, -1, -1, -1)

                Return True
            End If

        End If

        ' Reached only when the item fails to load or the base save fails, since every validation
        ' failure returns earlier.
        Me.ErrorMessage = "装载数据错误!"
        Return False
    End Function

    ''' <summary>
    ''' 货物修改日志：比较修改前后两个物件的各列，改变的列写入订单日志。
    ''' </summary>
    Public Sub AddLog1(ByVal oOld As TrkCargoItem, ByVal oNew As TrkCargoItem)
        Dim strMsg As String = ""
        ' DeclaredOnly limits the comparison to public instance properties declared on the base
        ' TrkCargoItem, not inherited ones or those added by this class.
        For Each p As System.Reflection.PropertyInfo In GetType(Fennoza.AWTruckBase.TrkCargoItem).GetProperties(System.Reflection.BindingFlags.Public Or System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.DeclaredOnly)
            ' Object.Equals compares boxed values by value and handles Nothing; a property P
            ' changing from 5 to 6 appends " P:5->6" to the message.
            If Not Object.Equals(p.GetValue(oOld), p.GetValue(oNew)) Then strMsg &= " " & p.Name & ":" & CStr(p.GetValue(oOld)) & "->" & CStr(p.GetValue(oNew))
        Next
        ' The log goes to the new object's order, and only when at least one property differed.
        If strMsg.Length > 0 Then G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, "修改货物" & strMsg, oNew.OrderBillID, -1, -1, -1)
    End Sub

End Class
