' Prices one business record against a fee group. The fee group's items are loaded into a shared
' fee list, and the record's quantities and party numbers are read from the database into this
' class's fields. Those fields then fill in each fee's party, billing unit and amount. Callers
' first hand over a connected service with SetService, may set the public order, vehicle and Out
' ID fields, then call LoadFromFeeGroup and read PriceFeeItems and ErrorMessage. Inside,
' LoadFromFeeGroup clears the list and loads the items, then calls LoadAndCvtContant, which resets
' part of the fields, queries the record and finishes with CheckFeeItems; each fee's rule script
' then runs with a name/value table built by SubMakePara from the same fields.
Imports CalvoBex
Imports CalvoBex.FunWFlow
Imports AWSvcMain
Partial Public Class FunMakeFee
    Inherits CalvoBex.SysBaseCargo
    '对象状态
    '错误信息
    'Fee
    Private oFees As New FunFeeItems      '使用组创建费用列表.
    '***************************************************************
    '订单相关属性

    Public lAirSeaType As SysConst.SvcAirSeaTypeConstants = 0
    ''' <summary>
    ''' Neither load method assigns this type, so the scripts receive it as ImExType only with the
    ''' value the caller set, 0 by default; AirSeaType, by contrast, is overwritten by the order
    ''' load.
    ''' </summary>
    Public lImExType As SysConst.SvcImExTypeConstants = 0

    ''' <summary>
    ''' Filled by every load branch from that table's customer column; GetObjectNo returns it for
    ''' ToCustomer fees whose party is blank, and scripts get it as Customer.
    ''' </summary>
    Public strCustomerNo As String = ""            '客户编号.
    ''' <summary>
    ''' Agent, carrier, order agent and custom agent numbers are set only by the order
    ''' (NullObject00) load and reach the scripts under their own names.
    ''' </summary>
    Public strAgentNo As String = ""
    Public strCarrierNo As String = ""
    Public strOrderAgentNo As String = ""         '委托供应商编号.
    Public strCustomAgentNo As String = ""          '报标供应商编号.

    ''' <summary>
    ''' Warehouse number, taken from WareHouseNo for WMS records or StockCompanyNo for orders; it
    ''' becomes the party of ToCarrierStore fees and the WareHouseNo script parameter.
    ''' </summary>
    Public strStockCompanyNo As String = ""       'WMS 仓库编号.

    ''' <summary>
    ''' Set only by the order load, from the truck bill; GetObjectNo returns it for ToCarrier fees.
    ''' </summary>
    Public strTruckCompanyNo As String = ""       '卡车公司编号. 

    ''' <summary>
    ''' Set only by the order load; GetObjectNo returns it for ToAgent fees.
    ''' </summary>
    Public strConsigneeNo As String = ""           '收货人编号.
    Public strSubCustomerNo As String = ""         '委托客户编号.
    ''' <summary>
    ''' Discharge agent, nominate agent, shipper and notifier numbers are not read by either load
    ''' method; the scripts get them only as the caller set them.
    ''' </summary>
    Public strDischargeAgentNo As String = "" '货船代理.
    Public strNominateAgentNo As String = ""       '通知船代编号.
    Public strShipperNo As String = ""             '发货人编号.
    Public strNotifierNo As String = ""            '通知人编号.

    Public strLoadingPortNo As String = ""     '装货港.
    ''' <summary>
    ''' Filled from the order's MiddlePortNo column and passed to scripts as DischargePortNo.
    ''' </summary>
    Public strDischargePortNo As String = ""     '中转港.
    Public strDeliveryPortNo As String = ""     '目的港.
    Public strLinerNo As String = ""               '航线编号.

    ''' <summary>
    ''' These counts and flags are not loaded here; SubMakePara passes them unchanged as LEACount,
    ''' SEACount, CertifyFlag, TranshipFlag and Nominate.
    ''' </summary>
    Public lLEACount As Integer = 0               '航空单数. 
    Public lSEACount As Integer = 0               '船务单数.
    Public lCertifyFlag As Integer = 0        '免证申请标志.
    Public lTranshipFlag As Integer = 0     '压船申请. 
    Public lNominate As Integer = 0     '通知船代标志. 

    ''' <summary>
    ''' Piece count, held as Decimal so it can be multiplied and divided directly; for a WMS out
    ''' item it is the quantity from which weight, volume, pallet and package counts are derived.
    ''' </summary>
    Public lQuantity As Decimal = CDec("0")   '数量
    Public cWeight As Decimal = CDec("0")
    Public cVolumn As Decimal = CDec("0")
    ''' <summary>
    ''' Chargeable weight read as stored, not computed here; GetUnit uses it for TypeByFeeWeight
    ''' and, divided by 1000, for TypeByFeeWeightTs.
    ''' </summary>
    Public cFeeWeight As Decimal = CDec("0")
    ''' <summary>
    ''' Passed to scripts as NewWtCount; no load branch sets it.
    ''' </summary>
    Public cNewWtCount As Decimal = CDec("0")
    Public cConQtyCount As Decimal = CDec("0")

    ''' <summary>
    ''' Pallet and package counts are read as stored for WMS in, out and pre-out records, and
    ''' rounded up from per-pallet and per-package sizes for a WMS out item.
    ''' </summary>
    Public cWMSPalletCount As Decimal = CDec("0")  '托盘数量. 
    Public cWMSPkgQty As Decimal = CDec("0")

    ''' <summary>
    ''' Five caller-supplied IDs, -1 while unset, that reach the scripts as Out1ID to Out5ID; the
    ''' pricing steps here do not read them otherwise.
    ''' </summary>
    Private lOut1ID As Integer = -1
    Private lOut2ID As Integer = -1
    Private lOut3ID As Integer = -1
    Private lOut4ID As Integer = -1
    Private lOut5ID As Integer = -1

    '车辆相关的一些信息. 
    Public strCarCode As String = ""       '车牌号.
    ''' <summary>
    ''' Vehicle and crew fields are set only by the caller and go to the scripts under matching
    ''' names such as DriverNo, Driver1No, GuardNo, CarCode, TruckLoadNo and TruckDestNo.
    ''' </summary>
    Public strDriverNo As String = ""              '车员.
    Public strDriverObjNo As String = ""
    Public strDriver1No As String = ""          '复员.
    Public strDriver1ObjNo As String = ""
    Public strGuardNo As String = ""               '押车员.
    Public strGuardObjNo As String = ""
    Public strTruckLoadNo As String = ""       '装货地.
    Public strTruckDestNo As String = ""          '送货地.

    '宅配数量. 

    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is kept only when its database is connected; on False the previously stored
        ' service stays, so every later query still goes through whatever G_objService held
        ' before.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lNewValue As SysConst.SysObjStatusConstants)
            ' Writes only when the value differs, which has the same effect as a plain assignment.
            If (lObjStatus <> lNewValue) Then
                lObjStatus = lNewValue
            End If
        End Set
    End Property
    '---------------------------------------------------------------------------------------
    ' Procedure : ErrorMessage
    ' Date      : 2004-12-10
    ' Purpose   : 返回错误信息.
    '---------------------------------------------------------------------------------------
    '
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the accumulated text that CheckFeeItemValid appends to, one line per checked
            ' fee; that method never clears it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '---------------------------------------------------------------------------------------
    ' Procedure : PriceFeeItems
    ' Date      : 2004-10-29
    ' Purpose   : 只读-返回费用列表.
    '---------------------------------------------------------------------------------------
    '
    Public ReadOnly Property PriceFeeItems() As FunFeeItems
        Get
            ' Hands out the same list object the loader fills; LoadFromFeeGroup empties and
            ' refills it in place, so a reference taken earlier sees the items of the latest load.
            PriceFeeItems = oFees
        End Get
    End Property

    ''' <summary>
    ''' Setters write only on change; the value is read back when SubMakePara builds the script
    ''' parameters.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal vNewValue As Integer)

            If (lOut1ID <> vNewValue) Then
                lOut1ID = vNewValue
            End If

        End Set
    End Property

    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal vNewValue As Integer)

            If (lOut2ID <> vNewValue) Then
                lOut2ID = vNewValue
            End If

        End Set
    End Property

    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal vNewValue As Integer)

            If (lOut3ID <> vNewValue) Then
                lOut3ID = vNewValue
            End If

        End Set
    End Property

    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal vNewValue As Integer)

            If (lOut4ID <> vNewValue) Then
                lOut4ID = vNewValue
            End If

        End Set
    End Property

    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal vNewValue As Integer)

            If (lOut5ID <> vNewValue) Then
                lOut5ID = vNewValue
            End If

        End Set
    End Property

    '根据指定费用组编号,装载数据并创建费用列表.
    Public Function LoadFromFeeGroup(ByVal strFeeGroupNo As String, ByVal lTabType As SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, Optional ByVal lLoadType As Integer = 0) As Boolean
        ' Remembered so the error log written when a fee rule script fails can name the group.
        strCurrFeeGrpNo = strFeeGroupNo
        ' Emptied first so items from an earlier group never mix with this one; the record load,
        ' CheckFeeItems and the scripts all work on this one list.
        oFees.RemoveAll()
        lOPTabType = lTabType
        ' Each listed table type loads the group's items with its own InputFeeType filter, out and
        ' pre-out records sharing one filter and NullObject00 loading every item, then loads the
        ' record; any other type loads nothing and leaves the list empty.
        Select Case lOPTabType
            Case SysConst.SvcTabShareTypeConstants.WMSInMain
                modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0.0, "", -1, " And InputFeeType=200")
                '赋值信息. 
                LoadAndCvtContant(lTabType, lKey, True)
            Case SysConst.SvcTabShareTypeConstants.WMSOutMain
                modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0.0, "", -1, " And InputFeeType=201")
                '赋值信息. 
                LoadAndCvtContant(lTabType, lKey, True)
            ' LoadAndCvtContant has no branch for TMSB2B, so for this type it only clears its
            ' fields and, when the key is at least 1, runs CheckFeeItems on the caller-set values.
            Case SysConst.SvcTabShareTypeConstants.TMSB2B
                modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0.0, "", -1, " And InputFeeType=203")
                '赋值信息. 
                LoadAndCvtContant(lTabType, lKey, True)
            Case SysConst.SvcTabShareTypeConstants.WMSOutPreMain
                modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0.0, "", -1, " And InputFeeType=201")
                '赋值信息. 
                LoadAndCvtContant(lTabType, lKey, True)
            Case SysConst.SvcTabShareTypeConstants.NullObject00
                modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0.0, "", -1, "")
                '赋值信息. 
                LoadAndCvtContant(lTabType, lKey, True)
        End Select
        ' Scripts run after the load so each rule sees fees whose party, unit and amount are
        ' already filled in, and a parameter table built from the freshly loaded fields.
        SubMakeExecItemScript()
        SubMakeExecGroupScript()
        ' The result of LoadAndCvtContant is not checked; once the scripts have run the function
        ' reports True, even when the key matched no record.
        LoadFromFeeGroup = True
    End Function
    ''' <summary>
    ''' Reads one record of the given type by its ID into the pricing fields, then runs
    ''' CheckFeeItems over the already loaded fee list. It returns True only when the main record is
    ''' found; container and B2C counts do not change the result. bOther only matters for the order
    ''' type, where it adds the container summary.
    ''' </summary>
    Private Function LoadAndCvtContant(ByVal lTabType As SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal bOther As Boolean) As Boolean
        Dim lCurrentID As Integer
        Dim objRec As ADODB.Recordset
        Dim strSQL As String
        Dim strTmp As String
        Dim lIndex As Integer
        Dim lTmpCount As Integer
        Dim lTmpType As Integer
        Dim lTmpStatus As Integer
        Dim strTmpNo As String
        ' Keys below 1 return before anything is cleared: the record fields keep their old values
        ' and CheckFeeItems does not run, so the loaded fees keep their stored party, unit and
        ' amount.
        If lKey < 1 Then Return False   '0无法打开,不继续.

        lCurrentID = -1     '清除当前.
        ' Only some fields are reset; pallet and package counts, fee weight, car type, vendor and
        ' buyer numbers and the B2C count keep values from an earlier load unless this type's
        ' branch sets them.
        ClearObjectData()


        LoadAndCvtContant = False
        lOPTabType = lTabType
        Select Case lOPTabType
            Case SysConst.SvcTabShareTypeConstants.WMSInMain
                strSQL = "Select  * "
                strSQL = strSQL & " From  WMSInMain "
                strSQL = strSQL & " Where (WMSInMain.InMainID=" & lKey & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                ' EOF means no row has that ID: the fields stay cleared and the function keeps
                ' False.
                If Not objRec.EOF Then
                    cWeight = CDec(G_objService.SB_MyVal(objRec.Fields("InMainWT").Value))      '重量.
                    cVolumn = CDec(G_objService.SB_MyVal(objRec.Fields("InMainVol").Value))    '体积.
                    lQuantity = CDec(G_objService.SB_MyVal(objRec.Fields("InMainQty").Value))     '件数.
                    cWMSPalletCount = CDec(G_objService.SB_MyVal(objRec.Fields("InMainPalletCount").Value))     '托盘数.
                    cWMSPkgQty = CDec(G_objService.SB_MyVal(objRec.Fields("InMainPkgQty").Value))     '包装数.
                    cFeeWeight = CDec(G_objService.SB_MyVal(objRec.Fields("InMainFeeWT").Value))  '计重绝对值.
                    lCarType = G_objService.SB_MyVal(objRec.Fields("InMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("InCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(objRec.Fields("WareHouseNo").Value)
                    strWMSInVenderNo = G_objService.SB_MyTrim(objRec.Fields("VenderNo").Value)
                    strWMSInBuyAgentNo = G_objService.SB_MyTrim(objRec.Fields("BuyAgentNo").Value)
                    LoadAndCvtContant = True
                End If
                objRec.Close()
            Case SysConst.SvcTabShareTypeConstants.WMSOutMain
                strSQL = "Select  * "
                strSQL = strSQL & " From  WMSOutMain "
                strSQL = strSQL & " Where (WMSOutMain.OutMainID=" & lKey & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    cWeight = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainWT").Value))      '重量.
                    cVolumn = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainVol").Value))    '体积.
                    lQuantity = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainQuantity").Value))     '件数.
                    cWMSPalletCount = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainPalletCount").Value))     '托盘数.
                    cWMSPkgQty = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainPkgQty").Value))     '包装数.
                    cFeeWeight = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainFeeWT").Value))  '计重绝对值.
                    lCarType = G_objService.SB_MyVal(objRec.Fields("OutMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("OutCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(objRec.Fields("WareHouseNo").Value)
                    strWMSOutBuyerNo = G_objService.SB_MyTrim(objRec.Fields("BuyerNo").Value)
                    strWMSOutBuyAgentNo = G_objService.SB_MyTrim(objRec.Fields("BuyAgentNo").Value)
                    strWMSOutVenderNo = G_objService.SB_MyTrim(objRec.Fields("VenderNo").Value)
                    LoadAndCvtContant = True
                End If
                objRec.Close()

                ' Counts B2CExpress rows across every pre-out record that belongs to this out
                ' record; the count feeds TypeByB2CPackages units and the B2CCount parameter.
                strSQL = "Select Count(*) AS B2CQty From B2CExpress,WMSOutPreMain Where B2CExpress.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreMain.OutMainID=" & lKey
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    lB2CCount = G_objService.SB_MyVal(objRec.Fields("B2CQty").Value)
                End If
                objRec.Close()

            Case SysConst.SvcTabShareTypeConstants.WMSOutPreMain
                strSQL = "Select  * "
                strSQL = strSQL & " From  WMSOutPreMain "
                strSQL = strSQL & " Where (WMSOutPreMain.OutPreMainID=" & lKey & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    cWeight = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainWT").Value))      '重量.
                    cVolumn = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainVol").Value))    '体积.
                    lQuantity = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainQuantity").Value))     '件数.
                    cWMSPalletCount = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainPalletCount").Value))     '托盘数.
                    cWMSPkgQty = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainPkgQty").Value))     '包装数.
                    cFeeWeight = CDec(G_objService.SB_MyVal(objRec.Fields("OutPreMainFeeWT").Value))  '计重绝对值.
                    lCarType = G_objService.SB_MyVal(objRec.Fields("OutPreMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("PreOutCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(objRec.Fields("WareHouseNo").Value)
                    strWMSOutBuyerNo = G_objService.SB_MyTrim(objRec.Fields("PreBuyerNo").Value)
                    strWMSOutBuyAgentNo = G_objService.SB_MyTrim(objRec.Fields("BuyAgentNo").Value)
                    strWMSOutVenderNo = G_objService.SB_MyTrim(objRec.Fields("PreVenderNo").Value)
                    LoadAndCvtContant = True
                End If
                objRec.Close()

                ' Same count, limited to this single pre-out record.
                strSQL = "Select Count(*) AS B2CQty From B2CExpress,WMSOutPreMain Where B2CExpress.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreMain.OutPreMainID=" & lKey
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    lB2CCount = G_objService.SB_MyVal(objRec.Fields("B2CQty").Value)
                End If
                objRec.Close()

            Case SysConst.SvcTabShareTypeConstants.WMSOutItem
                ' An out item carries only its quantity; per-piece weight, volume, pallet and
                ' package sizes come from the matching in item, and fee weight, car type, customer
                ' and warehouse come from the parent out record.
                strSQL = "Select  OutCustomerNo,WMSOutMain.WareHouseNo,OutMainCarType,OutItemQty,InItemWeight,InItemVolumn,InItemPCSPerPallet,InQtyPerPackage,OutMainFeeWT "
                strSQL &= " From WMSOutItem,WMSOutMain,WMSInItem "
                strSQL = strSQL & " Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And (WMSOutItem.OutItemID=" & lKey & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then

                    lQuantity = G_objService.SB_MyVal(objRec.Fields("OutItemQty").Value)    '件数.
                    ' Totals are per-piece values times quantity, e.g. 12 pieces of 2.5 kg give 30
                    ' kg.
                    cWeight = lQuantity * G_objService.SB_MyVal(objRec.Fields("InItemWeight").Value)    '重量.
                    cVolumn = lQuantity * G_objService.SB_MyVal(objRec.Fields("InItemVolumn").Value)    '体积.
                    ' Pallets are rounded up to whole pallets and computed only when a pallet size
                    ' is set; with size 0 the field keeps its prior value. E.g. 25 pieces at 10
                    ' per pallet: 25 Mod 10 is 5, so Int(2.5) + 1 = 3; 20 pieces give exactly 2.
                    If G_objService.SB_MyVal(objRec.Fields("InItemPCSPerPallet").Value) > 0 Then
                        If lQuantity Mod G_objService.SB_MyVal(objRec.Fields("InItemPCSPerPallet").Value) = 0 Then
                            cWMSPalletCount = lQuantity / G_objService.SB_MyVal(objRec.Fields("InItemPCSPerPallet").Value)   '托盘数.
                        Else
                            cWMSPalletCount = Int(lQuantity / G_objService.SB_MyVal(objRec.Fields("InItemPCSPerPallet").Value)) + 1  '托盘数.
                        End If
                    End If
                    ' Packages follow the same round-up rule, e.g. 7 pieces at 3 per package give
                    ' Int(2.33) + 1 = 3 packages.
                    If G_objService.SB_MyVal(objRec.Fields("InQtyPerPackage").Value) > 0 Then
                        If lQuantity Mod G_objService.SB_MyVal(objRec.Fields("InQtyPerPackage").Value) = 0 Then
                            cWMSPkgQty = lQuantity / G_objService.SB_MyVal(objRec.Fields("InQtyPerPackage").Value)   '包装数.
                        Else
                            cWMSPkgQty = Int(lQuantity / G_objService.SB_MyVal(objRec.Fields("InQtyPerPackage").Value)) + 1  '包装数.
                        End If
                    End If

                    cFeeWeight = CDec(G_objService.SB_MyVal(objRec.Fields("OutMainFeeWT").Value))  '计重绝对值.
                    lCarType = G_objService.SB_MyVal(objRec.Fields("OutMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("OutCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(objRec.Fields("WareHouseNo").Value)
                    LoadAndCvtContant = True
                End If
                objRec.Close()
            Case SysConst.SvcTabShareTypeConstants.NullObject00
                ' The order is read from the bill joined to its custom, customer, truck, stock,
                ' sea, quantity, shipper and port records; if any of these joined rows is absent
                ' nothing matches and the function returns False.
                strSQL = "Select LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,WholePartType,LinerNo,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,CustomAgentNo,SubCustomerNo,SvcTruckBill.TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,SvcOrderShipper.ConsigneeNo,StockDate,StockOutDate "
                strSQL &= " From  SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,SvcOrderStock,SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSQL &= " Where  SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL &= " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL &= " And SvcOrderBill.TruckBillID=SvcTruckBill.TruckBillID And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSQL &= " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSQL &= " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL = strSQL & " And (SvcOrderBill.OrderBillID=" & lKey & ")"
                objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
                If Not objRec.EOF Then
                    lAirSeaType = G_objService.SB_MyVal(objRec.Fields("AirSeaType").Value)
                    lWholePartType = G_objService.SB_MyVal(objRec.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(objRec.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(objRec.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(objRec.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(objRec.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(objRec.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(objRec.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(objRec.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(objRec.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(objRec.Fields("SubCustomerNo").Value)
                    strLinerNo = G_objService.SB_MyTrim(objRec.Fields("LinerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(objRec.Fields("LoadingPortNo").Value)
                    strDischargePortNo = G_objService.SB_MyTrim(objRec.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(objRec.Fields("DeliveryPortNo").Value)
                    ' Stock in and out dates are kept only for the StockInDate and StockOutDate
                    ' script parameters.
                    dtStockInDate = G_objService.DB_MyDate(objRec.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(objRec.Fields("StockOutDate").Value)

                    lQuantity = G_objService.SB_MyVal(objRec.Fields("QuantityCount").Value)    '件数.
                    cWeight = G_objService.SB_MyVal(objRec.Fields("WeightCount").Value)    '重量.
                    cVolumn = G_objService.SB_MyVal(objRec.Fields("VolumnCount").Value)    '体积.
                    ' The sea record's container count becomes lTEUCount, used for
                    ' TypeByContainerCount units and the TEU parameter.
                    lTEUCount = G_objService.SB_MyVal(objRec.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(objRec.Fields("FeeWeightCount").Value)  '计重绝对值.

                    LoadAndCvtContant = True
                End If
                objRec.Close()
                ' Runs whether or not the order row was found, building comma lists of container
                ' groups from the order's container rows.
                If bOther Then
                    '读取所需信息.
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    strTmp = ""
                    lTmpType = -1
                    lTmpCount = 0
                    lTmpStatus = 0
                    lFEUCount = 0
                    ' Rows come sorted by unit type, so all rows that share a unit type are
                    ' adjacent and form one group.
                    objRec = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lKey & " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo", False)
                    Do Until objRec.EOF
                        ' A change of unit type closes the running group, which is written out
                        ' only if its count is above 0; the new row then starts a group with its
                        ' own type number and status. lTmpType starts at -1, so the first row
                        ' always starts a group.
                        If G_objService.SB_MyVal(objRec.Fields("UnitType").Value) <> lTmpType Then
                            If lTmpCount > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strTmp & ","
                                strAllConCount = strAllConCount & lTmpCount & ","
                                strAllConCost = strAllConCost & lTmpType & ","
                                strAllConStatus = strAllConStatus & lTmpStatus & ","
                            End If
                            strTmp = G_objService.SB_MyTrim(objRec.Fields("ContainerTypeNo").Value)     '集装箱号码.
                            lTmpType = G_objService.SB_MyVal(objRec.Fields("UnitType").Value)           '集装箱类型.
                            lTmpCount = G_objService.SB_MyVal(objRec.Fields("ContainerCount").Value)    '集装箱数量.
                            lTmpStatus = G_objService.SB_MyVal(objRec.Fields("StatusCon").Value)    '集装箱状态
                        Else
                            ' Rows of the same unit type only add to the count; their own type
                            ' number and status are not recorded.
                            lTmpCount = lTmpCount + G_objService.SB_MyVal(objRec.Fields("ContainerCount").Value)
                        End If
                        ' lFEUCount counts container rows, not containers: two rows of 3 and 1
                        ' containers give 2.
                        lFEUCount = lFEUCount + 1
                        objRec.MoveNext()
                    Loop
                    objRec.Close()
                    ' The last group is still open when the loop ends and is written out here.
                    If lTmpCount > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strTmp & ","
                        strAllConCount = strAllConCount & lTmpCount & ","
                        strAllConCost = strAllConCost & lTmpType & ","
                        strAllConStatus = strAllConStatus & lTmpStatus & ","
                    End If
                    ' Trims the trailing comma; with no group written, all four lists stay empty.
                    ' Example: rows A (unit 1, 2 boxes), B (unit 1, 1 box) and C (unit 2, 3 boxes)
                    ' give type numbers "A,C", counts "3,3" and unit types "1,2".
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
        End Select
        ' Runs for every type once the key is at least 1, even when no row was found, so fees are
        ' filled from whatever the fields then hold.
        CheckFeeItems()     '检查费用中的计量单位.
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CheckFeeItemValid
    ' Date      : 2004-12-09
    ' Purpose   : 检查费用合法性.
    '---------------------------------------------------------------------------------------
    '
    Private Function CheckFeeItemValid(ByRef oFeeItem As FunFeeItem, ByVal lIndex As Integer) As Boolean
        ' Checks one fee for a party, a fee type and a non-zero amount, and appends one line to
        ' the error text on each call: either the missing parts or a success line. The position
        ' shown is lIndex + 1, so index 0 appears as fee 1; an amount smaller than 0.001 in size,
        ' such as 0.0005, counts as zero.
        Dim strError As String
        Dim lFlag As Boolean
        strError = ""
        lFlag = True
        '检查费用对象. 
        If oFeeItem.FeeObjectNo = "" Then
            strError &= "费用对象-"
            lFlag = False
        End If
        '检查费用类型编号.
        If oFeeItem.FeeTypeNo = "" Then
            strError &= "费用类型-"
            lFlag = False
        End If
        '金额不能为零. 
        If Math.Abs(oFeeItem.FeeAmount) < 0.001 Then
            strError &= "费用金额-"
            lFlag = False
        End If

        If Not lFlag Then
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用: " & strError & "不能为空!" & vbCrLf
        Else
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用添加成功!" & vbCrLf

        End If
        CheckFeeItemValid = lFlag

    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : CheckFeeItems
    ' Date      : 2004-10-26
    ' Purpose   : 用于检查空的计费单位.
    '---------------------------------------------------------------------------------------
    '
    Private Sub CheckFeeItems()
        ' Works in place on the shared list and fills in what each loaded fee left blank: the
        ' party from the record fields, the unit from the record's measures, the amount as unit
        ' times price, then a minimum-fee floor.
        Dim lIndex As Integer
        Dim oFee As FunFeeItem
        For lIndex = 0 To oFees.Count - 1
            oFee = oFees(lIndex)
            ' Only a blank party is replaced; a party stored on the fee item is kept.
            If oFee.FeeObjectNo.Length = 0 Then oFee.FeeObjectNo = GetObjectNo(oFee.FeeObjectType)
            ' A unit already set on the item wins and only 0 asks GetUnit. GetUnit may also change
            ' UnitPrice for TypeByZWWeightVolumn, so it must run before the amount is computed.
            If oFee.Unit = 0 Then
                oFee.Unit = GetUnit(oFee.UnitType, oFee.FeeObjectNo, oFee)
            End If
            ' The amount is recomputed only when both parts are non-zero, otherwise the loaded
            ' amount stays; e.g. unit 2.5 at price 10 gives 25.
            If oFee.UnitPrice <> 0 And oFee.Unit <> 0 Then
                oFee.FeeAmount = oFee.Unit * oFee.UnitPrice
            End If
            ' When a positive minimum is not reached, the fee is rewritten as one unit at the
            ' minimum price: with amount 25 and MinFee 50 it becomes 1 × 50 = 50.
            If oFee.MinFee > 0 Then
                If oFee.FeeAmount < oFee.MinFee Then
                    oFee.Unit = 1
                    oFee.UnitPrice = oFee.MinFee
                    oFee.FeeAmount = oFee.MinFee
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Resets only the party numbers, quantity, weight, volume and container count; every other
    ''' pricing field keeps its previous value.
    ''' </summary>
    Private Sub ClearObjectData()
        strCustomerNo = ""         'MakeFee 客户.
        strStockCompanyNo = ""       'WMS 仓库编号.
        strTruckCompanyNo = ""       '卡车公司编号.

        strConsigneeNo = ""           '收货人编号.
        lQuantity = 0                      '数量
        cWeight = 0                        '重量
        cVolumn = 0                        '体积
        lTEUCount = 0                        '集装箱数量.

    End Sub

    '根据指定的编号和对象,提取某特定对象相关的计费单位.
    '用于外部支持.
    Private Function GetUnit(ByVal lUnitType As SysConst.SvcUnitTypeConstants, ByVal strObjNo As String, ByVal oFeeItem As FunFeeItem) As Decimal
        ' Maps a fee's unit type to one of the loaded measures. A type that matches no case
        ' returns 0, which leaves the fee's unit at 0 and its amount unchanged in CheckFeeItems.
        Dim cTmpAmount As Decimal
        cTmpAmount = 0
        Select Case lUnitType
            Case SysConst.SvcUnitTypeConstants.TypeByWeight
                cTmpAmount = cWeight
            Case SysConst.SvcUnitTypeConstants.TypeByVolumn
                cTmpAmount = cVolumn
            Case SysConst.SvcUnitTypeConstants.TypeByContainerCount
                cTmpAmount = lTEUCount
            Case SysConst.SvcUnitTypeConstants.TypeByQuantity
                ' Quantity-based fees count as one unit; the piece count is used only by
                ' TypeByBillQty.
                cTmpAmount = 1
            Case SysConst.SvcUnitTypeConstants.TypeByFeeWeight
                cTmpAmount = cFeeWeight
            Case SysConst.SvcUnitTypeConstants.TypeByBillQty
                cTmpAmount = lQuantity
                '2009-07-04
            Case SysConst.SvcUnitTypeConstants.TypeByFEUCount
                ' Container rows counted by the order load's container summary.
                cTmpAmount = lFEUCount
            Case SysConst.SvcUnitTypeConstants.TypeByPallets
                cTmpAmount = cWMSPalletCount
            Case SysConst.SvcUnitTypeConstants.TypeByPackages
                cTmpAmount = cWMSPkgQty
            Case SysConst.SvcUnitTypeConstants.TypeByB2CPackages
                cTmpAmount = lB2CCount
            Case SysConst.SvcUnitTypeConstants.TypeByFeeWeightTs
                ' The Ts types scale by 1000, e.g. a fee weight of 2500 gives 2.5 units.
                cTmpAmount = cFeeWeight / 1000
            Case SysConst.SvcUnitTypeConstants.TypeByWeightTs
                cTmpAmount = cWeight / 1000
            Case SysConst.SvcUnitTypeConstants.TypeByQuantityTs
                cTmpAmount = lQuantity / 1000
                ' 2018-03-02 计费比较，早晚班按价格高的体积 or 重量收费
            Case SysConst.SvcUnitTypeConstants.TypeByZWWeightVolumn
                ' Charge by weight is compared with charge by volume and the larger is kept: price
                ' 2 on 100 kg gives 200, UnitPriceCC 30 on 5 units of volume gives 150, so weight
                ' wins and the unit is 100. On a tie the volume side is taken and UnitPrice is
                ' overwritten with UnitPriceCC.
                If oFeeItem.UnitPrice * cWeight > oFeeItem.UnitPriceCC * cVolumn Then
                    oFeeItem.UnitPrice = oFeeItem.UnitPrice
                    cTmpAmount = cWeight
                Else
                    oFeeItem.UnitPrice = oFeeItem.UnitPriceCC
                    cTmpAmount = cVolumn
                End If

            ' Any unit type at or above TypeByDefine counts as one unit, unless an earlier case
            ' already matched it.
            Case Is >= SysConst.SvcUnitTypeConstants.TypeByDefine
                cTmpAmount = 1
        End Select
        GetUnit = cTmpAmount
    End Function

    '---------------------------------------------------------------------------------------
    ' Procedure : GetObjectNo
    ' Date      : 2004-10-26
    ' Purpose   : 提取费用对象编号.
    '---------------------------------------------------------------------------------------
    '
    Private Function GetObjectNo(ByVal lObjectType As SysConst.SvcTabFeeObjectConstants) As String

        ' Picks the loaded party number for a fee object type; a type without a case gives an
        ' empty string, which leaves the fee's party blank.
        Dim strTmp As String

        strTmp = ""
        Select Case lObjectType
            Case SysConst.SvcTabFeeObjectConstants.ToCustomer     '客户编号.
                strTmp = strCustomerNo
            Case SysConst.SvcTabFeeObjectConstants.ToCarrierStore    '仓库编号.
                strTmp = strStockCompanyNo
            Case SysConst.SvcTabFeeObjectConstants.ToCarrier    '收运人编号.
                strTmp = strTruckCompanyNo
            ' ToAgent fees are charged to the consignee number loaded from the order.
            Case SysConst.SvcTabFeeObjectConstants.ToAgent     '收货人编号.
                strTmp = strConsigneeNo
            Case SysConst.SvcTabFeeObjectConstants.ToWMSInVender
                strTmp = strWMSInVenderNo
            Case SysConst.SvcTabFeeObjectConstants.ToWMSInBuyAgent
                strTmp = strWMSInBuyAgentNo

            Case SysConst.SvcTabFeeObjectConstants.ToWMSOutBuyer
                strTmp = strWMSOutBuyerNo
            Case SysConst.SvcTabFeeObjectConstants.ToWMSOutBuyAgent
                strTmp = strWMSOutBuyAgentNo
        End Select
        GetObjectNo = strTmp
    End Function

    ''' <summary>
    ''' Out IDs and car type start at -1, which is what the scripts receive until a caller or a WMS
    ''' load sets them.
    ''' </summary>
    Public Sub New()
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lCarType = -1
    End Sub

    '函数设置指定类型的所有费用的每部分.
    Private Sub SetDefPerType(ByVal lFromType As Integer, ByRef oFeeItems As FunFeeItems)
        Dim lIndex As Integer
        For lIndex = 0 To oFeeItems.Count - 1   '参数的缺省值必须为0,否则,不需要再处理.
            ' For more than one unit only two unit-type ranges are touched: exactly 1000 becomes
            ' PerType 1 and 20 up to 99 becomes 3; all others keep their PerType.
            If oFeeItems(lIndex).Unit > 1 Then
                If oFeeItems(lIndex).UnitType = 1000 Then
                    oFeeItems(lIndex).PerType = 1       '对单次收费.
                End If
                If oFeeItems(lIndex).UnitType >= 20 And oFeeItems(lIndex).UnitType < 100 Then
                    oFeeItems(lIndex).PerType = 3
                End If
            ElseIf oFeeItems(lIndex).PerType = 0 Then
                ' For one unit or fewer, only a PerType still at 0 is set: it starts at 1, a unit
                ' type of 20 or more raises it to 3, 1000 resets it to 1, and TypeByFeeWeight puts
                ' it back to 0. E.g. unit type 1000 goes 1, then 3, then 1.
                oFeeItems(lIndex).PerType = 1       '对单次收费.
                Select Case oFeeItems(lIndex).UnitType
                    Case Is >= 20   '其它.
                        oFeeItems(lIndex).PerType = 3       '根据数量收费.
                End Select
                If oFeeItems(lIndex).UnitType = 1000 Then
                    oFeeItems(lIndex).PerType = 1       '对单次收费.
                End If
                If oFeeItems(lIndex).UnitType = SysConst.SvcUnitTypeConstants.TypeByFeeWeight Then
                    oFeeItems(lIndex).PerType = 0
                End If
            End If
        Next
    End Sub
    '函数设置执行所需要的相关环境信息.
    Private Sub SubMakePara(ByVal oPara As DataTable)
        ' Builds the name/value table handed to every fee rule script, one row per field. Both
        ' columns are strings, so numbers and dates are stored as text. The columns are added
        ' here, so the table passed in must not already have them.
        Dim rowTmp As DataRow
        oPara.Columns.Add("FieldName", Type.GetType("System.String"))
        oPara.Columns.Add("FieldValue", Type.GetType("System.String"))
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Customer"
        rowTmp.Item("FieldValue") = strCustomerNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WareHouseNo"
        rowTmp.Item("FieldValue") = strStockCompanyNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "TruckCompanyNo"
        rowTmp.Item("FieldValue") = strTruckCompanyNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "ShipperNo"
        rowTmp.Item("FieldValue") = strShipperNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "ConsigneeNo"
        rowTmp.Item("FieldValue") = strConsigneeNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "NotifierNo"
        rowTmp.Item("FieldValue") = strNotifierNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "AgentNo"
        rowTmp.Item("FieldValue") = strAgentNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "CarrierNo"
        rowTmp.Item("FieldValue") = strCarrierNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "OrderAgentNo"
        rowTmp.Item("FieldValue") = strOrderAgentNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "CustomAgentNo"
        rowTmp.Item("FieldValue") = strCustomAgentNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "SubCustomerNo"
        rowTmp.Item("FieldValue") = strSubCustomerNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "DischargeAgentNo"
        rowTmp.Item("FieldValue") = strDischargeAgentNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "NominateAgentNo"      '通知船代.
        rowTmp.Item("FieldValue") = strNominateAgentNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "LoadingPortNo"
        rowTmp.Item("FieldValue") = strLoadingPortNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "DischargePortNo"
        rowTmp.Item("FieldValue") = strDischargePortNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "DeliveryPortNo"
        rowTmp.Item("FieldValue") = strDeliveryPortNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "LinerNo"
        rowTmp.Item("FieldValue") = strLinerNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "PayType"
        rowTmp.Item("FieldValue") = lPayType
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "TruckLoadNo"
        rowTmp.Item("FieldValue") = strTruckLoadNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "TruckDestNo"
        rowTmp.Item("FieldValue") = strTruckDestNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Quantity"
        rowTmp.Item("FieldValue") = lQuantity
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Weight"
        rowTmp.Item("FieldValue") = cWeight
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Volumn"
        rowTmp.Item("FieldValue") = cVolumn
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "FeeWeight"
        rowTmp.Item("FieldValue") = cFeeWeight
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "NewWtCount"
        rowTmp.Item("FieldValue") = cNewWtCount
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "PalletQty"
        rowTmp.Item("FieldValue") = cWMSPalletCount
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "PkgQty"
        rowTmp.Item("FieldValue") = cWMSPkgQty
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WMSInVenderNo"
        rowTmp.Item("FieldValue") = strWMSInVenderNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WMSInBuyAgentNo"
        rowTmp.Item("FieldValue") = strWMSInBuyAgentNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WMSOutBuyerNo"
        rowTmp.Item("FieldValue") = strWMSOutBuyerNo
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WMSOutBuyAgentNo"
        rowTmp.Item("FieldValue") = strWMSOutBuyAgentNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WMSOutVenderNo"
        rowTmp.Item("FieldValue") = strWMSOutVenderNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "TEU"
        rowTmp.Item("FieldValue") = lTEUCount
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "FEU"
        rowTmp.Item("FieldValue") = lFEUCount
        oPara.Rows.Add(rowTmp)
        '----------------------
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "WholePartType"
        rowTmp.Item("FieldValue") = lWholePartType
        oPara.Rows.Add(rowTmp)
        '
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "ImExType"
        rowTmp.Item("FieldValue") = lImExType
        oPara.Rows.Add(rowTmp)
        '
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "AirSeaType"
        rowTmp.Item("FieldValue") = lAirSeaType
        oPara.Rows.Add(rowTmp)

        '航空单数.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "LEACount"
        rowTmp.Item("FieldValue") = lLEACount
        oPara.Rows.Add(rowTmp)
        '船务单数.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "SEACount"
        rowTmp.Item("FieldValue") = lSEACount
        oPara.Rows.Add(rowTmp)

        '免证申请标志.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "CertifyFlag"
        rowTmp.Item("FieldValue") = lCertifyFlag
        oPara.Rows.Add(rowTmp)

        '压船申请. 
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "TranshipFlag"
        rowTmp.Item("FieldValue") = lTranshipFlag
        oPara.Rows.Add(rowTmp)

        '通知船代标志. 
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Nominate"
        rowTmp.Item("FieldValue") = lNominate
        oPara.Rows.Add(rowTmp)

        '入库日期.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "StockInDate"
        rowTmp.Item("FieldValue") = dtStockInDate
        oPara.Rows.Add(rowTmp)
        '出库日期.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "StockOutDate"
        rowTmp.Item("FieldValue") = dtStockOutDate
        oPara.Rows.Add(rowTmp)

        '免仓租天数. 
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "FreeStockDays"
        rowTmp.Item("FieldValue") = lFreeStockDays
        oPara.Rows.Add(rowTmp)

        '车辆类型(匹配编号).
        rowTmp = oPara.NewRow
        ' CarMatchType and CarType both carry the same car type value, -1 from the constructor
        ' unless a WMS load set it.
        rowTmp.Item("FieldName") = "CarMatchType"
        rowTmp.Item("FieldValue") = lCarType
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "CarType"
        rowTmp.Item("FieldValue") = lCarType
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "DriverNo"
        rowTmp.Item("FieldValue") = strDriverNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "DriverObjNo"
        rowTmp.Item("FieldValue") = strDriverObjNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Driver1No"
        rowTmp.Item("FieldValue") = strDriver1No
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Driver1ObjNo"
        rowTmp.Item("FieldValue") = strDriver1ObjNo
        oPara.Rows.Add(rowTmp)

        '押车员.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "GuardNo"
        rowTmp.Item("FieldValue") = strGuardNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "GuardObjNo"
        rowTmp.Item("FieldValue") = strGuardObjNo
        oPara.Rows.Add(rowTmp)

        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "CarCode"
        rowTmp.Item("FieldValue") = strCarCode
        oPara.Rows.Add(rowTmp)

        ' Out IDs go out as -1 when the caller left them unset.
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Out1ID"
        rowTmp.Item("FieldValue") = lOut1ID
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Out2ID"
        rowTmp.Item("FieldValue") = lOut2ID
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Out3ID"
        rowTmp.Item("FieldValue") = lOut3ID
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Out4ID"
        rowTmp.Item("FieldValue") = lOut4ID
        oPara.Rows.Add(rowTmp)
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "Out5ID"
        rowTmp.Item("FieldValue") = lOut5ID
        oPara.Rows.Add(rowTmp)

        '宅配数量. 
        rowTmp = oPara.NewRow
        rowTmp.Item("FieldName") = "B2CCount"
        rowTmp.Item("FieldValue") = lB2CCount
        oPara.Rows.Add(rowTmp)

    End Sub
    '---------------------------------------------------------------------------------------
    ' Procedure : SubMakeExecItemScript
    ' Date      : 2004-12-10
    ' Purpose   : 计算每一个明细的金额.
    '---------------------------------------------------------------------------------------
    '
    Private Sub SubMakeExecItemScript()
        ' Runs each fee's rule script against the shared fee list. A script gets a context array
        ' and an Ajax helper: slot 0 holds the index of the fee being run, slot 1 the fee list
        ' itself and slot 2 the parameter table. Through the list a script can reach every fee,
        ' not just its own.
        Dim IDs() As Object
        Dim objAjax As SysScript.SysBaseAjax
        Dim objScript As SysScript.SysScript
        Dim objContext() As Object
        Dim lFeeIndex As Integer
        Dim objEx As Exception
        Dim strParaTemp As DataTable

        ' The table is built once, before any script runs, so it holds the values the load
        ' produced and none that a script changes.
        strParaTemp = New DataTable
        SubMakePara(strParaTemp)

        ReDim objContext(2)
        ' Stays -1 until the loop stores the real index just before each run.
        objContext(0) = -1
        objContext(1) = oFees
        objContext(2) = strParaTemp

        objAjax = New SysScript.SysBaseAjax()
        ReDim IDs(0)
        IDs(0) = objAjax
        objScript = New SysScript.SysScript(True)
        ' One Try wraps the whole loop: an exception in any script stops the remaining scripts,
        ' and the fees already run keep their changes.
        Try
            For lFeeIndex = 0 To oFees.Count - 1
                ' Fees without a rule are skipped and keep the values CheckFeeItems gave them.
                If oFees(lFeeIndex).FeeRule.Length > 0 Then
                    objContext(0) = lFeeIndex
                    objScript.SourceCode = oFees(lFeeIndex).FeeRule
                    objScript.Running(G_objService, objContext, IDs)
                End If
            Next
        Catch ex As Exception
            ' The log line names the fee group and the zero-based index of the failing fee.
            ' Nothing is added to the error text, and LoadFromFeeGroup still returns True.
            objEx = ex
            G_objService.Sys_WriteDebug("ExecScript Error!  FeeGroup FeeRule动态代码", "FeeGrpNo=" & strCurrFeeGrpNo & "  Row=" & lFeeIndex & "   Msg=" & objEx.Message)
        End Try

    End Sub
End Class
