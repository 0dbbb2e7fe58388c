' Works out the fees for one business record from a fee group. LoadFromFeeGroup fills oFees with
' the group's items, filtered by an input fee type and, for three tab types, by a car type that
' falls back to car type 0. LoadAndCvtContant then reads the keyed warehouse or order record into
' this class's public fields. CheckFeeItems uses those fields to fill each item's fee object, unit
' and amount, and applies a minimum-fee floor. Finally each item's FeeRule script runs against a
' parameter table built from the same fields. SetService must succeed first, because every query
' and script run goes through G_objService.
Imports AWSvcMain
Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Partial Public Class FunMakeFee
    Inherits SysBaseCargo

    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only appended to, by CheckFeeItemValid, and never reset in this class, so messages from
    ''' successive checks build up. Callers read it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Working fee collection for the current group. LoadFromFeeGroup empties it before each load,
    ''' and PriceFeeItems returns it after pricing and scripts have run.
    ''' </summary>
    Private oFees As New AWSvcMain.FunFeeItems
    ''' <summary>
    ''' Kept only so that a script failure can be logged together with the group it came from.
    ''' </summary>
    Private strCurrFeeGrpNo As String = ""
    Public lAirSeaType As SvcAirSeaTypeConstants = 0 '1 Sea ,2 Air
    Public lImExType As SvcImExTypeConstants = 0    '1 Im, 2 Ex
    Public lWholePartType As Integer = 1101                   'TabType=0计算费用时使用
    ''' <summary>
    ''' Party codes that LoadAndCvtContant loads for the current tab type or that the caller sets.
    ''' GetObjectNo and the script parameter table read them. A value that the chosen branch does
    ''' not load, and that ClearObjectData does not reset, keeps whatever it held before.
    ''' </summary>
    Public strCustomerNo As String = "", strFeeObjectNo As String = "", strAgentNo As String = "", strCarrierNo As String = "", strOrderAgentNo As String = "", strCustomAgentNo As String = "", strStockCompanyNo As String = "", strTruckCompanyNo As String = "", strConsigneeNo As String = "", strSubCustomerNo As String = ""
    Public strDischargeAgentNo As String = "", strNominateAgentNo As String = "", strShipperNo As String = "", strNotifierNo As String = "", strLoadingPortNo As String = "", strDischargePortNo As String = "", strDeliveryPortNo As String = "", strLinerNo As String = ""
    Public lPayType As Integer
    ''' <summary>
    ''' Flags and counts that nothing in this class loads. They reach FeeRule scripts only through
    ''' the parameter table, so the caller must set them before calling LoadFromFeeGroup.
    ''' </summary>
    Public lLEACount As Integer = 0, lSEACount As Integer = 0, lCertifyFlag As Integer = 0, lTranshipFlag As Integer = 0, lNominate As Integer = 0
    ''' <summary>
    ''' Only the OPOtherFee branch fills these, through DB_MyDate.
    ''' </summary>
    Public dtStockInDate, dtStockOutDate As DateTime
    Public lFreeStockDays As Integer = 0
    ''' <summary>
    ''' Measures behind the unit types in GetUnit. Each load branch fills only some of them, and
    ''' ClearObjectData zeroes only lQuantity, cWeight and cVolumn.
    ''' </summary>
    Public lQuantity As Decimal = 0, cWeight As Decimal = 0, cVolumn As Decimal = 0, cFeeWeight As Decimal = 0, cNewWtCount As Decimal = 0, cConQtyCount As Decimal = 0,
        cItemBrokenQtyCount As Decimal = 0
    Public cWMSPalletCount As Decimal = 0          '托盘数量
    Public cWMSPkgQty As Decimal = 0                  '件数
    ''' <summary>
    ''' Vendor and buying-agent codes from the inbound header. GetObjectNo returns them for the
    ''' matching fee object types.
    ''' </summary>
    Public strWMSInVenderNo As String = ""
    Public strWMSInBuyAgentNo As String = ""
    ''' <summary>
    ''' Buyer, buying-agent and vendor codes from the outbound header or the pre-out record.
    ''' </summary>
    Public strWMSOutBuyerNo As String = ""
    Public strWMSOutBuyAgentNo As String = ""
    Public strWMSOutVenderNo As String = ""
    ''' <summary>
    ''' Filled from the order's ContainerCount in the OPOtherFee branch. The ContainerCount unit in
    ''' GetUnit and the TEU script parameter both use it.
    ''' </summary>
    Public lTEUCount As Integer = 0
    ''' <summary>
    ''' Reused as a row counter. The container loop adds one for each SvcOrderContainer row,
    ''' whatever that row's ContainerCount is. The B2BContainerType unit and the FEU script
    ''' parameter read it.
    ''' </summary>
    Public lFEUCount As Integer = 0
    ''' <summary>
    ''' Comma-joined lists built by the container loop, with one entry per UnitType group at
    ''' matching positions: the group's first type code, its summed count, the UnitType value
    ''' itself, and the first row's StatusCon.
    ''' </summary>
    Private strAllConTypeNo As String = ""
    Private strAllConCount As String = ""
    Private strAllConCost As String = ""
    Private strAllConStatus As String = ""
    ''' <summary>
    ''' All five default to -1 and reach scripts as the Out1ID to Out5ID parameters.
    ''' </summary>
    Private lOut1ID As Integer = -1, lOut2ID As Integer = -1, lOut3ID As Integer = -1, lOut4ID As Integer = -1, lOut5ID As Integer = -1     '计算公式内使用
    '车类型匹配类型
    'equal 等于
    'below 小于
    'above 大于
    Public lCarMatchType As Integer = 0     ' equal
    ''' <summary>
    ''' The constructor starts it at -1. Loads overwrite it from the record's car type, and
    ''' CheckFeeItems drops it to 0 when no fee item carries that car type.
    ''' </summary>
    Public lCarType As Integer = 0     '计算整体ExecGroupScript脚本时使用
    ''' <summary>
    ''' Truck, driver and guard codes that nothing here loads. They only pass through to the script
    ''' parameter table.
    ''' </summary>
    Public strCarCode As String = "", strDriverNo As String = "", strDriverObjNo As String = "", strDriver1No As String = "", strDriver1ObjNo As String = "", strGuardNo As String = "", strGuardObjNo As String = "", strTruckLoadNo As String = "", strTruckDestNo As String = ""
    Public lB2CCount As Integer = 0 '19-7-10 前的单量
    ''' <summary>
    ''' Tab type of the most recent load. Both LoadFromFeeGroup and LoadAndCvtContant set it before
    ''' branching on it.
    ''' </summary>
    Private lOPTabType As Integer = 0 'lOPTabType (TabShareType)
    ''' <summary>
    ''' Stores the server as G_objService only when its database reports a connection. On False the
    ''' previous G_objService stays in place, so a caller should not go on to LoadFromFeeGroup.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Read this after LoadFromFeeGroup. Before that it holds the previous group's items, or
    ''' nothing.
    ''' </summary>
    Public ReadOnly Property PriceFeeItems() As FunFeeItems
        Get
            Return oFees
        End Get
    End Property

    ''' <summary>
    ''' The Out ID setters assign only when the value changes. The values are not used in any
    ''' calculation in this class; they are handed to FeeRule scripts through the parameter table.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Return lOut1ID
        End Get
        Set(value As Integer)
            If lOut1ID <> value Then lOut1ID = value
        End Set
    End Property
    Public Property Out2ID() As Integer
        Get
            Return lOut2ID
        End Get
        Set(value As Integer)
            If lOut2ID <> value Then lOut2ID = value
        End Set
    End Property
    Public Property Out3ID() As Integer
        Get
            Return lOut3ID
        End Get
        Set(value As Integer)
            If lOut3ID <> value Then lOut3ID = value
        End Set
    End Property
    Public Property Out4ID() As Integer
        Get
            Return lOut4ID
        End Get
        Set(value As Integer)
            If lOut4ID <> value Then lOut4ID = value
        End Set
    End Property
    Public Property Out5ID() As Integer
        Get
            Return lOut5ID
        End Get
        Set(value As Integer)
            If lOut5ID <> value Then lOut5ID = value
        End Set
    End Property
    ''' <summary>
    ''' Entry point for pricing. It remembers the group, empties oFees, and loads the group's items
    ''' with a filter chosen by lTabType. It then calls LoadAndCvtContant with lKey to read the
    ''' record and price the items, and finally runs the item and group scripts. lLoadType is the
    ''' car type used for the car-specific first attempt. Items loaded here come back through
    ''' PriceFeeItems.
    ''' </summary>
    Public Function LoadFromFeeGroup(strFeeGroupNo As String, ByVal lTabType As SvcTabShareTypeConstants, lKey As Integer, Optional lLoadType As Integer = 0) As Boolean
        strCurrFeeGrpNo = strFeeGroupNo
        ' Emptying first means that a group whose loads find nothing leaves oFees empty rather
        ' than holding the previous group's items.
        oFees.RemoveAll()
        lOPTabType = lTabType
        Dim lCount, lC1, lC2, lC3 As Integer
        Dim bLoad As Boolean
        '根据lTabType取值
        Select Case lOPTabType
            ' Car-specific items are tried first. If the load with CarType equal to lLoadType
            ' reports False, the same group is loaded again with CarType=0 as the generic
            ' fallback. Example: lLoadType 3 with no CarType=3 items loads the CarType=0 items
            ' instead.
            Case SvcTabShareTypeConstants.TruckingManPreOut    '提货通知业务（中国运营）
                bLoad = Not LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=200 And CarType=" & lLoadType)
                If bLoad Then
                    LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=200 And CarType=0")
                End If
                LoadAndCvtContant(lTabType, lKey, True)

            ' Same two-step car-type load as above, but for InputFeeType 201.
            Case SvcTabShareTypeConstants.TruckingManLoad   '配送调度（中国运营）
                bLoad = Not LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=201 And CarType=" & lLoadType)
                If bLoad Then
                    LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=201 And CarType=0")
                End If
                LoadAndCvtContant(lTabType, lKey, True)

            ' No car-type filter here; every item with InputFeeType 203 is loaded.
            Case SvcTabShareTypeConstants.TruckingWMSSale
                LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=203")
                LoadAndCvtContant(lTabType, lKey, True)
            ' Shares InputFeeType 201 and the car-type fallback with TruckingManLoad, but
            ' LoadAndCvtContant reads the pre-out record instead of the outbound header.
            Case SvcTabShareTypeConstants.TruckingWMSPreOut
                bLoad = Not LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=201 And CarType=" & lLoadType)
                If bLoad Then
                    LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, " And InputFeeType=201 And CarType=0")
                End If
                LoadAndCvtContant(lTabType, lKey, True)

            ' The extra filter is empty, so every item in the group is loaded.
            Case SvcTabShareTypeConstants.OPOtherFee        '其他费用
                LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees, 0, "", -1, "")

                LoadAndCvtContant(lTabType, lKey, True)
        End Select
        ' The scripts run after pricing, so each FeeRule sees items already filled by
        ' CheckFeeItems and a parameter table built from the loaded fields. A tab type not listed
        ' above skips loading and pricing but still reaches this point, with an empty oFees.
        SubMakeExecItemScript()
        SubMakeExecGroupScript()
        ' The result is True on every path, so it does not tell whether items or record data were
        ' found. Inspect PriceFeeItems and ErrorMessage instead.
        Return True
    End Function

    ''' <summary>
    ''' Reads the record that lKey identifies for the given tab type into the class fields, then
    ''' prices oFees through CheckFeeItems. The result becomes True when the main record row is
    ''' found. bOther controls whether the OPOtherFee branch also builds the container summaries.
    ''' </summary>
    Private Function LoadAndCvtContant(lTabType As SvcTabShareTypeConstants, lKey As Integer, bOther As Boolean) As Boolean
        ' Keys below 1 return before ClearObjectData and CheckFeeItems run. The loaded items then
        ' stay unpriced, and the fields keep their earlier values.
        If lKey < 1 Then Return False
        Dim lNoKey As Integer = -1
        Dim rsTemp As Recordset
        Dim strSql As String
        Dim strContType As String
        Dim lTeuCount, lTeuNo, lContStatus As Integer
        ' Resets only customer, warehouse, truck company, consignee, quantity, weight, volume and
        ' TEU count. Every other field keeps its value unless the branch below sets it.
        ClearObjectData()
        LoadAndCvtContant = False  '描述找到的数据内容
        lOPTabType = lTabType
        Select Case lOPTabType
            ' Here lKey is an InMainID.
            Case SvcTabShareTypeConstants.TruckingManPreOut     '提货通知(中国运营)
                strSql = "Select  * "
                strSql = strSql & " From  WMSInMain "
                strSql = strSql & " Where (WMSInMain.InMainID=" & lKey & ")"
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    cWeight = G_objService.SB_MyVal(rsTemp.Fields("InMainWT").Value)
                    cVolumn = G_objService.SB_MyVal(rsTemp.Fields("InMainVol").Value)
                    lQuantity = G_objService.SB_MyVal(rsTemp.Fields("InMainQty").Value)
                    cWMSPalletCount = G_objService.SB_MyVal(rsTemp.Fields("InMainPalletCount").Value)
                    cWMSPkgQty = G_objService.SB_MyVal(rsTemp.Fields("InMainPkgQty").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsTemp.Fields("InMainFeeWT").Value)
                    lCarType = G_objService.SB_MyVal(rsTemp.Fields("InMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("InCustomerNo").Value)
                    strFeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeObjectNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
                    strWMSInVenderNo = G_objService.SB_MyTrim(rsTemp.Fields("VenderNo").Value)
                    strWMSInBuyAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentNo").Value)
                    rsTemp.Close()
                    ' ISNULL turns a sum over no item lines into 0. The first recordset was closed
                    ' just above, so the Close after this If releases this second one, or the
                    ' first one when the header was missing.
                    rsTemp = G_objService.DB_ExecSelectSQL("Select ISNULL(SUM(InItemBrokenQty),0) As InItemBrokenQty From WMSInItem Where InMainID=" & lKey, False)
                    If Not rsTemp.EOF Then
                        cItemBrokenQtyCount = G_objService.SB_MyVal(rsTemp.Fields("InItemBrokenQty").Value)
                    End If
                    LoadAndCvtContant = True
                End If
                rsTemp.Close()
            ' Here lKey is an OutMainID.
            Case SvcTabShareTypeConstants.TruckingManLoad     '配送调度（中国运营）
                strSql = "Select  * "
                strSql = strSql & " From  WMSOutMain "
                strSql = strSql & " Where (WMSOutMain.OutMainID=" & lKey & ")"
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    cWeight = G_objService.SB_MyVal(rsTemp.Fields("OutMainWT").Value)
                    cVolumn = G_objService.SB_MyVal(rsTemp.Fields("OutMainVol").Value)
                    lQuantity = G_objService.SB_MyVal(rsTemp.Fields("OutMainQuantity").Value)
                    cWMSPalletCount = G_objService.SB_MyVal(rsTemp.Fields("OutMainPalletCount").Value)
                    cWMSPkgQty = G_objService.SB_MyVal(rsTemp.Fields("OutMainPkgQty").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsTemp.Fields("OutMainFeeWT").Value)
                    lCarType = G_objService.SB_MyVal(rsTemp.Fields("OutMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("OutCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
                    strWMSOutBuyerNo = G_objService.SB_MyTrim(rsTemp.Fields("BuyerNo").Value)
                    strWMSOutBuyAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentNo").Value)
                    strWMSOutVenderNo = G_objService.SB_MyTrim(rsTemp.Fields("VenderNo").Value)
                    LoadAndCvtContant = True
                End If
                rsTemp.Close()
                '19-7-10以前的单量
                '暂估收入时，在WMSOutMain中处理。由于传lKey实际为OutMainID，需要找到OutPreMainID，然后根据OutPreMainID查找到BookingID
                strSql = "Select Count(*) AS B2CQty From B2CExpress,WMSOutPreMain Where B2CExpress.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreMain.OutMainID=" & lKey
                ' The query just built counts B2CExpress rows linked through any pre-out record
                ' whose OutMainID is lKey. The count is read even when the header row was missing.
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    lB2CCount = G_objService.SB_MyVal(rsTemp.Fields("B2CQty").Value)
                End If
                rsTemp.Close()
            ' Reads only the sale's target customer and fee object. Quantities stay as
            ' ClearObjectData left them, and this branch does not set the result to True.
            Case SvcTabShareTypeConstants.TruckingWMSSale
                strSql = "Select CustomerToNo,FeeObjectToNo From  WMSOPOutSale Where OutSaleID = " & lKey
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerToNo").Value)
                    strFeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeObjectToNo").Value)
                End If
                rsTemp.Close()
            ' Here lKey is an OutPreMainID. The fields mirror the TruckingManLoad branch but come
            ' from the columns with the OutPreMain and Pre prefixes.
            Case SvcTabShareTypeConstants.TruckingWMSPreOut     '暂估收入时，在WMSOutPreMain中处理。
                strSql = "Select  * "
                strSql = strSql & " From  WMSOutPreMain "
                strSql = strSql & " Where (WMSOutPreMain.OutPreMainID=" & lKey & ")"
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    cWeight = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainWT").Value)
                    cVolumn = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainVol").Value)
                    lQuantity = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainQuantity").Value)
                    cWMSPalletCount = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainPalletCount").Value)
                    cWMSPkgQty = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainPkgQty").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainFeeWT").Value)
                    lCarType = G_objService.SB_MyVal(rsTemp.Fields("OutPreMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("PreOutCustomerNo").Value)
                    strFeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeObjectNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
                    strWMSOutBuyerNo = G_objService.SB_MyTrim(rsTemp.Fields("PreBuyerNo").Value)
                    strWMSOutBuyAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("BuyAgentNo").Value)
                    strWMSOutVenderNo = G_objService.SB_MyTrim(rsTemp.Fields("PreVenderNo").Value)
                    LoadAndCvtContant = True
                End If
                rsTemp.Close()
                '19-7-10以前的单量
                '暂估收入时，在WMSOutMain中处理。此处lKey为OutPreMainID，直接根据OutPreMainID统计单量
                strSql = "Select Count(*) AS B2CQty From B2CExpress,WMSOutPreMain Where B2CExpress.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreMain.OutPreMainID=" & lKey
                ' Same B2C count, but filtered on the pre-out record itself, so only that record's
                ' express rows are counted.
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    lB2CCount = G_objService.SB_MyVal(rsTemp.Fields("B2CQty").Value)
                End If
                rsTemp.Close()
            ' Covers a single outbound item line. The quantity comes from the line. Weight and
            ' volume are the inbound item's per-unit values multiplied by that quantity. Car type,
            ' customer, warehouse and fee weight come from the joined outbound header.
            Case SvcTabShareTypeConstants.TruckingWMSOutPart
                strSql = "Select  OutCustomerNo,WMSOutMain.WareHouseNo,OutMainCarType,OutItemQty,InItemWeight,InItemVolumn,InItemPCSPerPallet,InQtyPerPackage,OutMainFeeWT "
                strSql = strSql & " From WMSOutItem,WMSOutMain,WMSInItem "
                strSql = strSql & " Where WMSOutItem.OutMainID=WMSOutMain.OutMainID And WMSOutItem.InItemID=WMSInItem.InItemID And (WMSOutItem.OutItemID=" & lKey & ")"
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
                If Not rsTemp.EOF Then
                    lQuantity = G_objService.SB_MyVal(rsTemp.Fields("OutItemQty").Value)
                    cWeight = lQuantity * G_objService.SB_MyVal(rsTemp.Fields("InItemWeight").Value)
                    cVolumn = lQuantity * G_objService.SB_MyVal(rsTemp.Fields("InItemVolumn").Value)
                    ' Pallets round up to whole pallets. 25 pieces at 10 per pallet give 25 Mod 10
                    ' = 5, so the count is Int(2.5)+1 = 3, while 20 pieces divide evenly to 2. A
                    ' per-pallet value of 0 or less leaves the count at its previous value.
                    If G_objService.SB_MyVal(rsTemp.Fields("InItemPCSPerPallet").Value) > 0 Then
                        If lQuantity Mod G_objService.SB_MyVal(rsTemp.Fields("InItemPCSPerPallet").Value) = 0 Then
                            cWMSPalletCount = lQuantity / G_objService.SB_MyVal(rsTemp.Fields("InItemPCSPerPallet").Value)
                        Else
                            cWMSPalletCount = Int(lQuantity / G_objService.SB_MyVal(rsTemp.Fields("InItemPCSPerPallet").Value)) + 1
                        End If
                    End If
                    ' Packages round up the same way: 7 pieces at 3 per package give Int(2.33)+1 =
                    ' 3.
                    If G_objService.SB_MyVal(rsTemp.Fields("InQtyPerPackage").Value) > 0 Then
                        If lQuantity Mod G_objService.SB_MyVal(rsTemp.Fields("InQtyPerPackage").Value) = 0 Then
                            cWMSPkgQty = lQuantity / G_objService.SB_MyVal(rsTemp.Fields("InQtyPerPackage").Value)
                        Else
                            cWMSPkgQty = Int(lQuantity / G_objService.SB_MyVal(rsTemp.Fields("InQtyPerPackage").Value)) + 1
                        End If
                    End If
                    cFeeWeight = G_objService.SB_MyVal(rsTemp.Fields("OutMainFeeWT").Value)
                    lCarType = G_objService.SB_MyVal(rsTemp.Fields("OutMainCarType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("OutCustomerNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
                    LoadAndCvtContant = True
                End If
                rsTemp.Close()
            ' Here lKey is an OrderBillID. The query inner-joins nine order tables, so the order
            ' loads only when every linked row exists.
            Case SvcTabShareTypeConstants.OPOtherFee        '其他费用
                strSql = "Select LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,WholePartType,LinerNo,CustomerNo,SvcOrderBill.OP1No,CarrierNo,OrderAgentNo,AgentNo,CustomAgentNo,SubCustomerNo,SvcTruckBill.TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,ISNULL(SvcOrderQuantity.BrokenQtyCount,0) As BrokenQtyCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,SvcOrderShipper.ConsigneeNo,StockDate,StockOutDate "
                strSql = strSql & " From  SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,SvcOrderStock,SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSql = strSql & " Where  SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSql = strSql & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSql = strSql & " And SvcOrderBill.TruckBillID=SvcTruckBill.TruckBillID And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSql = strSql & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSql = strSql & " And (SvcOrderBill.OrderBillID=" & lKey & ")"
                rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)

                If Not rsTemp.EOF Then
                    lAirSeaType = G_objService.SB_MyVal(rsTemp.Fields("AirSeaType").Value)
                    lWholePartType = G_objService.SB_MyVal(rsTemp.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
                    ' The fee object comes from OP1No, and GetObjectNo returns it for the
                    ' CustomerNo object type.
                    strFeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("OP1No").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsTemp.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsTemp.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("SubCustomerNo").Value)
                    strLinerNo = G_objService.SB_MyTrim(rsTemp.Fields("LinerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsTemp.Fields("LoadingPortNo").Value)
                    ' The middle port fills the discharge-port field, which scripts see as
                    ' DischargePortNo.
                    strDischargePortNo = G_objService.SB_MyTrim(rsTemp.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(rsTemp.Fields("DeliveryPortNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsTemp.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsTemp.Fields("StockOutDate").Value)
                    lQuantity = G_objService.SB_MyVal(rsTemp.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsTemp.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsTemp.Fields("VolumnCount").Value)
                    lTEUCount = G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsTemp.Fields("FeeWeightCount").Value)
                    cItemBrokenQtyCount = G_objService.SB_MyVal(rsTemp.Fields("BrokenQtyCount").Value)
                    LoadAndCvtContant = True
                End If
                rsTemp.Close()
                ' Groups the order's container rows by UnitType. Example: rows (UnitType 1, A, 2),
                ' (1, B, 3) and (2, C, 1) give type list "A,C", counts "5,1", unit types "1,2",
                ' and lFEUCount 3.
                If bOther Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    strContType = ""
                    ' Starting at -1 makes the first row open a new group, unless that row's
                    ' UnitType is itself -1.
                    lTeuNo = -1
                    lTeuCount = 0
                    lContStatus = 0
                    lFEUCount = 0
                    rsTemp = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon " &
                                                                            "From SvcOrderContainer,MTContainerType " &
                                                                            "Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lKey &
                                                                            " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo", False)
                    Do Until rsTemp.EOF
                        ' Rows arrive sorted by UnitType, so a change of UnitType closes the
                        ' current group. The group's entry is written only when its summed count
                        ' is above 0.
                        If G_objService.SB_MyVal(rsTemp.Fields("UnitType").Value) <> lTeuNo Then
                            If lTeuCount > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strContType & ","
                                strAllConCount = strAllConCount & lTeuCount & ","
                                strAllConCost = strAllConCost & lTeuNo & ","
                                strAllConStatus = strAllConStatus & lContStatus & ","
                            End If
                            strContType = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
                            lTeuNo = G_objService.SB_MyVal(rsTemp.Fields("UnitType").Value)
                            lTeuCount = G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value)
                            lContStatus = G_objService.SB_MyVal(rsTemp.Fields("StatusCon").Value)
                        Else
                            lTeuCount = lTeuCount + G_objService.SB_MyVal(rsTemp.Fields("ContainerCount").Value)
                        End If
                        ' Counts rows, not containers.
                        lFEUCount = lFEUCount + 1
                        rsTemp.MoveNext()
                    Loop
                    rsTemp.Close()
                    ' Writes out the last open group, which the loop itself never writes.
                    If lTeuCount > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strContType & ","
                        strAllConCount = strAllConCount & lTeuCount & ","
                        strAllConCost = strAllConCost & lTeuNo & ","
                        strAllConStatus = strAllConStatus & lContStatus & ","
                    End If
                    ' Removes the trailing comma from all four lists together. They always gain
                    ' entries in step, so checking one of them is enough.
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
        End Select
        ' Runs for every tab type once lKey has passed the guard, even when no record was found.
        ' In that case the items are priced from zeroed or older field values.
        CheckFeeItems()
        Return LoadAndCvtContant
    End Function

    ''' <summary>
    ''' Checks one item for a fee object, a fee type and a nonzero amount. It appends a line to
    ''' strErrorMsg in both outcomes: a list of the missing parts on failure, or a success note.
    ''' </summary>
    Private Function CheckFeeItemValid(ByRef oFeeItem As FunFeeItem, lIndex As Integer) As Boolean
        Dim strMsg As String = ""
        CheckFeeItemValid = True
        If oFeeItem.FeeObjectNo = "" Then
            strMsg = strMsg & "费用对象-"
            CheckFeeItemValid = False
        End If
        If oFeeItem.FeeTypeNo = "" Then
            strMsg = strMsg & "费用类型-"
            CheckFeeItemValid = False
        End If
        ' Amounts within 0.001 of zero count as missing, so an amount of 0.0005 fails this check.
        If Math.Abs(oFeeItem.FeeAmount) < 0.001 Then
            strMsg = strMsg & "费用金额-"
            CheckFeeItemValid = False
        End If
        If Not CheckFeeItemValid Then
            ' lIndex is zero-based, but the message numbers items from 1, so index 0 is reported
            ' as the first fee.
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用: " & strMsg & "不能为空!" & vbCrLf
        Else
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用添加成功!" & vbCrLf
        End If
    End Function
    ''' <summary>
    ''' Fills and prices every item in oFees from the loaded fields: first the car type is settled,
    ''' then each item gets its fee object, unit, amount and minimum-fee floor, in that order.
    ''' </summary>
    Private Sub CheckFeeItems()
        Dim lN As Integer
        Dim bOK As Boolean = False
        ' If no item carries the loaded car type, lCarType falls back to 0 so that the generic
        ' CarType=0 items match in GetUnit. This check must run before the pricing loop below.
        For lN = 0 To oFees.Count - 1
            If oFees.Item(lN).CarType = lCarType Then bOK = True
        Next
        If Not bOK Then
            lCarType = 0
        End If

        For lN = 0 To oFees.Count - 1
            ' Only blank fee objects are filled; a code already set in the fee group is kept.
            If oFees.Item(lN).FeeObjectNo.Length = 0 Then
                oFees.Item(lN).FeeObjectNo = GetObjectNo(oFees.Item(lN).FeeObjectType)
            End If
            ' A unit already set on the item is kept; only a unit of 0 is replaced from the loaded
            ' measures. GetUnit may also change the item's UnitPrice, and the next step uses that
            ' price.
            If oFees.Item(lN).Unit = 0 Then
                oFees.Item(lN).Unit = GetUnit(oFees.Item(lN).UnitType, oFees.Item(lN).FeeObjectNo, oFees.Item(lN))
            End If
            ' The amount is recomputed only when both price and unit are nonzero; otherwise the
            ' item keeps its loaded amount. Example: unit 2.5 at price 12.34 gives 30.85.
            If oFees.Item(lN).UnitPrice <> 0 And oFees.Item(lN).Unit <> 0 Then
                oFees.Item(lN).FeeAmount = Math.Round(oFees.Item(lN).Unit * oFees.Item(lN).UnitPrice, 2)
            End If
            ' Minimum-fee floor: an item computed at 3 x 10 = 30 with MinFee 50 becomes unit 1,
            ' price 50 and amount 50, so unit times price still equals the amount.
            If oFees.Item(lN).MinFee > 0 Then
                If oFees.Item(lN).FeeAmount < oFees.Item(lN).MinFee Then
                    oFees.Item(lN).Unit = 1
                    oFees.Item(lN).UnitPrice = oFees.Item(lN).MinFee
                    oFees.Item(lN).FeeAmount = Math.Round(oFees.Item(lN).MinFee, 2)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called at the start of each keyed load, before the branch for the tab type fills fields.
    ''' </summary>
    Private Sub ClearObjectData()
        strCustomerNo = ""
        strStockCompanyNo = ""
        strTruckCompanyNo = ""
        strConsigneeNo = ""
        lQuantity = 0
        cWeight = 0
        cVolumn = 0
        lTEUCount = 0
    End Sub

    ''' <summary>
    ''' Maps a fee item's unit type to the matching loaded measure. A type with no match gives 0,
    ''' which makes CheckFeeItems leave that item's amount as loaded. strObjNo is not consulted.
    ''' </summary>
    Private Function GetUnit(ByVal lUnitType As SvcUnitTypeConstants, strObjNo As String, oFeeItem As FunFeeItem) As Decimal
        GetUnit = 0
        Select Case lUnitType
            Case SvcUnitTypeConstants.CargoWeight
                GetUnit = cWeight
            Case SvcUnitTypeConstants.CargoVolumn
                GetUnit = cVolumn
            Case SvcUnitTypeConstants.ContainerCount
                GetUnit = lTEUCount
            Case SvcUnitTypeConstants.ContainerType
                GetUnit = 1
            Case SvcUnitTypeConstants.FeeWeight
                GetUnit = cFeeWeight
            Case SvcUnitTypeConstants.ItemQuantity
                GetUnit = lQuantity
            Case SvcUnitTypeConstants.B2BContainerType
                GetUnit = lFEUCount
            Case SvcUnitTypeConstants.WMSPalletCount
                GetUnit = cWMSPalletCount
            Case SvcUnitTypeConstants.WMSPkgCount
                GetUnit = cWMSPkgQty
            Case SvcUnitTypeConstants.B2CCount '=12  'WMS用
                GetUnit = lB2CCount
            Case SvcUnitTypeConstants.WeightKG
                ' Divides by 1000, so a fee weight of 2500 gives 2.5.
                GetUnit = cFeeWeight / 1000
            Case SvcUnitTypeConstants.WeightKGCC
                GetUnit = cWeight / 1000
            Case SvcUnitTypeConstants.ItemQtyTonCar
                ' Car-specific quantity per thousand. It gives 0 when the item's car type differs
                ' from lCarType.
                If oFeeItem.CarType = lCarType Then GetUnit = lQuantity / 1000
            Case SvcUnitTypeConstants.ItemQtyTonWtVol
                ' Charges by whichever costs more. Example: price 2 with weight 100 gives 200, and
                ' price 30 with volume 5 gives 150, so the unit is the weight 100 at price 2. A
                ' tie, or a higher volume cost, switches the item's UnitPrice to UnitPriceCC and
                ' uses the volume as the unit.
                If oFeeItem.UnitPrice * cWeight > oFeeItem.UnitPriceCC * cVolumn Then
                    oFeeItem.UnitPrice = oFeeItem.UnitPrice
                    GetUnit = cWeight
                Else
                    oFeeItem.UnitPrice = oFeeItem.UnitPriceCC
                    GetUnit = cVolumn
                End If
            Case SvcUnitTypeConstants.ItemBrokenQtyCount
                GetUnit = cItemBrokenQtyCount
            Case Else
                ' The remaining types from OpOtherFeeCarFrmZero upward count one car: the unit is
                ' 1 when the item's car type matches lCarType, otherwise 0.
                If lUnitType >= SvcUnitTypeConstants.OpOtherFeeCarFrmZero Then
                    If oFeeItem.CarType = lCarType Then GetUnit = 1
                End If
        End Select
    End Function

    ''' <summary>
    ''' Picks the fee object code for an item whose fee group left it blank. The CustomerNo type
    ''' returns strFeeObjectNo, the loaded fee-object field, rather than strCustomerNo. Types not
    ''' listed return an empty string.
    ''' </summary>
    Private Function GetObjectNo(lObjectType As SvcTabFeeObjectConstants) As String
        GetObjectNo = ""
        Select Case lObjectType
            Case SvcTabFeeObjectConstants.CustomerNo
                GetObjectNo = strFeeObjectNo

            Case SvcTabFeeObjectConstants.ImportStockCompanyNo
                GetObjectNo = strStockCompanyNo

            Case SvcTabFeeObjectConstants.TruckCompanyNo
                GetObjectNo = strTruckCompanyNo

            Case SvcTabFeeObjectConstants.ConsigneeNo
                GetObjectNo = strConsigneeNo

            Case SvcTabFeeObjectConstants.WMSInVenderNo
                GetObjectNo = strWMSInVenderNo
            Case SvcTabFeeObjectConstants.WMSInBuyAgentNo    'WMSInBuyAgentNo
                GetObjectNo = strWMSInBuyAgentNo
            Case SvcTabFeeObjectConstants.WMSOutBuyerNo
                GetObjectNo = strWMSOutBuyerNo
            Case SvcTabFeeObjectConstants.WMSOutBuyAgentNo
                GetObjectNo = strWMSOutBuyAgentNo
        End Select
    End Function

    ''' <summary>
    ''' Sets lCarType to -1, overriding its 0 initializer, so that before any load it differs from
    ''' the 0 car type of generic items.
    ''' </summary>
    Public Sub New()

        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lCarType = -1
    End Sub

    ''' <summary>
    ''' Assigns default PerType values from each item's Unit and UnitType. The later checks in each
    ''' branch override the earlier ones.
    ''' </summary>
    Private Sub SetDefPerType(ByVal lFromType As Integer, ByRef oFeeItems As FunFeeItems)
        Dim lN As Integer

        For lN = 0 To oFeeItems.Count - 1
            ' For units above 1, only UnitType 1000 and car unit types below 100 receive a
            ' PerType; other items keep theirs.
            If oFeeItems.Item(lN).Unit > 1 Then
                If oFeeItems.Item(lN).UnitType = 1000 Then
                    oFeeItems.Item(lN).PerType = 1
                End If
                If oFeeItems.Item(lN).UnitType >= SvcUnitTypeConstants.OpOtherFeeCarFrmZero And oFeeItems.Item(lN).UnitType < 100 Then
                    oFeeItems.Item(lN).PerType = 3
                End If
            Else
                ' For units of 1 or less that have no PerType: the default is 1, car unit types
                ' switch to 3, UnitType 1000 stays at 1, and FeeWeight units go back to 0.
                If oFeeItems.Item(lN).PerType = 0 Then
                    oFeeItems.Item(lN).PerType = 1
                    If oFeeItems.Item(lN).UnitType >= SvcUnitTypeConstants.OpOtherFeeCarFrmZero Then
                        oFeeItems.Item(lN).PerType = 3
                    End If
                    If oFeeItems.Item(lN).UnitType = 1000 Then
                        oFeeItems.Item(lN).PerType = 1
                    End If
                    If oFeeItems.Item(lN).UnitType = SvcUnitTypeConstants.FeeWeight Then
                        oFeeItems.Item(lN).PerType = 0
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills a two-column name and value table that FeeRule scripts read. Each field becomes one
    ''' row keyed by a fixed FieldName, so renaming a FieldName changes what the scripts find.
    ''' </summary>
    Private Sub SubMakePara(oPara As DataTable) 'SysScript使用
        Dim oDataRow As DataRow

        oPara.Columns.Add("FieldName", System.Type.GetType("System.String"))
        oPara.Columns.Add("FieldValue", System.Type.GetType("System.String"))
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Customer"
        oDataRow.Item("FieldValue") = strCustomerNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WareHouseNo"
        oDataRow.Item("FieldValue") = strStockCompanyNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "TruckCompanyNo"
        oDataRow.Item("FieldValue") = strTruckCompanyNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "ShipperNo"
        oDataRow.Item("FieldValue") = strShipperNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "ConsigneeNo"
        oDataRow.Item("FieldValue") = strConsigneeNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "NotifierNo"
        oDataRow.Item("FieldValue") = strNotifierNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "AgentNo"
        oDataRow.Item("FieldValue") = strAgentNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CarrierNo"
        oDataRow.Item("FieldValue") = strCarrierNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "OrderAgentNo"
        oDataRow.Item("FieldValue") = strOrderAgentNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CustomAgentNo"
        oDataRow.Item("FieldValue") = strCustomAgentNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "SubCustomerNo"
        oDataRow.Item("FieldValue") = strSubCustomerNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "DischargeAgentNo"
        oDataRow.Item("FieldValue") = strDischargeAgentNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "NominateAgentNo"
        oDataRow.Item("FieldValue") = strNominateAgentNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "LoadingPortNo"
        oDataRow.Item("FieldValue") = strLoadingPortNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "DischargePortNo"
        oDataRow.Item("FieldValue") = strDischargePortNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "DeliveryPortNo"
        oDataRow.Item("FieldValue") = strDeliveryPortNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "LinerNo"
        oDataRow.Item("FieldValue") = strLinerNo
        oPara.Rows.Add(oDataRow)


        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "PayType"
        oDataRow.Item("FieldValue") = lPayType
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "TruckLoadNo"
        oDataRow.Item("FieldValue") = strTruckLoadNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "TruckDestNo"
        oDataRow.Item("FieldValue") = strTruckDestNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Quantity"
        oDataRow.Item("FieldValue") = lQuantity
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Weight"
        oDataRow.Item("FieldValue") = cWeight
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Volumn"
        oDataRow.Item("FieldValue") = cVolumn
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "FeeWeight"
        oDataRow.Item("FieldValue") = cFeeWeight
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "NewWtCount"
        oDataRow.Item("FieldValue") = cNewWtCount
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "PalletQty"
        oDataRow.Item("FieldValue") = cWMSPalletCount
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "PkgQty"
        oDataRow.Item("FieldValue") = cWMSPkgQty
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WMSInVenderNo"
        oDataRow.Item("FieldValue") = strWMSInVenderNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WMSInBuyAgentNo"
        oDataRow.Item("FieldValue") = strWMSInBuyAgentNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WMSOutBuyerNo"
        oDataRow.Item("FieldValue") = strWMSOutBuyerNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WMSOutBuyAgentNo"
        oDataRow.Item("FieldValue") = strWMSOutBuyAgentNo
        oPara.Rows.Add(oDataRow)
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WMSOutVenderNo"
        oDataRow.Item("FieldValue") = strWMSOutVenderNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "TEU"
        oDataRow.Item("FieldValue") = lTEUCount
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "FEU"
        oDataRow.Item("FieldValue") = lFEUCount
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "WholePartType"
        oDataRow.Item("FieldValue") = lWholePartType
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "ImExType"
        oDataRow.Item("FieldValue") = lImExType
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "AirSeaType"
        oDataRow.Item("FieldValue") = lAirSeaType
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "LEACount"
        oDataRow.Item("FieldValue") = lLEACount
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "SEACount"
        oDataRow.Item("FieldValue") = lSEACount
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CertifyFlag"
        oDataRow.Item("FieldValue") = lCertifyFlag
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "TranshipFlag"
        oDataRow.Item("FieldValue") = lTranshipFlag
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Nominate"
        oDataRow.Item("FieldValue") = lNominate
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "StockInDate"
        oDataRow.Item("FieldValue") = dtStockInDate
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "StockOutDate"
        oDataRow.Item("FieldValue") = dtStockOutDate
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "FreeStockDays"
        oDataRow.Item("FieldValue") = lFreeStockDays
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CarMatchType"
        oDataRow.Item("FieldValue") = lCarMatchType
        oPara.Rows.Add(oDataRow)

        ' This is the value after CheckFeeItems, which may have reset it to 0.
        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CarType"
        oDataRow.Item("FieldValue") = lCarType
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "DriverNo"
        oDataRow.Item("FieldValue") = strDriverNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "DriverObjNo"
        oDataRow.Item("FieldValue") = strDriverObjNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Driver1No"
        oDataRow.Item("FieldValue") = strDriver1No
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Driver1ObjNo"
        oDataRow.Item("FieldValue") = strDriver1ObjNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "GuardNo"
        oDataRow.Item("FieldValue") = strGuardNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "GuardObjNo"
        oDataRow.Item("FieldValue") = strGuardObjNo
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "CarCode"
        oDataRow.Item("FieldValue") = strCarCode
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Out1ID"
        oDataRow.Item("FieldValue") = lOut1ID
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Out2ID"
        oDataRow.Item("FieldValue") = lOut2ID
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Out3ID"
        oDataRow.Item("FieldValue") = lOut3ID
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Out4ID"
        oDataRow.Item("FieldValue") = lOut4ID
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "Out5ID"
        oDataRow.Item("FieldValue") = lOut5ID
        oPara.Rows.Add(oDataRow)

        oDataRow = oPara.NewRow()
        oDataRow.Item("FieldName") = "B2CCount"
        oDataRow.Item("FieldValue") = lB2CCount
        oPara.Rows.Add(oDataRow)

    End Sub

    ''' <summary>
    ''' Runs each item's FeeRule script with the same parameter set. Items without a rule are
    ''' skipped.
    ''' </summary>
    Private Sub SubMakeExecItemScript()
        Dim oDTPara As New DataTable    'SysScript
        Dim oPara() As Object
        Dim oParaExtern(0) As Object
        Dim lCount As Integer
        SubMakePara(oDTPara)
        ReDim oPara(2)
        ' Script arguments: slot 0 holds the index of the current item (-1 until the loop sets
        ' it), slot 1 the whole fee collection, and slot 2 the parameter table. The extern array
        ' carries one helper object.
        oPara(0) = -1
        oPara(1) = oFees
        oPara(2) = oDTPara
        Dim objBase As New Fennoza.SysScript.SysBaseAjax
        oParaExtern(0) = objBase

        ' A single script engine is reused, with only its SourceCode changing for each item.
        Dim objScript As New Fennoza.SysScript.SysScript(True)
        ' The Try encloses the whole loop, so the first failing script stops all later items. The
        ' log records the group number and the zero-based row that was reached.
        Try
            For lCount = 0 To oFees.Count - 1
                If oFees.Item(lCount).FeeRule.Length > 0 Then
                    oPara(0) = lCount
                    objScript.SourceCode = oFees.Item(lCount).FeeRule
                    objScript.Running(G_objService, oPara, oParaExtern)
                End If
            Next
        Catch ex As Exception
            G_objService.Sys_WriteDebug("ExecScript Error!  FeeGroup FeeRule动态代码", "FeeGrpNo=" & strCurrFeeGrpNo & "  Row=" & lCount & "   Msg=" & ex.Message)
        End Try

    End Sub

End Class
