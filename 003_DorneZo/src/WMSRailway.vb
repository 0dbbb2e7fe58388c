' Turns selected railway records into downstream documents: a warehouse inbound order, a warehouse
' outbound sale, or a road transport order bill. Each builder takes matching comma-separated ID
' and quantity lists. It first checks that the records share one header row, then builds one
' detail item per record whose requested quantity fits the remaining balance. It saves the header
' and then each item. After every item save, CheckTotal recomputes that record's cumulative
' weights, so later balance checks see the new allocations. SafeIDList cleans the ID list before
' it is placed in SQL.
Imports ADODB
Imports Fennoza.AWWMSMain


''' <summary>
''' Extends the base railway entity. Builder methods load further instances of this class to read
''' each selected record's tonnage and cumulative weights.
''' </summary>
Public Class WMSRailway
    Inherits LanleTec.WMSRailway
    ''' <summary>
    ''' Holds the reason for the last failed builder call. Nothing clears it on success, so read it
    ''' only after a call returns False.
    ''' </summary>
    Private strErrorMsg As String

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns True once the header and every item are saved. lOBLID receives the new order bill ID
    ''' as soon as the header saves, and stays -1 if the header fails.
    ''' </summary>
    Public Function MakeRailwayToWMSOrderIn(ByVal lRailwayIDs As String, ByVal lQtys As String, Optional ByRef lOBLID As Integer = -1) As Boolean
        Dim i As Integer
        Dim lKeyID As Integer
        Dim lQty As Decimal
        Dim strSQL As String
        Dim objRS As Recordset
        Dim objPreItem As Fennoza.AWWMSMain.WMSInPreItem
        Dim objItem As Fennoza.AWWMSMain.WMSInPreItem
        Dim lCount As Integer
        Dim obj_Order As New SvcCBWholeBill
        obj_Order.SetService(Me.G_objService)
        Dim lRailwayB As New WMSRailway
        lRailwayB.SetService(Me.G_objService)
        ' Grouping by the six header columns gives one row per distinct combination among the
        ' selected records. That row then supplies every header value below.
        strSQL = "Select OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo From WMSRailway Where RailwayID In(" & SafeIDList(lRailwayIDs) & ") Group by OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo"
        objRS = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRS.EOF = False Then
            ' A second group means the records differ in at least one of the six grouped columns,
            ' so no single header could describe them; nothing is saved in that case.
            If objRS.RecordCount > 1 Then
                strErrorMsg = "所选物料明细导入日期、客户合同号、存货方、仓库、收货人必须一致！"
                MakeRailwayToWMSOrderIn = False
                Exit Function
            End If
            Dim objPreItemList As ArrayList
            objPreItemList = New ArrayList

            'general item
            lCount = Me.G_objService.SB_SeperateGetCount(lRailwayIDs, ",")
            ' IDs and quantities are paired by position. For example, "5,9" with "3.5,2" gives
            ' record 5 with 3.5 and record 9 with 2.
            For i = 1 To lCount
                lKeyID = Me.G_objService.SB_SeperateGetItem(lRailwayIDs, i, ",")
                lQty = Me.G_objService.SB_SeperateGetItem(lQtys, i, ",")
                ' A record that fails to load is skipped without an error, so the order can hold
                ' fewer items than IDs passed in.
                If lRailwayB.LoadFromDB(lKeyID) = True Then
                    ' The balance is tonnage minus inbound and transferred weight. For example,
                    ' tonnage 50, inbound 20 and transferred 10 leave 20. A quantity of 25 is
                    ' rejected, and 20 is accepted.
                    If lQty > lRailwayB.TonageCount - lRailwayB.CumInMainWeight - lRailwayB.CumTransWeight Then
                        strErrorMsg = "KeyID=" & lKeyID & ",输入数量" & lQty & "不能大于结余数量！"
                        MakeRailwayToWMSOrderIn = False
                        Exit Function
                    End If

                    objPreItem = New Fennoza.AWWMSMain.WMSInPreItem
                    objPreItem.SetService(Me.G_objService)
                    objPreItem.InPreItemOut2ID = lRailwayB.RailwayID
                    objPreItem.InPreItemQty = lQty
                    objPreItem.InPreItemCargoNo = lRailwayB.StockCode
                    ' Called once the cargo number is set; the style and match fields are assigned
                    ' afterwards, so the railway values below are what the item keeps.
                    objPreItem.MakeDefFromMaterial()
                    objPreItem.InPreItemStyleNo = lRailwayB.ModelCode
                    objPreItem.InPreItemMatch2No = lRailwayB.CarCode
                    objPreItem.InPreItemMatch3No = lRailwayB.Factory
                    objPreItemList.Add(objPreItem)
                End If
            Next i
            ' Header values come from the single grouped row, not from each loaded record.
            obj_Order.Obj_OrderBill.OMSLSOrderID = Me.G_objService.SB_MyVal(objRS.Fields("OMSLsOrderID").Value)
            obj_Order.Obj_OrderBill.MakingDate = CType(objRS.Fields("InPutDate").Value, Date)
            obj_Order.Obj_Customer.CustomerCode = objRS.Fields("ContracCode").Value
            obj_Order.Obj_Customer.CustomerNo = objRS.Fields("StockCustomerNo").Value
            obj_Order.Obj_Stock.StockCompanyNo = objRS.Fields("WarehouseNo").Value
            obj_Order.Obj_Shipper.ShipperNo = objRS.Fields("ConsigneeNo").Value
            obj_Order.Obj_OrderBill.OpNo = Me.G_objService.LG_GetParaStr(101)
            obj_Order.Obj_OrderBill.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
            obj_Order.Obj_OrderBill.OBLInnerType = 200
            obj_Order.Obj_Stock.StockDate = Now()
            ' The stock cut-off is three hours after the stock date, both taken from the current
            ' clock.
            obj_Order.Obj_Stock.StockCutDate = DateAdd(DateInterval.Hour, 3, Now())
            obj_Order.Obj_OrderBill.AirSeaType = 30
            obj_Order.Obj_OrderBill.ImExType = 0
            obj_Order.Obj_OrderBill.WholePartType = 1101
            obj_Order.Obj_OrderBill.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            obj_Order.Obj_OrderBill.OrderBillCode =
                          Me.G_objService.FL_GenerateFlowNo(1020, "")
            ' Items are saved only after the header, because each one needs the header's generated
            ' OrderBillID.
            If obj_Order.SaveToDB = True Then
                lOBLID = obj_Order.Obj_OrderBill.OrderBillID
                objItem = New Fennoza.AWWMSMain.WMSInPreItem
                For Each objItem In objPreItemList
                    objItem.OrderBillID = obj_Order.Obj_OrderBill.OrderBillID
                    If objItem.SaveToDB = True Then
                        ' Recomputing totals after each item save keeps the record's cumulative
                        ' weights equal to the sum of all its saved items.
                        CheckTotal(objItem.InPreItemOut2ID)
                    Else
                        strErrorMsg = "生成错误,保存明细失败！"
                        Return False
                    End If
                Next
                Return True
            End If
        Else
            strErrorMsg = "生成错误,未找到对应物料明细！"
            MakeRailwayToWMSOrderIn = False
            Exit Function
        End If
        ' Reached only when the header save fails.
        strErrorMsg = "生成错误,保存单据失败！"
        Return False
    End Function

    ''' <summary>
    ''' Follows the same steps as MakeRailwayToWMSOrderIn but creates an outbound sale. The items
    ''' link to the sale's OutPreMainID, and lOutSaleID receives OutSaleID, staying -1 if the sale
    ''' header does not save.
    ''' </summary>
    Public Function MakeRailwayToWMSOrderOutSale(ByVal lRailwayIDs As String, ByVal lQtys As String, Optional ByRef lOutSaleID As Integer = -1) As Boolean
        Dim i As Integer
        Dim lKeyID As Integer
        Dim lQty As Decimal
        Dim objOutSale As New WMSOPOutSale
        objOutSale.SetService(Me.G_objService)
        Dim lRailwayB As New WMSRailway
        lRailwayB.SetService(Me.G_objService)
        Dim strSQL As String
        Dim objRS As Recordset
        strSQL = "Select OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo From WMSRailway Where RailwayID In(" & SafeIDList(lRailwayIDs) & ") Group by OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo"
        objRS = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRS.EOF = False Then
            If objRS.RecordCount > 1 Then
                strErrorMsg = "所选物料明细导入日期、客户合同号、存货方、仓库、收货人必须一致！"
                MakeRailwayToWMSOrderOutSale = False
                Exit Function
            End If
            Dim objPreItemList As ArrayList
            objPreItemList = New ArrayList
            Dim lCount As Integer
            'general item
            Dim objPreItem As WMSOutPreItem
            Dim objItem As WMSOutPreItem
            lCount = Me.G_objService.SB_SeperateGetCount(lRailwayIDs, ",")
            For i = 1 To lCount
                lKeyID = Me.G_objService.SB_SeperateGetItem(lRailwayIDs, i, ",")
                lQty = Me.G_objService.SB_SeperateGetItem(lQtys, i, ",")

                If lRailwayB.LoadFromDB(lKeyID) = True Then
                    ' The same balance rule as the inbound builder applies: tonnage minus inbound
                    ' and transferred weight. Road bill weight is not subtracted here.
                    If lQty > lRailwayB.TonageCount - lRailwayB.CumInMainWeight - lRailwayB.CumTransWeight Then
                        strErrorMsg = "KeyID=" & lKeyID & ",输入数量" & lQty & "不能大于结余数量！"
                        MakeRailwayToWMSOrderOutSale = False
                        Exit Function
                    End If
                    objPreItem = New WMSOutPreItem
                    objPreItem.SetService(Me.G_objService)
                    objPreItem.PreOutExt2ID = lRailwayB.RailwayID
                    objPreItem.OutPreItemQty = lQty
                    objPreItem.OutPreItemCargoNo = lRailwayB.StockCode
                    objPreItem.MakeDefFromMaterial()
                    objPreItem.OutPreItemStyleNo = lRailwayB.ModelCode
                    objPreItem.OutPreItemMatch2No = lRailwayB.CarCode
                    objPreItem.OutPreItemMatch3No = lRailwayB.Factory
                    objPreItemList.Add(objPreItem)
                End If
            Next i
            objOutSale.OutPayType = 3
            objOutSale.InPayType = 3
            ' The grouped InPutDate serves as both making date and sale date. The contract code
            ' fills both customer codes, while the stock customer and consignee become source and
            ' target.
            objOutSale.MakingDate = CType(objRS.Fields("InPutDate").Value, Date)
            objOutSale.OutSaleDate = CType(objRS.Fields("InPutDate").Value, Date)
            objOutSale.CustomerFromCode = objRS.Fields("ContracCode").Value
            objOutSale.CustomerToCode = objRS.Fields("ContracCode").Value
            objOutSale.CustomerFromNo = objRS.Fields("StockCustomerNo").Value
            objOutSale.CustomerToNo = objRS.Fields("ConsigneeNo").Value
            objOutSale.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            objOutSale.DepartmentNo = Me.G_objService.LG_GetParaStr(100)
            objOutSale.WareHouseFromNo = objRS.Fields("WarehouseNo").Value
            If objOutSale.SaveToDB = True Then
                lOutSaleID = objOutSale.OutSaleID
                ' OMSLsOrderID is written with a separate UPDATE keyed on the OutSaleID just
                ' generated, so this must run after the save succeeds.
                Me.G_objService.DB_ExecUpdateSQL("Update WMSOPOutSale Set OMSLsOrderID=" & Me.G_objService.SB_MyVal(objRS.Fields("OMSLsOrderID").Value) & " Where OutSaleID=" & objOutSale.OutSaleID, False)
                objItem = New WMSOutPreItem
                For Each objItem In objPreItemList
                    ' Items attach to the sale through OutPreMainID, which is only available after
                    ' the sale is saved.
                    objItem.OutPreMainID = objOutSale.OutPreMainID
                    If objItem.SaveToDB = True Then
                        CheckTotal(objItem.PreOutExt2ID)
                    Else
                        strErrorMsg = "生成错误,保存明细失败！"
                        Return False
                    End If
                Next
                Return True
            End If
            ' Reached only when the sale header save fails; execution then falls through to the
            ' shared False return.
            strErrorMsg = "生成错误,保存单据失败！"
        Else
            strErrorMsg = "生成错误,未找到对应物料明细！"
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rebuilds three cumulative weights for one railway record from the item tables, rather than
    ''' adding the latest quantity. Repeated calls therefore give the same result, and deleted items
    ''' drop out on the next call.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim strSQL As String = ""
        strSQL &= vbCrLf & "Update "
        strSQL &= vbCrLf & vbTab & "WMSRailway "
        strSQL &= vbCrLf & "Set"
        ' ISNULL turns the sum over no matching rows into 0, so a record without items gets 0
        ' instead of NULL.
        strSQL &= vbCrLf & vbTab & "CumInMainWeight=(Select ISNULL(SUM(InPreItemQty),0) From  WMSInPreItem Where  InPreItemOut2ID =WMSRailway.RailwayID)," '入库重量
        strSQL &= vbCrLf & vbTab & "CumTransWeight=(Select ISNULL(SUM(OutPreItemQty),0) From  WMSOutPreItem Where  PreOutExt2ID =WMSRailway.RailwayID)," '转出重量
        ' Road bill weight is summed from TrkCargoItem rows linked by RailwayID. This is the value
        ' the road builder subtracts in its balance check.
        strSQL &= vbCrLf & vbTab & "CumCarBillWeight=(Select ISNULL(SUM(TrkCargoItem.CargoItemQty),0)From TrkCargoItem Where TrkCargoItem.RailwayID=WMSRailway.RailwayID)"
        strSQL &= vbCrLf & "Where "
        ' lKeyID is an Integer, so concatenating it puts only digits into the WHERE clause.
        strSQL &= vbCrLf & vbTab & "WMSRailway.RailwayID=" & lKeyID

        Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub

    ''' <summary>
    ''' 铁路数据生成公路
    ''' </summary>
    Public Function MakeRailwayToTMSOrderBill(strMyRailwayID As String, strMyQty As String)
        ' The return type is undeclared, so the result comes back as Object holding a Boolean.
        ' Callers can read the failure reason from ErrorMessage.
        Dim lRailway As New WMSRailway
        lRailway.SetService(Me.G_objService)
        Dim objOrderbill As New SvcCBWholeBill
        objOrderbill.SetService(Me.G_objService)
        ' The same one-group rule applies as for the warehouse builders. Only the OMSLsOrderID,
        ' contract code and stock customer columns are copied to this bill; the date, warehouse
        ' and consignee values are only used in the consistency check.
        Dim strSQL As String = "Select OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo From WMSRailway Where RailwayID In(" & SafeIDList(strMyRailwayID) & ") Group by OMSLsOrderID,InPutDate,ContracCode,StockCustomerNo,WarehouseNo,ConsigneeNo"
        Dim objRS As Recordset = Me.G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRS.EOF = False Then
            If objRS.RecordCount > 1 Then
                strErrorMsg = "所选物料明细导入日期、客户合同号、存货方、仓库、收货人必须一致！"
                MakeRailwayToTMSOrderBill = False
                Exit Function
            End If

            Dim objPreItemList As ArrayList
            objPreItemList = New ArrayList
            Dim lCount As Integer
            Dim objCargoItem As Fennoza.AWTruckMain.TrkCargoItem
            lCount = Me.G_objService.SB_SeperateGetCount(strMyRailwayID, ",")
            Dim i As Integer
            Dim lKeyID As Integer
            Dim lQty As Decimal
            For i = 1 To lCount
                lKeyID = Me.G_objService.SB_SeperateGetItem(strMyRailwayID, i, ",")
                lQty = Me.G_objService.SB_SeperateGetItem(strMyQty, i, ",")

                If lRailway.LoadFromDB(lKeyID) = True Then
                    ' The road balance also subtracts road bill weight. For example, tonnage 50,
                    ' inbound 20, transferred 10 and road 5 leave 15.
                    If lQty > lRailway.TonageCount - lRailway.CumInMainWeight - lRailway.CumTransWeight - lRailway.CumCarBillWeight Then
                        strErrorMsg = "KeyID=" & lKeyID & ",输入数量" & lQty & "不能大于结余数量！"
                        MakeRailwayToTMSOrderBill = False
                        Exit Function
                    End If
                    objCargoItem = New Fennoza.AWTruckMain.TrkCargoItem
                    objCargoItem.SetService(Me.G_objService)
                    objCargoItem.RailwayID = lRailway.RailwayID
                    objCargoItem.TrkCargoNo = lRailway.StockCode
                    objCargoItem.TrkCargoName = lRailway.CargoName
                    objCargoItem.CargoItemQty = lQty
                    ' Every cargo item gets the fixed package unit "T".
                    objCargoItem.CargoItemPackage = "T"
                    objCargoItem.CargoItemCodeNo = lRailway.CarCode
                    objCargoItem.CargoItemStyleNo = lRailway.ModelCode
                    objPreItemList.Add(objCargoItem)
                End If
            Next i
            ' Apart from the order and customer fields, the header's section, department,
            ' sub-department, stock company and operator values come from LG_GetParaStr, not from
            ' the railway rows.
            objOrderbill.Obj_OrderBill.OMSLSOrderID = Me.G_objService.SB_MyVal(objRS.Fields("OMSLsOrderID").Value)
            objOrderbill.Obj_Customer.CustomerCode = objRS.Fields("ContracCode").Value
            objOrderbill.Obj_Customer.CustomerNo = objRS.Fields("StockCustomerNo").Value
            objOrderbill.Obj_OrderBill.OpNo = Me.G_objService.LG_GetParaStr(101)
            objOrderbill.Obj_OrderBill.OBLInnerType = 182
            objOrderbill.Obj_OrderBill.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
            objOrderbill.Obj_OrderBill.MakingDate = Now()
            objOrderbill.Obj_OrderBill.OrderBillCode =
                         Me.G_objService.FL_GenerateFlowNo(1300, "")
            objOrderbill.Obj_OrderBill.SectionNo = Me.G_objService.LG_GetParaStr(111)
            objOrderbill.Obj_OrderBill.DepartmentNo = Me.G_objService.LG_GetParaStr(112)
            objOrderbill.Obj_OrderBill.SubDepNo = Me.G_objService.LG_GetParaStr(100)
            objOrderbill.Obj_Stock.StockCompanyNo = Me.G_objService.LG_GetParaStr(110)
            objOrderbill.Obj_OrderBill.ShippingDate = Now() '装车时间 申请时间
            ' Cargo items are saved after the bill so that each can carry the new OrderBillID.
            If objOrderbill.SaveToDB = True Then
                Dim objItem1 As New Fennoza.AWTruckMain.TrkCargoItem
                For Each objItem1 In objPreItemList
                    objItem1.OrderBillID = objOrderbill.Obj_OrderBill.OrderBillID
                    If objItem1.SaveToDB = True Then
                        ' Recomputing through RailwayID makes the new cargo quantity count in
                        ' CumCarBillWeight for the next road balance check.
                        CheckTotal(objItem1.RailwayID)
                    Else
                        strErrorMsg = "生成错误,保存明细失败！"
                        Return False
                    End If
                Next
                Return True
            End If
        Else
            strErrorMsg = "生成错误,未找到对应物料明细！"
            MakeRailwayToTMSOrderBill = False
            Exit Function
        End If
        strErrorMsg = "生成错误,保存单据失败！"
        Return False
    End Function

    ''' <summary>
    ''' Builds the ID list used inside the SQL IN clause by keeping only entries that parse as Long.
    ''' For example, "12, x,7" becomes "12,7". If no entry parses, an empty string is returned.
    ''' </summary>
    Private Function SafeIDList(ByVal strIDs As String) As String
        Dim lIDs As New List(Of String)
        Dim lID As Long
        For Each strID As String In Split(strIDs, ",")
            ' Trim allows spaces around the commas. Re-emitting the parsed number means only
            ' digits and an optional sign reach the SQL.
            If Long.TryParse(Trim(strID), lID) Then
                lIDs.Add(lID.ToString())
            End If
        Next
        Return String.Join(",", lIDs)
    End Function


End Class
