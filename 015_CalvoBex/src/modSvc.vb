''' <summary>
''' Freight-service helpers over an ADO connection: they look up linked sub-record IDs of house
''' bills, order bills and pre-orders, price air shipments from a tariff table, compare a house bill
''' against its order bill, validate air waybill and container numbers, and compute chargeable
''' weights. FC_GetHBillTotalSQL ties several of them together: it resolves keys through
''' FC_GetSubOrderBillID, sums the house bills' quantities and calls FC_GetAirFeeWeightCount to
''' build an UPDATE string that the caller must run itself. Queries are built by concatenating keys
''' into SQL text. FC_UpdateOrderBillProfit hands the profit calculation to a stored procedure.
''' </summary>
Friend Module modSvc
    'Function'Desc:
    '    FC_GetSubOrderBillID(lLanguage,G_Connection,lTableType,lMasterKey,lIDIndex)
    '                                    --------- Return OrderBillID Like OrderAirID ,OrderQuantityID...
    '        Param:
    '               lTableType    -------------SvcHBill or SvcOrderBill
    '               lMasterKey    -------------HBillID Or OrderBillID
    '               lIDIndex        -------------
    '
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function FC_GetSubOrderBillID(ByVal lLanguage As Integer, ByRef G_Connection As ADODB.Connection, ByVal lTableType As SysConst.SvcTabShareTypeConstants, ByVal lMasterKey As Integer, ByVal lIDIndex As SysConst.SvcIDOrderBillConstants) As Integer
        ' Reads the master row by its key and returns the integer in the column chosen by
        ' lIDIndex, such as the OrderQuantityID of an order bill; -1 means no row matched, and a
        ' null column comes back as whatever DBCvt_MyVal makes of it.
        Dim objRec As ADODB.Recordset
        Dim strSQL As String
        Dim strTable As String = ""
        Dim strID As String = ""
        Dim lResult As Integer = -1

        ' Each table type maps to its own table and primary-key column, so callers can read
        ' sub-IDs of house bills, order bills or pre-orders through the same code.
        Select Case lTableType
            Case SysConst.SvcTabShareTypeConstants.TabShareHBill
                strTable = "SvcHBill"
                strID = "HBillID"
            Case SysConst.SvcTabShareTypeConstants.TabShareOrderBill
                strTable = "SvcOrderBill"
                strID = "OrderBillID"
            Case SysConst.SvcTabShareTypeConstants.TabSharePreOrder
                strTable = "SvcPreOrder"
                strID = "PreOrderID"
        End Select
        strSQL = "Select * from " & strTable & " Where " & strID & "=" & lMasterKey
        objRec = G_Connection.Execute(strSQL)
        If Not objRec.EOF Then
            ' The column name is not fixed here; DBSys_ConvertConst derives it from lIDIndex, so
            ' which column is read depends on that mapping.
            lResult = DBCvt_MyVal(objRec.Fields(DBSys_ConvertConst(lLanguage, False, 20, lIDIndex, 0)).Value)
        End If
        objRec.Close()

        FC_GetSubOrderBillID = lResult
    End Function

    'Desc
    '  GetAirRateClass
    '  Return like "N" or "Q" or "M"
    '
    '
    Public Function FC_GetAirRateClass(ByRef G_Connection As ADODB.Connection, ByVal lOrderBillID As Integer, ByVal dFeeWeight As Double, ByRef dUnirPrice As Double) As String
        ' Returns the rate class for the chargeable weight and writes the matching price into
        ' dUnirPrice, using the first TsMBLAirPri row whose AllDelPortNos contains the order
        ' bill's delivery port; an empty result means no tariff row was found, and dUnirPrice then
        ' keeps the caller's value.
        Dim objTsMBLSubPri As ADODB.Recordset
        Dim objRec As ADODB.Recordset
        Dim strSQL As String
        Dim strRateClass As String = ""
        Dim lPortNo As String = ""

        ' With no order bill (key 0 or less) lPortNo stays empty, so the LIKE below becomes '%%'
        ' and the first tariff row with any non-null port list is used.
        If (lOrderBillID > 0) Then
            objRec = G_Connection.Execute("Select DeliveryPortNo From SvcOrderBill,SvcOrderPort Where SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID And OrderBillID=" & lOrderBillID)
            If Not objRec.EOF Then
                lPortNo = DBCvt_MyTrim(objRec.Fields("DeliveryPortNo").Value)
            Else
                objRec.Close()
                FC_GetAirRateClass = ""
                Exit Function
            End If
            objRec.Close()
        End If

        strRateClass = ""
        ' This is a substring match on the port list: quotes are doubled so a port number
        ' containing an apostrophe cannot break the literal, and a short port number can match
        ' inside a longer one.
        objTsMBLSubPri = G_Connection.Execute("Select * From TsMBLAirPri Where AllDelPortNos Like '%" & Replace(lPortNo, "'", "''") & "%'")
        If Not objTsMBLSubPri.EOF Then
            ' 45 kg and above is class Q with a bracketed price, each upper bound exclusive: 150
            ' kg reads WeiLess300Count, 1000 kg reads WeiLess2000Count, 2000 kg reads
            ' WeiMore2000Count.
            If dFeeWeight >= 45 Then
                strRateClass = "Q"
                If (dFeeWeight < 100) Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess100Count").Value)
                ElseIf dFeeWeight >= 100 And dFeeWeight < 300 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess300Count").Value)
                ElseIf dFeeWeight >= 300 And dFeeWeight < 500 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess500Count").Value)
                ElseIf dFeeWeight >= 500 And dFeeWeight < 1000 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess1000Count").Value)
                ElseIf dFeeWeight >= 1000 And dFeeWeight < 2000 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess2000Count").Value)
                ElseIf dFeeWeight >= 2000 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiMore2000Count").Value)
                End If
                ' A zero or empty bracket price falls back to the 45–100 kg price, so a tariff
                ' with only that column filled still prices every Q weight.
                If dUnirPrice = 0 Then
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess100Count").Value)
                End If
            Else
                ' Below 45 kg the minimum charge wins when it exceeds rate times weight: with
                ' WeiMinCount 300 and WeiLess45Count 20, 10 kg gives 200 < 300, so class M with
                ' 300 as the price (the whole minimum, not a per-kg rate), while 20 kg gives 400,
                ' so class N at 20.
                If DBCvt_MyVal(objTsMBLSubPri.Fields("WeiMinCount").Value) > DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess45Count").Value) * dFeeWeight Then
                    strRateClass = "M"
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiMinCount").Value)
                Else
                    strRateClass = "N"
                    dUnirPrice = DBCvt_MyVal(objTsMBLSubPri.Fields("WeiLess45Count").Value)
                End If
            End If
        End If
        objTsMBLSubPri.Close()
        FC_GetAirRateClass = strRateClass
    End Function

    'Get All HBillIDs Of A BLShare Bit Value
    '
    Public Function FC_GetHBLShareBitValue(ByRef G_Connection As ADODB.Connection, ByVal lHBillID As Integer) As Integer
        ' Returns a bit mask of the linked sub-record IDs that differ between a house bill and its
        ' order bill; 0 means every compared ID matches, and -1 means the house bill, its order
        ' bill key or the order bill row was not found.
        Dim nGetOrderBill As Boolean = False
        Dim objTMP As ADODB.Recordset
        Dim objOrderBill As ADODB.Recordset
        Dim lOrderBillID As Integer
        Dim lOrderCargoNameID As Integer, lOrderBillCargoNameID As Integer
        Dim lOrderAirID As Integer, lOrderBillAirID As Integer
        Dim lOrderSeaID As Integer, lOrderBillSeaID As Integer
        Dim lOrderCustomerID As Integer, lOrderBillCustomerID As Integer
        Dim lOrderCustomID As Integer, lOrderBillCustomID As Integer
        Dim lOrderProfitID As Integer, lOrderBillProfitID As Integer
        Dim lOrderShipperID As Integer, lOrderBillShipperID As Integer
        Dim lOrderPortID As Integer, lOrderBillPortID As Integer
        Dim lOrderDangerID As Integer, lOrderBillDangerID As Integer
        Dim lOrderStockID As Integer, lOrderBillStockID As Integer
        Dim lOrderQuantityID As Integer, lOrderBillQuantityID As Integer
        Dim lOrderSubQtyID As Integer, lOrderBillSubQtyID As Integer
        Dim lOrderTruckBillID As Integer, lOrderBillTruckBillID As Integer
        Dim lOrderVslvoyageID As Integer, lOrderBillVslvoyageID As Integer
        Dim lOrderDisVslvoyageID As Integer, lOrderBillDisVslvoyageID As Integer
        Dim lChangeFlag As Integer = 0

        ' A missing house bill leaves lOrderBillID at 0, which skips the order bill lookup and
        ' makes the result -1.
        objTMP = G_Connection.Execute("Select * From SvcHBill Where HBillID=" & lHBillID)
        If Not objTMP.EOF Then
            lOrderBillID = DBCvt_MyVal(objTMP.Fields("OrderBillID").Value)
            lOrderCargoNameID = DBCvt_MyVal(objTMP.Fields("OrderCargoNameID").Value)
            lOrderCustomID = DBCvt_MyVal(objTMP.Fields("OrderCustomID").Value)
            lOrderProfitID = DBCvt_MyVal(objTMP.Fields("OrderProfitID").Value)

            lOrderCustomerID = DBCvt_MyVal(objTMP.Fields("OrderCustomerID").Value)
            lOrderQuantityID = DBCvt_MyVal(objTMP.Fields("OrderQuantityID").Value)
            lOrderSubQtyID = DBCvt_MyVal(objTMP.Fields("OrderSubQtyID").Value)
            lOrderAirID = DBCvt_MyVal(objTMP.Fields("OrderAirID").Value)

            lOrderShipperID = DBCvt_MyVal(objTMP.Fields("OrderShipperID").Value)
            lOrderPortID = DBCvt_MyVal(objTMP.Fields("OrderPortID").Value)
            lOrderTruckBillID = DBCvt_MyVal(objTMP.Fields("TruckBillID").Value)
            lOrderDangerID = DBCvt_MyVal(objTMP.Fields("OrderDangerID").Value)

            lOrderStockID = DBCvt_MyVal(objTMP.Fields("OrderStockID").Value)
            lOrderDisVslvoyageID = DBCvt_MyVal(objTMP.Fields("OrderDisVslvoyageID").Value)
            lOrderVslvoyageID = DBCvt_MyVal(objTMP.Fields("OrderVslvoyageID").Value)
        End If
        objTMP.Close()

        If lOrderBillID > 0 Then
            objTMP = G_Connection.Execute("Select * From SvcOrderBill Where OrderBillID=" & lOrderBillID)
            If Not objTMP.EOF Then
                nGetOrderBill = True
                lOrderBillCargoNameID = DBCvt_MyVal(objTMP.Fields("OrderCargoNameID").Value)
                lOrderBillCustomID = DBCvt_MyVal(objTMP.Fields("OrderCustomID").Value)
                lOrderBillCustomerID = DBCvt_MyVal(objTMP.Fields("OrderCustomerID").Value)

                lOrderBillQuantityID = DBCvt_MyVal(objTMP.Fields("OrderQuantityID").Value)
                lOrderBillSubQtyID = DBCvt_MyVal(objTMP.Fields("OrderSubQtyID").Value)
                lOrderBillProfitID = DBCvt_MyVal(objTMP.Fields("OrderProfitID").Value)

                lOrderBillShipperID = DBCvt_MyVal(objTMP.Fields("OrderShipperID").Value)
                lOrderBillAirID = DBCvt_MyVal(objTMP.Fields("OrderAirID").Value)
                lOrderBillPortID = DBCvt_MyVal(objTMP.Fields("OrderPortID").Value)
                lOrderBillTruckBillID = DBCvt_MyVal(objTMP.Fields("TruckBillID").Value)
                lOrderBillDangerID = DBCvt_MyVal(objTMP.Fields("OrderDangerID").Value)

                lOrderBillStockID = DBCvt_MyVal(objTMP.Fields("OrderStockID").Value)
                lOrderBillDisVslvoyageID = DBCvt_MyVal(objTMP.Fields("OrderDisVslvoyageID").Value)
                lOrderBillVslvoyageID = DBCvt_MyVal(objTMP.Fields("OrderVslvoyageID").Value)
            End If
            objTMP.Close()
        End If
        ' Bits are 1 cargo name, 2 custom, 4 customer, 8 quantity, 16 shipper, 32 air, 64 port,
        ' 128 danger, 256 stock, 512 profit, 4096 OrderDisVslvoyageID, 8192 sub-quantity, 16384
        ' OrderVslvoyageID, and no other bit is set; for example, a differing customer and port
        ' give 4 Or 64 = 68.
        If nGetOrderBill Then
            If lOrderCargoNameID <> lOrderBillCargoNameID Then lChangeFlag = lChangeFlag Or 1
            If lOrderCustomID <> lOrderBillCustomID Then lChangeFlag = lChangeFlag Or 2
            If lOrderCustomerID <> lOrderBillCustomerID Then lChangeFlag = lChangeFlag Or 4

            If lOrderQuantityID <> lOrderBillQuantityID Then lChangeFlag = lChangeFlag Or 8
            If lOrderSubQtyID <> lOrderBillSubQtyID Then lChangeFlag = lChangeFlag Or 8192
            If lOrderAirID <> lOrderBillAirID Then lChangeFlag = lChangeFlag Or 32

            If lOrderShipperID <> lOrderBillShipperID Then lChangeFlag = lChangeFlag Or 16
            If lOrderProfitID <> lOrderBillProfitID Then lChangeFlag = lChangeFlag Or 512
            If lOrderPortID <> lOrderBillPortID Then lChangeFlag = lChangeFlag Or 64
            If lOrderDangerID <> lOrderBillDangerID Then lChangeFlag = lChangeFlag Or 128

            If lOrderStockID <> lOrderBillStockID Then lChangeFlag = lChangeFlag Or 256
            If lOrderDisVslvoyageID <> lOrderBillDisVslvoyageID Then lChangeFlag = lChangeFlag Or 4096
            If lOrderVslvoyageID <> lOrderBillVslvoyageID Then lChangeFlag = lChangeFlag Or 16384
        Else
            lChangeFlag = -1
        End If
        FC_GetHBLShareBitValue = lChangeFlag
    End Function
    'Function'Desc:
    '     CheckAirMasterBL(ByVal strKey As String) As Boolean
    '      'NorRmal MBL-6190-50001       6190-98760
    '      'Change MBL 6190-50000-001    6190-98750-001
    'If it's True ,you pass it.
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function FC_CheckAirMasterBL(ByVal strKey As String) As Boolean
        ' Validates an air master waybill serial: the first seven of the last eight characters are
        ' read as a number, and the eighth is a check digit that must be congruent to that number
        ' modulo 7.
        strKey = Trim(strKey)

        Dim lDay As Integer
        Dim lYuShu As Integer
        Dim lLen As Integer
        lLen = Len(strKey)
        If lLen <> 8 Then
            ' Longer input keeps only its last eight characters, so any prefix is ignored; shorter
            ' input fails outright.
            If lLen > 8 Then
                strKey = Right(strKey, 8)
            Else
                FC_CheckAirMasterBL = False
                Exit Function
            End If
        End If

        ' Val reads leading digits only, so a non-digit character shortens the number instead of
        ' raising an error.
        lDay = Val(Left(strKey, 7))
        lYuShu = Val(Right(strKey, 1))
        ' For example, 12345675 gives 1234567 Mod 7 = 5, and 5 − 5 = 0, so it passes; 12345674
        ' fails.
        If (lDay - lYuShu) Mod 7 = 0 Then
            FC_CheckAirMasterBL = True
        Else
            FC_CheckAirMasterBL = False
        End If

    End Function

    'Function'Desc:
    '    CheckContainerCode(ByVal strContainerCode As String) As Boolean      'Check whether it's True ,if True, you pass it.
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function FC_CheckContainerCode(ByVal strContainerCode As String) As Boolean
        ' Checks an 11-character container number: each of the first ten characters gets a value,
        ' weighted by a power of two, and the weighted sum mod 11 must match the eleventh
        ' character.
        Dim strBit As String
        Dim strCheck As String
        Dim i As Integer, j As Integer, lResult As Integer
        Dim lNum(10) As Integer

        ' Blank input counts as valid, so an optional container field may stay empty; letters are
        ' upper-cased before lookup.
        strContainerCode = UCase(Trim(strContainerCode))
        If Len(strContainerCode) = 0 Then
            FC_CheckContainerCode = True
            Exit Function
        End If

        If Len(strContainerCode) <> 11 Then
            FC_CheckContainerCode = False
            Exit Function
        End If

        strCheck = Mid(strContainerCode, 11, 1)
        ' lNum(0) is never used; a character outside A–Z and 0–9 leaves its slot at 0 instead of
        ' failing the check.
        For i = 1 To 10
            strBit = UCase(Mid(strContainerCode, i, 1))

            Select Case strBit '----------------查表；C=2*C+MOD(B   IIZU   1,0243567891011212223242526272829303132343536373839)
                ' Letter values run A=10, B–K=12–21, L–U=23–32 and V–Z=34–38, skipping 11, 22 and
                ' 33; for example, L is 12 + (76 − 65) = 23.
                Case "A"
                    lNum(i) = 10
                Case "B" To "K"
                    lNum(i) = 11 + (Asc(strBit) - Asc("A"))
                Case "L" To "U"
                    lNum(i) = 12 + (Asc(strBit) - Asc("A"))
                Case "V" To "Z"
                    lNum(i) = 13 + (Asc(strBit) - Asc("A"))
                Case "0" To "9"
                    lNum(i) = Val(strBit)
            End Select
        Next i

        ' Weights double with each position, from 1 for the first character to 512 for the tenth.
        lResult = lNum(1) + lNum(2) * 2 + lNum(3) * 4 + lNum(4) * 8 + lNum(5) * 16 + lNum(6) * 32 + lNum(7) * 64 + lNum(8) * 128 + lNum(9) * 256 + lNum(10) * 512
        lResult = lResult Mod 11
        ' A remainder of 10 has no single digit, so the check characters 0, A or T are accepted
        ' for it.
        If lResult = 10 Then
            If strCheck = "0" Or strCheck = "A" Or strCheck = "T" Then
                FC_CheckContainerCode = True
            Else
                FC_CheckContainerCode = False
            End If
        Else
            ' Otherwise the check character's numeric value must equal the remainder; a weighted
            ' sum of 23 gives 23 Mod 11 = 1, so the eleventh character must be 1.
            If lResult - Val(strCheck) = 0 Then
                FC_CheckContainerCode = True
            Else
                FC_CheckContainerCode = False
            End If
        End If
    End Function

    'Get FeeWeightCount
    '
    '  1 CBM=166.67KGS   For Air
    '  1 CBM=1TON        For Sea
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function FC_GetAirFeeWeightCount(ByVal dWeight As Double, ByVal dVolumn As Double) As Double
        ' Returns the air chargeable weight: volume divided by 0.006 when that exceeds the actual
        ' weight, otherwise the actual weight, which is not rounded.
        Dim dSame As Double

        dSame = dVolumn / 0.006
        If (dSame > dWeight) Then
            ' Volumetric weight rounds up to a whole kilogram unless the fraction is 0.05 or less:
            ' 0.5 CBM gives 83.33 and is charged as 84, while 50.04 drops to 50.
            If dSame - Int(dSame) > 0.05 Then
                FC_GetAirFeeWeightCount = Int(dSame) + 1
            Else
                FC_GetAirFeeWeightCount = Int(dSame)
            End If
        Else
            FC_GetAirFeeWeightCount = (dWeight)
        End If
    End Function

    Public Function FC_GetSeaFeeWeightCount(ByVal dWeight As Double, ByVal dVolumn As Double) As Double
        ' Sea freight tons compare weight in kg divided by 1000 with volume; the larger wins, with
        ' a floor of 1: 2500 kg and 1.8 CBM give 2.5, and 300 kg and 0.4 CBM give 1.
        Dim dResult As Double
        dResult = dWeight / 1000
        If dResult < dVolumn Then dResult = dVolumn
        If dResult < 1 Then dResult = 1

        FC_GetSeaFeeWeightCount = dResult
    End Function

    '----------------------------------------------------------------------------------------------------------------------------
    'lTable should be OrderBill or HBill
    '----------------------------------------------------------------------------------------------------------------------------
    Public Function FC_GetHBillTotalSQL(ByVal lLanguage As Integer, ByRef G_Connection As ADODB.Connection, ByVal lTabType As SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As String
        ' Builds, without running, an UPDATE that writes the summed quantity, weight, volume and
        ' air chargeable weight of all house bills under one order bill into that order bill's
        ' SvcOrderQuantity row; an empty string means there is nothing to run.
        Dim strSQL As String
        Dim strUpdateSQL As String = ""
        Dim strSelectSQL As String = ""
        Dim objRec As ADODB.Recordset
        Dim lHBillKey As Integer
        Dim lOrderBillKey As Integer
        Dim lOrderQtyKey As Integer
        Dim lTotalQty As Integer
        Dim dTotalWeight As Decimal
        Dim dTotalVolumn As Decimal

        ' An order bill key is used directly, while a house bill key is first resolved to its
        ' order bill; any other table type, or a lookup that returns -1 or 0, leaves lOrderQtyKey
        ' at 0 or less and the result empty.
        Select Case lTabType
            Case SysConst.SvcTabShareTypeConstants.TabShareOrderBill
                lOrderQtyKey = FC_GetSubOrderBillID(lLanguage, G_Connection, SysConst.SvcTabShareTypeConstants.TabShareOrderBill, lBillKey, SysConst.SvcIDOrderBillConstants.IDOrderQuantity)
                lOrderBillKey = lBillKey
            Case SysConst.SvcTabShareTypeConstants.TabShareHBill
                lOrderBillKey = FC_GetSubOrderBillID(lLanguage, G_Connection, SysConst.SvcTabShareTypeConstants.TabShareHBill, lBillKey, SysConst.SvcIDOrderBillConstants.IDOrderBill)
                lOrderQtyKey = FC_GetSubOrderBillID(lLanguage, G_Connection, SysConst.SvcTabShareTypeConstants.TabShareOrderBill, lOrderBillKey, SysConst.SvcIDOrderBillConstants.IDOrderQuantity)
            Case Else
                lOrderQtyKey = -1
        End Select
        If lOrderQtyKey > 0 Then   'Update SvcOrderQuantity
            ' Each house bill joins to its own quantity row, so house bills without a matching
            ' OrderQuantityID are left out of the totals.
            strSelectSQL = "Select SvcHBill.HBillID,QuantityCount,WeightCount,VolumnCount From SvcHBill,SvcOrderQuantity Where SvcHBill.OrderQuantityID = SvcOrderQuantity.OrderQuantityID And (SvcHBill.OrderBillID=" & lOrderBillKey & ")"
            objRec = G_Connection.Execute(strSelectSQL)
            lTotalQty = 0
            dTotalWeight = 0
            dTotalVolumn = 0
            If Not objRec.EOF Then
                Do While Not objRec.EOF
                    lTotalQty = lTotalQty + DBCvt_MyVal(objRec.Fields("QuantityCount").Value)
                    dTotalWeight = dTotalWeight + DBCvt_MyVal(objRec.Fields("WeightCount").Value)
                    dTotalVolumn = dTotalVolumn + DBCvt_MyVal(objRec.Fields("VolumnCount").Value)
                    objRec.MoveNext()
                Loop

                strUpdateSQL = "Update SvcOrderQuantity Set "
                strUpdateSQL = strUpdateSQL & "QuantityCount=" & lTotalQty & ","
                strUpdateSQL = strUpdateSQL & "WeightCount=" & dTotalWeight & ","
                strUpdateSQL = strUpdateSQL & "VolumnCount=" & dTotalVolumn & ","
                ' The fee weight always uses the air formula from FC_GetAirFeeWeightCount, applied
                ' to the totals just summed.
                strUpdateSQL = strUpdateSQL & "FeeWeightCount=" & FC_GetAirFeeWeightCount(dTotalWeight, dTotalVolumn)
                strUpdateSQL = strUpdateSQL & " Where OrderQuantityID=" & lOrderQtyKey
            End If
            objRec.Close()
        End If
        FC_GetHBillTotalSQL = strUpdateSQL
    End Function

    '
    'Desc:
    '    Update OrderBillProfit    ' For CommandTimeOut > 300
    Public Function FC_UpdateOrderBillProfit(ByRef G_Connection As ADODB.Connection, ByVal lOrderBillID As Integer) As Boolean
        ' Runs the App_CaculateProfit stored procedure for one order bill through a call escape
        ' with a 600-second timeout; True is returned whenever Execute returns, and a failure
        ' surfaces as an exception rather than False.
        Dim objCmd As ADODB.Command

        objCmd = New ADODB.Command
        objCmd.ActiveConnection = G_Connection
        objCmd.CommandTimeout = 600
        objCmd.CommandText = "{call App_CaculateProfit(?)}"
        ' The single ? placeholder binds to this parameter by position, so it is appended first
        ' and its value is set afterwards.
        objCmd.Parameters.Append(objCmd.CreateParameter("@lOrderBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput))
        objCmd.Parameters("@lOrderBillID").Value = lOrderBillID

        objCmd.Execute()
        FC_UpdateOrderBillProfit = True
    End Function
End Module
