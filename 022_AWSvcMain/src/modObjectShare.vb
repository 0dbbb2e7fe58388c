' Creates and saves the shared detail records attached to a bill, builds the SQL that removes a
' bill's detail rows, and checks whether a detail record exists by ID. CreateShareObject picks one
' detail class by type and gates it on a bit in the caller's mask. ShareDoing then marks the
' object new and may copy into it. Finally the object is saved against the bill and its ID is
' returned. In every branch ShareDoing runs before SaveToDB, so the status and any copied values
' are set when the object is saved.
Option Strict Off
Option Explicit On

Module modObjectShare
	'返回ID：新建第一行关联ID.开单 or 编辑+有第一行,新建行的新ID.编辑+无第一行=0.编辑+新行=-1
    Public Function CreateShareObject(ByVal G_objService As CalvoBex.SysServer, ByVal lObjType As CalvoBex.SysConst.SvcIDOrderBillConstants, ByVal lOrderBillIDsBitCount As Integer, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer, Optional ByVal lOpType As Integer = 0, Optional ByVal lMainKey As Integer = -1) As Integer
        '不作为接口参数.由方法内部决定的本方法用本地变量
        Dim lRet As Integer

        ' Default result. A branch overwrites it only when SaveToDB returns True.
        lRet = -1
        Select Case lObjType

            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CARGONAME
                ' Every branch starts with the same gate. If this type's flag bit is not set in
                ' the caller's mask, nothing is created and -1 is returned at once.
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CARGONAME)) = 0 Then Return -1

                Dim objCargoName As SvcOrderCargoName
                objCargoName = New SvcOrderCargoName
                objCargoName.SetService(G_objService)
                ' Always marks the object new. It also calls CopyFromDB(lMainKey) when lOpType is
                ' 1 and lMainKey is positive.
                ShareDoing(objCargoName, lOpType, lMainKey)
                ' The ID property is read only after SaveToDB returns True. A failed save leaves
                ' the result at -1.
                If objCargoName.SaveToDB(lTabType, lBillKey) Then
                    lRet = objCargoName.OrderCargoNameID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CUSTOM
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CUSTOM)) = 0 Then Return -1

                Dim objCustom As SvcOrderCustom
                objCustom = New SvcOrderCustom
                objCustom.SetService(G_objService)
                ShareDoing(objCustom, lOpType, lMainKey)
                If objCustom.SaveToDB(lTabType, lBillKey) Then
                    lRet = objCustom.OrderCustomID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CONSIGNEE
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CONSIGNEE)) = 0 Then Return -1

                Dim objCustomer As SvcOrderCustomer
                objCustomer = New SvcOrderCustomer
                objCustomer.SetService(G_objService)
                ShareDoing(objCustomer, lOpType, lMainKey)
                If objCustomer.SaveToDB(lTabType, lBillKey) Then
                    lRet = objCustomer.OrderCustomerID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_QUANTITY
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_QUANTITY)) = 0 Then Return -1

                Dim objQuantity As SvcOrderQuantity
                objQuantity = New SvcOrderQuantity
                objQuantity.SetService(G_objService)
                ShareDoing(objQuantity, lOpType, lMainKey)
                ' The third argument separates this save from the SVC_OB_SUBQTY branch, which uses
                ' the same SvcOrderQuantity class but passes 1 instead of 0.
                If objQuantity.SaveToDB(lTabType, lBillKey, 0) Then
                    lRet = objQuantity.OrderQuantityID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SHIPPER
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SHIPPER)) = 0 Then Return -1

                Dim objShipper As SvcOrderShipper
                objShipper = New SvcOrderShipper
                objShipper.SetService(G_objService)
                ShareDoing(objShipper, lOpType, lMainKey)
                If objShipper.SaveToDB(lTabType, lBillKey) Then
                    lRet = objShipper.OrderShipperID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_AIR
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_AIR)) = 0 Then Return -1

                Dim objAir As SvcOrderAir
                objAir = New SvcOrderAir
                objAir.SetService(G_objService)
                ShareDoing(objAir, lOpType, lMainKey)
                If objAir.SaveToDB(lTabType, lBillKey) Then
                    lRet = objAir.OrderAirID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PORT
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PORT)) = 0 Then Return -1

                Dim objPort As SvcOrderPort
                objPort = New SvcOrderPort
                objPort.SetService(G_objService)
                ShareDoing(objPort, lOpType, lMainKey)
                If objPort.SaveToDB(lTabType, lBillKey) Then
                    lRet = objPort.OrderPortID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DANGER
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DANGER)) = 0 Then Return -1

                Dim objDanger As SvcOrderDanger
                objDanger = New SvcOrderDanger
                objDanger.SetService(G_objService)
                ShareDoing(objDanger, lOpType, lMainKey)
                If objDanger.SaveToDB(lTabType, lBillKey) Then
                    lRet = objDanger.OrderDangerID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_STOCK
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_STOCK)) = 0 Then Return -1

                Dim objStock As SvcOrderStock
                objStock = New SvcOrderStock
                objStock.SetService(G_objService)
                ShareDoing(objStock, lOpType, lMainKey)
                If objStock.SaveToDB(lTabType, lBillKey) Then
                    lRet = objStock.OrderStockID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PROFIT
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PROFIT)) = 0 Then Return -1

                Dim objProfit As SvcOrderProfit
                objProfit = New SvcOrderProfit
                objProfit.SetService(G_objService)
                ShareDoing(objProfit, lOpType, lMainKey)
                If objProfit.SaveToDB(lTabType, lBillKey) Then
                    lRet = objProfit.OrderProfitID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SEA '1024
                ' Worked mask example: with SVC_OB_SEA as 1024 and a mask of 3072 (1024+2048),
                ' 3072 And 1024 = 1024, so this branch continues. A mask of 2048 gives 0 and
                ' returns -1 without creating anything.
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SEA)) = 0 Then Return -1

                Dim objSea As SvcOrderSea
                objSea = New SvcOrderSea
                objSea.SetService(G_objService)
                ShareDoing(objSea, lOpType, lMainKey)
                If objSea.SaveToDB(lTabType, lBillKey) Then
                    lRet = objSea.OrderSeaID
                End If
            ' No object is created for this type even when its bit is set, so the result stays -1.
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_TRCUSTOM '2048
                '卡口资料不在这儿加

            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DISVSLVOYAGE
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DISVSLVOYAGE)) = 0 Then Return -1

                Dim objDisVslvoyage As SvcDisVslvoyage
                objDisVslvoyage = New SvcDisVslvoyage
                objDisVslvoyage.SetService(G_objService)
                ShareDoing(objDisVslvoyage, lOpType, lMainKey)
                If objDisVslvoyage.SaveToDB(lTabType, lBillKey) Then
                    lRet = objDisVslvoyage.OrderDisVslvoyageID
                End If

            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SUBQTY
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SUBQTY)) = 0 Then Return -1

                Dim objSubQuantity As SvcOrderQuantity
                objSubQuantity = New SvcOrderQuantity
                objSubQuantity.SetService(G_objService)
                ShareDoing(objSubQuantity, lOpType, lMainKey)
                ' Same class as the quantity branch, saved with 1 instead of 0. The value returned
                ' is still OrderQuantityID.
                If objSubQuantity.SaveToDB(lTabType, lBillKey, 1) Then
                    lRet = objSubQuantity.OrderQuantityID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_VSLVOYAGE
                If (lOrderBillIDsBitCount And CInt(CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_VSLVOYAGE)) = 0 Then Return -1

                Dim objVslvoyage As SvcOrderVslvoyage
                objVslvoyage = New SvcOrderVslvoyage
                objVslvoyage.SetService(G_objService)
                ShareDoing(objVslvoyage, lOpType, lMainKey)
                If objVslvoyage.SaveToDB(lTabType, lBillKey) Then
                    lRet = objVslvoyage.OrderVslvoyageID
                End If
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_BILL
                '以下不增加，因为不要数据复制动作.但一定要有代码记录:避免遗漏是否都要复制
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_HBL
        End Select
        ' Reached by every branch that did not return early, and by any lObjType matching no Case,
        ' which gives -1.
        CreateShareObject = lRet
	End Function
	'
    Private Sub ShareDoing(ByRef objShare As Object, ByVal lOpType As Integer, ByVal lMainKey As Integer)
        ' The status is set before any copy, so every object passing through is marked new whether
        ' or not it was copied. The parameter is Object, so ObjStatus and CopyFromDB are resolved
        ' at run time under Option Strict Off, and any class passed in must have both.
        objShare.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        ' The copy runs only for operation type 1 with a positive key. Both the default lMainKey
        ' of -1 and a key of 0 skip it.
        If (lOpType = 1 And lMainKey > 0) Then
            objShare.CopyFromDB(lMainKey)
        End If
    End Sub
	
    ''' <summary>
    ''' Builds, but does not run, a newline-separated batch of Delete statements for one bill's
    ''' detail rows. Example: the order type with key 5 deletes from SvcOrderContainer,
    ''' SvcOrderCustomDoc and SvcOrderProcess where OrderBillID=5. A house bill uses HBillID and
    ''' skips the container table.
    ''' </summary>
    Public Function GetOrderDeleteDetailSQL(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As String
        Dim strSQL As String
        Dim strKeyName As String
        strSQL = ""
        strKeyName = ""
        ' Keys below 1 return an empty string, so the caller gets no statements instead of a Where
        ' clause on 0 or a negative key.
        If lBillKey < 1 Then
            GetOrderDeleteDetailSQL = ""
            Exit Function
        End If
        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.SVC_TABSHARE_ORDER
                strKeyName = "OrderBillID"
                ' Only the order type deletes containers, and that statement comes before the two
                ' shared ones below.
                strSQL = strSQL & "Delete SvcOrderContainer Where " & strKeyName & "=" & lBillKey & vbNewLine
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.SVC_TABSHARE_HOUSE
                strKeyName = "HBillID"
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.SVC_TABSHARE_OPERATE
                ' The operate type and any other table type produce an empty string.
                GetOrderDeleteDetailSQL = ""
                Exit Function
            Case Else
                GetOrderDeleteDetailSQL = ""
                Exit Function
        End Select
        ' Reached only for the order and house types, so strKeyName is always set here.
        strSQL = strSQL & "Delete SvcOrderCustomDoc Where " & strKeyName & "=" & lBillKey & vbNewLine
        strSQL = strSQL & "Delete SvcOrderProcess Where " & strKeyName & "=" & lBillKey & vbNewLine
        GetOrderDeleteDetailSQL = strSQL
    End Function

    ''' <summary>
    ''' Returns False for negative IDs and True without a query when lChkType is 0. Otherwise it
    ''' returns True if a row with that ID exists in the table chosen by lSubType. An ID of 0 is not
    ''' short-cut; it is queried.
    ''' </summary>
    Public Function IsSubOrderExist(ByVal G_objService As CalvoBex.SysServer, ByVal lChkType As Integer, ByVal lSubType As CalvoBex.SysConst.SvcIDOrderBillConstants, ByVal lID As Integer) As Boolean
        Dim rs As ADODB.Recordset
        Dim strSQL As String

        strSQL = ""
        ' The negative-ID check comes first, so it wins even when lChkType is 0.
        If lID < 0 Then
            IsSubOrderExist = False
            Exit Function
        End If
        If lChkType = 0 Then
            IsSubOrderExist = True
            Exit Function
        End If
        ' Each case selects only its table's key column filtered by that same key. Only whether a
        ' row comes back matters, not its contents.
        Select Case lSubType
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CARGONAME
                strSQL = "Select OrderCargoNameID" _
                         & " from SvcOrderCargoName" _
                         & " Where OrderCargoNameID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CUSTOM
                strSQL = "Select OrderCustomID" _
                         & " from SvcOrderCustom" _
                         & " Where OrderCustomID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_CONSIGNEE
                strSQL = "Select OrderCustomerID" _
                         & " from SvcOrderCustomer" _
                         & " Where OrderCustomerID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_QUANTITY
                strSQL = "Select OrderQuantityID" _
                         & " from SvcOrderQuantity" _
                         & " Where OrderQuantityID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SHIPPER
                strSQL = "Select OrderShipperID" _
                         & " from SvcOrderShipper" _
                         & " Where OrderShipperID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_AIR
                strSQL = "Select OrderAirID" _
                         & " from SvcOrderAir" _
                         & " Where OrderAirID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PORT
                strSQL = "Select OrderPortID" _
                         & " from SvcOrderPort" _
                         & " Where OrderPortID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DANGER
                strSQL = "Select OrderDangerID" _
                         & " from SvcOrderDanger" _
                         & " Where OrderDangerID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_STOCK
                strSQL = "Select OrderStockID" _
                         & " from SvcOrderStock" _
                         & " Where OrderStockID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_PROFIT
                strSQL = "Select OrderProfitID" _
                         & " from SvcOrderProfit" _
                         & " Where OrderProfitID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SEA
                strSQL = "Select OrderSeaID" _
                         & " from SvcOrderSea" _
                         & " Where OrderSeaID=" & lID
            ' Truck customs IDs are checked against SvcTruckBill, although CreateShareObject
            ' creates nothing for this type.
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_TRCUSTOM
                strSQL = "Select TruckBillID" _
                         & " from SvcTruckBill" _
                         & " Where TruckBillID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_DISVSLVOYAGE
                strSQL = "Select OrderDisVslvoyageID" _
                         & " from SvcOrderDisVslvoyage" _
                         & " Where OrderDisVslvoyageID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_SUBQTY
                strSQL = "Select OrderSubQtyID" _
                         & " from SvcOrderSubQty" _
                         & " Where OrderSubQtyID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_VSLVOYAGE
                strSQL = "Select OrderVslvoyageID" _
                         & " from SvcOrderVslvoyage" _
                         & " Where OrderVslvoyageID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_OPERATE
                strSQL = "Select OrderOperateID" _
                         & " from SvcOrderOperate" _
                         & " Where OrderOperateID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_BILL
                strSQL = "Select OrderBillID" _
                         & " from SvcOrderBill" _
                         & " Where OrderBillID=" & lID
            Case CalvoBex.SysConst.SvcIDOrderBillConstants.SVC_OB_HBL
                strSQL = "Select HBillID" _
                         & " from SvcHBill" _
                         & " Where HBillID=" & lID
        End Select
        ' Existence is decided by EOF on the returned recordset alone.
        rs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rs.EOF Then
            IsSubOrderExist = False
        Else
            IsSubOrderExist = True
        End If
    End Function
End Module
