Imports Fennoza.CalvoBex.SysBaseCargo
Imports Fennoza.AWWMSMain.WmsPos
Imports Fennoza.AWSvcMain
Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysMsgDlg
''' <summary>
''' Extends the whole-bill base with transport order work: saving an order with its stock records,
''' generating fee lines from a template, and a chain of status steps. Every status step reads
''' StatusOrderBillType fresh from SvcOrderBill by the id it is given, not from this object's loaded
''' data, so a step can act on any order id. Each step refuses once the stored status has reached
''' that step's own threshold. It may then write a trace, and it hands off to
''' SubMakeOrderBillStatusChg, which writes the new status and a log entry.
''' </summary>
Public Class TrkOrderBill
    Inherits SvcCBWholeBill
    ''' <summary>
    ''' Fills defaults for a new order, fills in missing province numbers from the city table, and
    ''' saves through the base class. It adds two stock rows only when the order was new at the
    ''' start of the call. The return value is the base save's result; the two stock saves do not
    ''' change it.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Captured before the base save runs, so the stock rows depend on the status the object
        ' had on entry, not on its status after saving.
        Dim iMyOldStatus As SysConst.SysObjStatusConstants = Me.ObjStatus
        If Me.ObjStatus = SysConst.SysObjStatusConstants.SysStatusNew Then
            ' An order number the caller already set is kept; only an empty one is replaced by a
            ' newly generated flow number.
            If Me.Obj_OrderBill.OrderBillCode.Length = 0 Then
                Me.Obj_OrderBill.OrderBillCode = Me.G_objService.FL_GenerateFlowNo(SysConst.ExcelFlowType.SvcCBListBill)
            End If
            ' Both types are forced on every new order, overwriting whatever the caller put there.
            Me.Obj_OrderBill.WholePartType = SysConst.SvcCBWholePartType.SvcSelect_ObjectWhole
            Me.Obj_OrderBill.AirSeaType = SysConst.SvcCBOceanType.SvcCBContainerParcel
        End If
        ' The province is looked up only when it is empty and a city number is present. With no
        ' matching MTCity row it stays empty and the save still goes ahead.
        If Me.Obj_Port.LoadProvinceNo.Length = 0 Then
            If Me.Obj_Port.LoadCityNo.Length > 0 Then
                ' Single quotes in the city number are doubled so the value stays inside the SQL
                ' string literal; for example O'K is sent as O''K.
                Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL("Select ProvinceNo From MTCity Where CityNo='" & Replace(Me.Obj_Port.LoadCityNo, "'", "''") & "'", False)
                If Not rdoTemp.EOF Then
                    ' The trimmed province number is written onto the port object, so the base
                    ' save below stores it with the order.
                    Me.Obj_Port.LoadProvinceNo = Me.G_objService.SB_MyTrim(rdoTemp.Fields.Item("ProvinceNo").Value)
                End If
            End If
        End If

        ' Same lookup as for the loading side, applied to the destination city and province.
        If Me.Obj_Port.DestProvinceNo.Length = 0 Then
            If Me.Obj_Port.DestCityNo.Length > 0 Then
                Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL("Select ProvinceNo From MTCity Where CityNo='" & Replace(Me.Obj_Port.DestCityNo, "'", "''") & "'", False)
                If Not rdoTemp.EOF Then
                    Me.Obj_Port.DestProvinceNo = Me.G_objService.SB_MyTrim(rdoTemp.Fields.Item("ProvinceNo").Value)
                End If
            End If
        End If

        ' Province filling happens before this call so that the base save writes the completed
        ' values; if the base save fails, no stock rows are created.
        If MyBase.SaveToDB Then

            ' A new order gets two stock rows: the first for the parking site, the second for the
            ' target site.
            If iMyOldStatus = SysConst.SysObjStatusConstants.SysStatusNew Then
                ' One TrkStock object serves both rows; ClearData between the two saves keeps the
                ' first row's fields from reaching the second.
                Dim objStock = New Fennoza.AWTruckMain.TrkStock
                objStock.SetService(Me.G_objService)
                objStock.OrderBillID = Me.Obj_OrderBill.OrderBillID
                objStock.StockSiteIdx = SysConst.TrkCBStockStatus.TrkCB_ParkingSite
                ' The parking site number is read from system value 26000 at save time.
                objStock.StockSiteNo = Me.G_objService.DB_GetSystemValue(26000)
                objStock.StockSiteType = SysConst.TruckStockType.InParkingSite
                objStock.StockCompanyNo = ""
                ' The maker number is login parameter 101, and the second row uses the same
                ' parameter.
                objStock.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                objStock.MakingDate = Now()
                objStock.StockInDate = Now()
                ' The result of this save is not checked, so the second row is written even if the
                ' first fails.
                objStock.SaveToDB()

                ' The second row sets no StockInDate, unlike the first, so it carries only its
                ' making date.
                objStock.ClearData()
                objStock.OrderBillID = Me.Obj_OrderBill.OrderBillID
                objStock.StockSiteIdx = SysConst.TrkCBStockStatus.TrkCB_TargetSite
                ' The target site number comes from system value 26001.
                objStock.StockSiteNo = Me.G_objService.DB_GetSystemValue(26001)
                objStock.StockSiteType = SysConst.TruckStockType.WaitTargetSite
                objStock.StockCompanyNo = ""
                objStock.MakingPersonNo = Me.G_objService.LG_GetParaStr(101)
                objStock.MakingDate = Now()
                objStock.SaveToDB()
            End If


            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Writes an order-bill log entry through the service passed in, not through Me.G_objService.
    ''' The order id, the car-bill id, lTrkProcessID and lTrkTruckBillID are all forwarded as
    ''' given.
    ''' </summary>
    Public Sub MakeG_MakeLogTMSOrderBill(ByVal G_objService As CalvoBex.SysServer,
                                          ByVal strMsg As String, ByVal lMyOrderBillID As Integer,
                                          ByVal lMyTrkCarBillID As Integer, ByVal lTrkProcessID As Integer,
                                          ByVal lTrkTruckBillID As Integer)
        Call G_MakeLogTMS(G_objService, SysLogType.Log_TMS_OrderBill, strMsg,
                          lMyOrderBillID, lMyTrkCarBillID, lTrkProcessID, lTrkTruckBillID)
    End Sub
    ''' <summary>
    ''' Builds fee lines for an order from the fee template named by its customer's CusAgentNo. Each
    ''' template item becomes one FinFee with an account part (Obj_Acc) and a fee part (Obj_Fee)
    ''' that receive mostly the same values. A positive lMyUnit replaces each item's unit and
    ''' recomputes its amount; zero or a negative value keeps the template amounts. The method
    ''' returns False at the first error, and lines already saved for earlier items stay saved.
    ''' </summary>
    Public Function GenerateOrderBillFee(ByVal lMyOrderBillID As Integer, ByVal lMyUnit As Decimal) As Boolean

        Dim strSql As String = ""
        Dim objPriceFee = New AWFinMain.FunMakeFee
        objPriceFee.SetService(Me.G_objService)
        Dim strFeeGroupNo As String = ""
        Dim subcustomerno As String = ""
        '查询
        strSql = "select     "
        strSql &= vbCrLf & "    CusAgentNo"
        strSql &= vbCrLf & "    ,SubCustomerNo"

        strSql &= vbCrLf & "From"
        strSql &= vbCrLf & "    SvcOrderBill Inner Join SvcOrderCustomer On SvcOrderBill.OrderCustomerID = SvcOrderCustomer.OrderCustomerID"
        strSql &= vbCrLf & "where"
        strSql &= vbCrLf & "    OrderBillID=" & lMyOrderBillID

        ' The order id is a number and is concatenated directly into the SQL text.
        Dim myTable = Me.G_objService.DB_ExecSelectSQLTable(strSql)
        If myTable.Rows.Count <= 0 Then
            ' The message means "order not found".
            Me.ErrorMessage = "找不到订单"
            Return False
        End If
        ' CusAgentNo serves as the fee group number that LoadFromFMSFeeGroup takes as its template
        ' key.
        strFeeGroupNo = Me.G_objService.SB_MyTrim(myTable.Rows(0)("CusAgentNo"))
        subcustomerno = Me.G_objService.SB_MyTrim(myTable.Rows(0)("SubCustomerNo"))

        ' Without a template number nothing can be generated; the message means "no fee template
        ' found under the order".
        If strFeeGroupNo = "" Then
            Me.ErrorMessage = "未找到订单下费用模板"
            Return False
        End If
        ' Loads the template's items into PriceFeeItems for this order. On failure the loader's
        ' own error message is copied up.
        If Not objPriceFee.LoadFromFMSFeeGroup(strFeeGroupNo,
                                               SysConst.SvcTabShareTypeConstants.SvcShareType_Single,
                                               lMyOrderBillID, 0) Then
            Me.ErrorMessage = objPriceFee.ErrorMessage
            Return False
        End If


        ' One FinFee is created once and reused for every template item.
        Dim objFin As AWFinMain.FinFee
        objFin = New AWFinMain.FinFee
        objFin.SetService(Me.G_objService)

        Dim i As Integer
        ' The index runs from 0 to Count-1. An empty template skips the loop, writes no lines and
        ' returns True.
        For i = 0 To objPriceFee.PriceFeeItems.Count - 1

            ' Cleared at the start of each item, so a field that an item's guards leave unset does
            ' not inherit the previous item's value.
            objFin.ClearData()
            objFin.Obj_Acc.OrderBillID = lMyOrderBillID
            objFin.Obj_Fee.OrderBillID = lMyOrderBillID


            ' Every line is made a credit account entry, whatever the template item says.
            objFin.Obj_Acc.InnerType = SysConst.FinAccountInnerConstants.FinAccount_Credit

            ' Throughout this block a negative template value means "not set" and leaves the field
            ' as ClearData left it; only values at or above zero are copied.
            If objPriceFee.PriceFeeItems.Item(i).FeeObjectNo >= 0 Then
                ' A sub-customer on the order overrides the template's fee object on both parts.
                ' For example, sub-customer C01 with template object 5 gives fee object C01; with
                ' no sub-customer it stays 5.
                If subcustomerno.Length > 0 Then
                    objFin.Obj_Acc.FeeObjectNo = subcustomerno
                    objFin.Obj_Fee.FeeObjectNo = subcustomerno
                Else
                    objFin.Obj_Acc.FeeObjectNo = objPriceFee.PriceFeeItems.Item(i).FeeObjectNo
                    objFin.Obj_Fee.FeeObjectNo = objPriceFee.PriceFeeItems.Item(i).FeeObjectNo
                End If
            End If
            ' Fee type, unit price and unit are copied to both parts, so the account and fee
            ' records agree before any override.
            If objPriceFee.PriceFeeItems.Item(i).FeeTypeNo >= 0 Then
                objFin.Obj_Acc.FeeTypeNo = objPriceFee.PriceFeeItems.Item(i).FeeTypeNo
                objFin.Obj_Fee.FeeTypeNo = objPriceFee.PriceFeeItems.Item(i).FeeTypeNo
            End If
            If objPriceFee.PriceFeeItems.Item(i).UnitPrice >= 0 Then
                objFin.Obj_Acc.UnitPrice = objPriceFee.PriceFeeItems.Item(i).UnitPrice
                objFin.Obj_Fee.UnitPrice = objPriceFee.PriceFeeItems.Item(i).UnitPrice
            End If
            If objPriceFee.PriceFeeItems.Item(i).Unit >= 0 Then
                objFin.Obj_Acc.Unit = objPriceFee.PriceFeeItems.Item(i).Unit
                objFin.Obj_Fee.Unit = objPriceFee.PriceFeeItems.Item(i).Unit
            End If
            If objPriceFee.PriceFeeItems.Item(i).FeeAmount >= 0 Then
                ' The template amount is rounded to two decimals through FormatNumber; for example
                ' 12.3456 gives 12.35.
                objFin.Obj_Acc.TotalFeeAmount = FormatNumber(objPriceFee.PriceFeeItems.Item(i).FeeAmount, 2)
                objFin.Obj_Fee.FeeAmount = FormatNumber(objPriceFee.PriceFeeItems.Item(i).FeeAmount, 2)
            End If

            ' A positive unit count replaces the template unit, and the amount becomes UnitPrice
            ' times that count; for example price 3.5 and lMyUnit 4 give 14.00. These overrides
            ' run after the template copies above, so they win.
            If lMyUnit > 0 Then
                ' Items priced by day and weight apply only when the template item's own Unit, not
                ' lMyUnit, lies in the range from StkFromDayCount up to but excluding
                ' StkToDayCount. With 0 and 7, Unit 6 applies and Unit 7 jumps to GOTOUPDATE, so
                ' that item writes no line at all. This range check runs only when lMyUnit is
                ' positive.
                If objPriceFee.PriceFeeItems.Item(i).UnitType = SysConst.SvcUnitTypeConstants.SvcUnit_DayAndWeightCount Then
                    If objPriceFee.PriceFeeItems.Item(i).Unit >= objPriceFee.PriceFeeItems.Item(i).StkFromDayCount AndAlso
                        objPriceFee.PriceFeeItems.Item(i).Unit < objPriceFee.PriceFeeItems.Item(i).StkToDayCount Then
                    Else
                        GoTo GOTOUPDATE
                    End If
                End If

                ' Unit and amount are set on both parts together, so the account total and the fee
                ' amount always match after an override.
                objFin.Obj_Acc.Unit = lMyUnit
                objFin.Obj_Fee.Unit = lMyUnit
                objFin.Obj_Acc.TotalFeeAmount = FormatNumber(objPriceFee.PriceFeeItems.Item(i).UnitPrice * lMyUnit, 2)
                objFin.Obj_Fee.FeeAmount = FormatNumber(objPriceFee.PriceFeeItems.Item(i).UnitPrice * lMyUnit, 2)
            End If

            ' Currency and account type go to both parts under the same non-negative guard; the
            ' currency also selects the exchange rate further down.
            If objPriceFee.PriceFeeItems.Item(i).CurrencyType >= 0 Then
                objFin.Obj_Acc.CurrencyType = objPriceFee.PriceFeeItems.Item(i).CurrencyType
                objFin.Obj_Fee.CurrencyType = objPriceFee.PriceFeeItems.Item(i).CurrencyType
            End If

            If objPriceFee.PriceFeeItems.Item(i).AccountType >= 0 Then
                objFin.Obj_Acc.AccountType = objPriceFee.PriceFeeItems.Item(i).AccountType
                objFin.Obj_Fee.AccountType = objPriceFee.PriceFeeItems.Item(i).AccountType
            End If

            If objPriceFee.PriceFeeItems.Item(i).FeeNote.Length >= 0 Then
                objFin.Obj_Acc.AccountNote = objPriceFee.PriceFeeItems.Item(i).FeeNote
                objFin.Obj_Fee.FeeNote = objPriceFee.PriceFeeItems.Item(i).FeeNote
            End If

            ' FeePayType and ClassNo are set only on the fee part; the account part gets neither
            ' here.
            If objPriceFee.PriceFeeItems.Item(i).FeePayType >= 0 Then
                objFin.Obj_Fee.FeePayType = objPriceFee.PriceFeeItems.Item(i).FeePayType
            End If

            If objPriceFee.PriceFeeItems.Item(i).ClassNo.Length >= 0 Then
                objFin.Obj_Fee.ClassNo = objPriceFee.PriceFeeItems.Item(i).ClassNo
            End If
            ' The tax fields are filled only when the item's TaxAmount is above zero; otherwise
            ' they stay as cleared.
            If objPriceFee.PriceFeeItems.Item(i).TaxAmount > 0 Then
                objFin.Obj_Acc.TaxRateType = objPriceFee.PriceFeeItems.Item(i).TaxAmount
                objFin.Obj_Acc.TotalTaxAmount = FormatNumber(objFin.Obj_Acc.TotalFeeAmount / (objPriceFee.PriceFeeItems.Item(i).TaxAmount / 1000), 2)
                If objPriceFee.PriceFeeItems.Item(i).TaxAmount >= 0 Then
                    objFin.Obj_Acc.TaxAmount = FormatNumber(objFin.Obj_Acc.TotalFeeAmount - objFin.Obj_Acc.TotalTaxAmount, 2)
                End If

            End If

            ' UnitType is copied only when above zero, so a zero unit type stays as cleared,
            ' unlike the non-negative guards elsewhere.
            If objPriceFee.PriceFeeItems.Item(i).UnitType > 0 Then
                objFin.Obj_Acc.UnitType = objPriceFee.PriceFeeItems.Item(i).UnitType
            End If

            ' The credit or debit type goes to both parts, next to the credit InnerType fixed
            ' above.
            If objPriceFee.PriceFeeItems.Item(i).CreditDebitType >= 0 Then
                objFin.Obj_Acc.CreditDebitType = objPriceFee.PriceFeeItems.Item(i).CreditDebitType
                objFin.Obj_Fee.CreditDebitType = objPriceFee.PriceFeeItems.Item(i).CreditDebitType
            End If

            If objPriceFee.PriceFeeItems.Item(i).ProfitCenterNo.Length >= 0 Then
                objFin.Obj_Acc.Costcenter = objPriceFee.PriceFeeItems.Item(i).ProfitCenterNo
            End If

            ' Every account part gets the same external authority constant.
            objFin.Obj_Acc.ExternalAuthority = SysConst.SvcConstExtAuth
            ' Takes the base exchange rate for the item's currency, as of now, for the current
            ' user's department; a negative result leaves ExchangeRate as cleared. The rate is
            ' looked up a second time when it is assigned.
            If AWFinMain.FinFee.GetExchRate(Me.G_objService, SysConst.ChgRateType.ExchBaseRateID, objPriceFee.PriceFeeItems.Item(i).CurrencyType,
                                            Now(), Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserDeptNo)) >= 0 Then
                objFin.Obj_Acc.ExchangeRate = AWFinMain.FinFee.GetExchRate(Me.G_objService, SysConst.ChgRateType.ExchBaseRateID, objPriceFee.PriceFeeItems.Item(i).CurrencyType,
                                                                           Now(), Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserDeptNo))
            End If

            If objPriceFee.PriceFeeItems.Item(i).ProfitCenterNo.Length >= 0 Then
                objFin.Obj_Acc.Costcenter = objPriceFee.PriceFeeItems.Item(i).ProfitCenterNo
            End If

            ' An account part that is not new is saved without checking the result, so that path
            ' never makes the method fail.
            If objFin.Obj_Acc.ObjStatus <> SysConst.SysObjStatusConstants.SysStatusNew Then
                If objFin.SaveToDBNew() Then
                End If
            Else

                ' On new lines the latest-change fields carry the current user and department,
                ' while the maker is the fixed text "System".
                objFin.Obj_Acc.LatestDate = Now()
                objFin.Obj_Acc.LatestPersonNo = Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserNo)
                objFin.Obj_Acc.MakingDate = Now()
                objFin.Obj_Acc.MakingPersonNo = "System"
                objFin.Obj_Acc.DepartmentNo = Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserDeptNo)
                objFin.Obj_Fee.LatestDate = Now()
                objFin.Obj_Fee.LatestPersonNo = Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserNo)
                objFin.Obj_Fee.MakingDate = Now()
                objFin.Obj_Fee.MakingPersonNo = "System"
                objFin.Obj_Fee.DepartmentNo = (Me.G_objService.LG_GetParaStr(SysConst.SystemParaConstants.SysUserDeptNo))
                ' A new line is saved only with a nonzero total, a fee object and a fee type.
                ' Otherwise the method stops with the message "fee generation failed" and skips
                ' the remaining items. For example, an item with amount 0 and no lMyUnit override
                ' fails the whole call.
                If (objFin.Obj_Acc.TotalFeeAmount <> 0 And Len(objFin.Obj_Acc.FeeObjectNo) > 0 And Len(objFin.Obj_Acc.FeeTypeNo) > 0) Then
                    If Not objFin.SaveToDBNew Then
                        Me.ErrorMessage = objFin.ErrorMessage
                        ' A failed save returns at once with the finance object's message, so the
                        ' items after it get no lines.
                        Return False
                    End If
                Else
                    Me.ErrorMessage = "费用生成失败。"
                    Return False
                End If
            End If
' Target of the skip for out-of-range day-and-weight items; control goes straight to the next
' item.
GOTOUPDATE:
        Next i
        ' Reached only when every item was either saved or skipped by the range check.
        Return True
    End Function
    ''' <summary>
    ''' Accepts an order when it has at least one cargo item, a shipper number and a stored status
    ''' below 5. On success it writes an optional trace, saves a business-type order node stamped
    ''' with the current time, and then sets OrderAcptCommit.
    ''' </summary>
    Public Function MakeStatusCommit(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select"
        strTemp &= vbCrLf & vbTab & "SvcOrderBill.OrderBillID,SvcOrderBill.StatusOrderBillType,SvcOrderShipper.ShipperNo"
        strTemp &= vbCrLf & "From "
        strTemp &= vbCrLf & vbTab & "SvcOrderBill Inner Join SvcOrderShipper on SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
        ' The order id is part of the join condition, so only that order's row can come back, and
        ' an order with no matching shipper row returns none.
        strTemp &= vbCrLf & vbTab & "And SvcOrderBill.OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        Dim rdoCar = Me.G_objService.DB_ExecSelectSQLTable(("select TrkCargoItem.CargoItemQty,TrkCargoItem.TrkCargoItemID fr from TrkCargoItem where OrderBillID=" & lMyOrderBillID))
        '判断
        If rdoCar.Rows.Count <= 0 Then
            Me.ErrorMessage = "订单下无货物，无法受理"
            Return False
        End If
        If Not rdoTemp.EOF Then
            ' An empty shipper number stops acceptance; the message says the pickup address is
            ' empty.
            If Me.G_objService.SB_MyTrim(rdoTemp.Fields("ShipperNo").Value) = "" Then
                Me.ErrorMessage = "订单错误，提货地址为空，无法受理"
                Return False
            End If
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            ' Statuses 0 to 4 can be accepted; 5 or higher fails with a message that shows the
            ' current status through its display text.
            If lMyStatus >= 5 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                ' The trace records the status read before the change, because lMyStatus was
                ' fetched before the update.
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If


            Dim objNode = New SvcOrderNode

            objNode.SetService(Me.G_objService)
            ' The node is saved before the status update and its result is not checked, so a
            ' failed node save does not block acceptance.
            objNode.MakeEachSave(lMyOrderBillID, -1, SysConst.SvcTraceTypeConstants.SvcTrace_Biz, Now())
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderAcptCommit)
        Else
            ' Reached when the order row or its shipper row is missing; the message means "data
            ' loading error".
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves the order to pickup stowage when the stored status is below 10. This step takes no
    ''' trace argument and writes none.
    ''' </summary>
    Public Function MakeStatusPickStowage(ByVal lMyOrderBillID As Integer) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 10 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickStowage)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Pickup departure is allowed below 15; for example, status 10 passes and status 15 is refused
    ''' with the current-status message.
    ''' </summary>
    Public Function MakeStatusPickDepart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 15 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickDepart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Pickup arrival is refused from 20 upward; the optional trace is written before the status
    ''' changes.
    ''' </summary>
    Public Function MakeStatusPickArri(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 20 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickArri)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Pickup loading is refused from 25 upward.
    ''' </summary>
    Public Function MakeStatusPickLoad(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 25 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickLoad)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Pickup finished is refused from 30 upward. Before the trace and the status change, the
    ''' order's stock record is stamped with the current time as StockDate.
    ''' </summary>
    Public Function MakeStatusPickOver(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 30 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            ' The update joins SvcOrderBill to SvcOrderStock through OrderStockID. Its result is
            ' not checked, so an order without a stock record still moves on.
            strTemp = "Update SvcOrderStock Set StockDate='" & Me.G_objService.SB_GetTimeNow() & "' From SvcOrderBill,SvcOrderStock Where SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID And SvcOrderBill.OrderBillID=" & lMyOrderBillID
            Me.G_objService.DB_ExecUpdateSQL(strTemp, False)

            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickOver)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Pickup stock-in is refused from 40 upward.
    ''' </summary>
    Public Function MakeStatusPickStkIn(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 40 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderPickStkIn)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Trunk stowage is refused from 45 upward.
    ''' </summary>
    Public Function MakeStatusLongStowage(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 45 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongStowage)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Trunk departure is refused from 50 upward.
    ''' </summary>
    Public Function MakeStatusLongDepart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 50 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongDepart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Transfer arrival is refused from 55 upward.
    ''' </summary>
    Public Function MakeStatusTransArri(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 55 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransArri)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Transfer stowage is refused from 60 upward.
    ''' </summary>
    Public Function MakeStatusTransStowage(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 60 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransStowage)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Transfer departure is refused from 65 upward.
    ''' </summary>
    Public Function MakeStatusTransDepart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 65 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderTransDepart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Partial trunk arrival is refused from 74 upward, one below the 75 used for full arrival. A
    ''' stored status of exactly 74 can therefore still take full arrival but not partial arrival.
    ''' </summary>
    Public Function MakeStatusLongArriPart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 74 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongArriPart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Full trunk arrival is refused from 75 upward.
    ''' </summary>
    Public Function MakeStatusLongArriAll(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 75 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderLongArriAll)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Delivery stock-in is refused from 80 upward.
    ''' </summary>
    Public Function MakeStatusSendStkIn(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 80 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendStkIn)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Delivery stowage needs a trace recorded with CurrOBLStatus 200 for this order and a stored
    ''' status below 85. The trace check comes first, so its message wins even when the order row is
    ''' missing.
    ''' </summary>
    Public Function MakeStatusSendStowage(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)

        ' SubMakeTrace stores the status held before a step, so a trace it wrote matches here only
        ' if the order stood at 200 when that trace was made.
        Dim strTrace As String = "select TrkTraceID from TrkTrace where CurrOBLStatus=200 and OrderBillID=" & lMyOrderBillID
        Dim rdoTrace = Me.G_objService.DB_ExecSelectSQLTable(strTrace)

        If rdoTrace.Rows.Count < 1 Then
            Me.ErrorMessage = "订单跟踪信息中未查询到跟踪,不可操作!"
            Return False
        End If

        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 85 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendStowage)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Delivery departure is refused from 90 upward.
    ''' </summary>
    Public Function MakeStatusSendDepart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 90 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendDepart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Delivery arrival is refused from 95 upward.
    ''' </summary>
    Public Function MakeStatusSendArri(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 95 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendArri)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unloading is refused from 100 upward.
    ''' </summary>
    Public Function MakeStatusSendUnload(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 100 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendUnload)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unloading finished is refused from 105 upward. Before the trace and the status change, it
    ''' stamps StockOutDate on the order's stock record with the current time.
    ''' </summary>
    Public Function MakeStatusSendUnloadOver(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 105 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If

            strTemp = "Update SvcOrderStock Set StockOutDate='" & Me.G_objService.SB_GetTimeNow() & "' From SvcOrderBill,SvcOrderStock Where SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID And SvcOrderBill.OrderBillID=" & lMyOrderBillID
            ' Unlike the pickup stamp, this update call passes no second argument; its result is
            ' not checked either.
            Me.G_objService.DB_ExecUpdateSQL(strTemp)
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendUnloadOver)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Partial sign-off is refused from 199 upward, so it stays possible at any status below full
    ''' sign-off's 200.
    ''' </summary>
    Public Function MakeStatusSendSignPart(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 199 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendSignPart)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Full sign-off runs three checks in order: the fee rule, a trace at 200, and a stored status
    ''' below 200. The first check that fails decides the message.
    ''' </summary>
    Public Function MakeStatusSendSignAll(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)

        Dim strTrace As String = "select TrkTraceID from TrkTrace where CurrOBLStatus=200 and OrderBillID=" & lMyOrderBillID
        Dim rdoTrace = Me.G_objService.DB_ExecSelectSQLTable(strTrace)

        Dim strAcc As String = "select SvcOrderBill.OrderBillID from SvcOrderBill"
        strAcc &= " left join SvcAccount on SvcOrderBill.OrderBillID=SvcAccount.OrderBillID "
        strAcc &= " left join MTFeeType on SvcAccount.FeeTypeNo=MTFeeType.FeeTypeNo "
        ' The left joins keep the order row even when it has no accounts. A row with SingleType 0
        ' passes on its own, a row with SingleType 2 passes only when a fee line's type name
        ' contains 加急 ("urgent"), and any other value gives no row.
        strAcc &= " where ((MTFeeType.FeeTypeNameC like '%加急%' and SingleType=2) or SingleType=0) and SvcOrderBill.orderbillid= " & lMyOrderBillID
        Dim rdoAcc = Me.G_objService.DB_ExecSelectSQLTable(strAcc)

        If rdoAcc.Rows.Count <= 0 Then
            ' The message means "urgent order has no urgent fee added, cannot sign".
            Me.ErrorMessage = "加急订单未添加加急费用，不能签收"
            Return False
        End If

        If rdoTrace.Rows.Count < 1 Then
            Me.ErrorMessage = "订单跟踪信息中未查询到跟踪,不可操作!"
            Return False
        End If

        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 200 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderSendSignAll)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Business end is refused from 205 upward.
    ''' </summary>
    Public Function MakeStatusEndBiz(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 205 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderEndBiz)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Finance end is refused from 210 upward.
    ''' </summary>
    Public Function MakeStatusEndFin(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 210 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderEndFin)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Final close is refused from 215 upward.
    ''' </summary>
    Public Function MakeStatusEndOver(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 215 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderEndOver)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Cancellation uses the same 210 threshold as finance end. An order past business end (205)
    ''' but below finance end can still be cancelled.
    ''' </summary>
    Public Function MakeStatusOrderEndCancel(ByVal lMyOrderBillID As Integer, Optional ByVal oTrace As Object = Nothing) As Boolean
        Dim strTemp As String = "Select StatusOrderBillType From SvcOrderBill Where OrderBillID=" & lMyOrderBillID
        Dim rdoTemp = Me.G_objService.DB_ExecSelectSQL(strTemp, False)
        If Not rdoTemp.EOF Then
            Dim lMyStatus As Integer = CInt(Me.G_objService.SB_MyVal(rdoTemp.Fields("StatusOrderBillType").Value))
            If lMyStatus >= 210 Then
                Me.ErrorMessage = "当前状态为" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus) & ",不可操作!"
                Return False
            End If
            If oTrace IsNot Nothing Then
                Me.SubMakeTrace(oTrace, lMyOrderBillID, lMyStatus)
            End If
            Return Me.SubMakeOrderBillStatusChg(lMyOrderBillID, SysConst.TMSOrderStatus.OrderEndCancel)
        Else
            Me.ErrorMessage = "装载数据错误!"
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the new status without reading it again, so the calling step must do the state check.
    ''' On success it logs "order status moved to" followed by the status's display text.
    ''' </summary>
    Private Function SubMakeOrderBillStatusChg(ByVal lMyOrderBillID As Integer, ByVal lMyStatus As SysConst.TMSOrderStatus,
                                               Optional ByVal strDate As String = "", Optional ByVal bMakeTrace As Boolean = False) As Boolean
        ' Both values are numbers, concatenated into the SQL text as they are.
        Dim strTemp = "Update SvcOrderBill Set StatusOrderBillType=" & lMyStatus & " Where OrderBillID=" & lMyOrderBillID
        If Me.G_objService.DB_ExecUpdateSQL(strTemp) Then
            '记录LOG
            Call G_MakeLogTMS(Me.G_objService, SysLogType.Log_TMS_OrderBill, "订单状态操作至" & Me.G_objService.CO_ConvertToString(SysConst.AllConstants.Constant_OrderBillStatus, lMyStatus),
                               lMyOrderBillID, -1, -1, -1)
            Dim i = -1
            Select Case lMyStatus
                Case SysConst.TMSOrderStatus.OrderAcptInit

                Case SysConst.TMSOrderStatus.OrderAcptCommit : i = 1
                Case SysConst.TMSOrderStatus.OrderPickStowage : i = 2
                Case SysConst.TMSOrderStatus.OrderPickDepart : i = 3
                Case SysConst.TMSOrderStatus.OrderPickArri : i = 4
                Case SysConst.TMSOrderStatus.OrderPickLoad : i = 5
                Case SysConst.TMSOrderStatus.OrderPickOver : i = 6
                Case SysConst.TMSOrderStatus.OrderPickStkIn : i = 7
                Case SysConst.TMSOrderStatus.OrderLongStowage : i = 8
                Case SysConst.TMSOrderStatus.OrderLongDepart : i = 9
                Case SysConst.TMSOrderStatus.OrderTransArri : i = 10
                Case SysConst.TMSOrderStatus.OrderTransStowage
                Case SysConst.TMSOrderStatus.OrderTransDepart
                Case SysConst.TMSOrderStatus.OrderLongArriPart : i = 11
                Case SysConst.TMSOrderStatus.OrderLongArriAll : i = 12
                Case SysConst.TMSOrderStatus.OrderSendStkIn : i = 13
                Case SysConst.TMSOrderStatus.OrderSendStowage : i = 14
                Case SysConst.TMSOrderStatus.OrderSendDepart : i = 15
                Case SysConst.TMSOrderStatus.OrderSendArri : i = 16
                Case SysConst.TMSOrderStatus.OrderSendUnload : i = 17
                Case SysConst.TMSOrderStatus.OrderSendUnloadOver : i = 18
                Case SysConst.TMSOrderStatus.OrderSendSignPart : i = 19
                Case SysConst.TMSOrderStatus.OrderSendSignAll : i = 20
                Case SysConst.TMSOrderStatus.OrderEndOver : i = 20
                Case SysConst.TMSOrderStatus.OrderEndCancel

            End Select

            If i >= 1 Then
            End If


            Return True
        Else
            ' When the update fails, the service's error message becomes this object's
            ' ErrorMessage, and no log entry is written.
            Me.ErrorMessage = Me.G_objService.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' Saves a trace for the order, stamped with the given status and a manual source. Any
    ''' exception, including oTrace not being a TrkTrace, is caught and written to the debug log, so
    ''' a failed trace never stops the status step that called it.
    ''' </summary>
    Private Sub SubMakeTrace(ByVal oTrace As Object, ByVal lMyOrderBillID As Integer, ByVal lMyOrderBillStatus As Integer)
        Try
            Dim rdoTemp = DirectCast(oTrace, TrkTrace)
            Dim objTrace = New TrkTrace
            objTrace.SetService(Me.G_objService)
            ' objTrace is a new object filled through MakeCopy; only it is saved, never the
            ' caller's instance, so the caller's object keeps its own OrderBillID and status.
            objTrace.MakeCopy(rdoTemp, objTrace)
            objTrace.OrderBillID = lMyOrderBillID
            objTrace.CurrOBLStatus = lMyOrderBillStatus
            objTrace.TraceFromType = OBLTraceFromConstants.TraceManual
            objTrace.SaveToDB()
        Catch ex As Exception
            Me.G_objService.Sys_WriteDebug("OrderBill_SubMakeTrace", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Takes comma-separated ids such as "12,15" and runs GenerateOrderBillFee for each with unit
    ''' -1, so template amounts are used. A failing id sets the result to False, but the ids after
    ''' it are still processed.
    ''' </summary>
    Public Function CancelOrderSpell(ByVal strMyOrderBillID As String) As Boolean

        Dim bMyResult As Boolean = True
        For i = 1 To Me.G_objService.SB_SeperateGetCount(strMyOrderBillID, ",")
            ' CInt throws on a non-numeric item, and that exception ends the loop instead of
            ' giving False.
            Dim lMyOrderBillID As Integer = CInt(Me.G_objService.SB_SeperateGetItem(strMyOrderBillID, i, ","))
            If Not Me.GenerateOrderBillFee(lMyOrderBillID, -1) Then bMyResult = False
        Next
        Return bMyResult
    End Function

    ''' <summary>
    ''' 统计订单：货物明细（TrkCargoItem）的件数、重量、体积合计写入订单数量（SvcOrderQuantity）。
    ''' </summary>
    Public Sub MakeTotal(ByVal lMyOrderBillID As Integer)
        If lMyOrderBillID < 1 Then Exit Sub
        Dim strSQL As String = "Update SvcOrderQuantity Set "
        strSQL &= "QuantityCount=(Select ISNULL(SUM(CargoItemQty),0) From TrkCargoItem Where OrderBillID=" & lMyOrderBillID & "),"
        strSQL &= "WeightCount=(Select ISNULL(SUM(CargoItemWT),0) From TrkCargoItem Where OrderBillID=" & lMyOrderBillID & "),"
        strSQL &= "VolumnCount=(Select ISNULL(SUM(CargoItemVol),0) From TrkCargoItem Where OrderBillID=" & lMyOrderBillID & ")"
        strSQL &= " Where OrderQuantityID=(Select OrderQuantityID From SvcOrderBill Where OrderBillID=" & lMyOrderBillID & ")"
        Me.G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub
End Class
