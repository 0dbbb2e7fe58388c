' Builds fee item lists (FunFeeItems) for an order, house bill, truck bill, customer price, price
' sheet or warehouse record, and writes the items the user picks into the matching fee tables.
' Most loaders first empty the shared oFees list. They then call LoadAndCvtContant, which fills
' the public order fields and the comma-separated container lists from the database. Next they
' append items from fee groups found through TsAutoFee, remove duplicates, fill units from
' container counts, and run CheckFeeItems to work out units and amounts. SetService must succeed
' first, because the queries run through G_objService. Callers read the result through
' PriceFeeItems, set Selected on the items to keep and call AddToDest, which checks each chosen
' item and records the outcome in ErrorMessage.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst

Public Class FunMakeFee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Backing field of ObjStatus; in this class it is only read and written through that property.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Gets one line per selected fee item that CheckFeeItemValid checks during AddToDest. It is
    ''' only appended to here, so a second save adds its lines after those of the first.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' The working list that every loader fills and that CheckFeeItems, SetDefPerType and AddToDest
    ''' walk. Loaders empty it at their start, so it holds only the output of the last load call;
    ''' PriceFeeItems exposes this same field.
    ''' </summary>
    Private oFees As FunFeeItems = New FunFeeItems

    ''' <summary>
    ''' The order fields below are filled by LoadAndCvtContant from the record named by the tab
    ''' type. They are then read by the loaders, GetObjectNo, GetUnit and the rule parameters.
    ''' Different branches fill different fields: only HouseOrder sets lImExType, lPayType, the
    ''' flags, the SEA/LEA counts and the nominate agent, and only TruckOrder sets the truck load
    ''' and destination numbers.
    ''' </summary>
    Public lAirSeaType As CalvoBex.SysConst.SvcAirSeaTypeConstants
    Public lImExType As CalvoBex.SysConst.SvcImExTypeConstants
    ''' <summary>
    ''' Starts at -1 from the constructor and is passed as the pay-type argument of LoadFrmFeeGrp.
    ''' LoadFromATFCustomer also moves certain fees to the agent when it is 1 or 4.
    ''' </summary>
    Public lPayType As Integer
    Public lWholePartType As Integer
    Public strCustomerNo As String
    Public strAgentNo As String
    Public strCarrierNo As String
    Public strOrderAgentNo As String
    Public strCustomAgentNo As String
    Public strStockCompanyNo As String
    Public strTruckCompanyNo As String
    Public strConsigneeNo As String
    Public strSubCustomerNo As String
    Public strDischargeAgentNo As String
    Public strNominateAgentNo As String
    Public strLoadingPortNo As String
    Public strDischargePortNo As String
    Public strDeliveryPortNo As String
    Public strLinerNo As String
    Public strTruckLoadNo As String
    Public strTruckDestNo As String
    Public lLEACount As Integer
    Public lSEACount As Integer
    Public lCertifyFlag As Integer
    Public lTranshipFlag As Integer
    Public lFixFlag As Integer
    Public dtStockInDate As Date
    Public dtStockOutDate As Date
    Public lFreeStockDays As Integer
    Public lQuantity As Integer

    ''' <summary>
    ''' Cargo measures returned by GetUnit and given to rules. cFeeWeight also picks the rate
    ''' bracket in LoadFrtFeeDirAir and is the charge base of most FeeWeight items.
    ''' </summary>
    Public cWeight As Decimal
    Public cVolumn As Decimal
    Public cFeeWeight As Decimal
    ''' <summary>
    ''' GetUnit returns cNewWtCount for ConWeight units and cConQtyCount for ConCsQty units.
    ''' </summary>
    Public cNewWtCount As Decimal
    Public cConQtyCount As Decimal
    Public cWMSPalletCount As Decimal
    Public cWMSPkgQty As Decimal

    ''' <summary>
    ''' lTEUCount comes from SvcOrderSea.ContainerCount. LoadAndCvtContant sets lFEUCount to the
    ''' number of container rows it read, not to the sum of their counts, and GetUnit returns it for
    ''' CargoCount.
    ''' </summary>
    Public lTEUCount As Integer
    Public lFEUCount As Integer
    ''' <summary>
    ''' Parallel comma lists built by LoadAndCvtContant, where item k of each list describes the
    ''' same container group: the type number, the container count, the unit type and (Order and
    ''' TruckOrder only) the status. Unit types are matched against FeeItem.UnitType values of 20
    ''' and above, and the status against FeePayType. Example: "A,C" / "3,3" / "21,22" means 3
    ''' containers of unit type 21 and 3 of type 22.
    ''' </summary>
    Private strAllConTypeNo As String = ""
    Private strAllConCount As String = ""
    Private strAllConCost As String = ""
    Private strAllConStatus As String = ""

    '20120104
    Private lOut1ID As Integer = -1
    ''' <summary>
    ''' The five output IDs start at -1 and are passed unchanged to AddToOrderFee when AddToDest
    ''' saves Order or HouseOrder fees.
    ''' </summary>
    Private lOut2ID As Integer = -1
    Private lOut3ID As Integer = -1
    Private lOut4ID As Integer = -1
    Private lOut5ID As Integer = -1
#Region "头部加入初始化函数"
    ''' <summary>
    ''' Keeps the server object only while its database is connected. Otherwise it returns False and
    ''' G_objService keeps whatever it held before. The queries of every loader below need this to
    ''' have succeeded.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Returns the oFees field. AddToDest saves only items whose Selected is True, and the dedup
    ''' passes in several loaders leave Selected False on what they return, so callers mark the
    ''' items through this property before saving.
    ''' </summary>
    Public ReadOnly Property PriceFeeItems() As FunFeeItems
        Get
            PriceFeeItems = oFees
        End Get
    End Property

#Region "Properties of Out UI"
    ''' <summary>
    ''' Each setter ignores an equal value. The five values reach AddToOrderFee together as one set.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Return lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID = Value Then Return

            lOut1ID = Value
        End Set
    End Property
    Public Property Out2ID() As Integer
        Get
            Return lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID = Value Then Return

            lOut2ID = Value
        End Set
    End Property
    Public Property Out3ID() As Integer
        Get
            Return lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID = Value Then Return

            lOut3ID = Value
        End Set
    End Property
    Public Property Out4ID() As Integer
        Get
            Return lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID = Value Then Return

            lOut4ID = Value
        End Set
    End Property
    Public Property Out5ID() As Integer
        Get
            Return lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID = Value Then Return

            lOut5ID = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Runs in a fixed order. LoadAndCvtContant must come before LoadFromPrice because the sea
    ''' freight helpers match against the container lists it builds, and the air helper reads
    ''' cFeeWeight. The CheckFeeItems call at the end then works out object numbers, units and
    ''' amounts for the price items. A bill key below 1 leaves the previous record's fields and
    ''' lists in place, and the result is True even if the price record does not load.
    ''' </summary>
    Public Function MakeFromPriceFee(ByVal lPriceID As Integer, ByVal lPriceDisID As Integer, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean
        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lBillKey, True)
        LoadFromPrice(lTabType, lPriceID, lPriceDisID)
        '
        '自动汇总费用
        '
        CheckFeeItems()
        Return True
    End Function


    ''' <summary>
    ''' Loads the fee group once for each WMSOutItem of outbound record lKey and joins the results.
    ''' Each pass prices against that item's own weight and volume. LoadFromFeeGroup empties oFees
    ''' on each call, so each pass's items are gathered in oAllFees and copied back at the end. The
    ''' result is set to True only when the outbound record has at least one item; otherwise it
    ''' stays False and oFees is not touched.
    ''' </summary>
    Public Function LoadFromWMSFeeGroup(ByVal strFeeGroupNo As String, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, Optional ByVal lLoadType As Integer = 0) As Boolean
        Dim rsItems As ADODB.Recordset
        Dim strSQL As String
        Dim lRecordCount As Integer
        Dim i As Integer
        Dim lOutItemID As Integer
        Dim oAllFees As FunFeeItems = New FunFeeItems
        Dim j As Integer

        strSQL = "Select OutItemID from WMSOutItem where OutMainID=" & CStr(lKey)
        rsItems = G_objService.DB_ExecSelectSQL(strSQL)
        If rsItems.EOF = False Then
            ' The loop count comes from RecordCount, and the cursor moves one row per pass.
            lRecordCount = rsItems.RecordCount
            For i = 1 To lRecordCount
                lOutItemID = CInt(rsItems.Fields("OutItemID").Value)

                ' The tab type is fixed to WMSOutput and the load type to 1, so LoadAndCvtContant
                ' reads this item's quantity times its per-unit weight and volume, and the
                ' container trim in LoadFromFeeGroup runs.
                LoadFromFeeGroup(strFeeGroupNo, CalvoBex.SysConst.SvcTabShareTypeConstants.WMSOutput, lOutItemID, 1)
                For j = 0 To oFees.Count - 1
                    Call oAllFees.Add(oFees.Item(j))
                Next

                rsItems.MoveNext()

            Next
            ' Swaps the last pass's items for the items gathered from all passes, in the order the
            ' passes ran.
            oFees.RemoveAll()
            For j = 0 To oAllFees.Count - 1
                Call oFees.Add(oAllFees.Item(j))
            Next
            LoadFromWMSFeeGroup = True


        End If


    End Function
    ''' <summary>
    ''' Fills oFees with the items of fee group strFeeGroupNo, then loads record lKey so that the
    ''' CheckFeeItems call at the end of LoadAndCvtContant fills object numbers, units and amounts
    ''' for those items. When lLoadType is above zero, container-priced items are trimmed to the
    ''' container groups the record has and are priced from their counts. Items that carry a FeeRule
    ''' are evaluated by Rule_MakeFee last, so rule results override what came before. Returns True
    ''' in all cases.
    ''' </summary>
    Public Function LoadFromFeeGroup(ByVal strFeeGroupNo As String, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, Optional ByVal lLoadType As Integer = 0) As Boolean
        Dim i As Integer
        Dim cUnit As Decimal
        Dim lIndex As Integer
        Dim j As Integer
        Dim b As Boolean

        oFees.RemoveAll()
        modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees)
        ' Must follow LoadFrmFeeGrp. CheckFeeItems inside LoadAndCvtContant is what computes Unit
        ' and FeeAmount for the items just loaded, so reversing the two calls would leave them
        ' unpriced.
        LoadAndCvtContant(lTabType, lKey, True)

        If lLoadType > 0 Then
            For i = oFees.Count - 1 To 0 Step -1
                b = False
                ' Items with UnitType 20 or more are priced per container type. Such an item is
                ' marked unless its UnitType appears in strAllConCost. Example: with "21,22",
                ' items of type 21 and 22 stay and one of type 23 is marked. Items below 20 are
                ' never marked here.
                If oFees.Item(i).UnitType >= 20 Then
                    For lIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                        If Val(G_objService.SB_SeperateGetItem(strAllConCost, lIndex, ",")) = oFees.Item(i).UnitType Then
                            b = True
                        End If
                    Next
                    If b = False Then
                        oFees.Item(i).Selected = True
                    End If
                End If
            Next


            ' REMOVE
            For i = oFees.Count - 1 To 0 Step -1
                ' Removal runs from the end so that removing item i does not shift items still to
                ' be visited.
                If oFees.Item(i).Selected = True Then
                    oFees.Remove(i)
                End If
            Next

            ' 取消SELECT
            For i = oFees.Count - 1 To 0 Step -1
                ' Clears the marks, so Selected no longer means "remove" and the caller starts
                ' with no item chosen.
                oFees.Item(i).Selected = False
            Next
            '
            For lIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                b = False
                For j = 0 To oFees.Count - 1
                    If Val(G_objService.SB_SeperateGetItem(strAllConCost, lIndex, ",")) = oFees.Item(j).UnitType Then
                        ' Replaces Unit with the group's container count and works out the amount
                        ' again. Example: count 3 at UnitPrice 50 gives 150. The Unit that
                        ' CheckFeeItems set earlier is overwritten, not added to.
                        oFees.Item(j).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ","))
                        oFees.Item(j).FeeAmount = oFees.Item(j).Unit * oFees.Item(j).UnitPrice
                        b = True
                    End If
                Next
            Next
        End If

        For i = oFees.Count - 1 To 0 Step -1
            ' Rules run last, so any price, unit, amount or other field a rule returns overrides
            ' the container pricing above. A rule that fails to evaluate leaves the item as it
            ' was.
            If oFees.Item(i).FeeRule.Length > 0 Then
                Rule_MakeFee(oFees.Item(i), oFees.Item(i).FeeRule) ' IN FEEITEM_UNIT
            End If
        Next

        LoadFromFeeGroup = True
    End Function

    'AGENTFEES
    Public Function LoadFromATFBroker(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        ' Builds up to two items per customs agent on order bill lKey from its house bills that
        ' have SEA or LEA copies or a certify flag. Rows come sorted by CustomAgentNo, so one
        ' agent's rows arrive together and are summed into one slot; agent numbers are compared
        ' trimmed and case-insensitively. Column 0 of a slot holds SEACount plus LEACount and
        ' column 1 the summed CertifyFlag. Neither LoadAndCvtContant nor CheckFeeItems runs here,
        ' so FeeAmount is not computed.
        Dim lCon As Integer
        Dim a_strAgent(30) As String
        ' Room for 31 agents, indexes 0 to 30.
        Dim a_cQTY(30, 3) As Decimal
        Dim lAgentIndex As Integer
        Dim oItem As FunFeeItem
        Dim rsCon As ADODB.Recordset
        Dim strSQL As String


        lAgentIndex = 0
        oFees.RemoveAll()
        strSQL = "Select SvcHBill.HBillID,CustomAgentNo,SEACount,LEACount,CertifyFlag from SvcHBill,SvcOrderCustom"
        strSQL = strSQL & " Where SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID"
        strSQL = strSQL & " And (SvcHBill.OrderBillID=" & CStr(lKey) & ") And (SEACount>0 Or LEACount>0 Or CertifyFlag>0)"
        strSQL = strSQL & " Order By CustomAgentNo"
        rsCon = G_objService.DB_ExecSelectSQL(strSQL)
        Do Until rsCon.EOF
            If lAgentIndex > 0 Then
                ' Same agent as the previous row: add to its slot. Example: rows "b01" (SEA 1, LEA
                ' 0) and "B01" (SEA 0, LEA 2, certify 1) give one slot with 3 and 1.
                If LCase(a_strAgent(lAgentIndex - 1)) = LCase(G_objService.SB_MyTrim(rsCon.Fields("CustomAgentNo").Value)) Then
                    a_cQTY(lAgentIndex - 1, 0) = a_cQTY(lAgentIndex - 1, 0) + G_objService.SB_MyVal(rsCon.Fields("SEACount").Value) + G_objService.SB_MyVal(rsCon.Fields("LEACount").Value)
                    a_cQTY(lAgentIndex - 1, 1) = a_cQTY(lAgentIndex - 1, 1) + G_objService.SB_MyVal(rsCon.Fields("CertifyFlag").Value)
                Else
                    ' A new agent opens the next slot. Column 1 starts at zero, so the addition on
                    ' the next lines only sets it.
                    lAgentIndex = lAgentIndex + 1
                    a_strAgent(lAgentIndex - 1) = G_objService.SB_MyTrim(rsCon.Fields("CustomAgentNo").Value)

                    a_cQTY(lAgentIndex - 1, 0) = G_objService.SB_MyVal(rsCon.Fields("SEACount").Value) + G_objService.SB_MyVal(rsCon.Fields("LEACount").Value)
                    a_cQTY(lAgentIndex - 1, 1) = a_cQTY(lAgentIndex - 1, 1) + G_objService.SB_MyVal(rsCon.Fields("CertifyFlag").Value)
                End If
            Else
                ' The first row always opens slot 0.
                lAgentIndex = 1
                a_strAgent(lAgentIndex - 1) = G_objService.SB_MyTrim(rsCon.Fields("CustomAgentNo").Value)

                a_cQTY(lAgentIndex - 1, 0) = G_objService.SB_MyVal(rsCon.Fields("SEACount").Value) + G_objService.SB_MyVal(rsCon.Fields("LEACount").Value)
                a_cQTY(lAgentIndex - 1, 1) = a_cQTY(lAgentIndex - 1, 1) + G_objService.SB_MyVal(rsCon.Fields("CertifyFlag").Value)

            End If


            rsCon.MoveNext()
        Loop

        For lCon = 0 To lAgentIndex - 1
            ' Only non-zero totals become items. An agent with SEA and LEA both 0 but certify 1
            ' gets only the second item.
            If a_cQTY(lCon, 0) > 0 Then
                oItem = New FunFeeItem
                oItem.AccountType = 2
                oItem.CurrencyType = 0
                oItem.CreditDebitType = 0
                ' The fee type and the unit price come from system settings; Val turns a
                ' non-numeric setting into 0.
                oItem.FeeTypeNo = G_objService.DB_GetSystemValue(11008) '拼箱服务费
                oItem.FeeObjectNo = a_strAgent(lCon)
                oItem.Unit = a_cQTY(lCon, 0)
                oItem.UnitPrice = Val(G_objService.DB_GetSystemValue(11007))
                oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.CustomAgent
                Call oFees.Add(oItem)
            End If
            If a_cQTY(lCon, 1) > 0 Then
                oItem = New FunFeeItem
                oItem.AccountType = 2
                oItem.CurrencyType = 0
                oItem.CreditDebitType = 0
                oItem.FeeTypeNo = G_objService.DB_GetSystemValue(11015)
                oItem.FeeObjectNo = a_strAgent(lCon)
                oItem.Unit = a_cQTY(lCon, 1)
                oItem.UnitPrice = Val(G_objService.DB_GetSystemValue(11017))
                oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.CustomAgent
                Call oFees.Add(oItem)

            End If
        Next

        LoadFromATFBroker = True
    End Function


    ''' <summary>
    ''' Builds one item per container bill of order bill lKey and charges it to the order's agent.
    ''' This happens only when the order's TransModeType is 0 and it has an agent. Units are the
    ''' summed fee weights of the house bills in each container. Prices come from the agent's
    ''' PriceType 12 fee group, picked by UnitType1 and minimum. FeeAmount is not computed here.
    ''' </summary>
    Public Function LoadFromATFAgent(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim FeeRec As tpConHBL
        Dim oFeeItem As FunFeeItem
        Dim rsFees As ADODB.Recordset
        Dim oFees As FunFeeItems
        Dim lLoop1 As Integer
        Dim lLoop2 As Integer
        Dim strNULL As String
        Dim strSQL As String
        Dim strFeeGroup As String
        Dim lTranshipCount As Integer
        Dim lNominateCount As Integer
        Dim bAddFee As Boolean
        Dim rsC As ADODB.Recordset
        Dim lCurrVess As Integer
        Dim lTranM As Integer
        Dim a_ConHBL(1000) As FunMakeFee.tpConHBL


        ' Me.oFees is the output. The local oFees declared above hides the field, so in this
        ' method the plain name oFees means the fee-group template list and Me.oFees means the
        ' result.
        Me.oFees.RemoveAll()
        strNULL = ""

        strSQL = "Select AgentNo,TransModeType From SvcOrderBill where SvcOrderBill.OrderBillID=" & CStr(lKey)
        rsC = G_objService.DB_ExecSelectSQL(strSQL)
        If rsC.EOF = False Then
            ' If the order bill is missing, lTranM stays 0 and the agent stays empty, so the test
            ' below fails and no item is added.
            lTranM = G_objService.SB_MyVal(rsC.Fields("TransModeType").Value)
            strNULL = G_objService.SB_MyTrim(rsC.Fields("AgentNo").Value)
        End If
        oFees = New FunFeeItems
        oFeeItem = Nothing

        '拼箱
        If (lTranM = 0) And (Len(strNULL) > 0) Then
            ' Only the first matching auto-fee row is used. Its TranshipCount and NominateCount
            ' decide below whether transhipment and fixed-flag house bills may be charged.
            strSQL = "Select * from TsAutoFee,PriceMain Where PriceMain.PriceID=TsAutoFee.PriceID And PriceType=12 And (PriceMain.CarrierNo='" & Replace(strNULL, "'", "''") & "')"
            rsC = G_objService.DB_ExecSelectSQL(strSQL)
            strFeeGroup = ""
            If Not rsC.EOF Then
                strFeeGroup = G_objService.SB_MyTrim(rsC.Fields("FeeGroupNo").Value)
                lTranshipCount = G_objService.SB_MyVal(rsC.Fields("TranshipCount").Value)
                lNominateCount = G_objService.SB_MyVal(rsC.Fields("NominateCount").Value)
            End If
            If Len(strFeeGroup) > 0 Then
                Call modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroup, oFees, 0, "", lPayType)
                ''
                If oFees.Count > 0 Then
                    '
                    ' 载入柜型
                    '
                    strSQL = "Select SvcConDetail.ConQty,SvcConDetail.ConWt,SvcConDetail.ConVol,FixFlag,TranshipFlag,QuantityCount,WeightCount,VolumnCount,FeeWeightCount,UnitType,SvcConBill.ConBillID,SvcHBill.HBillID from SvcOrderQuantity,SvcHBill,SvcOrderCustomer,SvcConBill,SvcConDetail,MTContainerType"
                    strSQL = strSQL & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                    strSQL = strSQL & " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                    strSQL = strSQL & " And SvcHBill.HBillID=SvcConDetail.HBillID"
                    strSQL = strSQL & " And SvcConBill.ConBillID=SvcConDetail.ConBillID"
                    strSQL = strSQL & " And SvcConBill.ContainerTypeNo=MTContainerType.ContainerTypeNo"
                    strSQL = strSQL & " And (SvcConBill.OrderBillID=" & CStr(lKey) & ")"
                    strSQL = strSQL & " Order By SvcConBill.ConBillID"
                    ' -5 is a value no ConBillID equals, so the first chargeable row always opens
                    ' a new item. Because rows come sorted by ConBillID, each container bill gets
                    ' at most one item, and later rows of the same bill add to it.
                    lLoop1 = -5
                    rsC = G_objService.DB_ExecSelectSQL(strSQL)
                    Do Until rsC.EOF
                        bAddFee = True
                        ' A fixed-flag row is charged only if the auto-fee row allows nominations,
                        ' and a transhipment row only if it allows transhipment; a row failing
                        ' either test adds nothing.
                        If G_objService.SB_MyVal(rsC.Fields("FixFlag").Value) > 0 And lNominateCount <= 0 Then bAddFee = False
                        If G_objService.SB_MyVal(rsC.Fields("TranshipFlag").Value) > 0 And lTranshipCount <= 0 Then bAddFee = False

                        If bAddFee Then
                            If lLoop1 <> G_objService.SB_MyVal(rsC.Fields("ConBillID").Value) Then
                                lLoop1 = G_objService.SB_MyVal(rsC.Fields("ConBillID").Value)

                                oFeeItem = New FunFeeItem
                                oFeeItem.FeeObjectNo = strNULL
                                oFeeItem.Unit = 0
                                oFeeItem.AccountType = 1
                                oFeeItem.CurrencyType = 1
                                oFeeItem.CreditDebitType = 1
                                oFeeItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Agent
                                oFeeItem.FeeNote = "NO Found"
                                oFeeItem.UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.FeeWeight
                                oFeeItem.UnitType1 = G_objService.SB_MyVal(rsC.Fields("UnitType").Value)
                                Call Me.oFees.Add(oFeeItem)
                            End If
                            ' When the container line carries the house bill's whole quantity, the
                            ' bill's FeeWeightCount is added. Otherwise the larger of tonnes
                            ' (ConWt/1000) and ConVol is added. Example: ConQty 10 of 20 with
                            ' ConWt 3000 and ConVol 2.4 adds 3; ConQty 20 of 20 adds
                            ' FeeWeightCount.
                            If (G_objService.SB_MyVal(rsC.Fields("ConQty").Value) = G_objService.SB_MyVal(rsC.Fields("QuantityCount").Value)) Then
                                oFeeItem.Unit = oFeeItem.Unit + G_objService.SB_MyVal(rsC.Fields("FeeWeightCount").Value)
                            Else
                                If (G_objService.SB_MyVal(rsC.Fields("ConWt").Value) / 1000) > G_objService.SB_MyVal(rsC.Fields("ConVol").Value) Then
                                    oFeeItem.Unit = oFeeItem.Unit + (G_objService.SB_MyVal(rsC.Fields("ConWt").Value) / 1000)
                                Else
                                    oFeeItem.Unit = oFeeItem.Unit + G_objService.SB_MyVal(rsC.Fields("ConVol").Value)
                                End If
                            End If
                        End If

                        rsC.MoveNext()
                    Loop

                    ' Each result item takes its price, fee type and account fields from template
                    ' items with the same UnitType1 whose MinFee is at most its Unit. The inner
                    ' loop does not stop at a match, so the last qualifying template wins.
                    ' Example: templates in the order MinFee 0 then MinFee 5 give a Unit of 7 the
                    ' second price and a Unit of 3 the first. Items still noted "NO Found" had no
                    ' qualifying template.
                    For lLoop1 = 0 To Me.oFees.Count - 1
                        For lLoop2 = 0 To oFees.Count - 1
                            If (Me.oFees.Item(lLoop1).UnitType1 = oFees.Item(lLoop2).UnitType1) And (Me.oFees.Item(lLoop1).Unit >= oFees.Item(lLoop2).MinFee) Then
                                Me.oFees.Item(lLoop1).UnitPrice = oFees.Item(lLoop2).UnitPrice
                                Me.oFees.Item(lLoop1).FeeNote = ""

                                Me.oFees.Item(lLoop1).FeeTypeNo = oFees.Item(lLoop2).FeeTypeNo
                                Me.oFees.Item(lLoop1).AccountType = oFees.Item(lLoop2).AccountType
                                Me.oFees.Item(lLoop1).CreditDebitType = oFees.Item(lLoop2).CreditDebitType
                                Me.oFees.Item(lLoop1).CurrencyType = oFees.Item(lLoop2).CurrencyType
                            End If
                        Next
                    Next
                End If
            End If
        End If
        '
        LoadFromATFAgent = True
    End Function

    ''' <summary>
    ''' Returns True without reading anything or changing oFees.
    ''' </summary>
    Public Function LoadFromATFFixAgent(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Builds fee items per container yard for order bill lKey. House bill rows come sorted by
    ''' StockCompanyNo, so the rows of one yard are summed into one slot, using GetCFSFeeWT for each
    ''' house bill. Each yard then gets the items of its own auto-fee group, with the yard as object
    ''' and its total as Unit, or a "NO Found" placeholder if it has no group. CheckFeeItems does
    ''' not run here.
    ''' </summary>
    Public Function LoadFromATFCFS(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim lCFS As Integer
        Dim lLoop1 As Integer
        Dim lLoop3 As Integer
        ' Room for 10 yards, indexes 0 to 9.
        Dim a_strCFS(9) As String
        Dim a_cQTY(9) As Decimal
        Dim lCFSIndex As Integer
        Dim cFeeWeight As Decimal
        Dim oItem As FunFeeItem
        Dim rsCon As ADODB.Recordset
        Dim strSQL As String
        Dim strFeeGroup As String
        Dim lLastCount As Integer

        lCFSIndex = 0
        strSQL = "Select StockCompanyNo,WeightCount,VolumnCount from SvcOrderQuantity,SvcHBill,SvcOrderStock"
        strSQL = strSQL & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strSQL = strSQL & " And SvcHBill.OrderStockID=SvcOrderStock.OrderStockID"
        strSQL = strSQL & " And (SvcHBill.OrderBillID=" & CStr(lKey) & ")"
        strSQL = strSQL & " Order By StockCompanyNo"
        rsCon = G_objService.DB_ExecSelectSQL(strSQL)
        Do Until rsCon.EOF
            If lCFSIndex > 0 Then
                If LCase(a_strCFS(lCFSIndex - 1)) = LCase(G_objService.SB_MyTrim(rsCon.Fields("StockCompanyNo").Value)) Then
                    ' Yard numbers are compared trimmed and case-insensitively, as in
                    ' LoadFromATFBroker.
                    a_cQTY(lCFSIndex - 1) = a_cQTY(lCFSIndex - 1) + GetCFSFeeWT(G_objService.SB_MyVal(rsCon.Fields("WeightCount").Value), G_objService.SB_MyVal(rsCon.Fields("VolumnCount").Value))
                Else
                    lCFSIndex = lCFSIndex + 1
                    a_strCFS(lCFSIndex - 1) = G_objService.SB_MyTrim(rsCon.Fields("StockCompanyNo").Value)
                    a_cQTY(lCFSIndex - 1) = GetCFSFeeWT(G_objService.SB_MyVal(rsCon.Fields("WeightCount").Value), G_objService.SB_MyVal(rsCon.Fields("VolumnCount").Value))
                End If
            Else
                lCFSIndex = 1
                a_strCFS(lCFSIndex - 1) = G_objService.SB_MyTrim(rsCon.Fields("StockCompanyNo").Value)
                a_cQTY(lCFSIndex - 1) = GetCFSFeeWT(G_objService.SB_MyVal(rsCon.Fields("WeightCount").Value), G_objService.SB_MyVal(rsCon.Fields("VolumnCount").Value))
            End If
            rsCon.MoveNext()
        Loop
        ' oFees is emptied only after aggregation, since nothing above reads it.
        oFees.RemoveAll()
        For lCFS = 0 To lCFSIndex - 1
            ' The group is looked up by yard number alone. Empty ports with False flags leave the
            ' port columns unfiltered.
            strFeeGroup = GetFeeGroupFromAutoFee(a_strCFS(lCFS), "", False, "", False, "", False, 0, "")
            If Len(strFeeGroup) > 0 Then
                ' LoadFrmFeeGrp appends, so this call's items are the last Count minus lLastCount
                ' entries. Only those get the yard and its total. Example: 4 items before and 7
                ' after means indexes 6, 5 and 4 are updated. Only items with UnitType below 20
                ' are loaded.
                lLastCount = oFees.Count
                Call modFeeSea.LoadFrmFeeGrp(G_objService, strFeeGroup, oFees, 0, "", lPayType, " And TsInputFee.UnitType<20")
                For lLoop3 = 0 To oFees.Count - lLastCount - 1
                    oFees.Item(oFees.Count - 1 - lLoop3).FeeObjectNo = a_strCFS(lCFS)
                    oFees.Item(oFees.Count - 1 - lLoop3).Unit = a_cQTY(lCFS)
                Next
            Else
                ' The placeholder keeps the yard and its weight visible even though no group
                ' exists. It has no fee type or price.
                oItem = New FunFeeItem
                oItem.FeeObjectNo = a_strCFS(lCFS)
                oItem.Unit = a_cQTY(lCFS)

                oItem.AccountType = 2
                oItem.CurrencyType = 0
                oItem.CreditDebitType = 0
                oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.CFS
                oItem.FeeNote = "NO Found"
                oItem.UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.FeeWeight
                Call oFees.Add(oItem)
            End If
        Next
        '
        LoadFromATFCFS = True
    End Function
    ''' <summary>
    ''' Returns the larger of tonnes and volume. Example: 2500 kg and 1.8 gives 2.5, and 1200 kg and
    ''' 3 gives 3. On a tie the volume is returned.
    ''' </summary>
    Private Function GetCFSFeeWT(ByVal cWT As Decimal, ByVal cVOL As Decimal) As Decimal
        '
        If ((cWT / 1000)) > cVOL Then
            GetCFSFeeWT = cWT / 1000
        Else
            GetCFSFeeWT = cVOL
        End If
    End Function

    ''' <summary>
    ''' Builds carrier fees for the record lKey. Up to four fee groups are stacked in priority
    ''' order: the route group, two level groups and the liner's surcharge group. Duplicates are
    ''' dropped with the first loaded kept, container-priced items get their counts, and container
    ''' types with no item get a default freight line. Returns False when the record has no
    ''' container groups.
    ''' </summary>
    Public Function LoadFromATFCarrier(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim lFeeRec As Integer
        Dim lCon As Integer
        Dim bFound As Boolean
        Dim lFeeReal As Integer
        Dim lConIndex As Integer
        Dim lConCount As Integer
        Dim lFeeDef As Integer
        Dim strGroup As String
        Dim rsFee As ADODB.Recordset
        Dim lLastCount As Integer
        Dim rsSP As ADODB.Recordset
        Dim strSQL As String

        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lKey, True)

        ' Leaves by Exit Function, so the result is False and oFees stays empty.
        If Len(strAllConCost) < 1 Then Exit Function

        ' Each try loosens the route. The first needs loading, discharge and delivery to match
        ' where they are non-empty. The second drops discharge. The third keeps only delivery.
        ' Empty port values are not filtered, because these flags are False.
        strGroup = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, "")
        If Len(strGroup) < 1 Then
            strGroup = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            If Len(strGroup) < 1 Then
                strGroup = GetFeeGroupFromAutoFee(strCarrierNo, "", False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            End If
        End If
        '一般不交港口的
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType)

        '第1级
        strGroup = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, True, "", True, "", True, cFeeWeight, "")
        ' The level groups are added on top of the route group, not used as fallbacks. True flags
        ' with empty strings require the TsAutoFee port columns to be empty. Level 1 matches
        ' entries for this loading port with no discharge or delivery port, and level 2 matches
        ' entries with no ports at all.
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType)

        '第2级
        strGroup = GetFeeGroupFromAutoFee(strCarrierNo, "", True, "", True, "", True, cFeeWeight, "")
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType)

        '船公司附加费
        If Len(strLinerNo) > 0 Then
            ' The liner's group is found by StandarCode. Only its items with CreditDebitType 0 are
            ' loaded, with pay type -1.
            rsSP = G_objService.DB_ExecSelectSQL("Select * from MTFeeGroup where StandarCode='" & Replace(strLinerNo, "'", "''") & "'")
            If Not rsSP.EOF Then
                Call modFeeSea.LoadFrmFeeGrp(G_objService, G_objService.SB_MyTrim(rsSP.Fields("FeeGroupNo").Value), oFees, 0, "", -1, " And TsInputFee.CreditDebitType=0")

            End If
        End If

        'FOR DELETE SAME FEE.
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            ' Marks item lFeeRec when an earlier item has the same fee type, and for
            ' container-priced items also the same UnitType. The first occurrence survives, so the
            ' load order above sets the priority: route group over level 1, level 1 over level 2,
            ' and all of them over the liner group.
            For lCon = 0 To lFeeRec - 1
                If oFees.Item(lFeeRec).UnitType < 20 Then
                    If oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                Else
                    If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).UnitType = oFees.Item(lCon).UnitType) Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                End If
            Next
        Next

        ' REMOVE
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            If oFees.Item(lFeeRec).Selected = True Then
                oFees.Remove(lFeeRec)
            End If
        Next

        ' 取消SELECT
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            oFees.Item(lFeeRec).Selected = False
        Next
        '
        For lConIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFound = False
            For lFeeReal = 0 To oFees.Count - 1

                If Val(G_objService.SB_SeperateGetItem(strAllConCost, lConIndex, ",")) = oFees.Item(lFeeReal).UnitType Then
                    ' Container counts are added to Unit. Two groups with the same unit type would
                    ' both add to one surviving item, and an item loaded with a non-zero Unit
                    ' keeps it as a base.
                    oFees.Item(lFeeReal).Unit = oFees.Item(lFeeReal).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ","))
                    bFound = True
                End If
            Next
            '
            If bFound = False Then
                ' No item priced this container type, so a default freight item is added with Unit
                ' 1. Its note names the container type number from strAllConTypeNo.
                lFeeDef = modFeeSea.AddDefaultFrtFee(G_objService, oFees)
                Me.oFees.Item(lFeeDef).Unit = 1
                Me.oFees.Item(lFeeDef).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, lConIndex, ",") & " Not Found!"

            End If
        Next

        For lFeeRec = Me.oFees.Count - 1 To 0 Step -1
            ' Container-priced items that matched no container group of the record still have Unit
            ' 0 and are dropped. Items below 20 are kept even at Unit 0, and CheckFeeItems then
            ' fills them from GetUnit.
            If Me.oFees.Item(lFeeRec).Unit = 0 And Me.oFees.Item(lFeeRec).UnitType >= 20 Then
                Me.oFees.Remove(lFeeRec)
            End If
        Next
        '自动汇总费用
        '
        CheckFeeItems()

        '
        LoadFromATFCarrier = True
    End Function

    ''' <summary>
    ''' Builds truck fees for truck bill lKey, whatever lTabType the caller passes. It works like
    ''' LoadFromATFCarrier but uses the truck company and truck places. It also keeps container
    ''' status apart: items are matched to container lines by both UnitType and FeePayType, and
    ''' every item is charged to the truck company. Returns False when the truck bill has no
    ''' container lines.
    ''' </summary>
    Public Function LoadFromATFTruck(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal lNotFoundFeeSetIdx As Integer) As Boolean
        Dim lFeeRec As Integer
        Dim lCon As Integer
        Dim bFound As Boolean
        Dim lFeeReal As Integer
        Dim lConIndex As Integer
        Dim lConCount As Integer
        Dim lFeeDef As Integer
        Dim strGroup As String
        Dim rsFee As ADODB.Recordset

        oFees.RemoveAll()

        ' Forcing TruckOrder makes LoadAndCvtContant read lKey as a truck bill ID and fill
        ' strAllConStatus and the truck places used below.
        lTabType = CalvoBex.SysConst.SvcTabShareTypeConstants.TruckOrder
        LoadAndCvtContant(lTabType, lKey, True)

        If Len(strAllConCost) < 1 Then Exit Function


        '第1级
        strGroup = GetFeeGroupFromAutoFee(strTruckCompanyNo, strTruckLoadNo, False, "", False, strTruckDestNo, False, cFeeWeight, "")
        ' Fallback without the load place, matching on company and destination only.
        If Len(strGroup) < 1 Then strGroup = GetFeeGroupFromAutoFee(strTruckCompanyNo, "", False, "", False, strTruckDestNo, False, cFeeWeight, "")

        '一般不交港口的
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType)

        'FOR DELETE SAME FEE.
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            For lCon = 0 To lFeeRec - 1
                If oFees.Item(lFeeRec).UnitType < 20 Then
                    If oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                Else
                    '20101020 ADD [AND ..PayType..], [And Selected1.PayType]
                    If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).UnitType = oFees.Item(lCon).UnitType) And (oFees.Item(lFeeRec).FeePayType = oFees.Item(lCon).FeePayType) Then
                        ' Pay type is part of the key here, so the same fee and container type
                        ' under two pay types both survive.
                        oFees.Item(lFeeRec).Selected = True
                    End If
                End If
            Next
        Next

        ' REMOVE
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            If oFees.Item(lFeeRec).Selected = True Then
                oFees.Remove(lFeeRec)
            End If
        Next

        ' 取消SELECT
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            oFees.Item(lFeeRec).Selected = False
        Next
        '
        For lConIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFound = False
            For lFeeReal = 0 To oFees.Count - 1
                '20101020 ADD [AND ..PayType..]
                If (Val(G_objService.SB_SeperateGetItem(strAllConCost, lConIndex, ",")) = oFees.Item(lFeeReal).UnitType) And (Val(G_objService.SB_SeperateGetItem(strAllConStatus, lConIndex, ",")) = oFees.Item(lFeeReal).FeePayType) Then
                    ' Example: container line "22" with status 1 adds its count only to an item of
                    ' UnitType 22 and FeePayType 1.
                    oFees.Item(lFeeReal).Unit = oFees.Item(lFeeReal).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ","))
                    bFound = True
                End If
            Next
            '
            If bFound = False Then
                ' AddDefaultFrtFeeNew gets the container count and returns the index where its
                ' appended items begin. Each item from there to the end gets Unit 1 and a note
                ' naming the container type.
                lFeeDef = modFeeSea.AddDefaultFrtFeeNew(G_objService, Me.oFees, lNotFoundFeeSetIdx, Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ",")))
                For lCon = lFeeDef To oFees.Count - 1
                    Me.oFees.Item(lCon).Unit = 1
                    Me.oFees.Item(lCon).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, lConIndex, ",") & " Not Found!"
                Next

            End If
        Next
        For lFeeReal = oFees.Count - 1 To 0 Step -1
            ' Every item, including ones loaded for another object type, is charged to the truck
            ' company before CheckFeeItems runs, so GetObjectNo is not consulted for them.
            Me.oFees.Item(lFeeReal).FeeObjectNo = strTruckCompanyNo
            If Me.oFees.Item(lFeeReal).Unit = 0 And Me.oFees.Item(lFeeReal).UnitType >= 20 Then
                Me.oFees.Remove(lFeeReal)
            End If
        Next
        '自动汇总费用
        '
        CheckFeeItems()


        '
        LoadFromATFTruck = True
    End Function

    ''' <summary>
    ''' Builds container-based fees for the object of type lObjType on record lKey. It uses a
    ''' five-step route fallback and adds the caller's filter strAttSQL to the fee group load.
    ''' Dedup, container counting, defaults and trimming work as in LoadFromATFCarrier. Every item
    ''' is charged to that object. Returns False when the record has no container groups.
    ''' </summary>
    Public Function LoadFromATFByContainer(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal lObjType As CalvoBex.SysConst.SvcTabFeeObjectConstants, ByVal strAttSQL As String, ByVal lNotFoundFeeSetIdx As Integer) As Boolean
        Dim lFeeRec As Integer
        Dim lCon As Integer
        Dim bFound As Boolean
        Dim lFeeReal As Integer
        Dim lConIndex As Integer
        Dim lConCount As Integer
        Dim lFeeDef As Integer
        Dim strGroup As String
        Dim rsFee As ADODB.Recordset
        Dim lLastCount As Integer
        Dim rsSP As ADODB.Recordset
        Dim strNo As String
        Dim strSQL As String

        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lKey, True)

        If Len(strAllConCost) < 1 Then Exit Function

        ' Unmapped object types give an empty number, so the lookups below match only entries
        ' whose price carrier number is empty.
        strNo = GetObjectNo(lObjType)

        strGroup = GetFeeGroupFromAutoFee(strNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, "")
        If Len(strGroup) < 1 Then
            '不限于中转港口,不限于目的港
            strGroup = GetFeeGroupFromAutoFee(strNo, strLoadingPortNo, False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            If Len(strGroup) < 1 Then
                strGroup = GetFeeGroupFromAutoFee(strNo, "", False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
                If Len(strGroup) < 1 Then
                    '不限于中转港口,不限于目的港
                    strGroup = GetFeeGroupFromAutoFee(strNo, strLoadingPortNo, True, "", False, "", False, cFeeWeight, "")
                    If Len(strGroup) < 1 Then
                        strGroup = GetFeeGroupFromAutoFee(strNo, "", False, "", False, "", False, cFeeWeight, "")
                    End If
                End If
            End If
        End If
        '一般不交港口的
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strAttSQL)

        'FOR DELETE SAME FEE.
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            For lCon = 0 To lFeeRec - 1
                If oFees.Item(lFeeRec).UnitType < 20 Then
                    If oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                Else
                    If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).UnitType = oFees.Item(lCon).UnitType) Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                End If
            Next
        Next

        ' REMOVE
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            If oFees.Item(lFeeRec).Selected = True Then
                oFees.Remove(lFeeRec)
            End If
        Next

        ' 取消SELECT
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            oFees.Item(lFeeRec).Selected = False
        Next
        '
        For lConIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFound = False
            For lFeeReal = 0 To oFees.Count - 1

                If Val(G_objService.SB_SeperateGetItem(strAllConCost, lConIndex, ",")) = oFees.Item(lFeeReal).UnitType Then
                    oFees.Item(lFeeReal).Unit = oFees.Item(lFeeReal).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ","))
                    bFound = True
                End If
            Next
            '
            If bFound = False Then
                lFeeDef = modFeeSea.AddDefaultFrtFeeNew(G_objService, oFees, lNotFoundFeeSetIdx, Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ",")))
                For lCon = lFeeDef To Me.oFees.Count - 1
                    Me.oFees.Item(lCon).Unit = 1
                    Me.oFees.Item(lCon).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, lConIndex, ",") & " Not Found!"
                Next
            End If
        Next

        For lFeeReal = oFees.Count - 1 To 0 Step -1
            ' Same final step as the truck loader: object number set on all items, then container
            ' items with Unit 0 dropped.
            Me.oFees.Item(lFeeReal).FeeObjectNo = strNo
            If Me.oFees.Item(lFeeReal).Unit = 0 And Me.oFees.Item(lFeeReal).UnitType >= 20 Then
                Me.oFees.Remove(lFeeReal)
            End If
        Next


        CheckFeeItems()

        LoadFromATFByContainer = True
    End Function

    ''' <summary>
    ''' Builds customer-side fees for record lKey. Transhipment-agent, consignee and nominate-agent
    ''' groups are added first as the flags require, then the customer's route group and three
    ''' broader customer groups, then the liner group. Duplicates are dropped with the earlier item
    ''' kept, fixed SEA/LEA/certify fees are appended, and special handling for pay type, port fee
    ''' percentages and the customer's separate-billing list is applied. Returns False when no
    ''' customer number was loaded.
    ''' </summary>
    Public Function LoadFromATFCustomer(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim lFeeRec As Integer
        Dim lCon As Integer
        Dim bFound As Boolean
        Dim lFeeReal As Integer
        Dim lConIndex As Integer
        Dim lConCount As Integer
        Dim lFeeDef As Integer
        Dim strGroup As String
        Dim strFeeAttach As String
        Dim strFeeSP As String
        Dim rsSP As ADODB.Recordset
        Dim lLastCount As Integer
        Dim bDelFee As Boolean
        Dim strFeeByBill As String
        Dim strFeeByCon As String
        Dim dPORTAMOUNT As Double
        Dim lPORTFEE_I As Integer
        Dim strSQL As String
        Dim strDisPortNo As String


        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lKey, True)

        ' Leaves through Exit Function with oFees already empty and the result False.
        If Len(strCustomerNo) < 1 Then Exit Function

        '代理&装货港＋目的港
        If lFixFlag > 0 Then
            ' The nomination filter makes the customer route lookup below choose between
            ' fixed-flag and ordinary auto-fee entries.
            strFeeAttach = " And NominateCount>0"
        Else
            strFeeAttach = " And NominateCount=0"
        End If
        ' strSQL holds a filter fragment for TsAutoFee.ImExType here, not a query. Every lookup
        ' below adds it.
        If lImExType = CalvoBex.SysConst.SvcImExTypeConstants.Export Then
            strSQL = " And TsAutoFee.ImExType=1"
        Else
            strSQL = " And TsAutoFee.ImExType=0"
        End If
        ' FCL records load only per-piece or container-priced items, and others only items below
        ' 20, so every LoadFrmFeeGrp call in this method uses the same unit filter.
        If Me.IsByContainer(lWholePartType) Then
            strFeeByCon = " And (UnitType=3 Or UnitType>=20)"
        Else
            strFeeByCon = " And UnitType<20"
        End If
        ' Transhipment without a fixed flag adds the agent's transhipment groups. Later tries
        ' clear the loading port and then the discharge port, requiring them to be empty in the
        ' entry.
        If lTranshipFlag > 0 And lFixFlag = 0 Then
            strFeeAttach = " And TranshipCount>0"
            strGroup = GetFeeGroupFromAutoFee(strAgentNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
            If Len(strGroup) < 1 Then
                strGroup = GetFeeGroupFromAutoFee(strAgentNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strAgentNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                End If
            End If

            If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)
        End If

        '
        If lFixFlag > 0 Then
            ' A fixed flag adds the consignee's group and then the nominate agent's group. Each
            ' follows the same fallback chain, whose last try requires an empty delivery port.
            strFeeAttach = " And NominateCount>0"
            strGroup = GetFeeGroupFromAutoFee(strConsigneeNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
            If Len(strGroup) < 1 Then
                strGroup = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                    If Len(strGroup) < 1 Then
                        strGroup = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, strDischargePortNo, False, "", True, True, strFeeAttach & strSQL)
                    End If
                End If
            End If

            If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)
            strGroup = GetFeeGroupFromAutoFee(strNominateAgentNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
            If Len(strGroup) < 1 Then
                strGroup = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                    If Len(strGroup) < 1 Then
                        strGroup = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, strDischargePortNo, False, "", True, True, strFeeAttach & strSQL)
                    End If
                End If

            End If

            If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)

        End If


        If lFixFlag > 0 Or lTranshipFlag > 0 Then
            ' For fixed or transhipment records, every fee type in the comma list of setting 11025
            ' is removed from what has been loaded so far. Customer groups loaded later are not
            ' affected.
            strFeeSP = G_objService.DB_GetSystemValue(11025)  '装&卸港码头费 Not INSERT.
            For lFeeRec = 1 To G_objService.SB_SeperateGetCount(strFeeSP, ",")
                For lCon = oFees.Count - 1 To 0 Step -1
                    If oFees.Item(lCon).FeeTypeNo = G_objService.SB_SeperateGetItem(strFeeSP, lFeeRec, ",") Then
                        Call oFees.Remove(lCon)
                    End If
                Next
            Next

        End If
        '
        '一般不交港口的
        If lTranshipFlag = 0 Then
            ' strFeeAttach now holds the transhipment filter if the record is tranship-only, the
            ' nomination filter if it is fixed, and NominateCount=0 otherwise. Export requires the
            ' loading port to match, and also the delivery port when one is given.
            If lImExType = CalvoBex.SysConst.SvcImExTypeConstants.Export Then
                strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)

                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                End If
            Else
                strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", True, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)

                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                End If
            End If
        Else
            strDisPortNo = strDischargePortNo
            If lImExType = CalvoBex.SysConst.SvcImExTypeConstants.Export Then
                strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, False, cFeeWeight, strFeeAttach & strSQL)
                    If Len(strGroup) < 1 Then
                        strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, "", False, cFeeWeight, strFeeAttach & strSQL)
                    End If
                End If
            Else
                ' Import transhipment lookups require the discharge port. Example: if no entry has
                ' this discharge port, all five tries fail and no route group is added.
                strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, strDisPortNo, True, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                If Len(strGroup) < 1 Then
                    strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", True, strDisPortNo, True, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                    If Len(strGroup) < 1 Then
                        strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", False, strDisPortNo, True, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                        If Len(strGroup) < 1 Then
                            strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                            If Len(strGroup) < 1 Then
                                strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, strDeliveryPortNo, True, cFeeWeight, strFeeAttach & strSQL)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        '
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)

        ' Three broader customer groups are stacked without the nomination filter: loading port
        ' only, discharge port only, and no ports. Each must have its other port columns empty.
        strGroup = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", True, "", True, cFeeWeight, strSQL)
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)


        '一般不交港口的
        strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", True, strDischargePortNo, True, "", True, cFeeWeight, strSQL)
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)

        strGroup = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, "", True, cFeeWeight, strSQL)
        If Len(strGroup) > 0 Then Call modFeeSea.LoadFrmFeeGrp(G_objService, strGroup, oFees, 0, "", lPayType, strFeeByCon)

        '船公司附加费
        If Len(strLinerNo) > 0 Then
            ' Unlike the carrier loader, the liner group here is loaded with the customer unit
            ' filter, not the credit/debit filter.
            rsSP = G_objService.DB_ExecSelectSQL("Select * from MTFeeGroup where StandarCode='" & Replace(strLinerNo, "'", "''") & "'")
            If Not rsSP.EOF Then
                Call modFeeSea.LoadFrmFeeGrp(G_objService, G_objService.SB_MyTrim(rsSP.Fields("FeeGroupNo").Value), oFees, 0, "", -1, strFeeByCon)

            End If
        End If
        ''
        '船公司提单费自动收取，用户不可选择
        '
        If lSEACount <= 0 And lLEACount <= 0 Then
            ' Fee types from setting 11011 are marked when the record has no SEA or LEA copies.
            ' The mark is consumed by the removal pass after dedup, so these fees are dropped.
            strFeeSP = G_objService.DB_GetSystemValue(11011)
            For lFeeRec = 1 To G_objService.SB_SeperateGetCount(strFeeSP, ",")
                For lCon = oFees.Count - 1 To 0 Step -1
                    If oFees.Item(lCon).FeeTypeNo = G_objService.SB_SeperateGetItem(strFeeSP, lFeeRec, ",") Then
                        oFees.Item(lCon).Selected = True
                    End If
                Next
            Next
        End If
        ''
        'FOR DELETE SAME FEE.
        If Me.IsByContainer(lWholePartType) Then
            ' FCL only: container counts are added and defaults are added for unpriced container
            ' types, as in the carrier loader. This runs before dedup, so a duplicate item may
            ' take a count before being removed.
            For lConIndex = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                bFound = False
                For lFeeReal = 0 To oFees.Count - 1

                    If Val(G_objService.SB_SeperateGetItem(strAllConCost, lConIndex, ",")) = oFees.Item(lFeeReal).UnitType Then
                        oFees.Item(lFeeReal).Unit = oFees.Item(lFeeReal).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, lConIndex, ","))
                        bFound = True
                    End If
                Next
                '
                If bFound = False Then
                    lFeeDef = modFeeSea.AddDefaultFrtFee(G_objService, oFees)
                    Me.oFees.Item(lFeeDef).Unit = 1
                    Me.oFees.Item(lFeeDef).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, lConIndex, ",") & " Not Found!"
                End If
            Next
            ' REMOVE
            For lFeeRec = Me.oFees.Count - 1 To 0 Step -1
                If Me.oFees.Item(lFeeRec).Unit = 0 And Me.oFees.Item(lFeeRec).UnitType >= 20 Then
                    Me.oFees.Remove(lFeeRec)
                End If
            Next

        End If
        ''
        '两步，第一步, FOR DELETE SAME FEE.
        If Me.IsByContainer(lWholePartType) Then
            ' Credit/debit type is part of the key, so the same fee loaded once as receivable and
            ' once as payable keeps both items. Non-FCL records compare on fee type and
            ' credit/debit type only.
            For lFeeRec = oFees.Count - 1 To 0 Step -1
                For lCon = 0 To lFeeRec - 1
                    If oFees.Item(lFeeRec).UnitType < 20 Then
                        If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).CreditDebitType = oFees.Item(lCon).CreditDebitType) Then
                            oFees.Item(lFeeRec).Selected = True
                        End If
                    Else
                        If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).UnitType = oFees.Item(lCon).UnitType) And (oFees.Item(lFeeRec).CreditDebitType = oFees.Item(lCon).CreditDebitType) Then
                            oFees.Item(lFeeRec).Selected = True
                        End If
                    End If
                Next
            Next
        Else
            For lFeeRec = oFees.Count - 1 To 0 Step -1
                For lCon = 0 To lFeeRec - 1
                    If (oFees.Item(lFeeRec).FeeTypeNo = oFees.Item(lCon).FeeTypeNo) And (oFees.Item(lFeeRec).CreditDebitType = oFees.Item(lCon).CreditDebitType) Then
                        oFees.Item(lFeeRec).Selected = True
                    End If
                Next
            Next

        End If


        '两步，第二步,删除选中的
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            If oFees.Item(lFeeRec).Selected = True Then
                oFees.Remove(lFeeRec)
            End If
        Next

        ' 取消SELECT
        For lFeeRec = oFees.Count - 1 To 0 Step -1
            oFees.Item(lFeeRec).Selected = False
        Next

        '添加固定费用
        '
        If lLEACount > 0 Then
            Dim fI As Integer
            Dim oItem As FunFeeItem

            ' Fixed per-bill fees are appended after dedup, so they are never merged with group
            ' items of the same fee type. UnitType 1000 makes SetDefPerType give them PerType 1.
            oItem = New FunFeeItem
            oItem.AccountType = 0
            oItem.CurrencyType = 0
            oItem.CreditDebitType = 1
            oItem.FeeTypeNo = G_objService.DB_GetSystemValue(11001)  '小提单费
            oItem.Unit = lLEACount
            oItem.UnitPrice = Val(G_objService.DB_GetSystemValue(11000))
            oItem.FeeAmount = oItem.UnitPrice * oItem.Unit
            oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Customer
            oItem.UnitType = 1000
            fI = Me.oFees.Add(oItem)
        End If
        If lSEACount > 0 Then
            Dim fI As Integer
            Dim oItem As FunFeeItem

            oItem = New FunFeeItem
            oItem.AccountType = 0
            oItem.CurrencyType = 0
            oItem.CreditDebitType = 1
            oItem.FeeTypeNo = G_objService.DB_GetSystemValue(11006) '正本提单费
            oItem.Unit = lSEACount
            oItem.UnitPrice = Val(G_objService.DB_GetSystemValue(11005))
            oItem.FeeAmount = oItem.UnitPrice * oItem.Unit
            oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Customer
            oItem.UnitType = 1000
            fI = Me.oFees.Add(oItem)
        End If
        If lCertifyFlag > 0 Then
            Dim fI As Integer
            Dim oItem As FunFeeItem

            ' The certificate fee always has Unit 1 and sets no UnitType.
            oItem = New FunFeeItem
            oItem.AccountType = 0
            oItem.CurrencyType = 0
            oItem.CreditDebitType = 1
            oItem.FeeTypeNo = G_objService.DB_GetSystemValue(11015) '证书费
            oItem.Unit = 1
            oItem.UnitPrice = Val(G_objService.DB_GetSystemValue(11016))
            oItem.FeeAmount = oItem.UnitPrice * oItem.Unit
            oItem.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Customer
            fI = Me.oFees.Add(oItem)
        End If

        ' For imports paid under pay types 1 or 4, fee types listed in setting 11020 are moved to
        ' the agent as fixed-agent fees with AccountType 1. Pay types 0 and 3, and other values,
        ' leave them as they are.
        If lImExType <> CalvoBex.SysConst.SvcImExTypeConstants.Export Then
            strFeeSP = G_objService.DB_GetSystemValue(11020)   '码头费处理
            Select Case lPayType
                Case 0, 3
                Case 1, 4
                    '月结
                    For lCon = oFees.Count - 1 To 0 Step -1
                        ' Tests membership of the fee type in the comma list of the 11020 value.
                        If IsInSepList(strFeeSP, oFees.Item(lCon).FeeTypeNo) Then
                            oFees.Item(lCon).AccountType = 1
                            oFees.Item(lCon).FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Agent
                            oFees.Item(lCon).FeePayType = CalvoBex.SysConst.SvcFeePayTypeConstants.FixAgent
                        End If
                    Next
            End Select
        End If
        '自动汇总费用
        '
        CheckFeeItems()

        '
        '20120111
        strFeeSP = G_objService.DB_GetSystemValue(11021)
        ' Finds the port fee amount. For each fee type in the list of setting 11021, the inner
        ' scan takes the highest-index item of that type. The outer loop keeps going, so a match
        ' for a later list entry replaces an earlier one. lPORTFEE_I points at the item whose
        ' amount was kept.
        For lFeeRec = 1 To G_objService.SB_SeperateGetCount(strFeeSP, ",")
            For lCon = oFees.Count - 1 To 0 Step -1
                If oFees.Item(lCon).FeeTypeNo = G_objService.SB_SeperateGetItem(strFeeSP, lFeeRec, ",") Then
                    dPORTAMOUNT = oFees.Item(lCon).FeeAmount
                    lPORTFEE_I = lCon
                    Exit For
                End If
            Next
        Next
        ' Items with UnitType1 999 become a share of the port fee. Their old UnitPrice becomes
        ' Unit and the port fee becomes the price. Example: port fee 500 and UnitPrice 0.1 give
        ' Unit 0.1, UnitPrice 500 and FeeAmount 50, charged to the port fee's object in its
        ' currency.
        If dPORTAMOUNT > 0 Then
            For lCon = oFees.Count - 1 To 0 Step -1
                If oFees.Item(lCon).UnitType1 = 999 Then
                    oFees.Item(lCon).Unit = oFees.Item(lCon).UnitPrice
                    oFees.Item(lCon).UnitPrice = oFees.Item(lPORTFEE_I).FeeAmount
                    oFees.Item(lCon).FeeAmount = oFees.Item(lCon).UnitPrice * oFees.Item(lCon).Unit
                    oFees.Item(lCon).FeeObjectNo = oFees.Item(lPORTFEE_I).FeeObjectNo
                    oFees.Item(lCon).UnitType = 3
                    oFees.Item(lCon).CurrencyType = oFees.Item(lPORTFEE_I).CurrencyType
                    oFees.Item(lCon).PerType = 8
                End If
            Next
        End If
        '
        '20120117    PRICECUSTOMERFEESEPERATE
        Dim oCustomer As MTObject

        ' The customer's FeeSeperate list gives AccountType 4 to the customer's own items of those
        ' fee types. Items charged to other objects are not changed.
        oCustomer = New MTObject
        oCustomer.SetService(G_objService)
        Call oCustomer.LoadFromDB(strCustomerNo)


        If Len(oCustomer.FeeSeperate) > 0 Then
            For lCon = oFees.Count - 1 To 0 Step -1
                If oFees.Item(lCon).FeeObjectNo = strCustomerNo Then
                    For lConIndex = 1 To G_objService.SB_SeperateGetCount(oCustomer.FeeSeperate, ",")
                        If oFees.Item(lCon).FeeTypeNo = G_objService.SB_SeperateGetItem(oCustomer.FeeSeperate, lConIndex, ",") Then
                            oFees.Item(lCon).AccountType = 4
                        End If
                    Next
                End If
            Next
        End If
        '
        SetDefPerType(1, Me.oFees)
        LoadFromATFCustomer = True
    End Function
    ''' <summary>
    ''' Loads price sheet lPriceID. Its fee group, if any, is added first. Then air freight, or sea
    ''' freight followed by discharge fees, is added according to the sheet's AirSeaType. Returns
    ''' False when the sheet does not load, and then nothing is added.
    ''' </summary>
    Private Function LoadFromPrice(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lPriceID As Integer, ByVal lPriceDisID As Integer) As Boolean
        Dim oPrice As PriceMain
        Dim bWithFit As Boolean

        oPrice = New PriceMain
        oPrice.SetService(G_objService)

        If oPrice.LoadFromDB(lPriceID) Then
            If oPrice.FeeGrpCode <> "" Then Call modFeeSea.LoadFrmFeeGrp(G_objService, oPrice.FeeGrpCode, oFees, 0, "一程杂费")

            '
            Select Case lTabType
                ' For CFS the sea freight is taken from every price container with Unit 1. For
                ' other tab types it is fitted to the record's container lists.
                Case SvcTabShareTypeConstants.CFS
                    bWithFit = False
                Case Else
                    bWithFit = True
            End Select
            '
            Select Case oPrice.AirSeaType
                Case 1
                    LoadFrtFeeDirAir(lPriceID)
                Case Else
                    LoadFrtFeeDirSea(bWithFit, lPriceID)
                    LoadDisFee(bWithFit, lPriceDisID)
            End Select

            LoadFromPrice = True
        Else
            LoadFromPrice = False
        End If


    End Function

    ''' <summary>
    ''' Adds sea freight items from the containers of price sheet lPriceID. With bWithFit each
    ''' container group of the record is looked up among the price containers by type number, and a
    ''' matched group is priced with its count. An unmatched group gets a default freight item noted
    ''' as missing. Without bWithFit every price container adds one item with Unit 1.
    ''' </summary>
    Private Function LoadFrtFeeDirSea(ByVal bWithFit As Boolean, ByVal lPriceID As Integer) As Boolean
        Dim strConType As String
        Dim strOrderBy As String
        Dim strSP As String
        Dim rsC As ADODB.Recordset
        Dim strFinCon As String
        Dim strFinConCount As String
        Dim lFeeDef As Integer
        Dim lIndex As Integer
        Dim lIndex2 As Integer
        Dim lAllConCount As Integer
        Dim lCountCon As Integer
        Dim lPriConID As Integer
        Dim lFindCon As Integer
        Dim bFound As Boolean

        strConType = ""
        strFinCon = ""
        strFinConCount = ""
        '
        rsC = G_objService.DB_ExecSelectSQL("Select PriConID,ContainerTypeNo From PriceCon Where PriceID=" & lPriceID)
        '
        If bWithFit = True Then
            Do Until rsC.EOF
                ' strFinCon collects PriConID values and strFinConCount collects ContainerTypeNo
                ' values, with item k of each list coming from the same row.
                strFinCon = strFinCon & G_objService.SB_MyTrim(rsC.Fields(0).Value) & ","
                strFinConCount = strFinConCount & G_objService.SB_MyTrim(rsC.Fields(1).Value) & ","
                rsC.MoveNext()
            Loop
            '

            If strFinCon <> "" Then
                strFinCon = Left(strFinCon, Len(strFinCon) - 1)
                strFinConCount = Left(strFinConCount, Len(strFinConCount) - 1)
            End If

            For lIndex = 1 To G_objService.SB_SeperateGetCount(strAllConTypeNo, ",")
                bFound = False

                For lIndex2 = 1 To G_objService.SB_SeperateGetCount(strFinConCount, ",")
                    ' Exact string match, first match wins. strAllConTypeNo holds, for grouped tab
                    ' types, only the first type number of each unit-type group, so that is the
                    ' type looked up here.
                    If G_objService.SB_SeperateGetItem(strAllConTypeNo, lIndex, ",") = G_objService.SB_SeperateGetItem(strFinConCount, lIndex2, ",") Then
                        '找到箱型
                        bFound = True
                        Exit For
                    End If
                Next
                If bFound = True Then
                    '算装拆箱费
                    strSP = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.ContainerType, G_objService.SB_SeperateGetItem(strAllConTypeNo, lIndex, ",")) & "X" & Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ","))
                    ' The description is the container type's maintained text, then "X", then the
                    ' count (for example the text followed by X3), and the count is passed as the
                    ' unit.
                    lFeeDef = modFeeSea.AddPriceFrtDirFee(G_objService, Val(G_objService.SB_SeperateGetItem(strFinCon, lIndex2, ",")), Me.oFees, Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ",")), strSP)
                Else
                    '未找到箱型
                    lFeeDef = modFeeSea.AddDefaultFrtFee(G_objService, Me.oFees)
                    ' Unlike the carrier loader, the default item here takes the container count
                    ' as its Unit rather than 1.
                    Me.oFees.Item(lFeeDef).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ","))
                    Me.oFees.Item(lFeeDef).FeeNote = "未找到对应箱型!"
                End If
            Next
        Else
            ' Reads the ContainerTypeNo and PriConID fields by name, so the order of the selected
            ' columns does not matter in this branch.
            Do Until rsC.EOF
                strSP = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.ContainerType, G_objService.SB_MyTrim(rsC.Fields("ContainerTypeNo").Value))
                lFeeDef = modFeeSea.AddPriceFrtDirFee(G_objService, rsC.Fields("PriConID").Value, Me.oFees, 1, strSP)
                rsC.MoveNext()
            Loop

        End If
        '
    End Function

    ''' <summary>
    ''' Adds one air freight item from the PriceAir row of price sheet lPriceID. A PriceType of 0
    ''' makes it a credit charged to the carrier, and any other value a debit charged to the
    ''' customer. The item is either the minimum charge or fee weight times the rate of its weight
    ''' bracket. Returns False when no PriceAir row exists.
    ''' </summary>
    Private Function LoadFrtFeeDirAir(ByVal lPriceID As Integer) As Boolean
        Dim lObjT As Integer
        Dim lFeeDef As Integer
        Dim eCDType As CalvoBex.SysConst.SvcCreditDebitConstants
        Dim eObjT As CalvoBex.SysConst.SvcTabFeeObjectConstants
        Dim rsC As ADODB.Recordset
        Dim strSQL As String
        Dim dCount As Decimal
        Dim strWei As String

        '
        '
        strSQL = "Select PriceAir.*,PriceMain.PriceType From PriceAir,PriceMain Where PriceMain.PriceID=PriceAir.PriceID And PriceMain.PriceID=" & lPriceID
        rsC = G_objService.DB_ExecSelectSQL(strSQL)

        If Not rsC.EOF Then
            strWei = ""
            ' The minimum test always uses the under-45 rate. Example: fee weight 10 at rate 4
            ' gives 40, so a minimum of 50 adds one item of 50 marked "Min".
            dCount = cFeeWeight * G_objService.SB_MyVal(rsC.Fields("WeiLess45Count").Value)
            If G_objService.SB_MyVal(rsC.Fields("PriceType").Value) = 0 Then
                eCDType = CalvoBex.SysConst.SvcCreditDebitConstants.Credit
                eObjT = CalvoBex.SysConst.SvcTabFeeObjectConstants.Carrier
                lObjT = 2
            Else
                eCDType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit
                eObjT = CalvoBex.SysConst.SvcTabFeeObjectConstants.Customer
                lObjT = 0
            End If

            '加起始费
            If dCount < G_objService.SB_MyVal(rsC.Fields("WeiMinCount").Value) Then
                Call modFeeSea.AddAirFrtFee(G_objService, Me.oFees, 1, G_objService.SB_MyVal(rsC.Fields("WeiMinCount").Value), "Min", eCDType, eObjT, lObjT)
            Else
                '加重量费
                If cFeeWeight < 45 Then
                    ' Brackets are half-open. Example: fee weight 120 takes the under-300 rate,
                    ' exactly 100 also takes it, and 2000 or more takes the over-2000 rate.
                    dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess45Count").Value)
                    strWei = "< 45"
                Else
                    If cFeeWeight >= 45 And cFeeWeight < 100 Then
                        dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess100Count").Value)
                        strWei = "< 100"
                    Else
                        If cFeeWeight >= 100 And cFeeWeight < 300 Then
                            dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess300Count").Value)
                            strWei = "< 300"
                        Else
                            If cFeeWeight >= 300 And cFeeWeight < 500 Then
                                dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess500Count").Value)
                                strWei = "< 500"
                            Else
                                If cFeeWeight >= 500 And cFeeWeight < 1000 Then
                                    dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess1000Count").Value)
                                    strWei = "< 1000"
                                Else
                                    If cFeeWeight >= 1000 And cFeeWeight < 2000 Then
                                        dCount = G_objService.SB_MyVal(rsC.Fields("WeiLess2000Count").Value)
                                        strWei = "< 2000"
                                    Else
                                        dCount = G_objService.SB_MyVal(rsC.Fields("WeiMore2000Count").Value)
                                        strWei = "> 2000"
                                    End If

                                End If
                            End If
                        End If
                    End If
                End If
                ' The unit passed is the fee weight and the price is the bracket rate; the label
                ' shows the bracket.
                Call modFeeSea.AddAirFrtFee(G_objService, Me.oFees, cFeeWeight, dCount, strWei, eCDType, eObjT, lObjT)
            End If


            LoadFrtFeeDirAir = True
        Else
            LoadFrtFeeDirAir = False
        End If
    End Function
    ''' <summary>
    ''' Fills the public order fields and the container lists from the record that lKey names in the
    ''' table chosen by lTabType. When bOther is set it also builds the container lists. At the end
    ''' it runs CheckFeeItems on whatever oFees holds at that moment, which lets LoadFromFeeGroup
    ''' price items it loaded just before. Returns True only when the main record was found.
    ''' </summary>
    Private Function LoadAndCvtContant(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal bOther As Boolean) As Boolean
        Dim rsC As ADODB.Recordset
        Dim strSQL As String
        Dim lBillID As Integer
        Dim strConNo As String
        Dim rsSP As ADODB.Recordset
        Dim lUnitType As Integer
        Dim lConCount As Integer
        Dim lPConCount As Integer
        Dim strLine As String
        Dim cCargoWt As Decimal
        Dim cCargoVol As Decimal
        Dim lCargoCount As Integer
        Dim strPortNo As String
        Dim strDesc As String
        Dim lEmail As Integer
        Dim lFax As Integer
        Dim lPhone As Integer
        Dim rsSimp As ADODB.Recordset
        Dim strOTher As String
        Dim lIdex As Integer
        Dim lIdex2 As Integer
        Dim lLastUnitType As Integer
        Dim lNewUnitType As Integer
        Dim cCount As Decimal
        Dim strCur As String
        Dim strObj As String
        Dim rsObj As ADODB.Recordset
        Dim lCustomerWtCount As Integer
        Dim lPayiCustomerWtCount As Integer
        Dim cMoneyAcCount As Decimal
        Dim oFeeItem As FunFeeItem
        Dim rsCurr As ADODB.Recordset
        Dim rsA As ADODB.Recordset
        Dim lAcount As Integer
        Dim rsI As ADODB.Recordset
        Dim strListBC As String
        Dim strListPV As String
        Dim lI As Integer
        Dim bWithFit As Boolean
        Dim strFeeAttach As String
        Dim strFeeByCon As String
        Dim strNO As String
        Dim lWHStockNo As Integer
        Dim lWHCount As Integer
        Dim rsWH As ADODB.Recordset
        Dim strBrokerFeePay As String
        Dim eCust As MTObject
        Dim eT As WMSIOTypeConstants
        Dim lStatusCon As Integer
        Dim rsObject As ADODB.Recordset


        '
        '校验是否有关键值
        '
        If lKey < 1 Then
            ' A key below 1 returns before ClearObjectData, so fields and lists from the previous
            ' record remain, and CheckFeeItems does not run.
            LoadAndCvtContant = False
            Exit Function
        End If

        lBillID = -1
        '
        '清除对象数据
        '
        ClearObjectData()

        ' ClearObjectData resets only the object numbers, quantity, weight, volume, TEU and
        ' strAllConCount. Ports, flags, pay type, fee weight and the other container lists keep
        ' the previous record's values unless the branch below sets them.
        LoadAndCvtContant = False

        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.HouseOrder '1
                strSQL = "Select WholePartType,FixCarrierNo,TranshipFlag,TransModeType,CertifyFlag,FixFlag,LEACount,SEACount,LinerNo,HMstPayModeType,"
                strSQL = strSQL & "LoadingPortNo,MiddlePortNo,DeliveryPortNo,HBLDestNo,SvcHBill.OrderBillID,SvcOrderBill.AirSeaType,"
                strSQL = strSQL & "SvcOrderBill.ImExType,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,"
                strSQL = strSQL & "CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSQL = strSQL & " From  SvcOrderBill,SvcHBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,"
                strSQL = strSQL & "SvcOrderQuantity,SvcOrderStock,SvcOrderSea,SvcOrderShipper,SvcOrderPort"
                strSQL = strSQL & " Where SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID"
                strSQL = strSQL & " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL = strSQL & " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID "
                strSQL = strSQL & " And SvcHBill.TruckBillID=SvcTruckBill.TruckBillID"
                strSQL = strSQL & " And SvcHBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSQL = strSQL & " And SvcHBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSQL = strSQL & " And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID"
                strSQL = strSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL = strSQL & " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL = strSQL & " And (SvcHBill.HBillID=" & CStr(lKey) & ")"

                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    lAirSeaType = G_objService.SB_MyVal(rsC.Fields("AirSeaType").Value)
                    lImExType = CInt(G_objService.SB_MyTrim(rsC.Fields("ImExType").Value))
                    lWholePartType = G_objService.SB_MyVal(rsC.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsC.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsC.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsC.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsC.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsC.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsC.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsC.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsC.Fields("SubCustomerNo").Value)
                    strNominateAgentNo = G_objService.SB_MyTrim(rsC.Fields("FixCarrierNo").Value)

                    strLoadingPortNo = G_objService.SB_MyTrim(rsC.Fields("LoadingPortNo").Value)
                    ' For exports the loading port is taken from the house bill's own port record
                    ' when it has one. This replaces the order bill's loading port.
                    If Me.lImExType = CalvoBex.SysConst.SvcImExTypeConstants.Export Then
                        rsSimp = G_objService.DB_ExecSelectSQL("Select LoadingPortNo From SvcHBill,SvcOrderPort Where SvcHBill.OrderPortID=SvcOrderPort.OrderPortID And SvcHBill.HBillID=" & lKey)
                        If Not rsSimp.EOF Then
                            strLoadingPortNo = G_objService.SB_MyTrim(rsSimp.Fields("LoadingPortNo").Value)
                        End If
                    End If
                    strDischargePortNo = G_objService.SB_MyTrim(rsC.Fields("MiddlePortNo").Value)
                    ' Imports use the house bill destination as delivery port, and exports use the
                    ' order's delivery port.
                    If lImExType <> CalvoBex.SysConst.SvcImExTypeConstants.Export Then
                        strDeliveryPortNo = G_objService.SB_MyTrim(rsC.Fields("HBLDestNo").Value)
                    Else
                        strDeliveryPortNo = G_objService.SB_MyTrim(rsC.Fields("DeliveryPortNo").Value)
                    End If
                    strLinerNo = G_objService.SB_MyTrim(rsC.Fields("LinerNo").Value)
                    lPayType = G_objService.SB_MyVal(rsC.Fields("HMstPayModeType").Value)

                    lLEACount = G_objService.SB_MyVal(rsC.Fields("LEACount").Value)
                    lSEACount = G_objService.SB_MyVal(rsC.Fields("SEACount").Value)
                    lCertifyFlag = G_objService.SB_MyVal(rsC.Fields("CertifyFlag").Value)

                    lQuantity = G_objService.SB_MyVal(rsC.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsC.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("VolumnCount").Value)

                    lTEUCount = G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsC.Fields("FeeWeightCount").Value)
                    lFixFlag = G_objService.SB_MyVal(rsC.Fields("FixFlag").Value)
                    lTranshipFlag = G_objService.SB_MyVal(rsC.Fields("TranshipFlag").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsC.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsC.Fields("StockOutDate").Value)

                    lBillID = G_objService.SB_MyVal(rsC.Fields("OrderBillID").Value)
                    LoadAndCvtContant = True
                End If
                rsC.Close()

                '
                '
                '
                If bOther And lBillID > 0 Then
                    ' Container rows come sorted by UnitType and are merged by unit type: counts
                    ' are summed, and the type number kept is that of the first row in the group.
                    ' Example: rows A/21/2, B/21/1 and C/22/3 give "A,C", "3,3" and "21,22", with
                    ' lFEUCount 3. This branch does not rebuild strAllConStatus.
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strCur = ""
                    lIdex2 = -1
                    lConCount = 0
                    lFEUCount = 0
                    ' Containers belong to the order bill, so the ID found through the house bill
                    ' is used. Nothing is built when the house bill was not found.
                    rsC = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lBillID & " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo")

                    Do Until rsC.EOF
                        ' lIdex2 starts at -1 so the first row always opens a group, and a group
                        ' is written only when its count is above zero.
                        If G_objService.SB_MyVal(rsC.Fields("UnitType").Value) <> lIdex2 Then
                            '
                            If lConCount > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strCur & ","
                                strAllConCount = strAllConCount & CStr(lConCount) & ","
                                strAllConCost = strAllConCost & CStr(lIdex2) & ","
                            End If

                            strCur = G_objService.SB_MyTrim(rsC.Fields("ContainerTypeNo").Value)
                            lIdex2 = G_objService.SB_MyVal(rsC.Fields("UnitType").Value)
                            lConCount = G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)
                        Else
                            lConCount = lConCount + G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)
                        End If
                        lFEUCount = lFEUCount + 1
                        rsC.MoveNext()
                    Loop
                    If lConCount > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strCur & ","
                        strAllConCount = strAllConCount & CStr(lConCount) & ","
                        strAllConCost = strAllConCost & CStr(lIdex2) & ","
                    End If

                    '
                    If strAllConCount <> "" Then
                        ' Removes the trailing comma from each list. The lists are only trimmed
                        ' together when the count list is non-empty.
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                    End If

                End If
            ' Order bill branch: the same fields as HouseOrder except the flags, pay type, SEA/LEA
            ' counts and ImEx type, which keep their earlier values.
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.Order '0
                strSQL = "Select LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,WholePartType,LinerNo,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,"
                strSQL = strSQL & "CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSQL = strSQL & " From  SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,SvcOrderStock,"
                strSQL = strSQL & "SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSQL = strSQL & " Where  SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID"
                strSQL = strSQL & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL = strSQL & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                strSQL = strSQL & " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL = strSQL & " And SvcOrderBill.TruckBillID=SvcTruckBill.TruckBillID"
                strSQL = strSQL & " And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSQL = strSQL & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSQL = strSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL = strSQL & " And (SvcOrderBill.OrderBillID=" & CStr(lKey) & ")"

                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    '20090525 
                    lAirSeaType = G_objService.SB_MyVal(rsC.Fields("AirSeaType").Value)
                    lWholePartType = G_objService.SB_MyVal(rsC.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsC.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsC.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsC.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsC.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsC.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsC.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsC.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsC.Fields("SubCustomerNo").Value)
                    strLinerNo = G_objService.SB_MyTrim(rsC.Fields("LinerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsC.Fields("LoadingPortNo").Value)
                    strDischargePortNo = G_objService.SB_MyTrim(rsC.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(rsC.Fields("DeliveryPortNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsC.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsC.Fields("StockOutDate").Value)
                    lQuantity = G_objService.SB_MyVal(rsC.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsC.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("VolumnCount").Value)
                    lTEUCount = G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)

                    cFeeWeight = G_objService.SB_MyVal(rsC.Fields("FeeWeightCount").Value)
                    '
                    LoadAndCvtContant = True
                End If
                rsC.Close()
                If bOther Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    strOTher = ""
                    lIdex = -1
                    lConCount = 0
                    lStatusCon = 0
                    lFEUCount = 0
                    ' Keyed directly by lKey as the order bill. The status kept for a group is
                    ' that of its first row, and this branch runs whether or not the header row
                    ' was found.
                    rsC = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lKey & " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo")

                    Do Until rsC.EOF
                        If G_objService.SB_MyVal(rsC.Fields("UnitType").Value) <> lIdex Then
                            '
                            If lConCount > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strOTher & ","
                                strAllConCount = strAllConCount & CStr(lConCount) & ","
                                strAllConCost = strAllConCost & CStr(lIdex) & ","
                                strAllConStatus = strAllConStatus & CStr(lStatusCon) & ","
                            End If

                            strOTher = G_objService.SB_MyTrim(rsC.Fields("ContainerTypeNo").Value)
                            lIdex = G_objService.SB_MyVal(rsC.Fields("UnitType").Value)
                            lConCount = G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)
                            lStatusCon = G_objService.SB_MyVal(rsC.Fields("StatusCon").Value)
                        Else
                            lConCount = lConCount + G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)
                        End If
                        lFEUCount = lFEUCount + 1
                        rsC.MoveNext()
                    Loop
                    If lConCount > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strOTher & ","
                        strAllConCount = strAllConCount & CStr(lConCount) & ","
                        strAllConCost = strAllConCost & CStr(lIdex) & ","
                        strAllConStatus = strAllConStatus & CStr(lStatusCon) & ","
                    End If
                    '
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
            ' Lot records load nothing, so the result is False and all earlier values stay.
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.Lot ' '2
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.Customer '3
                '
                '3、PriGrpID 价格组表
                strSQL = "Select * From PriCustomer Where PriCustomerID=" & lKey
                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("CustomerNo").Value)
                    ' The carrier number is replaced only when the customer price names one.
                    ' ClearObjectData has already emptied it.
                    If G_objService.SB_MyTrim(rsC.Fields("CarrierNo").Value) <> "" Then strCarrierNo = G_objService.SB_MyTrim(rsC.Fields("CarrierNo").Value)

                    lAirSeaType = G_objService.SB_MyVal(rsC.Fields("AirSeaType").Value)
                    lQuantity = G_objService.SB_MyVal(rsC.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsC.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("VolumnCount").Value)

                    lTEUCount = 0
                    LoadAndCvtContant = True
                End If
                rsC.Close()
                If bOther Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    lFEUCount = 0
                    ' No grouping or ordering: each PriCustomerCon row becomes one list entry,
                    ' read by column position.
                    rsC = G_objService.DB_ExecSelectSQL("Select PriCustomerCon.ContainerTypeNo,ContainerCount,UnitType From PriCustomerCon,MTContainerType Where PriCustomerCon.ContainerTypeNo=MTContainerType.ContainerTypeNo And PriCustomerID=" & lKey)
                    Do Until rsC.EOF
                        strAllConTypeNo = strAllConTypeNo & G_objService.SB_MyTrim(rsC.Fields(0).Value) & ","
                        strAllConCount = strAllConCount & G_objService.SB_MyTrim(rsC.Fields(1).Value) & ","
                        strAllConCost = strAllConCost & G_objService.SB_MyTrim(rsC.Fields(2).Value) & ","
                        lFEUCount = lFEUCount + 1
                        rsC.MoveNext()
                    Loop
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                    End If
                End If

            Case CalvoBex.SysConst.SvcTabShareTypeConstants.WMSInput ' '5
                strSQL = "Select  * "
                strSQL = strSQL & " From  WMSInMain "
                strSQL = strSQL & " Where (WMSInMain.InMainID=" & CStr(lKey) & ")"

                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    cWeight = G_objService.SB_MyVal(rsC.Fields("InMainWT").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("InMainVol").Value)
                    lQuantity = G_objService.SB_MyVal(rsC.Fields("InMainQty").Value)
                    cWMSPalletCount = G_objService.SB_MyVal(rsC.Fields("InMainPalletCount").Value)
                    cWMSPkgQty = G_objService.SB_MyVal(rsC.Fields("InMainPkgQty").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("InCustomerNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsC.Fields("InMainDate").Value)
                    ' The customer's free stock days are read here for rules. GetStockDays repeats
                    ' a similar lookup for each fee object.
                    rsObject = G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(strCustomerNo, "'", "''") & "'")
                    If Not rsObject.EOF Then
                        lFreeStockDays = G_objService.SB_MyVal(rsObject.Fields("FreeStockDays").Value)
                    End If
                    rsObject.Close()
                    LoadAndCvtContant = True
                End If
                rsC.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.WMSOutput  '6
                strSQL = "Select WMSOutItem.OutItemQty,WMSInItem.InItemVolumn,"
                strSQL = strSQL & " WMSInItem.InItemWeight,WMSInMain.InCustomerNo,WMSInMain.InMainDate"
                strSQL = strSQL & " From WMSOutItem,WMSInItem,WMSInMain Where WMSOutItem.InItemID=WMSInItem.InItemID"
                strSQL = strSQL & " and WMSInItem.InMainID=WMSInMain.InMainID and WMSOutItem.OutItemID=" & CStr(lKey)

                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    ' Weight and volume are the outbound quantity times the inbound per-unit
                    ' values. Example: 4 pieces of 25 kg give 100.
                    cWeight = G_objService.SB_MyVal(rsC.Fields("OutItemQty").Value) * G_objService.SB_MyVal(rsC.Fields("InItemWeight").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("OutItemQty").Value) * G_objService.SB_MyVal(rsC.Fields("InItemVolumn").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("InCustomerNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsC.Fields("InMainDate").Value)
                    rsObj = G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(strCustomerNo, "'", "''") & "'")

                    If Not rsObj.EOF Then
                        lFreeStockDays = G_objService.SB_MyVal(rsObj.Fields("FreeStockDays").Value)
                    End If
                    rsObj.Close()
                    LoadAndCvtContant = True
                End If
                rsC.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.TruckOrder ' '7
                strSQL = "Select TruckLoadNo,TruckDestNo,LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,"
                strSQL = strSQL & "CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSQL = strSQL & " From  SvcTruckBill,SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,"
                strSQL = strSQL & "SvcOrderStock,SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSQL = strSQL & " Where SvcTruckBill.OrderBillID=SvcOrderBill.OrderBillID"
                strSQL = strSQL & " And SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID"
                strSQL = strSQL & " And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSQL = strSQL & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                strSQL = strSQL & " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSQL = strSQL & " And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSQL = strSQL & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSQL = strSQL & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSQL = strSQL & " And (SvcTruckBill.TruckBillID=" & CStr(lKey) & ")"

                rsC = G_objService.DB_ExecSelectSQL(strSQL)
                If Not rsC.EOF Then
                    lAirSeaType = G_objService.SB_MyVal(rsC.Fields("AirSeaType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsC.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsC.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsC.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsC.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsC.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsC.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsC.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsC.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsC.Fields("SubCustomerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsC.Fields("LoadingPortNo").Value)
                    strDischargePortNo = G_objService.SB_MyTrim(rsC.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(rsC.Fields("DeliveryPortNo").Value)
                    strTruckLoadNo = G_objService.SB_MyTrim(rsC.Fields("TruckLoadNo").Value)
                    strTruckDestNo = G_objService.SB_MyTrim(rsC.Fields("TruckDestNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsC.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsC.Fields("StockOutDate").Value)
                    lQuantity = G_objService.SB_MyVal(rsC.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsC.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsC.Fields("VolumnCount").Value)
                    lTEUCount = G_objService.SB_MyVal(rsC.Fields("ContainerCount").Value)

                    cFeeWeight = G_objService.SB_MyVal(rsC.Fields("FeeWeightCount").Value)
                    '
                    LoadAndCvtContant = True
                End If
                rsC.Close()

                '
                '
                '
                If bOther Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    lFEUCount = 0
                    ' One entry per container line of the truck bill, not merged by unit type, so
                    ' LoadFromATFTruck can match each line's status on its own.
                    rsC = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.TruckBillID=" & lKey)

                    Do Until rsC.EOF
                        strAllConTypeNo = strAllConTypeNo & G_objService.SB_MyTrim(rsC.Fields("ContainerTypeNo").Value) & ","
                        strAllConCount = strAllConCount & G_objService.SB_MyTrim(rsC.Fields("ContainerCount").Value) & ","
                        strAllConCost = strAllConCost & G_objService.SB_MyTrim(rsC.Fields("UnitType").Value) & ","
                        strAllConStatus = strAllConStatus & G_objService.SB_MyTrim(rsC.Fields("StatusCon").Value) & ","
                        lFEUCount = lFEUCount + 1
                        rsC.MoveNext()
                    Loop

                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
        End Select

        ' Runs even when no record was found. It prices whatever oFees currently holds against the
        ' fields as they now stand.
        CheckFeeItems()
        Return LoadAndCvtContant


    End Function

    '
    '
    '
    Public Function AddToDest(ByVal lTabType As SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean
        Dim lLoop1 As Integer
        Dim lOrderBillID As Integer
        Dim lHBillID As Integer
        Dim bSuccess As Boolean
        Dim oItem As FunFeeItem

        ' Saves each selected item that passes CheckFeeItemValid into the fee table for the tab
        ' type, where lBillKey is an order bill, house bill, customer price or truck bill ID.
        ' bSuccess is overwritten by each save call, so the result reflects only the last saved
        ' item and is False when none was saved. CFS and other tab types save nothing.
        If lBillKey < 1 Then
            AddToDest = False
            Exit Function
        End If

        bSuccess = False
        Select Case lTabType
            Case SvcTabShareTypeConstants.Order '订舱
                lOrderBillID = lBillKey
                ' The house bill ID comes from SV_GetSubOrderBillID for the order, so the save has
                ' both IDs.
                lHBillID = G_objService.SV_GetSubOrderBillID(SvcTabShareTypeConstants.Order, lOrderBillID, SvcIDOrderBillConstants.HBLFee)

                For lLoop1 = 0 To oFees.Count - 1
                    oItem = oFees.Item(lLoop1)
                    If oItem.Selected = True Then
                        ' Items that fail the check are skipped but still add a line to
                        ' ErrorMessage.
                        If CheckFeeItemValid(oItem, lLoop1) = True Then _
                            bSuccess = AddToOrderFee(G_objService, lLoop1, Me.oFees, lOrderBillID, lHBillID, lOut1ID, lOut2ID, lOut3ID, lOut4ID, lOut5ID)
                    End If
                Next

            Case SvcTabShareTypeConstants.HouseOrder '市场订舱作业-20090203
                lHBillID = lBillKey
                lOrderBillID = GetOrderBillIDFrmHBill(lHBillID)

                For lLoop1 = 0 To oFees.Count - 1
                    oItem = oFees.Item(lLoop1)
                    If oItem.Selected = True Then
                        If CheckFeeItemValid(oItem, lLoop1) = True Then _
                            bSuccess = AddToOrderFee(G_objService, lLoop1, Me.oFees, lOrderBillID, lHBillID, lOut1ID, lOut2ID, lOut3ID, lOut4ID, lOut5ID)
                    End If
                Next
            Case SvcTabShareTypeConstants.CFS '场站 '2

            Case SvcTabShareTypeConstants.Customer '客户独有价格
                For lLoop1 = 0 To oFees.Count - 1
                    oItem = oFees.Item(lLoop1)
                    If oItem.Selected = True Then
                        If CheckFeeItemValid(oItem, lLoop1) = True Then
                            bSuccess = AddToPriCusFee(G_objService, lLoop1, Me.oFees, lBillKey)
                        End If
                    End If
                Next

            Case SvcTabShareTypeConstants.TruckOrder '拖车作业 7
                ' The key is a truck bill ID: the order bill comes from SvcTruckBill, and fees are
                ' saved through AddToHBLFee.
                lHBillID = lBillKey
                lOrderBillID = GetOrderBillIDFrmTruckBill(lHBillID)
                '
                For lLoop1 = 0 To oFees.Count - 1
                    oItem = oFees.Item(lLoop1)
                    If oItem.Selected = True Then
                        If CheckFeeItemValid(oItem, lLoop1) = True Then bSuccess = AddToHBLFee(G_objService, lLoop1, oFees, lOrderBillID, lHBillID)
                    End If
                Next
        End Select

        AddToDest = bSuccess

    End Function

    ''' <summary>
    ''' Requires a fee object, a fee type and an amount whose absolute value is at least 0.001.
    ''' Negative amounts pass. Each call appends one line to strErrorMsg, whether it passes or
    ''' fails.
    ''' </summary>
    Private Function CheckFeeItemValid(ByRef oFeeItem As FunFeeItem, ByVal lIndex As Integer) As Boolean
        Dim strCheck As String

        strCheck = ""
        CheckFeeItemValid = True

        If oFeeItem.FeeObjectNo = "" Then
            strCheck = strCheck & "费用对象-"
            CheckFeeItemValid = False
        End If

        If oFeeItem.FeeTypeNo = "" Then
            strCheck = strCheck & "费用类型-"
            CheckFeeItemValid = False
        End If

        If Math.Abs(oFeeItem.FeeAmount) < 0.001 Then
            strCheck = strCheck & "费用金额-"
            CheckFeeItemValid = False
        End If

        If CheckFeeItemValid = False Then
            ' The message shows a one-based position. Example: the item at index 2 is reported as
            ' number 3.
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用: " & strCheck & "不能为空!" & vbCrLf
        Else
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用添加成功!" & vbCrLf
        End If

    End Function
    ''' <summary>
    ''' For each item in oFees: fills an empty FeeObjectNo from the order fields by object type, and
    ''' a zero Unit from GetUnit. FeeAmount is recomputed only when both Unit and UnitPrice are
    ''' non-zero, so otherwise the earlier amount stays. Finally the minimum fee is applied.
    ''' Example: Unit 2 at 30 gives 60, and with MinFee 100 the item becomes Unit 1, price 100,
    ''' amount 100.
    ''' </summary>
    Private Sub CheckFeeItems()
        Dim lItemIndex As Integer
        Dim oFee As FunFeeItem

        For lItemIndex = 0 To Me.oFees.Count - 1
            oFee = oFees.Item(lItemIndex)
            If oFee.FeeObjectNo.Length = 0 Then
                oFee.FeeObjectNo = GetObjectNo(oFee.FeeObjectType)
            End If
            If oFee.Unit = 0 Then
                oFee.Unit = GetUnit(oFee.UnitType, oFee.FeeObjectNo)
            End If
            If oFee.UnitPrice <> 0 And oFee.Unit <> 0 Then
                oFee.FeeAmount = oFee.Unit * oFee.UnitPrice
            End If
            If oFee.MinFee > 0 Then
                If oFee.FeeAmount < oFee.MinFee Then
                    oFee.Unit = 1
                    oFee.UnitPrice = oFee.MinFee
                    oFee.FeeAmount = oFee.MinFee
                End If
            End If
        Next
    End Sub
    Private Sub ClearObjectData()
        strCustomerNo = ""
        strAgentNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        strCustomAgentNo = ""
        strStockCompanyNo = ""
        strTruckCompanyNo = ""
        strConsigneeNo = ""
        strSubCustomerNo = ""
        strDischargeAgentNo = ""
        lQuantity = 0
        cWeight = 0
        cVolumn = 0
        lTEUCount = 0
        strAllConCount = ""
    End Sub
    ''' <summary>
    ''' Gives the default unit count for a unit type from the loaded order fields. Note that
    ''' Quantity gives 1 while ConQty gives lQuantity. Types not listed give 1 from uMarkLine upward
    ''' and 0 below it.
    ''' </summary>
    Private Function GetUnit(ByVal lUnitType As SvcUnitTypeConstants, Optional ByVal strObjNo As String = "") As Decimal
        GetUnit = 0
        Select Case lUnitType
            Case SvcUnitTypeConstants.CargoWeight ' 0 ' 货重
                GetUnit = cWeight
            Case SvcUnitTypeConstants.CargoVolumn ' 1 ' 货量
                GetUnit = cVolumn
            Case SvcUnitTypeConstants.TEU ' 2 ' TEU
                GetUnit = lTEUCount
            Case SvcUnitTypeConstants.Quantity ' 3 ' 数量
                GetUnit = 1
            Case SvcUnitTypeConstants.FeeWeight
                GetUnit = cFeeWeight
            Case SvcUnitTypeConstants.StockDays ' 5 ' 堆存天数
                ' Stock days depend on the fee object's own free days, which is why the object
                ' number is passed in.
                GetUnit = GetStockDays(strObjNo)
            Case SvcUnitTypeConstants.ConQty '20111220
                GetUnit = lQuantity
            Case SvcUnitTypeConstants.ConWeight '20111220
                GetUnit = cNewWtCount
            Case SvcUnitTypeConstants.ConCsQty '20120106
                GetUnit = cConQtyCount

            Case SvcUnitTypeConstants.CargoCount
                GetUnit = lFEUCount
            Case SvcUnitTypeConstants.WMSPalletCount
                GetUnit = cWMSPalletCount

            Case SvcUnitTypeConstants.WMSPkgQty
                GetUnit = cWMSPkgQty
            Case SvcUnitTypeConstants.WMSPkgQtyT
                ' Thousandths of the stored value. Example: cFeeWeight 2500 gives 2.5 for
                ' CargoWeightT.
                GetUnit = cWMSPkgQty / 1000
            Case SvcUnitTypeConstants.CargoWeightT
                GetUnit = cFeeWeight / 1000
            Case Else
                If lUnitType >= SvcUnitTypeConstants.uMarkLine Then
                    GetUnit = 1
                End If
        End Select

    End Function
    ''' <summary>
    ''' Maps a fee object type to the matching order field. Unlisted types give an empty string, and
    ''' CheckFeeItems then leaves the item without an object.
    ''' </summary>
    Private Function GetObjectNo(ByVal lObjectType As SvcTabFeeObjectConstants) As String
        GetObjectNo = ""
        Select Case lObjectType
            Case SvcTabFeeObjectConstants.Customer
                GetObjectNo = strCustomerNo
            Case SvcTabFeeObjectConstants.Agent
                GetObjectNo = strAgentNo
            Case SvcTabFeeObjectConstants.Carrier
                GetObjectNo = strCarrierNo
            Case SvcTabFeeObjectConstants.OrderAgent
                GetObjectNo = strOrderAgentNo
            Case SvcTabFeeObjectConstants.CustomAgent
                GetObjectNo = strCustomAgentNo
            Case SvcTabFeeObjectConstants.CFS '堆场
                GetObjectNo = strStockCompanyNo
            Case SvcTabFeeObjectConstants.Truck
                GetObjectNo = strTruckCompanyNo
            Case SvcTabFeeObjectConstants.HBLConsignee
                GetObjectNo = strConsigneeNo
            Case SvcTabFeeObjectConstants.SubCustomer
                GetObjectNo = strSubCustomerNo
            Case SvcTabFeeObjectConstants.DischargedAgent
                GetObjectNo = strDischargeAgentNo
        End Select
    End Function

    ''' <summary>
    ''' Loads discharge price lPriceDisID. Its destination fee group is added first, then the
    ''' discharge freight for the record's containers. An ID below 1 or a price that does not load
    ''' returns False and adds nothing.
    ''' </summary>
    Private Function LoadDisFee(ByVal bWithFit As Boolean, ByVal lPriceDisID As Integer) As Boolean
        Dim oPriDis As PriceDischarge

        oPriDis = New PriceDischarge
        If lPriceDisID < 1 Then
            LoadDisFee = False
            Exit Function
        End If

        oPriDis.SetService(G_objService)
        If oPriDis.LoadFromDB(lPriceDisID) Then

            If oPriDis.DestFeeGrpNo <> "" Then Call modFeeSea.LoadFrmFeeGrp(G_objService, oPriDis.DestFeeGrpNo, oFees, 0, "二程杂费")

            LoadFrtFeeDisSea(bWithFit, lPriceDisID)
            LoadDisFee = True
        Else
            LoadDisFee = False
        End If


    End Function

    ''' <summary>
    ''' Mirrors LoadFrtFeeDirSea for discharge prices, with PriceDisCon rows and AddPriceFrtDisFee.
    ''' Record containers are matched by type number to the discharge containers when bWithFit is
    ''' set; otherwise each discharge container adds one item with Unit 1.
    ''' </summary>
    Private Function LoadFrtFeeDisSea(ByVal bWithFit As Boolean, ByVal lPriceDisID As Integer) As Boolean
        Dim strConType As String
        Dim strOrderBy As String
        Dim strSP As String
        Dim rsC As ADODB.Recordset
        Dim strFinCon As String
        Dim strFinConCount As String
        Dim lFeeDef As Integer
        Dim lIndex As Integer
        Dim lIndex2 As Integer
        Dim lAllConCount As Integer
        Dim lCountCon As Integer
        Dim lPriConID As Integer
        Dim lFindCon As Integer
        Dim bFound As Boolean

        strConType = ""
        strFinCon = ""
        strFinConCount = ""
        '
        rsC = G_objService.DB_ExecSelectSQL("Select PriDisConID,DisConTypeNo From PriceDisCon Where PriDischargeID=" & lPriceDisID)
        '
        If bWithFit = True Then
            Do Until rsC.EOF
                strFinCon = strFinCon & G_objService.SB_MyTrim(rsC.Fields(0).Value) & ","
                strFinConCount = strFinConCount & G_objService.SB_MyTrim(rsC.Fields(1).Value) & ","
                rsC.MoveNext()
            Loop
            '
            If strFinCon <> "" Then
                strFinCon = Left(strFinCon, Len(strFinCon) - 1)
                strFinConCount = Left(strFinConCount, Len(strFinConCount) - 1)
            End If

            For lIndex = 1 To G_objService.SB_SeperateGetCount(strAllConTypeNo, ",")
                bFound = False

                For lIndex2 = 1 To G_objService.SB_SeperateGetCount(strFinConCount, ",")
                    If G_objService.SB_SeperateGetItem(strAllConTypeNo, lIndex, ",") = G_objService.SB_SeperateGetItem(strFinConCount, lIndex2, ",") Then
                        '找到箱型
                        bFound = True
                        Exit For
                    End If
                Next
                If bFound = True Then
                    '算装拆箱费
                    strSP = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.ContainerType, G_objService.SB_SeperateGetItem(strAllConTypeNo, lIndex, ",")) & "X" & Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ","))
                    lFeeDef = modFeeSea.AddPriceFrtDisFee(G_objService, Val(G_objService.SB_SeperateGetItem(strFinCon, lIndex2, ",")), Me.oFees, Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ",")), strSP)
                Else
                    '未找到箱型
                    lFeeDef = modFeeSea.AddDefaultFrtFee(G_objService, Me.oFees)
                    Me.oFees.Item(lFeeDef).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, lIndex, ","))
                    Me.oFees.Item(lFeeDef).FeeNote = "未找到对应箱型!"
                End If
            Next
        Else
            Do Until rsC.EOF
                strSP = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.ContainerType, G_objService.SB_MyTrim(rsC.Fields("DisConTypeNo").Value))
                lFeeDef = modFeeSea.AddPriceFrtDisFee(G_objService, rsC.Fields("PriDisConID").Value, Me.oFees, 1, strSP)
                rsC.MoveNext()
            Loop

        End If
        '
    End Function

    ''' <summary>
    ''' Returns the order bill of a house bill, or -1 when it is not found. The Order and HouseOrder
    ''' save paths then pass that -1 through to the save.
    ''' </summary>
    Private Function GetOrderBillIDFrmHBill(ByVal lHBillID As Integer) As Integer
        Dim rsC As ADODB.Recordset

        rsC = G_objService.DB_ExecSelectSQL("Select OrderBillID From SvcHBill Where HBillID=" & lHBillID)

        If Not rsC.EOF Then
            GetOrderBillIDFrmHBill = rsC.Fields("OrderBillID").Value
        Else
            GetOrderBillIDFrmHBill = -1
        End If

    End Function

    ''' <summary>
    ''' Looks up the truck bill's order bill with a parameter bound as an integer, and returns -1
    ''' when there is no such bill.
    ''' </summary>
    Private Function GetOrderBillIDFrmTruckBill(ByVal lTruckBillID As Integer) As Integer
        Dim rsC As ADODB.Recordset
        Dim cmdSel As New ADODB.Command
        cmdSel.ActiveConnection = G_objService.DBConnection
        cmdSel.CommandText = "Select OrderBillID From SvcTruckBill Where TruckBillID=?"
        cmdSel.Parameters.Append(cmdSel.CreateParameter("@TruckBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lTruckBillID))
        rsC = cmdSel.Execute()
        If Not rsC.EOF Then
            GetOrderBillIDFrmTruckBill = rsC.Fields("OrderBillID").Value
        Else
            GetOrderBillIDFrmTruckBill = -1
        End If
        rsC.Close()
    End Function

    ''' <summary>
    ''' True when strItem equals an item of the comma list exactly and case-sensitively. An empty
    ''' item is always False, so an empty fee type never matches.
    ''' </summary>
    Private Function IsInSepList(ByVal strList As String, ByVal strItem As String) As Boolean
        Dim k As Integer
        If Len(strItem) < 1 Then Return False
        For k = 1 To G_objService.SB_SeperateGetCount(strList, ",")
            If G_objService.SB_SeperateGetItem(strList, k, ",") = strItem Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Counts stock days inclusively and subtracts the object's free days, with a floor of 0. Dates
    ''' within 10 days of the base date in the code count as unset and give 0 days. Example: in on
    ''' day 1 and out on day 10 is 10 days, and with 7 free days it gives 3.
    ''' </summary>
    Private Function GetStockDays(ByVal strObjNo As String) As Integer
        Dim bValid As Boolean

        bValid = True

        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtStockInDate) < 10 Then
            bValid = False
        End If
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtStockOutDate) < 10 Then
            bValid = False
        End If

        If bValid Then
            GetStockDays = DateDiff(DateInterval.Day, dtStockInDate, dtStockOutDate) + 1
        Else
            GetStockDays = 0
        End If
        '
        GetStockDays = GetStockDays - GetFreeStkDays(strObjNo)
        If GetStockDays < 0 Then GetStockDays = 0
    End Function

    ''' <summary>
    ''' Returns 0 for an empty object number or an unknown object.
    ''' </summary>
    Private Function GetFreeStkDays(ByVal strObjNo As String) As Integer
        Dim rsC As ADODB.Recordset

        GetFreeStkDays = 0
        If strObjNo <> "" Then
            rsC = G_objService.DB_ExecSelectSQL("Select FreeStockDays From MTObject Where ObjectNo='" & Replace(strObjNo, "'", "''") & "'")
            If Not rsC.EOF Then
                GetFreeStkDays = G_objService.SB_MyVal(rsC.Fields("FreeStockDays").Value)
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds the fee group of the first TsAutoFee row whose price belongs to the given object
    ''' number, with optional port conditions and extra SQL. Each port is filtered when its value is
    ''' non-empty or its flag is True. Example: an empty loading port with the flag True requires
    ''' TsAutoFee.LoadingPortNo to be empty, while the flag False ignores the column. Returns ""
    ''' when nothing matches.
    ''' </summary>
    Private Function GetFeeGroupFromAutoFee(ByVal CustomerNo As String, ByVal LoadingPortNo As String, ByVal bLoadingPortNo As Boolean, ByVal DischargePortNo As String, ByVal bMustDischarge As Boolean, ByVal DeliveryPortNo As String, ByVal bMustDelivery As Boolean, ByVal FeeWeight As String, ByVal strAttach As String) As String
        Dim rsTest As ADODB.Recordset
        Dim strSP As String
        Dim strSQL As String

        strSP = " And PriceMain.CarrierNo='" & Replace(CustomerNo, "'", "''") & "'"
        If Len(LoadingPortNo) > 0 Or bLoadingPortNo = True Then
            strSP = strSP & " And TsAutoFee.LoadingPortNo='" & Replace(LoadingPortNo, "'", "''") & "'"
        End If
        If Len(DischargePortNo) > 0 Or bMustDischarge = True Then
            strSP = strSP & " And TsAutoFee.DischargePortNo='" & Replace(DischargePortNo, "'", "''") & "'"
        End If
        If Len(DeliveryPortNo) > 0 Or bMustDelivery = True Then
            strSP = strSP & " And TsAutoFee.DeliveryPortNo='" & Replace(DeliveryPortNo, "'", "''") & "'"
        End If
        strSQL = G_objService.SB_AddSQLString("Select TsAutoFee.* from TsAutoFee,PriceMain Where TsAutoFee.PriceID=PriceMain.PriceID", strSP & strAttach)
        rsTest = G_objService.DB_ExecSelectSQL(strSQL)
        GetFeeGroupFromAutoFee = ""
        If Not rsTest.EOF Then
            ' No ORDER BY is added, so when several rows match, the row order of the database
            ' decides which group is returned.
            GetFeeGroupFromAutoFee = G_objService.SB_MyTrim(rsTest.Fields("FeeGroupNo").Value)
        End If
    End Function

    ''' <summary>
    ''' Starts the pay type at -1 for loaders that run without LoadAndCvtContant setting it.
    ''' </summary>
    Public Sub New()
        lPayType = -1 '20100407 AGENTFEE.DEFAULT
    End Sub
    ''' <summary>
    ''' Fills PerType from UnitType and Unit. For units above 1, UnitType 1000 gets 1 and UnitTypes
    ''' 20 to 99 get 3, and other items are left as they are. For units of 1 or less, only a PerType
    ''' of 0 is changed: 1 by default, 3 for container types, 1 for 1000 and 0 for FeeWeight.
    ''' </summary>
    Private Sub SetDefPerType(ByVal lFromType As Integer, ByRef oFeeItems As FunFeeItems)
        Dim lFeeItem As Integer
        Dim lUnitType As SvcUnitTypeConstants

        For lFeeItem = 0 To oFeeItems.Count - 1
            ' Example: a container item with Unit 2 and UnitType 21 gets PerType 3. A FeeWeight
            ' item with Unit 0.5 and PerType 0 ends at 0.
            If oFeeItems.Item(lFeeItem).Unit > 1 Then
                If oFeeItems.Item(lFeeItem).UnitType = 1000 Then
                    oFeeItems.Item(lFeeItem).PerType = 1
                End If
                If (oFeeItems.Item(lFeeItem).UnitType >= 20) And (oFeeItems.Item(lFeeItem).UnitType < 100) Then
                    oFeeItems.Item(lFeeItem).PerType = 3
                End If
            Else
                If oFeeItems.Item(lFeeItem).PerType = 0 Then
                    oFeeItems.Item(lFeeItem).PerType = 1
                    lUnitType = oFeeItems.Item(lFeeItem).UnitType
                    If CInt(lUnitType) >= 20 Then
                        oFeeItems.Item(lFeeItem).PerType = 3
                    End If
                    If oFeeItems.Item(lFeeItem).UnitType = 1000 Then
                        oFeeItems.Item(lFeeItem).PerType = 1
                    End If
                    If oFeeItems.Item(lFeeItem).UnitType = SvcUnitTypeConstants.FeeWeight Then
                        oFeeItems.Item(lFeeItem).PerType = 0
                    End If
                End If

            End If
        Next
    End Sub

    ''' <summary>
    ''' True only for FCL, which switches LoadFromATFCustomer to container-based filtering, counting
    ''' and dedup.
    ''' </summary>
    Private Function IsByContainer(ByVal lWPType As Integer) As Boolean
        If lWPType = SvcWholePart.FCL Then
            IsByContainer = True
        Else
            IsByContainer = False
        End If
    End Function
#Region "20110312"
    Private Function Rule_MakeFee(ByVal oFee As FunFeeItem, ByVal strRule As String) As Boolean

        Try
            Dim nIndex As Integer
            Dim strParaTrace As String

            '
            ' 把\r\n 换成 \n 否则引擎会出错
            '
            strRule = strRule.Replace(Chr(13) & Chr(10), Chr(10))

            '
            ' 设置参数
            '
            Dim oToken As EvaluationEngine.Parser.Token
            oToken = New EvaluationEngine.Parser.Token(strRule)
            If oToken.AnyErrors = True Then
                G_objService.Sys_WriteDebug("Rule_MakeFee_Error", oToken.LastErrorMessage)
            End If
            ' A parameter is set only if the rule itself declares that variable. Undeclared names
            ' are skipped without error.
            Call Rule_SetParameter(oToken, "@WT", cWeight.ToString)
            Call Rule_SetParameter(oToken, "@VOL", cVolumn.ToString)
            Call Rule_SetParameter(oToken, "@QTY", lQuantity.ToString)
            Call Rule_SetParameter(oToken, "@FEEWT", cFeeWeight.ToString)
            Call Rule_SetParameter(oToken, "@AirSeaType", CStr(lAirSeaType))
            Call Rule_SetParameter(oToken, "@ImExType", CStr(lImExType))
            Call Rule_SetParameter(oToken, "@WholePartType", CStr(lWholePartType))
            Call Rule_SetParameter(oToken, "@CustomerNo", strCustomerNo)
            Call Rule_SetParameter(oToken, "@AgentNo", strAgentNo)
            Call Rule_SetParameter(oToken, "@CarrierNo", strCarrierNo)
            Call Rule_SetParameter(oToken, "@OrderAgentNo", strOrderAgentNo)
            Call Rule_SetParameter(oToken, "@CustomAgentNo", strCustomAgentNo)
            Call Rule_SetParameter(oToken, "@StockCompanyNo", strStockCompanyNo)
            Call Rule_SetParameter(oToken, "@TruckCompanyNo", strTruckCompanyNo)
            Call Rule_SetParameter(oToken, "@ConsigneeNo", strConsigneeNo)
            Call Rule_SetParameter(oToken, "@SubCustomerNo", strSubCustomerNo)
            Call Rule_SetParameter(oToken, "@DischargeAgentNo", strDischargeAgentNo)
            Call Rule_SetParameter(oToken, "@NominateAgentNo", strNominateAgentNo)
            Call Rule_SetParameter(oToken, "@LoadingPortNo", strLoadingPortNo)
            Call Rule_SetParameter(oToken, "@DischargePortNo", strDischargePortNo)
            Call Rule_SetParameter(oToken, "@DeliveryPortNo", strDeliveryPortNo)
            Call Rule_SetParameter(oToken, "@LinerNo", strLinerNo)
            Call Rule_SetParameter(oToken, "@PayType", CStr(lPayType))
            '
            Call Rule_SetParameter(oToken, "@TruckLoadNo", strTruckLoadNo)
            Call Rule_SetParameter(oToken, "@TruckDestNo", strTruckDestNo)
            Call Rule_SetParameter(oToken, "@StockInDate", CStr(dtStockInDate))
            Call Rule_SetParameter(oToken, "@StockOutDate", CStr(dtStockOutDate))
            Call Rule_SetParameter(oToken, "@TEUCount", CStr(lTEUCount))
            ' The session values come from LG_GetParaStr with the index shown for each.
            Call Rule_SetParameter(oToken, "@CurrUser", G_objService.LG_GetParaStr(101))
            Call Rule_SetParameter(oToken, "@CurrDep", G_objService.LG_GetParaStr(100))
            Call Rule_SetParameter(oToken, "@CurrUserCompany", G_objService.LG_GetParaStr(104))
            Call Rule_SetParameter(oToken, "@CurrWH", G_objService.LG_GetParaStr(110))
            Call Rule_SetParameter(oToken, "@CurrSection", G_objService.LG_GetParaStr(111))

            Call Rule_SetParameter(oToken, "@FreeStockDays", CStr(lFreeStockDays))
            Dim oEE As EvaluationEngine.Evaluate.Evaluator = New EvaluationEngine.Evaluate.Evaluator(oToken)

            Dim strRet As String = ""
            Dim strTrace As String = ""
            ' If evaluation returns False, no item field changes, but the debug dump below still
            ' runs.
            If oEE.Evaluate(strRet, strTrace) Then
                '
                Dim strParaValue As String = ""

                ' The reads run in a fixed order, so later ones win. Example: a rule returning
                ' @Ret_UnitPrice 20 and @Ret_Unit 3 gives an amount of 60, and if it also returns
                ' @Ret_FeeAmount 55 the amount ends at 55.
                Dim bFound As Boolean = Rule_GetParameter(oToken, "@Ret_UnitPrice", strParaValue)
                If bFound = True Then
                    oFee.UnitPrice = G_objService.SB_MyVal(strParaValue)
                    oFee.FeeAmount = oFee.UnitPrice * oFee.Unit '20110314
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_Unit", strParaValue)
                If bFound = True Then
                    oFee.Unit = G_objService.SB_MyVal(strParaValue)
                    oFee.FeeAmount = oFee.UnitPrice * oFee.Unit '20110314
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_FeeAmount", strParaValue)
                If bFound = True Then
                    oFee.FeeAmount = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_FeeObjectNo", strParaValue)
                If bFound = True Then
                    oFee.FeeObjectNo = strParaValue
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_FeeTypeNo", strParaValue)
                If bFound = True Then
                    oFee.FeeTypeNo = G_objService.SB_MyTrim(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_TaxAmount", strParaValue)
                If bFound = True Then
                    oFee.TaxAmount = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_UnitPriceCC", strParaValue)
                If bFound = True Then
                    oFee.UnitPriceCC = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_AccountType", strParaValue)
                If bFound = True Then
                    oFee.AccountType = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_ClassNo", strParaValue)
                If bFound = True Then
                    oFee.ClassNo = G_objService.SB_MyTrim(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_CreditDebitType", strParaValue)
                If bFound = True Then
                    oFee.CreditDebitType = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_CurrencyType", strParaValue)
                If bFound = True Then
                    oFee.CurrencyType = G_objService.SB_MyVal(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_FeeNote", strParaValue)
                If bFound = True Then
                    oFee.FeeNote = G_objService.SB_MyTrim(strParaValue)
                End If
                bFound = Rule_GetParameter(oToken, "@Ret_PerType", strParaValue)
                If bFound = True Then
                    oFee.PerType = G_objService.SB_MyVal(strParaValue)
                End If

            End If

            '
            ' 显示设置的参数
            '
            Dim strDebug As String
            strDebug = ""
            ' Writes every rule variable and its final value to the debug log after evaluation.
            For nIndex = 0 To oToken.Variables.Count - 1
                strDebug = strDebug & oToken.Variables.Item(nIndex).VariableName & "==" & oToken.Variables.Item(nIndex).VariableValue & vbCrLf
            Next
            G_objService.Sys_WriteDebug("Rule_MakeFee_Debug", strDebug)

        Catch ex As Exception
            G_objService.Sys_WriteDebug("Rule_MakeFee_Exception", ex.Message)
        End Try


    End Function
    ''' <summary>
    ''' Copies the value into the rule variable whose name matches, ignoring case and outer spaces.
    ''' Returns False when the rule has no such variable.
    ''' </summary>
    Private Function Rule_SetParameter(ByVal oToken As EvaluationEngine.Parser.Token, ByVal strParaName As String, ByVal strParaValue As String) As Boolean
        Dim lLopp As Integer

        strParaName = strParaName.Trim.ToLower

        For lLopp = 0 To oToken.Variables.Count - 1
            If oToken.Variables.Item(lLopp).VariableName.ToLower = strParaName Then
                oToken.Variables.Item(lLopp).VariableValue = strParaValue
                Rule_SetParameter = True
                Exit Function
            End If
        Next

        Rule_SetParameter = False ' 没有找到参数.
    End Function
    ''' <summary>
    ''' Reads the named rule variable, ignoring case and outer spaces. strParaValue is "" and the
    ''' result False when the rule has no such variable.
    ''' </summary>
    Private Function Rule_GetParameter(ByVal oToken As EvaluationEngine.Parser.Token, ByVal strParaName As String, ByRef strParaValue As String) As Boolean
        Dim lLopp As Integer

        strParaValue = ""
        strParaName = strParaName.Trim.ToLower
        For lLopp = 0 To oToken.Variables.Count - 1
            If oToken.Variables.Item(lLopp).VariableName.ToLower = strParaName Then
                strParaValue = oToken.Variables.Item(lLopp).VariableValue
                Rule_GetParameter = True
                Exit Function
            End If
        Next

        Rule_GetParameter = False ' 没有找到参数.
    End Function
#End Region
#Region "SubClass"
    ''' <summary>
    ''' Record of one house bill's values within a container bill. LoadFromATFAgent declares an
    ''' array of it.
    ''' </summary>
    Public Structure tpConHBL
        Dim ConBillID As Integer
        Dim HBillID As Integer
        Dim ConTypeNo As String
        Dim ConConst As Integer
        Dim AgentNo As String
        Dim TotalWT As Decimal
        Dim FixFlag As Integer
        Dim TranshipFlag As Integer
        Dim DelFlag As Integer
    End Structure
#End Region
End Class
