' Builds lists of fee lines (FunFeeItems) for order bills, house bills, truck bills, customer
' price sheets and warehouse records, and writes the chosen lines to the matching fee tables. Most
' loaders clear the shared list oFees and call LoadAndCvtContant to read the shipment facts into
' the public fields and the position-aligned container lists. They then use GetFeeGroupFromAutoFee
' to pick fee groups from TsAutoFee, load the group lines, merge duplicates, set container counts,
' and call CheckFeeItems to fill objects, units and amounts. AddToDest writes the lines marked
' Selected, checks each with CheckFeeItemValid, and appends the outcome to ErrorMessage.
' SetService must succeed first. The shipment fields persist between calls, so one loader can see
' values left by an earlier one.
Option Strict Off
Option Explicit On
Imports ADODB
''' <summary>
''' One instance holds one working fee list and one set of shipment facts. Loaders called one after
''' another on the same instance share and overwrite that state.
''' </summary>
Public Class FunMakeFee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Every other member uses G_objService, so this must succeed first. When the service is not
    ''' connected, the previously set service stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A service without a live connection is refused and never stored, so later DB_ and SB_
        ' calls keep running against the service set before.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Messages accumulate across calls; this class never resets them.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Callers read this after AddToDest to learn which lines were written and which were rejected,
    ''' and for which missing fields.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The one working list. Each loader fills it, PriceFeeItems exposes it, and AddToDest writes
    ''' from it. AddToDest writes only lines whose Selected is True, and several loaders reset
    ''' Selected to False, so lines must be marked between loading and writing.
    ''' </summary>
    Private oFees As New FunFeeItems

    ''' <summary>
    ''' The shipment facts below are filled by LoadAndCvtContant. The fee loaders read them, GetUnit
    ''' reads them, and they become the script inputs of Rule_MakeFee. Because they are public, a
    ''' caller can also set them, but the next LoadAndCvtContant call overwrites those it touches.
    ''' </summary>
    Public lAirSeaType As CalvoBex.SysConst.SvcAirSeaTypeConstants
    Public lImExType As CalvoBex.SysConst.SvcImExTypeConstants
    ''' <summary>
    ''' Compared with 1100 by IsByContainer to choose between container pricing and per-weight
    ''' pricing in LoadFromATFCustomer.
    ''' </summary>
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
    ''' <summary>
    ''' Set only from the house bill's HMstPayModeType. It is passed to LoadFrmFeeGrp and checked
    ''' against avReBill and 4 in LoadFromATFCustomer.
    ''' </summary>
    Public lPayType As Integer
    Public strTruckLoadNo As String
    Public strTruckDestNo As String
    ''' <summary>
    ''' SEA and LEA counts come only from house bills. They add customer lines in
    ''' LoadFromATFCustomer, and when both are 0 they trigger the system value 11011 removal there.
    ''' </summary>
    Public lLEACount As Integer
    Public lSEACount As Integer
    ''' <summary>
    ''' The certify, tranship and fix flags are set only by the house-bill branch of
    ''' LoadAndCvtContant, and ClearObjectData never resets them.
    ''' </summary>
    Public lCertifyFlag As Integer
    Public lTranshipFlag As Integer
    Public lFixFlag As Integer
    ''' <summary>
    ''' Stock in and out dates feed GetStockDays for day-count units and go to the rule inputs.
    ''' </summary>
    Public dtStockInDate As Date
    Public dtStockOutDate As Date
    Public lFreeStockDays As Integer
    Public lQuantity As Integer
    Public cWeight As Decimal
    Public cVolumn As Decimal
    ''' <summary>
    ''' Fee weight picks the air rate band in LoadFrtFeeDirAir and is the unit value for svFeeWeight
    ''' and svFeeWTThousand lines.
    ''' </summary>
    Public cFeeWeight As Decimal
    ''' <summary>
    ''' No branch of LoadAndCvtContant sets these two counts, so GetUnit returns whatever a caller
    ''' assigned, or 0.
    ''' </summary>
    Public cNewWtCount As Decimal
    Public cConQtyCount As Decimal
    Public cWMSPalletCount As Decimal
    Public cWMSPkgQty As Decimal
    ''' <summary>
    ''' lTEUCount is the order's stored ContainerCount. lFEUCount is recounted as the number of
    ''' container rows read, not the number of containers.
    ''' </summary>
    Public lTEUCount As Integer
    Public lFEUCount As Integer
    ''' <summary>
    ''' Four comma lists aligned by position, one entry per container group: type number, container
    ''' count, UnitType number (in strAllConCost) and StatusCon. Entry i of each list describes the
    ''' same group, so they must be built and trimmed together.
    ''' </summary>
    Private strAllConTypeNo As String = ""
    Private strAllConCount As String = ""
    Private strAllConCost As String = ""
    Private strAllConStatus As String = ""

    ''' <summary>
    ''' Gives callers the same list the loaders fill, so they can inspect lines and mark them
    ''' Selected before AddToDest.
    ''' </summary>
    Public ReadOnly Property PriceFeeItems() As FunFeeItems
        Get
            PriceFeeItems = oFees
        End Get
    End Property
    '目的表对应的外联主表ID(Out1ID-----一般用于Hbill中,Out5ID----存放算出的客户运费的FeeDirMainID)
    Private lOut1ID As Integer = -1
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then lOut1ID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each Out ID starts at -1 and is passed unchanged to AddToOrderFee for order-bill and
    ''' house-bill targets. The other targets do not use them.
    ''' </summary>
    Private lOut2ID As Integer = -1
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then lOut2ID = Value
        End Set
    End Property
    Private lOut3ID As Integer = -1
    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then lOut3ID = Value
        End Set
    End Property
    Private lOut4ID As Integer = -1
    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then lOut4ID = Value
        End Set
    End Property
    Private lOut5ID As Integer = -1
    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then lOut5ID = Value
        End Set
    End Property

    ''' <summary>
    ''' The shipment facts, including the container lists, are loaded before the price, because
    ''' fitting the rates reads them. Returns True even when the price is not found.
    ''' </summary>
    Public Function MakeFromPriceFee(ByVal lPriceID As Integer, ByVal lPriceDisID As Integer, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean
        oFees.RemoveAll()
        ' bOther True makes LoadAndCvtContant rebuild the container lists. LoadFrtFeeDirSea and
        ' LoadFrtFeeDisSea later match price rows against those lists.
        LoadAndCvtContant(lTabType, lBillKey, True)
        LoadFromPrice(lTabType, lPriceID, lPriceDisID)
        ' The list was cleared before LoadAndCvtContant, so its internal CheckFeeItems call had
        ' nothing to work on. This call is the one that fills objects, units and amounts on the
        ' price lines.
        CheckFeeItems()
        MakeFromPriceFee = True
    End Function
    ''' <summary>
    ''' Iterates by RecordCount, so the recordset must report its count. A count of -1 gives no
    ''' iterations. Each out item is loaded with lLoadType 1.
    ''' </summary>
    Public Function LoadFromWMSFeeGroup(ByVal strFeeGroupNo As String, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, Optional ByVal lLoadType As Integer = 0) As Boolean
        Dim rsData As Recordset
        Dim i As Integer
        Dim lOutiD As Integer
        Dim j As Integer
        Dim oAll As New FunFeeItems
        ' Reads the out items of out record lKey. Each item is priced on its own weight and volume
        ' through the WMSOutItem branch of LoadAndCvtContant.
        rsData = G_objService.DB_ExecSelectSQL("Select OutItemID from WMSOutItem where OutMainID=" & lKey, False)
        If rsData.EOF = False Then
            For i = 1 To rsData.RecordCount
                lOutiD = rsData.Fields("OutItemID").Value
                ' LoadFromFeeGroup clears oFees and reloads the group for this one item, so its
                ' lines must be copied into oAll before the next item overwrites them.
                LoadFromFeeGroup(strFeeGroupNo, CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType06WMSOutItem, lOutiD, 1)
                For j = 0 To oFees.Count - 1
                    oAll.Add(oFees.Item(j))
                Next
                rsData.MoveNext()
            Next
            ' The merged lines replace oFees only inside this branch. When there are no out items,
            ' oFees keeps whatever it held before the call.
            oFees.RemoveAll()
            For j = 0 To oAll.Count - 1
                oFees.Add(oAll.Item(j))
            Next
        End If
        LoadFromWMSFeeGroup = True
    End Function
    ''' <summary>
    ''' Order matters here. The group's lines are loaded first, and then LoadAndCvtContant loads the
    ''' shipment facts and ends by calling CheckFeeItems, which fills object numbers, units and
    ''' amounts on those lines. If lKey is below 1, that loader returns early and the lines are left
    ''' unfilled.
    ''' </summary>
    Public Function LoadFromFeeGroup(ByVal strFeeGroupNo As String, ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, Optional ByVal lLoadType As Integer = 0) As Boolean
        oFees.RemoveAll()
        ' The group's lines go into the freshly cleared list with LoadFrmFeeGrp's default options,
        ' before any shipment facts are read.
        LoadFrmFeeGrp(G_objService, strFeeGroupNo, oFees)
        LoadAndCvtContant(lTabType, lKey, True)
        Dim i, j As Integer
        Dim bHaveFee As Boolean
        ' Only for lLoadType > 0. Container-priced lines, meaning UnitType >= sv20_40GP, are kept
        ' only when the shipment has a container group with that unit type. Selected is borrowed
        ' as a delete mark and is reset to False afterwards, because AddToDest writes only lines
        ' that are Selected.
        If lLoadType > 0 Then
            For i = oFees.Count - 1 To 0 Step -1
                bHaveFee = False
                If oFees.Item(i).UnitType >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                    For j = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                        If Val(G_objService.SB_SeperateGetItem(strAllConCost, j, ",")) = oFees.Item(i).UnitType Then
                            bHaveFee = True
                        End If
                    Next
                    If bHaveFee = False Then
                        oFees.Item(i).Selected = True
                    End If

                End If
            Next
            ' Marked lines are removed from the end backwards, so the indexes still to be visited
            ' stay valid.
            For i = oFees.Count - 1 To 0 Step -1
                If oFees.Item(i).Selected = True Then
                    oFees.Remove(i)
                End If
            Next
            For i = oFees.Count - 1 To 0 Step -1
                oFees.Item(i).Selected = False
            Next
            ' Second pass over the shipment's container groups. Container lines reach here with
            ' Unit 1 from GetUnit, through the CheckFeeItems call in LoadAndCvtContant. Each match
            ' replaces that placeholder with the real count and recomputes the amount.
            For i = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                bHaveFee = False
                For j = 0 To oFees.Count - 1
                    If Val(G_objService.SB_SeperateGetItem(strAllConCost, i, ",")) = oFees.Item(j).UnitType Then
                        ' strAllConCost and strAllConCount are paired by position. With costs
                        ' "u1,u2" and counts "3,1", the line whose UnitType equals u2 gets Unit 1
                        ' (assigned, not added) and FeeAmount 1 × UnitPrice.
                        oFees.Item(j).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                        oFees.Item(j).FeeAmount = oFees.Item(j).Unit * oFees.Item(j).UnitPrice
                        bHaveFee = True
                    End If
                Next
            Next
        End If
        ' Rules run last, after units and container counts are set, and walk from the end of the
        ' list.
        For i = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i).FeeRule.Length > 0 Then
                ' No CheckFeeItems call follows the rules, so any unit, price or amount a rule
                ' writes is final, and the MinFee floor is not applied again.
                Rule_MakeFee(oFees.Item(i), oFees.Item(i).FeeRule)
            End If
        Next
        LoadFromFeeGroup = True
    End Function
    '第三程(出口订单)
    Public Function LoadFromATFBroker(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim custAgent(30) As String
        Dim qty(30, 3) As Decimal
        Dim i As Integer
        Dim lCnt As Integer = 0
        oFees.RemoveAll()
        Dim oFee As FunFeeItem
        Dim rsData As Recordset
        ' Reads the house bills of order lKey that have any SEA, LEA or certify count. Rows are
        ' ordered by customs agent so that each agent's rows arrive together.
        Dim strSql As String = "Select SvcHBill.HBillID,CustomAgentNo,SEACount,LEACount,CertifyFlag from SvcHBill,SvcOrderCustom"
        strSql = strSql & " Where SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID"
        strSql = strSql & " And (SvcHBill.OrderBillID=" & lKey & ") And (SEACount>0 Or LEACount>0 Or CertifyFlag>0)"
        strSql = strSql & " Order By CustomAgentNo"
        rsData = G_objService.DB_ExecSelectSQL(strSql, False)
        While rsData.EOF = False
            If lCnt > 0 Then
                ' Only the most recent group is compared, so the grouping relies on the ORDER BY
                ' keeping one agent's rows next to each other.
                If LCase(custAgent(lCnt - 1)) = LCase(G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)) Then
                    ' Column 0 holds SEA + LEA and column 1 holds CertifyFlag. Two bills for one
                    ' agent with SEA 1, LEA 2, cert 1 and SEA 0, LEA 1, cert 0 give 4 and 1.
                    qty(lCnt - 1, 0) = qty(lCnt - 1, 0) + G_objService.SB_MyVal(rsData.Fields("SEACount").Value) + G_objService.SB_MyVal(rsData.Fields("LEACount").Value)
                    qty(lCnt - 1, 1) = qty(lCnt - 1, 1) + G_objService.SB_MyVal(rsData.Fields("CertifyFlag").Value)
                Else
                    lCnt = lCnt + 1
                    custAgent(lCnt - 1) = G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)
                    qty(lCnt - 1, 0) = G_objService.SB_MyVal(rsData.Fields("SEACount").Value) + G_objService.SB_MyVal(rsData.Fields("LEACount").Value)
                    ' The slot is new and still zero, so adding here equals assigning.
                    qty(lCnt - 1, 1) = qty(lCnt - 1, 1) + G_objService.SB_MyVal(rsData.Fields("CertifyFlag").Value)
                End If
            Else
                ' The first row opens group 0. After that, lCnt is both the number of groups and
                ' one past the last group's index.
                lCnt = 1
                custAgent(lCnt - 1) = G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)
                qty(lCnt - 1, 0) = G_objService.SB_MyVal(rsData.Fields("SEACount").Value) + G_objService.SB_MyVal(rsData.Fields("LEACount").Value)
                qty(lCnt - 1, 1) = qty(lCnt - 1, 1) + G_objService.SB_MyVal(rsData.Fields("CertifyFlag").Value)
            End If
            rsData.MoveNext()
        End While
        ' Each agent gets at most two lines: one for its SEA+LEA total and one for its certify
        ' total. This loader never calls CheckFeeItems, so the lines keep the object taken from
        ' the agent number and have no computed amount.
        For i = 0 To lCnt - 1

            ' Payable CNY credit line priced from system values: fee type 11008 at unit price
            ' 11007. The certify line below uses fee type 11015 at 11017. No amount is set here.
            If qty(i, 0) > 0 Then
                oFee = New FunFeeItem
                oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountPayable
                oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
                oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avCredit
                oFee.FeeTypeNo = G_objService.DB_GetSystemValue(11008)
                oFee.FeeObjectNo = custAgent(i)
                oFee.Unit = qty(i, 0)
                oFee.UnitPrice = Val(G_objService.DB_GetSystemValue(11007))
                oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO5_CustomAgent
                oFees.Add(oFee)
            End If

            ' qty(i, 1) is the sum of the certify flags over the agent's bills, so three certified
            ' bills give a unit of 3.
            If qty(i, 1) > 0 Then
                oFee = New FunFeeItem
                oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountPayable
                oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
                oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avCredit
                oFee.FeeTypeNo = G_objService.DB_GetSystemValue(11015)
                oFee.FeeObjectNo = custAgent(i)
                oFee.Unit = qty(i, 1)
                oFee.UnitPrice = Val(G_objService.DB_GetSystemValue(11017))
                oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO5_CustomAgent
                oFees.Add(oFee)
            End If
        Next
        LoadFromATFBroker = True
    End Function
    '第三程(出口订单)
    Public Function LoadFromATFAgent(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim tConHBL(1000) As tpConHBL
        Dim i As Integer
        Dim oFee As FunFeeItem
        Dim oBlFees As FunFeeItems
        Dim rsData As Recordset
        Dim strSql As String
        Dim strAgentNo As String = ""
        Dim bLoad As Boolean
        Dim lFixCount, lTransCount As Integer
        Dim strAutoFee, strFeeGrp As String
        Dim lConID, lConHID As Integer
        Dim j, lTransMode As Integer
        oFees.RemoveAll()
        ' Reads the order's agent and transport mode. With no order row, lTransMode stays 0 and
        ' strAgentNo stays empty, and the next test skips all pricing.
        strSql = "Select AgentNo,TransModeType From SvcOrderBill where SvcOrderBill.OrderBillID=" & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSql, False)
        If rsData.EOF = False Then
            lTransMode = G_objService.SB_MyVal(rsData.Fields("TransModeType").Value)
            strAgentNo = G_objService.SB_MyTrim(rsData.Fields("AgentNo").Value)
        End If
        oBlFees = New FunFeeItems
        oFee = Nothing
        ' Only transport mode 0 with a named agent is priced. Otherwise the function returns True
        ' with an empty list.
        If lTransMode = 0 And Len(strAgentNo) > 0 Then
            ' Finds the auto-fee rows of price type 12 priced for this agent. Only the first row
            ' supplies the fee group and the tranship and nominate allowances.
            strSql = "Select * from TsAutoFee,PriceMain Where PriceMain.PriceID=TsAutoFee.PriceID And PriceType=12 And (PriceMain.CarrierNo='" & Replace(strAgentNo, "'", "''") & "')"
            rsData = G_objService.DB_ExecSelectSQL(strSql, False)
            strFeeGrp = ""
            If rsData.EOF = False Then
                strFeeGrp = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value)
                lTransCount = G_objService.SB_MyVal(rsData.Fields("TranshipCount").Value)
                lFixCount = G_objService.SB_MyVal(rsData.Fields("NominateCount").Value)
            End If
            If Len(strFeeGrp) > 0 Then
                ' The group lines go into oBlFees, which is a tier table used only to price the
                ' lines built below. They never enter oFees themselves.
                LoadFrmFeeGrp(G_objService, strFeeGrp, oBlFees, 0, "", lPayType)
            End If
            If oBlFees.Count > 0 Then
                ' One row per house bill inside each container of order lKey, with the container
                ' and bill quantities, the flags and the container's UnitType. Ordering by
                ' ConBillID keeps the rows of one container together, so one line per container
                ' can be built.
                strSql = "Select SvcConDetail.ConQty,SvcConDetail.ConWt,SvcConDetail.ConVol,FixFlag,TranshipFlag,QuantityCount,WeightCount,VolumnCount,FeeWeightCount,UnitType,SvcConBill.ConBillID,SvcHBill.HBillID from SvcOrderQuantity,SvcHBill,SvcOrderCustomer,SvcConBill,SvcConDetail,MTContainerType"
                strSql = strSql & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
                strSql = strSql & " And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSql = strSql & " And SvcHBill.HBillID=SvcConDetail.HBillID"
                strSql = strSql & " And SvcConBill.ConBillID=SvcConDetail.ConBillID"
                strSql = strSql & " And SvcConBill.ContainerTypeNo=MTContainerType.ContainerTypeNo"
                strSql = strSql & " And (SvcConBill.OrderBillID=" & lKey & ")"
                strSql = strSql & " Order By SvcConBill.ConBillID"
                ' -5 never equals a real ConBillID, so the first loaded row always opens a new
                ' line.
                lConID = -5
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                While rsData.EOF = False
                    bLoad = True
                    ' Fixed (nominated) and tranship house bills count only when the auto-fee row
                    ' allows them, through NominateCount and TranshipCount.
                    If (G_objService.SB_MyVal(rsData.Fields("FixFlag").Value) > 0 And lFixCount <= 0) Then bLoad = False
                    If (G_objService.SB_MyVal(rsData.Fields("TranshipFlag").Value) > 0 And lTransCount <= 0) Then bLoad = False
                    If bLoad = True Then
                        If lConID <> G_objService.SB_MyVal(rsData.Fields("ConBillID").Value) Then
                            lConID = G_objService.SB_MyVal(rsData.Fields("ConBillID").Value)
                            ' The new line is priced by fee weight and tagged with the container's
                            ' UnitType in UnitType1, which the tier match below keys on.
                            oFee = New FunFeeItem
                            oFee.FeeObjectNo = strAgentNo
                            oFee.Unit = 0
                            oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avOtherReceivable
                            oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avUSD
                            oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avDebit
                            oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO1_Agent
                            oFee.FeeNote = "NO Found"
                            oFee.UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.svFeeWeight
                            oFee.UnitType1 = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
                            oFees.Add(oFee)
                        End If
                        ' When the whole house-bill quantity is in this container, its
                        ' FeeWeightCount is used. Otherwise the larger of ConWt/1000 and ConVol is
                        ' used: ConWt 3500 with ConVol 2.8 adds 3.5.
                        If G_objService.SB_MyVal(rsData.Fields("ConQty").Value) = G_objService.SB_MyVal(rsData.Fields("QuantityCount").Value) Then
                            oFee.Unit = oFee.Unit + G_objService.SB_MyVal(rsData.Fields("FeeWeightCount").Value)
                        Else
                            If G_objService.SB_MyVal(rsData.Fields("ConWt").Value) / 1000 > G_objService.SB_MyVal(rsData.Fields("ConVol").Value) Then
                                oFee.Unit = oFee.Unit + (G_objService.SB_MyVal(rsData.Fields("ConWt").Value) / 1000)
                            Else
                                oFee.Unit = oFee.Unit + G_objService.SB_MyVal(rsData.Fields("ConVol").Value)
                            End If
                        End If
                    End If
                    rsData.MoveNext()
                End While
                For i = 0 To oFees.Count - 1
                    For j = 0 To oBlFees.Count - 1
                        ' Group lines act as tiers keyed on UnitType1, with MinFee used as a
                        ' threshold on Unit. Every qualifying tier overwrites the previous one, so
                        ' the last qualifying group line wins. A line that no tier fits keeps the
                        ' note "NO Found" and no price.
                        If oFees.Item(i).UnitType1 = oBlFees.Item(j).UnitType1 And oFees.Item(i).Unit >= oBlFees.Item(j).MinFee Then
                            oFees.Item(i).UnitPrice = oBlFees.Item(j).UnitPrice
                            oFees.Item(i).FeeNote = ""
                            oFees.Item(i).FeeTypeNo = oBlFees.Item(j).FeeTypeNo
                            oFees.Item(i).AccountType = oBlFees.Item(j).AccountType
                            oFees.Item(i).CreditDebitType = oBlFees.Item(j).CreditDebitType
                            oFees.Item(i).CurrencyType = oBlFees.Item(j).CurrencyType
                        End If
                    Next
                Next
            End If
        End If
        ' Returns True even when the order, the auto-fee row or the group is missing. oFees is
        ' then empty, or holds lines still noted "NO Found".
        LoadFromATFAgent = True
        Exit Function
    End Function
    '第二程(出口订单)
    Public Function LoadFromATFFixAgent(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        LoadFromATFFixAgent = True
    End Function
    '第一程(出口订单)
    Public Function LoadFromATFCFS(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim cfsFoot(9) As String
        Dim qty(9) As Decimal
        Dim i As Integer
        Dim c As Integer = 0
        Dim rsData As Recordset

        ' Reads one row per house bill of order lKey, with its warehouse company, weight and
        ' volume, ordered by company so each company's bills are adjacent.
        Dim strSql As String = "Select StockCompanyNo,WeightCount,VolumnCount from SvcOrderQuantity,SvcHBill,SvcOrderStock"
        strSql = strSql & " Where SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID"
        strSql = strSql & " And SvcHBill.OrderStockID=SvcOrderStock.OrderStockID"
        strSql = strSql & " And (SvcHBill.OrderBillID=" & lKey & ")"
        strSql = strSql & " Order By StockCompanyNo"
        rsData = G_objService.DB_ExecSelectSQL(strSql, False)
        While rsData.EOF = False
            If c > 0 Then
                If LCase(cfsFoot(c - 1)) = LCase(G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)) Then
                    ' Each further bill of the same company adds its own chargeable figure. Bills
                    ' of 1200/0.8 and 500/0.8 give 1.2 + 0.8 = 2.0 for that company.
                    qty(c - 1) += GetCFSFeeWT(G_objService.SB_MyVal(rsData.Fields("WeightCount").Value), G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value))
                Else
                    c += 1
                    cfsFoot(c - 1) = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
                    qty(c - 1) = GetCFSFeeWT(G_objService.SB_MyVal(rsData.Fields("WeightCount").Value), G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value))
                End If
            Else
                c = 1
                cfsFoot(c - 1) = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
                qty(c - 1) = GetCFSFeeWT(G_objService.SB_MyVal(rsData.Fields("WeightCount").Value), G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value))
            End If
            rsData.MoveNext()
        End While
        ' Cleared only after the grouping, because the grouping reads nothing from oFees.
        oFees.RemoveAll()
        Dim i1, j1 As Integer
        Dim strFeeGrp As String
        For i = 0 To c - 1
            ' Only the company number is matched. Empty ports with False flags add no port
            ' condition, so the first auto-fee row priced for the company gives the group.
            strFeeGrp = GetFeeGroupFromAutoFee(cfsFoot(i), "", False, "", False, "", False, 0, "")
            If Len(strFeeGrp) > 0 Then
                i1 = oFees.Count
                ' Only group lines with UnitType below 20 are loaded. The lines appended by this
                ' call are the last Count - i1 items. With i1 = 3 and Count now 5, items 4 and 3
                ' get this company and quantity.
                LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, " And TsInputFee.UnitType<20")
                For j1 = 0 To oFees.Count - i1 - 1
                    oFees.Item(oFees.Count - 1 - j1).FeeObjectNo = cfsFoot(i)
                    oFees.Item(oFees.Count - 1 - j1).Unit = qty(i)
                Next
            Else
                ' A company without an auto-fee group still gets a placeholder line noted "NO
                ' Found", with no price.
                Dim oFee As FunFeeItem
                oFee = New FunFeeItem
                oFee.FeeObjectNo = cfsFoot(i)
                oFee.Unit = qty(i)
                oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountPayable
                oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
                oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avCredit
                oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO6_StockCompany
                oFee.FeeNote = "NO Found"
                oFee.UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.svFeeWeight
                oFees.Add(oFee)
            End If
        Next
        ' No CheckFeeItems call is made here, so each line's Unit is the company's summed figure
        ' and FeeAmount stays as LoadFrmFeeGrp set it.
        LoadFromATFCFS = True
    End Function
    ''' <summary>
    ''' The larger of weight/1000 and volume wins, and a tie goes to volume. 1200 with 0.8 gives
    ''' 1.2; 500 with 0.8 gives 0.8.
    ''' </summary>
    Private Function GetCFSFeeWT(ByVal cWT As Decimal, ByVal cVOL As Decimal) As Decimal
        If (cWT / 1000) > cVOL Then
            GetCFSFeeWT = (cWT / 1000)
        Else
            GetCFSFeeWT = cVOL
        End If
    End Function
    '第一程(进口订单)
    Public Function LoadFromATFCarrier(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim i, j, s, lNFFee As Integer
        Dim bFind As Boolean
        oFees.RemoveAll()
        ' Loads the facts and container groups. With no container groups, the function exits with
        ' an empty list and returns False.
        LoadAndCvtContant(lTabType, lKey, True)
        If Len(strAllConCost) < 1 Then Exit Function
        ' Routed group lookup, most specific first: loading, discharge and delivery ports; then
        ' loading and delivery; then delivery only. Only the first group found is loaded.
        Dim strFeeGrp As String = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, "")
        If Len(strFeeGrp) < 1 Then
            strFeeGrp = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            If Len(strFeeGrp) < 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strCarrierNo, "", False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            End If
        End If
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType)
        ' These two groups are loaded in addition to the routed one. A True flag with an empty
        ' value requires that column to be empty, so this one needs a matching loading port with
        ' empty discharge and delivery, and the next needs all three ports empty.
        strFeeGrp = GetFeeGroupFromAutoFee(strCarrierNo, strLoadingPortNo, True, "", True, "", True, cFeeWeight, "")
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType)
        strFeeGrp = GetFeeGroupFromAutoFee(strCarrierNo, "", True, "", True, "", True, cFeeWeight, "")
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType)
        If Len(strLinerNo) > 0 Then
            Dim rsData As Recordset
            ' The liner number is matched against MTFeeGroup.StandarCode, and only the first such
            ' group is used.
            rsData = G_objService.DB_ExecSelectSQL("Select * from MTFeeGroup where StandarCode='" & Replace(strLinerNo, "'", "''") & "'", False)
            If rsData.EOF = False Then
                ' From the liner's fee group, only CreditDebitType 0 lines are taken, and they are
                ' loaded with pay type -1.
                LoadFrmFeeGrp(G_objService, G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value), oFees, 0, "", -1, " And TsInputFee.CreditDebitType=0")
            End If
        End If
        ' Later duplicates are marked and the first loaded copy is kept, so the more specific
        ' groups loaded earlier take precedence. Container lines count as duplicates only with the
        ' same UnitType.
        For i = oFees.Count - 1 To 0 Step -1
            For j = 0 To i - 1
                If oFees.Item(i).UnitType < CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo) Then
                        oFees.Item(i).Selected = True
                    End If
                Else
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo And oFees.Item(i).UnitType = oFees.Item(j).UnitType) Then
                        oFees.Item(i).Selected = True
                    End If
                End If
            Next
        Next
        For i = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i).Selected = True Then
                oFees.Remove(i)
            End If
        Next
        For i = oFees.Count - 1 To 0 Step -1
            oFees.Item(i).Selected = False
        Next
        ' Each container group adds its count to the Unit of every line with its UnitType. Two
        ' groups of the same UnitType therefore add up on one line.
        For i = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFind = False
            For j = 0 To oFees.Count - 1
                If Val(G_objService.SB_SeperateGetItem(strAllConCost, i, ",")) = oFees.Item(j).UnitType Then
                    oFees.Item(j).Unit = oFees.Item(j).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                    bFind = True
                End If
            Next
            If bFind = False Then
                ' The returned value is used as the index of the added default line. It is charged
                ' as one unit and noted with the container type.
                lNFFee = AddDefaultFrtFee(G_objService, oFees)
                oFees.Item(lNFFee).Unit = 1
                oFees.Item(lNFFee).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",") & " Not Found!"
            End If
        Next
        ' Container lines left with Unit 0 are for types this shipment does not have.
        For i = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i).Unit = 0 And oFees.Item(i).UnitType >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                oFees.Remove(i)
            End If
        Next
        ' This fills objects, non-container units and amounts. Container lines already carry their
        ' counts, so GetUnit does not touch them, and price × count becomes their amount.
        CheckFeeItems()
        LoadFromATFCarrier = True
    End Function
    '第二程(进口订单)
    Public Function LoadFromATFTruck(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal lNotFoundFeeSetIdx As Integer) As Boolean
        Dim i, j, s, lNFFee As Integer
        Dim bFind As Boolean
        oFees.RemoveAll()
        ' The caller's lTabType is ignored, and the key is always read as a truck bill. That
        ' branch is also the one that fills strTruckLoadNo, strTruckDestNo and strAllConStatus.
        lTabType = CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType07TruckBill
        LoadAndCvtContant(lTabType, lKey, True)
        If Len(strAllConCost) < 1 Then Exit Function
        ' Looks up the load place together with the destination first, then the destination alone.
        ' The first group found is the only one loaded.
        Dim strFeeGrp As String = GetFeeGroupFromAutoFee(strTruckCompanyNo, strTruckLoadNo, False, "", False, strTruckDestNo, False, cFeeWeight, "")
        If Len(strFeeGrp) < 1 Then
            strFeeGrp = GetFeeGroupFromAutoFee(strTruckCompanyNo, "", False, "", False, strTruckDestNo, False, cFeeWeight, "")
        End If
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType)
        For i = oFees.Count - 1 To 0 Step -1
            For j = 0 To i - 1
                If oFees.Item(i).UnitType < CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo) Then
                        oFees.Item(i).Selected = True
                    End If
                Else
                    ' Container lines count as duplicates only when fee type, unit type and pay
                    ' type all match, because the container matching below also keys on pay type.
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo And oFees.Item(i).UnitType = oFees.Item(j).UnitType _
                        And oFees.Item(i).FeePayType = oFees.Item(j).FeePayType) Then
                        oFees.Item(i).Selected = True
                    End If
                End If
            Next
        Next
        For i = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i).Selected = True Then
                oFees.Remove(i)
            End If
        Next
        For i = oFees.Count - 1 To 0 Step -1
            oFees.Item(i).Selected = False
        Next
        For i = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFind = False
            For j = 0 To oFees.Count - 1
                ' Each truck-bill container row matches lines on its UnitType and, through
                ' strAllConStatus at the same position, on FeePayType. A row whose status has no
                ' matching line falls to the default below.
                If Val(G_objService.SB_SeperateGetItem(strAllConCost, i, ",")) = oFees.Item(j).UnitType And Val(G_objService.SB_SeperateGetItem(strAllConStatus, i, ",")) = oFees.Item(j).FeePayType Then
                    oFees.Item(j).Unit = oFees.Item(j).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                    bFind = True
                End If
            Next
            If bFind = False Then
                ' AddDefaultFrtFeeNew may append several lines. Every line from the returned index
                ' to the end gets Unit 1 and the not-found note.
                lNFFee = AddDefaultFrtFeeNew(G_objService, oFees, lNotFoundFeeSetIdx, Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ",")))
                For j = lNFFee To oFees.Count - 1
                    oFees.Item(j).Unit = 1
                    oFees.Item(j).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",") & " Not Found!"
                Next
            End If
        Next
        For i = oFees.Count - 1 To 0 Step -1
            ' Every line is billed to the truck company, replacing the group's own object.
            oFees.Item(i).FeeObjectNo = strTruckCompanyNo
            If oFees.Item(i).Unit = 0 And oFees.Item(i).UnitType >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                oFees.Remove(i)
            End If
        Next
        CheckFeeItems()
        LoadFromATFTruck = True
    End Function
    '第一SEA、LEA费用对象为国内订舱代理、改约代理、防空
    Public Function LoadFromATFByContainer(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal lObjType As CalvoBex.SysConst.SvcTabFeeObjectConstants, ByVal strAttSQL As String, ByVal lNotFoundFeeSetIdx As Integer) As Boolean
        Dim i, j, s, lNFFee, k As Integer
        Dim bFind As Boolean
        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lKey, True)
        If Len(strAllConCost) < 1 Then Exit Function
        Dim strFeeGrp As String
        ' lObjType picks which party field, as filled by LoadAndCvtContant, becomes both the
        ' auto-fee lookup key and the billed object.
        Dim strObjectNo As String = GetObjectNo(lObjType)
        ' Five lookups, each less specific than the last: all three ports; loading and delivery;
        ' delivery only; loading port with the other two unconstrained; no ports. The first group
        ' found is the only one loaded.
        strFeeGrp = GetFeeGroupFromAutoFee(strObjectNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, "")
        If Len(strFeeGrp) < 1 Then
            strFeeGrp = GetFeeGroupFromAutoFee(strObjectNo, strLoadingPortNo, False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
            If Len(strFeeGrp) < 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strObjectNo, "", False, "", False, strDeliveryPortNo, False, cFeeWeight, "")
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strObjectNo, strLoadingPortNo, True, "", False, "", False, cFeeWeight, "")
                    If Len(strFeeGrp) < 1 Then
                        strFeeGrp = GetFeeGroupFromAutoFee(strObjectNo, "", False, "", False, "", False, cFeeWeight, "")
                    End If
                End If
            End If
        End If
        ' strAttSQL is passed through to LoadFrmFeeGrp as an extra condition on which group lines
        ' load.
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strAttSQL)
        For i = oFees.Count - 1 To 0 Step -1
            For j = 0 To i - 1
                If oFees.Item(i).UnitType < CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo) Then
                        oFees.Item(i).Selected = True
                    End If
                Else
                    If (oFees.Item(i).FeeTypeNo = oFees.Item(j).FeeTypeNo And oFees.Item(i).UnitType = oFees.Item(j).UnitType) Then
                        oFees.Item(i).Selected = True
                    End If
                End If
            Next
        Next
        For i = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i).Selected = True Then
                oFees.Remove(i)
            End If
        Next
        For i = oFees.Count - 1 To 0 Step -1
            oFees.Item(i).Selected = False
        Next
        ' Counts are added to every line of the matching UnitType. Duplicates were removed before
        ' this step, so each fee type receives a container group's count once.
        For i = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
            bFind = False
            For j = 0 To oFees.Count - 1
                If Val(G_objService.SB_SeperateGetItem(strAllConCost, i, ",")) = oFees.Item(j).UnitType Then
                    oFees.Item(j).Unit = oFees.Item(j).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                    bFind = True
                End If
            Next
            If bFind = False Then
                lNFFee = AddDefaultFrtFeeNew(G_objService, oFees, lNotFoundFeeSetIdx, Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ",")))
                For j = lNFFee To oFees.Count - 1
                    oFees.Item(j).Unit = 1
                    oFees.Item(j).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",") & " Not Found!"
                Next
            End If
        Next
        For i = oFees.Count - 1 To 0 Step -1
            ' Every remaining line is billed to the chosen party, replacing whatever object the
            ' group line carried.
            oFees.Item(i).FeeObjectNo = strObjectNo
            If oFees.Item(i).Unit = 0 And oFees.Item(i).UnitType >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                oFees.Remove(i)
            End If
        Next
        CheckFeeItems()
        LoadFromATFByContainer = True
    End Function
    '第四程(出口订单)
    Public Function LoadFromATFCustomer(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer) As Boolean
        Dim i, j, s As Integer
        Dim bFind As Boolean
        oFees.RemoveAll()
        LoadAndCvtContant(lTabType, lKey, True)
        ' Exits after the facts are loaded but before any group lookup when the record has no
        ' customer. The list stays empty and the result is False.
        If Len(strCustomerNo) < 1 Then Exit Function
        Dim strFeeGrp As String
        Dim oFee As FunFeeItem
        Dim rsData As Recordset
        Dim strObjectNo As String
        Dim strAttSQL, strAttSQL1, strSQL As String
        ' Picks auto-fee rows by NominateCount: rows with a positive count for fixed shipments,
        ' and rows with zero otherwise. The customer lookups further down use this value too.
        If lFixFlag > 0 Then
            strAttSQL = " And NominateCount>0"
        Else
            strAttSQL = " And NominateCount=0"
        End If
        ' Import and export shipments read separate auto-fee rows through TsAutoFee.ImExType.
        ' Every lookup in this function appends this filter.
        If lImExType = 1 Then
            strAttSQL1 = " And TsAutoFee.ImExType=1"
        Else
            strAttSQL1 = " And TsAutoFee.ImExType=0"
        End If
        strSQL = ""
        ' Container shipments (IsByContainer) keep per-bill and container lines; other shipments
        ' keep only non-container lines. This filter applies to every group loaded below.
        If IsByContainer(lWholePartType) Then
            strSQL = " And (UnitType=" & CalvoBex.SysConst.SvcUnitTypeConstants.svPerBill & " Or UnitType>=" & CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP & ")"
        Else
            strSQL = " And UnitType<" & CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP
        End If
        ' When this branch runs, strAttSQL becomes the TranshipCount filter. That value is also
        ' used by the customer lookups below, so a tranship-only shipment matches only customer
        ' auto-fee rows with TranshipCount > 0.
        If lTranshipFlag > 0 And lFixFlag = 0 Then
            strAttSQL = " And TranshipCount>0"
            ' Tranship-only shipments first price the agent's group, trying all three ports, then
            ' the discharge and delivery ports with an empty loading port, then delivery alone
            ' with empty loading and discharge ports.
            strFeeGrp = GetFeeGroupFromAutoFee(strAgentNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
            If Len(strFeeGrp) < 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strAgentNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strAgentNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                End If
            End If
            If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        End If
        If lFixFlag > 0 Then
            strAttSQL = " And NominateCount>0"
            ' Fixed shipments price two parties, each with its own four-step lookup: first the
            ' consignee, then the nominate agent. Each party loads at most one group.
            strFeeGrp = GetFeeGroupFromAutoFee(strConsigneeNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
            If Len(strFeeGrp) < 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                    If Len(strFeeGrp) < 1 Then
                        strFeeGrp = GetFeeGroupFromAutoFee(strConsigneeNo, "", True, strDischargePortNo, False, "", True, True, strAttSQL & strAttSQL1)
                    End If
                End If
            End If
            If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
            strFeeGrp = GetFeeGroupFromAutoFee(strNominateAgentNo, strLoadingPortNo, False, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
            If Len(strFeeGrp) < 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, strDischargePortNo, False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                    If Len(strFeeGrp) < 1 Then
                        strFeeGrp = GetFeeGroupFromAutoFee(strNominateAgentNo, "", True, strDischargePortNo, False, "", True, True, strAttSQL & strAttSQL1)
                    End If
                End If
            End If
            If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        End If
        ' The fee types listed in system value 11025 are stripped only from the agent, consignee
        ' and nominate-agent lines loaded so far. The customer groups are loaded after this step,
        ' so they can still supply those types.
        If lFixFlag > 0 Or lTranshipFlag > 0 Then
            Dim strRemoveFee, strRemoveF As String
            Dim m As Integer
            strRemoveF = G_objService.DB_GetSystemValue(11025)
            For j = 1 To G_objService.SB_SeperateGetCount(strRemoveF, ",")
                For i = oFees.Count - 1 To 0 Step -1
                    If oFees.Item(i).FeeTypeNo = G_objService.SB_SeperateGetItem(strRemoveF, j, ",") Then
                        oFees.Remove(i)
                    End If
                Next
            Next
        End If
        If lTranshipFlag = 0 Then
            If lImExType = 1 Then
                ' Import customer lookup. The loading port must match and the delivery port must
                ' match exactly. The second try differs only when strDeliveryPortNo is empty: it
                ' then drops the delivery condition instead of requiring an empty column.
                strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                End If
            Else
                ' Export customer lookup. It needs the loading port, an empty discharge column and
                ' the delivery port, then falls back to empty loading and discharge columns with
                ' the delivery port.
                strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", True, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                End If
            End If
        Else
            Dim str As String
            str = strDischargePortNo
            If lImExType = 1 Then
                strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, False, cFeeWeight, strAttSQL & strAttSQL1)
                    If Len(strFeeGrp) < 1 Then
                        strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, "", False, cFeeWeight, strAttSQL & strAttSQL1)
                    End If
                End If
            Else
                ' Tranship export lookup keyed on the discharge port, relaxing the loading port
                ' step by step. The last two tries drop the discharge port and require its column
                ' to be empty.
                strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, str, True, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                If Len(strFeeGrp) < 1 Then
                    strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", True, str, True, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                    If Len(strFeeGrp) < 1 Then
                        strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", False, str, True, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                        If Len(strFeeGrp) < 1 Then
                            strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", False, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                            If Len(strFeeGrp) < 1 Then
                                strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, strDeliveryPortNo, True, cFeeWeight, strAttSQL & strAttSQL1)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        ' These extra customer groups use only the import/export filter: loading port only,
        ' discharge port only, and no ports. Any of them can add lines on top of the routed group.
        strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, strLoadingPortNo, True, "", True, "", True, cFeeWeight, strAttSQL1)
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", True, strDischargePortNo, True, "", True, cFeeWeight, strAttSQL1)
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        strFeeGrp = GetFeeGroupFromAutoFee(strCustomerNo, "", True, "", True, "", True, cFeeWeight, strAttSQL1)
        If Len(strFeeGrp) > 0 Then LoadFrmFeeGrp(G_objService, strFeeGrp, oFees, 0, "", lPayType, strSQL)
        ' The liner group here is filtered by the unit-type condition strSQL and loaded with pay
        ' type -1. The carrier loader filters it on CreditDebitType instead.
        If Len(strLinerNo) > 0 Then
            rsData = G_objService.DB_ExecSelectSQL("Select * from MTFeeGroup where StandarCode='" & Replace(strLinerNo, "'", "''") & "'", False)
            If rsData.EOF = False Then
                LoadFrmFeeGrp(G_objService, G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value), oFees, 0, "", -1, strSQL)
            End If
        End If
        ' With no SEA and no LEA count, the fee types listed in system value 11011 are only marked
        ' Selected here. The removal loop further down deletes them together with the duplicates,
        ' so nothing between here and that loop may clear Selected.
        If lSEACount <= 0 And lLEACount <= 0 Then
            Dim strRemoveFee As String
            Dim m As Integer
            strRemoveFee = G_objService.DB_GetSystemValue(11011)
            For j = 1 To G_objService.SB_SeperateGetCount(strRemoveFee, ",")
                For i = oFees.Count - 1 To 0 Step -1
                    If oFees.Item(i).FeeTypeNo = G_objService.SB_SeperateGetItem(strRemoveFee, j, ",") Then
                        oFees.Item(i).Selected = True
                    End If
                Next
            Next
        End If
        Dim i1, j1, i2, j2 As Integer
        ' Only container shipments add container counts here. Unmatched container types get a
        ' default line charged as one unit, and container lines left at zero are dropped.
        If IsByContainer(lWholePartType) Then
            For i1 = 1 To G_objService.SB_SeperateGetCount(strAllConCost, ",")
                bFind = False
                For j1 = 0 To oFees.Count - 1
                    If Val(G_objService.SB_SeperateGetItem(strAllConCost, i1, ",")) = oFees.Item(j1).UnitType Then
                        ' Counts are added to every matching line before the duplicate check below
                        ' runs. The copy that is kept therefore already carries the count.
                        oFees.Item(j1).Unit = oFees.Item(j1).Unit + Val(G_objService.SB_SeperateGetItem(strAllConCount, i1, ","))
                        bFind = True
                    End If
                Next
                If bFind = False Then
                    i2 = AddDefaultFrtFee(G_objService, oFees)
                    oFees.Item(i2).Unit = 1
                    oFees.Item(i2).FeeNote = G_objService.SB_SeperateGetItem(strAllConTypeNo, i1, ",") & " Not Found!"
                End If
            Next
            For i1 = oFees.Count - 1 To 0 Step -1
                If oFees.Item(i1).Unit = 0 And oFees.Item(i1).UnitType >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                    oFees.Remove(i1)
                End If
            Next
        End If
        ' Duplicates are keyed on fee type, plus unit type for container lines, and also on
        ' CreditDebitType. The same fee type can therefore stay once as debit and once as credit.
        If IsByContainer(lWholePartType) Then
            For i1 = oFees.Count - 1 To 0 Step -1
                For j1 = 0 To i1 - 1
                    If oFees.Item(i1).UnitType < CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP Then
                        If (oFees.Item(i1).FeeTypeNo = oFees.Item(j1).FeeTypeNo And oFees.Item(i1).CreditDebitType = oFees.Item(j1).CreditDebitType) Then
                            oFees.Item(i1).Selected = True
                        End If
                    Else
                        If (oFees.Item(i1).FeeTypeNo = oFees.Item(j1).FeeTypeNo And oFees.Item(i1).UnitType = oFees.Item(j1).UnitType And oFees.Item(i1).CreditDebitType = oFees.Item(j1).CreditDebitType) Then
                            oFees.Item(i1).Selected = True
                        End If
                    End If
                Next
            Next
        Else
            For i1 = oFees.Count - 1 To 0 Step -1
                For j1 = 0 To i1 - 1
                    If (oFees.Item(i1).FeeTypeNo = oFees.Item(j1).FeeTypeNo And oFees.Item(i1).CreditDebitType = oFees.Item(j1).CreditDebitType) Then
                        oFees.Item(i1).Selected = True
                    End If
                Next
            Next
        End If
        For i1 = oFees.Count - 1 To 0 Step -1
            If oFees.Item(i1).Selected = True Then
                oFees.Remove(i1)
            End If
        Next
        For i1 = oFees.Count - 1 To 0 Step -1
            oFees.Item(i1).Selected = False
        Next
        Dim lPA, lTB, lFEE As Integer

        ' The SEA, LEA and certify lines are added after the duplicate removal, so they are never
        ' removed as duplicates. UnitType 1000 is mapped to PerType 1 by SetDefPerType.
        If lLEACount > 0 Then
            ' A line with a fixed price and a directly computed amount. Two LEA at unit price 50
            ' give FeeAmount 100, and CheckFeeItems gives the same result again because unit and
            ' price are both nonzero.
            oFee = New FunFeeItem
            oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountReceivable
            oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
            oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avDebit
            oFee.FeeTypeNo = G_objService.DB_GetSystemValue(11001)
            oFee.Unit = lLEACount
            oFee.UnitPrice = Val(G_objService.DB_GetSystemValue(11000))
            oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
            oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO0_Customer
            oFee.UnitType = 1000
            oFees.Add(oFee)
        End If

        If lSEACount > 0 Then
            oFee = New FunFeeItem
            oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountReceivable
            oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
            oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avDebit
            oFee.FeeTypeNo = G_objService.DB_GetSystemValue(11006)
            oFee.Unit = lSEACount
            oFee.UnitPrice = Val(G_objService.DB_GetSystemValue(11005))
            oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
            oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO0_Customer
            oFee.UnitType = 1000
            oFees.Add(oFee)
        End If
        If lCertifyFlag > 0 Then
            oFee = New FunFeeItem
            oFee.AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avAcountReceivable
            oFee.CurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.avCNY
            oFee.CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.avDebit
            oFee.FeeTypeNo = G_objService.DB_GetSystemValue(11015)
            ' The certify line is always one unit, whatever the flag's value, and it keeps its
            ' default UnitType.
            oFee.Unit = 1
            oFee.UnitPrice = Val(G_objService.DB_GetSystemValue(11016))
            oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
            oFee.FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO0_Customer
            oFees.Add(oFee)
        End If
        ' Imports skip the re-bill step. The empty Then branch is the import case.
        If lImExType = 1 Then
        Else
            strSQL = G_objService.DB_GetSystemValue(11020)
            ' Only pay type avReBill or 4 moves the listed fee types to the other-receivable
            ' account, the agent object type and the re-bill pay type. This runs before
            ' CheckFeeItems, so a moved line with no object number yet is filled with the agent,
            ' while one that already has a number keeps it.
            If lPayType = CalvoBex.SysConst.SvcFeePayTypeConstants.avReBill Or lPayType = 4 Then
                For i1 = oFees.Count - 1 To 0 Step -1
                    ' Tests membership of the fee type in the comma list of the 11020 value.
                    If IsInSepList(strSQL, oFees.Item(i1).FeeTypeNo) Then
                        oFees.Item(i1).AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avOtherReceivable
                        oFees.Item(i1).FeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO1_Agent
                        oFees.Item(i1).FeePayType = CalvoBex.SysConst.SvcFeePayTypeConstants.avReBill
                    End If
                Next
            End If
        End If
        ' Must run before the reference-amount step below, which reads FeeAmount and FeeObjectNo
        ' filled in here.
        CheckFeeItems()

        ' Finds a reference line from the fee types listed in system value 11021. Exit For leaves
        ' only the inner loop, so each later listed type that is present overrides the earlier
        ' one. Within a type, the highest index wins.
        Dim sCfg As String
        Dim dAmt As Double, dValue As Double, lLInd As Integer
        sCfg = G_objService.DB_GetSystemValue(11021)
        For j1 = 1 To G_objService.SB_SeperateGetCount(sCfg, ",")
            For i1 = oFees.Count - 1 To 0 Step -1
                If oFees.Item(i1).FeeTypeNo = G_objService.SB_SeperateGetItem(sCfg, j1, ",") Then
                    dAmt = oFees.Item(i1).FeeAmount
                    lLInd = i1
                    Exit For
                End If
            Next
        Next
        ' Lines with UnitType1 999 are rebuilt from the reference line: their old UnitPrice
        ' becomes Unit and the reference amount becomes UnitPrice. Reference amount 2000 with
        ' UnitPrice 0.05 gives Unit 0.05 and FeeAmount 100. This is skipped when no reference line
        ' is found or its amount is not positive.
        If dAmt > 0 Then
            For i1 = oFees.Count - 1 To 0 Step -1
                If oFees.Item(i1).UnitType1 = 999 Then
                    oFees.Item(i1).Unit = oFees.Item(i1).UnitPrice
                    oFees.Item(i1).UnitPrice = oFees.Item(lLInd).FeeAmount
                    oFees.Item(i1).FeeAmount = oFees.Item(i1).UnitPrice * oFees.Item(i1).Unit
                    oFees.Item(i1).FeeObjectNo = oFees.Item(lLInd).FeeObjectNo
                    oFees.Item(i1).UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.svPerBill
                    oFees.Item(i1).CurrencyType = oFees.Item(lLInd).CurrencyType
                    oFees.Item(i1).PerType = 8
                End If
            Next
        End If

        ' Lines billed to this customer whose fee type appears in the customer's FeeSeperate list
        ' move to the avTVACustomer account. The match is against FeeObjectNo as filled by
        ' CheckFeeItems, so a line left without an object never matches.
        Dim oCus As MTObject
        ' Loads the customer's own record to read its FeeSeperate list of fee types.
        oCus = New MTObject
        oCus.SetService(G_objService)
        oCus.LoadFromDB(strCustomerNo)
        If Len(oCus.FeeSeperate) > 0 Then
            For i1 = oFees.Count - 1 To 0 Step -1
                If oFees.Item(i1).FeeObjectNo = strCustomerNo Then
                    For j1 = 1 To G_objService.SB_SeperateGetCount(oCus.FeeSeperate, ",")
                        If oFees.Item(i1).FeeTypeNo = G_objService.SB_SeperateGetItem(oCus.FeeSeperate, j1, ",") Then
                            oFees.Item(i1).AccountType = CalvoBex.SysConst.SvcAccountTypeConstants.avTVACustomer
                        End If
                    Next
                End If
            Next
        End If
        ' Runs last, so the PerType values set above are already in place. PerType is filled only
        ' where it is still 0, except for the forced cases inside SetDefPerType.
        SetDefPerType(1, oFees)
        LoadFromATFCustomer = True
    End Function
    ''' <summary>
    ''' Consol orders take each container rate from the price once. Other records fit rates to the
    ''' shipment's container groups. Air prices load only the air rate and skip the discharge fees.
    ''' </summary>
    Private Function LoadFromPrice(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lPriceID As Integer, ByVal lPriceDisID As Integer) As Boolean
        Dim bSpecFit As Boolean
        Dim oPrice As PriceMain
        Dim oDischarge As PriceDischarge
        oPrice = New PriceMain
        oPrice.SetService(G_objService)
        If oPrice.LoadFromDB(lPriceID) Then
            ' The price's own misc group is loaded before any freight line, with a fixed text
            ' passed as the fifth argument of LoadFrmFeeGrp.
            If oPrice.FeeGrpCode <> "" Then LoadFrmFeeGrp(G_objService, oPrice.FeeGrpCode, oFees, 0, "一程杂费")
            Select Case lTabType
                Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType02ConsolOrder
                    bSpecFit = False
                Case Else
                    bSpecFit = True
            End Select
            '一程(出口订单)，一程(进口订单),第四程(出口订单)
            Select Case oPrice.AirSeaType
                Case CalvoBex.SysConst.SvcAirSeaTypeConstants.svAir
                    LoadFrtFeeDirAir(lPriceID)
                Case Else
                    ' Sea and other non-air prices add the freight rates, then the discharge
                    ' price's group and rates, using the same fit mode.
                    LoadFrtFeeDirSea(bSpecFit, lPriceID)
                    LoadDisFee(bSpecFit, lPriceDisID)
            End Select
            LoadFromPrice = True
        Else
            LoadFromPrice = False
        End If
    End Function
    ''' <summary>
    ''' With bWithFit, PriConID and ContainerTypeNo are collected as parallel lists. Each shipment
    ''' container type adds a rate line for every price row of that type, with Unit set to the
    ''' container count and a note of the container name, "X" and the count. A shipment type with no
    ''' price row adds no line here. Without bWithFit, one line at Unit 1 is added per price row.
    ''' </summary>
    Private Function LoadFrtFeeDirSea(ByVal bWithFit As Boolean, ByVal lPriceID As Integer) As Boolean
        Dim bFindType, bFindFit As Boolean
        Dim i, j, lFeeID As Integer
        Dim rsCon As Recordset
        Dim strBoxCount, strBoxFit, strType, strFit As String
        strBoxFit = ""
        strFit = ""
        ' PriConID is the rate row key that AddPriceFrtDirFee loads from, and ContainerTypeNo is
        ' what the shipment's types are matched against.
        rsCon = G_objService.DB_ExecSelectSQL("Select PriConID,ContainerTypeNo From PriceCon Where PriceID=" & lPriceID, False)
        If bWithFit = True Then
            While Not rsCon.EOF
                ' Columns are read by position, so the select order PriConID, ContainerTypeNo must
                ' stay as written.
                strFit = strFit & G_objService.SB_MyTrim(rsCon.Fields(0).Value) & ","
                strBoxFit = strBoxFit & G_objService.SB_MyTrim(rsCon.Fields(1).Value) & ","
                rsCon.MoveNext()
            End While
            ' The trailing comma is trimmed only when rows were read. Both lists always have the
            ' same number of entries.
            If strFit <> "" Then
                strFit = Left(strFit, Len(strFit) - 1)
                strBoxFit = Left(strBoxFit, Len(strBoxFit) - 1)
            End If
            For i = 1 To G_objService.SB_SeperateGetCount(strAllConTypeNo, ",")
                bFindType = False
                For j = 1 To G_objService.SB_SeperateGetCount(strBoxFit, ",")
                    ' Type numbers are compared as exact strings. For a house bill,
                    ' strAllConTypeNo keeps only the first type number of each UnitType group, so
                    ' rows A×2 and B×1 of one UnitType appear as A×3, and a price row for B alone
                    ' adds no line.
                    If G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",") = G_objService.SB_SeperateGetItem(strBoxFit, j, ",") Then
                        bFindType = True
                        If bFindType = True Then
                            ' The note joins the container's maintained name, "X" and the count,
                            ' so three containers of a type named N give "NX3".
                            strBoxCount = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.svContainer, G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",")) & "X" & Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                            lFeeID = AddPriceFrtDirFee(G_objService, Val(G_objService.SB_SeperateGetItem(strFit, j, ",")), oFees, Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ",")), strBoxCount)
                        Else
                            lFeeID = AddDefaultFrtFee(G_objService, oFees)
                            oFees.Item(lFeeID).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                            oFees.Item(lFeeID).FeeNote = "未找到对应箱型!"
                        End If
                    End If
                Next
            Next
        Else
            ' Without fitting, every price row gives one line at Unit 1, noted with the container
            ' name only.
            Do While Not rsCon.EOF
                strBoxCount = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.svContainer, G_objService.SB_MyTrim(rsCon.Fields("ContainerTypeNo").Value))
                lFeeID = AddPriceFrtDirFee(G_objService, rsCon.Fields("PriConID").Value, oFees, 1, strBoxCount)
                rsCon.MoveNext()
            Loop
        End If


    End Function
    ''' <summary>
    ''' The minimum check uses the lowest-band rate: fee weight 30 × rate 20 = 600, which is below a
    ''' WeiMinCount of 800, so one line at 800 is made. Otherwise the band chosen by cFeeWeight
    ''' prices the whole weight: 120 uses WeiLess300Count and 2000 uses WeiMore2000Count.
    ''' </summary>
    Private Function LoadFrtFeeDirAir(ByVal lPriceID As Integer) As Boolean
        Dim bFind As Boolean
        Dim lInd As Integer
        Dim rsData As Recordset
        Dim strBand As String = ""
        ' Joins the air rate row to its price header, because PriceType decides who is billed.
        ' Only the first row is used.
        rsData = G_objService.DB_ExecSelectSQL("Select PriceAir.*,PriceMain.PriceType From PriceAir,PriceMain Where PriceMain.PriceID=PriceAir.PriceID And PriceMain.PriceID=" & lPriceID, False)
        Dim dWt As Decimal
        If rsData.EOF = False Then
            dWt = cFeeWeight * G_objService.SB_MyVal(rsData.Fields("WeiLess45Count").Value)
            Dim i As Integer
            Dim lType As Integer
            Dim lObjType As CalvoBex.SysConst.SvcTabFeeObjectConstants
            ' lType, lObjType and i always travel together into AddAirFrtFee. PriceType 0 bills
            ' the carrier object, and any other type bills the customer object.
            If G_objService.SB_MyVal(rsData.Fields("PriceType").Value) = 0 Then '货代
                lType = 0
                lObjType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO2_Carrier
                i = 2
            Else '航空公司
                lType = 1
                lObjType = CalvoBex.SysConst.SvcTabFeeObjectConstants.FO0_Customer
                i = 0
            End If
            If dWt < G_objService.SB_MyVal(rsData.Fields("WeiMinCount").Value) Then
                Call AddAirFrtFee(G_objService, oFees, 1, G_objService.SB_MyVal(rsData.Fields("WeiMinCount").Value), "Min", lType, lObjType, i)
            Else
                Dim dCnt As Decimal
                ' Bands are half-open on the upper side: 45 falls in the "< 100" band, 100 in "<
                ' 300", and exactly 2000 in the top band labelled "> 2000".
                If cFeeWeight < 45 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess45Count").Value)
                    strBand = "< 45"
                ElseIf cFeeWeight >= 45 And cFeeWeight < 100 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess100Count").Value)
                    strBand = "< 100"
                ElseIf cFeeWeight >= 100 And cFeeWeight < 300 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess300Count").Value)
                    strBand = "< 300"
                ElseIf cFeeWeight >= 300 And cFeeWeight < 500 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess500Count").Value)
                    strBand = "< 500"
                ElseIf cFeeWeight >= 500 And cFeeWeight < 1000 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess1000Count").Value)
                    strBand = "< 1000"
                ElseIf cFeeWeight >= 1000 And cFeeWeight < 2000 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiLess2000Count").Value)
                    strBand = "< 2000"
                ElseIf cFeeWeight >= 2000 Then
                    dCnt = G_objService.SB_MyVal(rsData.Fields("WeiMore2000Count").Value)
                    strBand = "> 2000"
                End If
                ' The whole fee weight goes in as the quantity argument, paired with the band's
                ' rate. The minimum case above passes 1 and the minimum charge instead.
                Call AddAirFrtFee(G_objService, oFees, cFeeWeight, dCnt, strBand, lType, lObjType, i)
            End If


            LoadFrtFeeDirAir = True
        Else
            LoadFrtFeeDirAir = False
        End If
    End Function

    ''' <summary>
    ''' Loads shipment facts for the given record type into the public fields and the container
    ''' lists. ClearObjectData resets only some fields, so fields a branch does not set (ports,
    ''' flags, pay type and others) keep their values from an earlier call. Returns True only when
    ''' the main row is found. The consol-order branch loads nothing.
    ''' </summary>
    Private Function LoadAndCvtContant(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lKey As Integer, ByVal bOther As Boolean) As Boolean
        ' A key below 1 returns False at once, before ClearObjectData and CheckFeeItems, so every
        ' earlier fact and the list stay as they were.
        If lKey < 1 Then Exit Function
        Dim lOrderID As Integer = -1
        ' Cleared before the query, so a record that is not found leaves these fields blank rather
        ' than holding values from the previous record.
        ClearObjectData()
        LoadAndCvtContant = False
        Dim rsData As Recordset
        Dim strSql As String
        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType08HBill
                ' Every joined table must have a matching row. A house bill missing any link, such
                ' as its truck bill or port record, returns no row, and the facts stay cleared.
                strSql = "Select WholePartType,FixCarrierNo,TranshipFlag,TransModeType,CertifyFlag,FixFlag,LEACount,SEACount,LinerNo,HMstPayModeType,LoadingPortNo,MiddlePortNo,DeliveryPortNo,HBLDestNo,SvcHBill.OrderBillID,SvcOrderBill.AirSeaType,SvcOrderBill.ImExType,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSql = strSql & " From  SvcOrderBill,SvcHBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,SvcOrderQuantity,SvcOrderStock,SvcOrderSea,SvcOrderShipper,SvcOrderPort"
                strSql = strSql & " Where SvcHBill.OrderCustomID=SvcOrderCustom.OrderCustomID And SvcHBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSql = strSql & " And SvcHBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID "
                strSql = strSql & " And SvcHBill.TruckBillID=SvcTruckBill.TruckBillID And SvcHBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSql = strSql & " And SvcHBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSql = strSql & " And SvcHBill.OrderBillID=SvcOrderBill.OrderBillID"
                strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSql = strSql & " And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSql = strSql & " And (SvcHBill.HBillID=" & lKey & ")"
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                If rsData.EOF = False Then
                    lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
                    lImExType = G_objService.SB_MyTrim(rsData.Fields("ImExType").Value)
                    lWholePartType = G_objService.SB_MyVal(rsData.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsData.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsData.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsData.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsData.Fields("SubCustomerNo").Value)
                    ' The nominate agent comes from the FixCarrierNo column and is set only in
                    ' this branch.
                    strNominateAgentNo = G_objService.SB_MyTrim(rsData.Fields("FixCarrierNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
                    ' For imports (ImExType 1), the loading port comes from the house bill's own
                    ' port record, replacing the order's value.
                    If lImExType = 1 Then
                        Dim rsTmp As Recordset
                        rsTmp = G_objService.DB_ExecSelectSQL("Select LoadingPortNo From SvcHBill,SvcOrderPort Where SvcHBill.OrderPortID=SvcOrderPort.OrderPortID And SvcHBill.HBillID=" & lKey, False)
                        If rsTmp.EOF = False Then
                            strLoadingPortNo = G_objService.SB_MyTrim(rsTmp.Fields("LoadingPortNo").Value)
                        End If
                    End If
                    ' Every branch that sets the discharge port takes it from MiddlePortNo.
                    strDischargePortNo = G_objService.SB_MyTrim(rsData.Fields("MiddlePortNo").Value)
                    ' For exports, the delivery port is the house bill destination (HBLDestNo);
                    ' for imports, it is the order's DeliveryPortNo.
                    If lImExType <> 1 Then
                        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("HBLDestNo").Value)
                    Else
                        strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
                    End If
                    strLinerNo = G_objService.SB_MyTrim(rsData.Fields("LinerNo").Value)
                    ' This is the only place pay type is read. Other branches keep the previous
                    ' value, which starts at -1 from New.
                    lPayType = G_objService.SB_MyVal(rsData.Fields("HMstPayModeType").Value)
                    lLEACount = G_objService.SB_MyVal(rsData.Fields("LEACount").Value)
                    lSEACount = G_objService.SB_MyVal(rsData.Fields("SEACount").Value)
                    lCertifyFlag = G_objService.SB_MyVal(rsData.Fields("CertifyFlag").Value)
                    lQuantity = G_objService.SB_MyVal(rsData.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsData.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value)
                    ' lTEUCount is the order's stored ContainerCount, not a sum over the container
                    ' rows read below.
                    lTEUCount = G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsData.Fields("FeeWeightCount").Value)
                    lFixFlag = G_objService.SB_MyVal(rsData.Fields("FixFlag").Value)
                    lTranshipFlag = G_objService.SB_MyVal(rsData.Fields("TranshipFlag").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsData.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsData.Fields("StockOutDate").Value)
                    ' The order ID links the house bill to its order's container rows. It stays -1
                    ' when the house-bill row is missing, and then the container step is skipped.
                    lOrderID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
                    LoadAndCvtContant = True
                End If
                rsData.Close()

                ' Builds three comma lists that stay aligned by position. Rows come ordered by
                ' UnitType, and consecutive rows with the same UnitType are merged. Counts are
                ' summed and the first type number is kept. Rows (A,2,u1), (B,1,u1), (C,4,u2) give
                ' TypeNo "A,C", Count "3,4" and Cost "u1,u2". lFEUCount counts rows (3), not
                ' containers. The containers come from the whole order of this house bill, and a
                ' group whose summed count is 0 is dropped.
                If bOther = True And lOrderID > 0 Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    Dim i, j As Integer
                    Dim lUnitType As Integer
                    Dim strConTyp As String = ""
                    lUnitType = -1
                    j = 0
                    lFEUCount = 0
                    ' Ordering by UnitType, then type number, is what allows adjacent rows of one
                    ' UnitType to be merged into one group.
                    rsData = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lOrderID & " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo", False)
                    Do While Not rsData.EOF
                        If G_objService.SB_MyVal(rsData.Fields("UnitType").Value) <> lUnitType Then
                            If j > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strConTyp & ","
                                strAllConCount = strAllConCount & j & ","
                                strAllConCost = strAllConCost & lUnitType & ","
                            End If
                            strConTyp = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
                            lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
                            j = G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                        Else
                            j = j + G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                        End If
                        ' Counted per row, including rows merged into an earlier group.
                        lFEUCount = lFEUCount + 1
                        rsData.MoveNext()
                    Loop
                    ' Flushes the last open group, which the loop only emits when the UnitType
                    ' changes.
                    If j > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strConTyp & ","
                        strAllConCount = strAllConCount & j & ","
                        strAllConCost = strAllConCost & lUnitType & ","
                    End If
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                    End If
                End If
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType00SvcOrderBill
                strSql = "Select LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,WholePartType,LinerNo,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSql = strSql & " From  SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcTruckBill,SvcOrderStock,SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSql = strSql & " Where  SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSql = strSql & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSql = strSql & " And SvcOrderBill.TruckBillID=SvcTruckBill.TruckBillID And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSql = strSql & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSql = strSql & " And (SvcOrderBill.OrderBillID=" & lKey & ")"
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                If rsData.EOF = False Then
                    lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
                    lWholePartType = G_objService.SB_MyVal(rsData.Fields("WholePartType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsData.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsData.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsData.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsData.Fields("SubCustomerNo").Value)
                    strLinerNo = G_objService.SB_MyTrim(rsData.Fields("LinerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
                    strDischargePortNo = G_objService.SB_MyTrim(rsData.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsData.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsData.Fields("StockOutDate").Value)

                    lQuantity = G_objService.SB_MyVal(rsData.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsData.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value)
                    lTEUCount = G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsData.Fields("FeeWeightCount").Value)
                    LoadAndCvtContant = True
                End If
                rsData.Close()
                ' This branch rebuilds the container lists even when the order row was not found,
                ' using lKey directly as the order ID.
                If bOther = True Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    Dim i, j, lUnitType As Integer
                    Dim strConTyp As String = ""
                    lUnitType = -1
                    j = 0
                    lFEUCount = 0
                    rsData = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.OrderBillID=" & lKey & " Order By MTContainerType.UnitType,SvcOrderContainer.ContainerTypeNo", False)
                    Do While Not rsData.EOF
                        If G_objService.SB_MyVal(rsData.Fields("UnitType").Value) <> lUnitType Then
                            If j > 0 Then
                                strAllConTypeNo = strAllConTypeNo & strConTyp & ","
                                strAllConCount = strAllConCount & j & ","
                                strAllConCost = strAllConCost & lUnitType & ","
                                strAllConStatus = strAllConStatus & i & ","
                            End If
                            strConTyp = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
                            lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
                            j = G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                            ' i is reused to hold the StatusCon of the group's first row. Rows
                            ' (A,2,u1,0) and (B,1,u1,1) give status "0" for the merged group.
                            i = G_objService.SB_MyVal(rsData.Fields("StatusCon").Value)
                        Else
                            j = j + G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                        End If
                        lFEUCount = lFEUCount + 1
                        rsData.MoveNext()
                    Loop
                    If j > 0 Then
                        strAllConTypeNo = strAllConTypeNo & strConTyp & ","
                        strAllConCount = strAllConCount & j & ","
                        strAllConCost = strAllConCost & lUnitType & ","
                        strAllConStatus = strAllConStatus & i & ","
                    End If
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType02ConsolOrder
            ' The containers are read by ordinal position, so the select order of ContainerTypeNo,
            ' ContainerCount and UnitType must stay as written. Each row is one entry, without
            ' grouping.
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType03PriCustomer
                strSql = "Select * From PriCustomer Where PriCustomerID=" & lKey
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                If rsData.EOF = False Then
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
                    ' The carrier is replaced only when the price sheet names one; otherwise the
                    ' value from an earlier call stays.
                    If G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value) <> "" Then strCarrierNo = G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value)
                    lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
                    lQuantity = G_objService.SB_MyVal(rsData.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsData.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value)
                    ' TEU count is forced to 0 for price sheets, so svContainer lines get no units
                    ' from GetUnit here.
                    lTEUCount = 0
                    LoadAndCvtContant = True
                End If
                rsData.Close()
                If bOther = True Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    lFEUCount = 0
                    ' No ORDER BY and no grouping: rows come in database order, and one UnitType
                    ' can appear in several entries.
                    rsData = G_objService.DB_ExecSelectSQL("Select PriCustomerCon.ContainerTypeNo,ContainerCount,UnitType From PriCustomerCon,MTContainerType Where PriCustomerCon.ContainerTypeNo=MTContainerType.ContainerTypeNo And PriCustomerID=" & lKey, False)
                    While rsData.EOF = False
                        strAllConTypeNo = strAllConTypeNo & G_objService.SB_MyTrim(rsData.Fields(0).Value) & ","
                        strAllConCount = strAllConCount & G_objService.SB_MyTrim(rsData.Fields(1).Value) & ","
                        strAllConCost = strAllConCost & G_objService.SB_MyTrim(rsData.Fields(2).Value) & ","
                        lFEUCount = lFEUCount + 1
                        rsData.MoveNext()
                    End While
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                    End If
                End If
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType10WMSInMain
                strSql = "Select  * "
                strSql = strSql & " From  WMSInMain "
                strSql = strSql & " Where (WMSInMain.InMainID=" & lKey & ")"
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                ' bOther is not read in this branch, so the container lists keep whatever an
                ' earlier call left.
                If rsData.EOF = False Then
                    cWeight = G_objService.SB_MyVal(rsData.Fields("InMainWT").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("InMainVol").Value)
                    lQuantity = G_objService.SB_MyVal(rsData.Fields("InMainQty").Value)
                    cWMSPalletCount = G_objService.SB_MyVal(rsData.Fields("InMainPalletCount").Value)
                    cWMSPkgQty = G_objService.SB_MyVal(rsData.Fields("InMainPkgQty").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsData.Fields("InMainDate").Value)
                    Dim rs2 As Recordset
                    rs2 = G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(strCustomerNo, "'", "''") & "'", False)
                    If Not rs2.EOF Then
                        ' lFreeStockDays feeds only the @FreeStockDays rule input. GetStockDays
                        ' reads free days separately through GetFreeStkDays.
                        lFreeStockDays = G_objService.SB_MyVal(rs2.Fields("FreeStockDays").Value)
                    End If
                    rs2.Close()
                    LoadAndCvtContant = True
                End If
                rsData.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType06WMSOutItem
                strSql = "Select WMSOutItem.OutItemQty,WMSInItem.InItemVolumn,"
                strSql = strSql & " WMSInItem.InItemWeight,WMSInMain.InCustomerNo,WMSInMain.InMainDate"
                strSql = strSql & " From WMSOutItem,WMSInItem,WMSInMain Where WMSOutItem.InItemID=WMSInItem.InItemID"
                strSql = strSql & " and WMSInItem.InMainID=WMSInMain.InMainID and WMSOutItem.OutItemID=" & lKey
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                ' lQuantity stays 0 from ClearObjectData, and dtStockOutDate keeps its earlier
                ' value, because this branch sets neither.
                If rsData.EOF = False Then
                    ' Totals are the out quantity × the per-item figure: 10 items × 2.5 weight
                    ' gives cWeight 25.
                    cWeight = G_objService.SB_MyVal(rsData.Fields("OutItemQty").Value) * G_objService.SB_MyVal(rsData.Fields("InItemWeight").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("OutItemQty").Value) * G_objService.SB_MyVal(rsData.Fields("InItemVolumn").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("InCustomerNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsData.Fields("InMainDate").Value)
                    Dim rs2 As Recordset
                    rs2 = G_objService.DB_ExecSelectSQL("Select * from MTObject where ObjectNo='" & Replace(strCustomerNo, "'", "''") & "'", False)
                    If Not rs2.EOF Then
                        lFreeStockDays = G_objService.SB_MyVal(rs2.Fields("FreeStockDays").Value)
                    End If
                    rs2.Close()
                    LoadAndCvtContant = True
                End If
                rsData.Close()
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType07TruckBill
                strSql = "Select TruckLoadNo,TruckDestNo,LoadingPortNo,MiddlePortNo,DeliveryPortNo,SvcOrderBill.AirSeaType,CustomerNo,CarrierNo,OrderAgentNo,AgentNo,CustomAgentNo,SubCustomerNo,TruckCompanyNo,StockCompanyNo,QuantityCount,WeightCount,VolumnCount,SvcOrderQuantity.FeeWeightCount,SvcOrderSea.ContainerCount,ConsigneeNo,StockDate,StockOutDate "
                strSql = strSql & " From  SvcTruckBill,SvcOrderBill,SvcOrderCustom,SvcOrderCustomer,SvcOrderStock,SvcOrderSea,SvcOrderQuantity,SvcOrderShipper,SvcOrderPort"
                strSql = strSql & " Where SvcTruckBill.OrderBillID=SvcOrderBill.OrderBillID"
                strSql = strSql & " And SvcOrderBill.OrderCustomID=SvcOrderCustom.OrderCustomID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID"
                strSql = strSql & " And SvcOrderBill.OrderQuantityID=SvcOrderQuantity.OrderQuantityID And SvcOrderBill.OrderSeaID=SvcOrderSea.OrderSeaID"
                strSql = strSql & " And SvcOrderBill.OrderStockID=SvcOrderStock.OrderStockID"
                strSql = strSql & " And SvcOrderBill.OrderShipperID=SvcOrderShipper.OrderShipperID"
                strSql = strSql & " And SvcOrderBill.OrderPortID=SvcOrderPort.OrderPortID"
                strSql = strSql & " And (SvcTruckBill.TruckBillID=" & lKey & ")"
                rsData = G_objService.DB_ExecSelectSQL(strSql, False)
                ' Truck bills also fill the truck load and destination places used by
                ' LoadFromATFTruck's lookups.
                If rsData.EOF = False Then
                    lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
                    strCustomerNo = G_objService.SB_MyTrim(rsData.Fields("CustomerNo").Value)
                    strAgentNo = G_objService.SB_MyTrim(rsData.Fields("AgentNo").Value)
                    strCarrierNo = G_objService.SB_MyTrim(rsData.Fields("CarrierNo").Value)
                    strOrderAgentNo = G_objService.SB_MyTrim(rsData.Fields("OrderAgentNo").Value)
                    strCustomAgentNo = G_objService.SB_MyTrim(rsData.Fields("CustomAgentNo").Value)
                    strStockCompanyNo = G_objService.SB_MyTrim(rsData.Fields("StockCompanyNo").Value)
                    strTruckCompanyNo = G_objService.SB_MyTrim(rsData.Fields("TruckCompanyNo").Value)
                    strConsigneeNo = G_objService.SB_MyTrim(rsData.Fields("ConsigneeNo").Value)
                    strSubCustomerNo = G_objService.SB_MyTrim(rsData.Fields("SubCustomerNo").Value)
                    strLoadingPortNo = G_objService.SB_MyTrim(rsData.Fields("LoadingPortNo").Value)
                    strDischargePortNo = G_objService.SB_MyTrim(rsData.Fields("MiddlePortNo").Value)
                    strDeliveryPortNo = G_objService.SB_MyTrim(rsData.Fields("DeliveryPortNo").Value)
                    strTruckLoadNo = G_objService.SB_MyTrim(rsData.Fields("TruckLoadNo").Value)
                    strTruckDestNo = G_objService.SB_MyTrim(rsData.Fields("TruckDestNo").Value)
                    dtStockInDate = G_objService.DB_MyDate(rsData.Fields("StockDate").Value)
                    dtStockOutDate = G_objService.DB_MyDate(rsData.Fields("StockOutDate").Value)
                    lQuantity = G_objService.SB_MyVal(rsData.Fields("QuantityCount").Value)
                    cWeight = G_objService.SB_MyVal(rsData.Fields("WeightCount").Value)
                    cVolumn = G_objService.SB_MyVal(rsData.Fields("VolumnCount").Value)
                    lTEUCount = G_objService.SB_MyVal(rsData.Fields("ContainerCount").Value)
                    cFeeWeight = G_objService.SB_MyVal(rsData.Fields("FeeWeightCount").Value)
                    LoadAndCvtContant = True
                End If
                rsData.Close()
                If bOther = True Then
                    strAllConTypeNo = ""
                    strAllConCount = ""
                    strAllConCost = ""
                    strAllConStatus = ""
                    lFEUCount = 0
                    ' Truck bill containers are one entry per row, without grouping, so the same
                    ' UnitType can appear more than once. LoadFromATFTruck adds counts, so repeats
                    ' are summed.
                    rsData = G_objService.DB_ExecSelectSQL("Select SvcOrderContainer.ContainerTypeNo,ContainerCount,UnitType,StatusCon From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo=MTContainerType.ContainerTypeNo And SvcOrderContainer.TruckBillID=" & lKey, False)
                    While rsData.EOF = False
                        strAllConTypeNo = strAllConTypeNo & G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value) & ","
                        strAllConCount = strAllConCount & G_objService.SB_MyTrim(rsData.Fields("ContainerCount").Value) & ","
                        strAllConCost = strAllConCost & G_objService.SB_MyTrim(rsData.Fields("UnitType").Value) & ","
                        strAllConStatus = strAllConStatus & G_objService.SB_MyTrim(rsData.Fields("StatusCon").Value) & ","
                        lFEUCount = lFEUCount + 1
                        rsData.MoveNext()
                    End While
                    If strAllConCount <> "" Then
                        strAllConCount = Left(strAllConCount, Len(strAllConCount) - 1)
                        strAllConTypeNo = Left(strAllConTypeNo, Len(strAllConTypeNo) - 1)
                        strAllConCost = Left(strAllConCost, Len(strAllConCost) - 1)
                        strAllConStatus = Left(strAllConStatus, Len(strAllConStatus) - 1)
                    End If
                End If
        End Select
        ' Runs on whatever oFees already holds. Loaders that clear the list first make this call
        ' do nothing, while LoadFromFeeGroup relies on it to fill its group lines.
        Call CheckFeeItems()
        Return LoadAndCvtContant
    End Function

    ''' <summary>
    ''' Writes only the Selected lines that pass CheckFeeItemValid. The result reflects only the
    ''' last line written, and is False when none was written. Consol orders write nothing.
    ''' </summary>
    Public Function AddToDest(ByVal lTabType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Integer) As Boolean
        ' A key below 1 returns False and writes nothing.
        If lBillKey < 1 Then Exit Function
        Dim lOrderID, lKey As Integer
        Dim i As Integer
        Dim bOK As Boolean = False
        Select Case lTabType
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType00SvcOrderBill
                lOrderID = lBillKey
                ' For an order bill, the second key comes from SV_GetSubOrderBillID. AddToOrderFee
                ' receives both keys and the five Out IDs.
                lKey = G_objService.SV_GetSubOrderBillID(CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType00SvcOrderBill, lOrderID, CalvoBex.SysConst.SvcIDOrderBillConstants.svTabOrderBill)
                For i = 0 To oFees.Count - 1
                    ' The index i is passed with the list so the writer reads the line itself.
                    ' CheckFeeItemValid also uses i + 1 to number its message.
                    If oFees.Item(i).Selected Then
                        If CheckFeeItemValid(oFees.Item(i), i) Then
                            bOK = AddToOrderFee(G_objService, i, oFees, lOrderID, lKey, lOut1ID, lOut2ID, lOut3ID, lOut4ID, lOut5ID)
                        End If
                    End If
                Next
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType08HBill
                lKey = lBillKey
                ' lOrderID is -1 when the house bill is not found, and it is passed to
                ' AddToOrderFee as is.
                lOrderID = GetOrderBillIDFrmHBill(lKey)
                For i = 0 To oFees.Count - 1
                    If oFees.Item(i).Selected Then
                        If CheckFeeItemValid(oFees.Item(i), i) Then
                            bOK = AddToOrderFee(G_objService, i, oFees, lOrderID, lKey, lOut1ID, lOut2ID, lOut3ID, lOut4ID, lOut5ID)
                        End If
                    End If
                Next
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType02ConsolOrder
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType03PriCustomer
                For i = 0 To oFees.Count - 1
                    If oFees.Item(i).Selected Then
                        If CheckFeeItemValid(oFees.Item(i), i) Then
                            ' Price-sheet lines are written under the sheet key alone, without
                            ' order keys or Out IDs.
                            bOK = AddToPriCusFee(G_objService, i, oFees, lBillKey)
                        End If
                    End If
                Next
            Case CalvoBex.SysConst.SvcTabShareTypeConstants.svTabShareType07TruckBill
                lKey = lBillKey
                ' Truck-bill lines go through AddToHBLFee with the truck bill's order ID and the
                ' truck bill key, without Out IDs.
                lOrderID = GetOrderBillIDFrmTruckBill(lKey)
                For i = 0 To oFees.Count - 1
                    If oFees.Item(i).Selected Then
                        If CheckFeeItemValid(oFees.Item(i), i) Then
                            bOK = AddToHBLFee(G_objService, i, oFees, lOrderID, lKey)
                        End If
                    End If
                Next
        End Select
        AddToDest = bOK
    End Function

    ''' <summary>
    ''' A line needs an object, a fee type and an absolute amount of at least 0.001, so negative
    ''' amounts pass. A message is appended for each line, numbered from 1.
    ''' </summary>
    Private Function CheckFeeItemValid(ByRef oFeeItem As FunFeeItem, ByVal lIndex As Integer) As Boolean
        Dim strNote As String = ""
        CheckFeeItemValid = True
        ' The checks run independently, so one line missing both object and fee type collects both
        ' field labels in a single message.
        If oFeeItem.FeeObjectNo = "" Then
            strNote = strNote & "费用对象-"
            CheckFeeItemValid = False
        End If
        If oFeeItem.FeeTypeNo = "" Then
            strNote = strNote & "费用类型-"
            CheckFeeItemValid = False
        End If
        ' The absolute value is compared, so an amount of -5 passes, while 0.0004 and 0 fail.
        If Math.Abs(oFeeItem.FeeAmount) < 0.001 Then
            strNote = strNote & "费用金额-"
            CheckFeeItemValid = False
        End If
        If CheckFeeItemValid = False Then
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用: " & strNote & "不能为空!" & vbCrLf
        Else
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用添加成功!" & vbCrLf
        End If
    End Function
    ''' <summary>
    ''' Normalizes every line after loading. The object is filled before the unit because GetUnit
    ''' needs the object number for day-count lines. The amount is recomputed only when both price
    ''' and unit are nonzero, so an amount set directly, for example by a rule, survives when either
    ''' is zero. MinFee is a floor: unit 2 × price 30 = 60 against MinFee 100 becomes unit 1 × 100 =
    ''' 100.
    ''' </summary>
    Private Sub CheckFeeItems()
        Dim i As Integer
        Dim oFee As FunFeeItem
        For i = 0 To oFees.Count - 1
            oFee = oFees.Item(i)
            ' The object comes from the party fields set by the last LoadAndCvtContant call,
            ' chosen by FeeObjectType.
            If oFee.FeeObjectNo.Length = 0 Then oFee.FeeObjectNo = GetObjectNo(oFee.FeeObjectType)
            ' Only a zero Unit is replaced. A unit set by a loader, such as a container count, is
            ' kept.
            If oFee.Unit = 0 Then oFee.Unit = GetUnit(oFee.UnitType, oFee.FeeObjectNo)
            If oFee.UnitPrice <> 0 And oFee.Unit <> 0 Then oFee.FeeAmount = oFee.Unit * oFee.UnitPrice
            ' The floor compares FeeAmount directly, so a negative amount with a positive MinFee
            ' is also raised to MinFee.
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
    ''' Resets the party numbers (except the nominate agent), quantity, weight, volume, TEU count
    ''' and the count list. Ports, flags, dates, fee weight, pay type and the type, cost and status
    ''' lists are left as they were.
    ''' </summary>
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
    ''' An unlisted unit type gives 0. The thousand-based types divide by 1000, so 2500 gives 2.5.
    ''' Container-priced types count as 1 here and get real counts elsewhere.
    ''' </summary>
    Private Function GetUnit(ByVal lUnitType As CalvoBex.SysConst.SvcUnitTypeConstants, Optional ByVal strObjNo As String = "") As Decimal
        Dim dValue As Decimal = 0
        Select Case lUnitType
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svWeight
                dValue = cWeight
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svVolume
                dValue = cVolumn
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svContainer
                ' svContainer gives the order's TEU count, while svFEUCount gives the number of
                ' container rows read.
                dValue = lTEUCount
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svPerBill
                dValue = 1
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svFeeWeight
                dValue = cFeeWeight
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svDayCount
                ' Day counts need the billed object for its free days, which is why CheckFeeItems
                ' fills FeeObjectNo first.
                dValue = GetStockDays(strObjNo)
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svQuantity
                dValue = lQuantity
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svNewWtCount
                dValue = cNewWtCount
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svConQtyCount
                dValue = cConQtyCount
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svFEUCount
                dValue = lFEUCount
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svWMSPallet
                dValue = cWMSPalletCount
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svWMSPkgQty
                dValue = cWMSPkgQty
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svQtyThousand
                dValue = cWMSPkgQty / 1000
            Case CalvoBex.SysConst.SvcUnitTypeConstants.svFeeWTThousand
                dValue = cFeeWeight / 1000
            Case Is >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP
                dValue = 1
        End Select
        GetUnit = dValue
    End Function
    ''' <summary>
    ''' Object types not listed here give "", which later fails CheckFeeItemValid.
    ''' </summary>
    Private Function GetObjectNo(ByVal lObjectType As CalvoBex.SysConst.SvcTabFeeObjectConstants) As String
        Dim Str As String = ""
        ' Reads the party fields set by the last LoadAndCvtContant call. A field that is empty
        ' there gives an empty object.
        Select Case lObjectType
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO0_Customer
                Str = strCustomerNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO1_Agent
                Str = strAgentNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO2_Carrier
                Str = strCarrierNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO3_OrderAgent
                Str = strOrderAgentNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO5_CustomAgent
                Str = strCustomAgentNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO6_StockCompany
                Str = strStockCompanyNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO7_TruckCompany
                Str = strTruckCompanyNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO8_Consignee
                Str = strConsigneeNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO9_SubCustomer
                Str = strSubCustomerNo
            Case CalvoBex.SysConst.SvcTabFeeObjectConstants.FO11_DestAgent
                Str = strDischargeAgentNo
        End Select
        GetObjectNo = Str
    End Function
    ''' <summary>
    ''' A discharge price ID below 1 loads nothing.
    ''' </summary>
    Private Function LoadDisFee(ByVal bWithFit As Boolean, ByVal lPriceDisID As Integer) As Boolean
        Dim oDischarge As PriceDischarge
        oDischarge = New PriceDischarge
        ' Checked before SetService and LoadFromDB, so no query runs for a missing discharge
        ' price.
        If lPriceDisID < 1 Then
            LoadDisFee = False
            Exit Function
        End If
        oDischarge.SetService(G_objService)
        If oDischarge.LoadFromDB(lPriceDisID) Then
            ' The discharge group is loaded before its container rates, with its own fixed text as
            ' the fifth argument.
            If oDischarge.DestFeeGrpNo <> "" Then LoadFrmFeeGrp(G_objService, oDischarge.DestFeeGrpNo, oFees, 0, "二程杂费")
            LoadFrtFeeDisSea(bWithFit, lPriceDisID)
            LoadDisFee = True
        Else
            LoadDisFee = False
        End If
    End Function
    ''' <summary>
    ''' Unlike the freight version, only the first matching discharge row is used. A shipment type
    ''' with no row gets a default line with the container count and a not-found note.
    ''' </summary>
    Private Function LoadFrtFeeDisSea(ByVal bWithFit As Boolean, ByVal lPriceDisID As Integer) As Boolean
        Dim bFindType, bFindFit As Boolean
        Dim i, j, lFeeID As Integer
        Dim rsCon As Recordset
        Dim strBoxCount, strBoxFit, strType, strFit As String
        strBoxFit = ""
        strFit = ""
        ' Reads the discharge price's container rows: PriDisConID is the rate key and DisConTypeNo
        ' the type matched against the shipment.
        rsCon = G_objService.DB_ExecSelectSQL("Select PriDisConID,DisConTypeNo From PriceDisCon Where PriDischargeID=" & lPriceDisID, False)
        If bWithFit = True Then
            While Not rsCon.EOF
                strFit = strFit & G_objService.SB_MyTrim(rsCon.Fields(0).Value) & ","
                strBoxFit = strBoxFit & G_objService.SB_MyTrim(rsCon.Fields(1).Value) & ","
                rsCon.MoveNext()
            End While
            If strFit <> "" Then
                strFit = Left(strFit, Len(strFit) - 1)
                strBoxFit = Left(strBoxFit, Len(strBoxFit) - 1)
            End If
            For i = 1 To G_objService.SB_SeperateGetCount(strAllConTypeNo, ",")
                bFindType = False
                For j = 1 To G_objService.SB_SeperateGetCount(strBoxFit, ",")
                    ' Exact string match against the shipment's type number for each group, the
                    ' same rule as in the freight version.
                    If G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",") = G_objService.SB_SeperateGetItem(strBoxFit, j, ",") Then
                        bFindType = True
                        Exit For
                    End If
                Next
                If bFindType = True Then
                    strBoxCount = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.svContainer, G_objService.SB_SeperateGetItem(strAllConTypeNo, i, ",")) & "X" & Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                    ' After Exit For, j still points at the matching row in strFit.
                    lFeeID = AddPriceFrtDisFee(G_objService, Val(G_objService.SB_SeperateGetItem(strFit, j, ",")), oFees, Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ",")), strBoxCount)
                Else
                    ' The default line takes the full container count of the unmatched group, not
                    ' 1.
                    lFeeID = AddDefaultFrtFee(G_objService, oFees)
                    oFees.Item(lFeeID).Unit = Val(G_objService.SB_SeperateGetItem(strAllConCount, i, ","))
                    oFees.Item(lFeeID).FeeNote = "未找到对应箱型!"
                End If
            Next
        Else
            Do While Not rsCon.EOF
                strBoxCount = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.svContainer, G_objService.SB_MyTrim(rsCon.Fields("DisConTypeNo").Value))
                lFeeID = AddPriceFrtDisFee(G_objService, rsCon.Fields("PriDisConID").Value, oFees, 1, strBoxCount)
                rsCon.MoveNext()
            Loop
        End If
    End Function

    Private Function GetOrderBillIDFrmHBill(ByVal lHBillID As Integer) As Integer
        Dim rsData As Recordset
        rsData = G_objService.DB_ExecSelectSQL("Select OrderBillID From SvcHBill Where HBillID=" & lHBillID, False)
        ' Returns -1 when no house-bill row exists. AddToDest passes this value on as the order
        ' key.
        If rsData.EOF = False Then
            GetOrderBillIDFrmHBill = rsData.Fields("OrderBillID").Value
        Else
            GetOrderBillIDFrmHBill = -1
        End If
    End Function

    Private Function GetOrderBillIDFrmTruckBill(ByVal lTruckBillID As Integer) As Integer
        Dim rsData As Recordset
        Dim cmdSel As New ADODB.Command
        cmdSel.ActiveConnection = G_objService.DBConnection
        cmdSel.CommandText = "Select OrderBillID From SvcTruckBill Where TruckBillID=?"
        ' The truck-bill key is passed as a typed integer parameter rather than joined into the
        ' SQL text.
        cmdSel.Parameters.Append(cmdSel.CreateParameter("@TruckBillID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lTruckBillID))
        rsData = cmdSel.Execute()
        If rsData.EOF = False Then
            GetOrderBillIDFrmTruckBill = rsData.Fields("OrderBillID").Value
        Else
            GetOrderBillIDFrmTruckBill = -1
        End If
        rsData.Close()
    End Function

    Private Function IsInSepList(ByVal strList As String, ByVal strItem As String) As Boolean
        Dim k As Integer
        ' An empty item is rejected before the scan, so empty entries in the list never match.
        If Len(strItem) < 1 Then Return False
        For k = 1 To G_objService.SB_SeperateGetCount(strList, ",")
            If G_objService.SB_SeperateGetItem(strList, k, ",") = strItem Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Stock days count inclusively, minus the object's free days, with a floor of 0. In on the
    ''' 1st, out on the 10th gives 10, and with 3 free days, 7. A date within 10 days of 1900-01-01
    ''' counts as unset and gives 0.
    ''' </summary>
    Private Function GetStockDays(ByVal strObjNo As String) As Integer
        Dim lValue As Integer
        Dim bFree As Boolean
        Dim lFreeDay As Integer
        bFree = True
        ' Either date being unset sets the stay to 0, although free days are still subtracted
        ' below.
        If DateDiff(DateInterval.Day, #1/1/1900#, dtStockInDate) < 10 Then bFree = False
        If DateDiff(DateInterval.Day, #1/1/1900#, dtStockOutDate) < 10 Then bFree = False
        If bFree Then
            lValue = DateDiff(DateInterval.Day, dtStockInDate, dtStockOutDate) + 1
        Else
            lValue = 0
        End If
        ' Free days are subtracted even from a 0 stay, and the floor below then keeps the result
        ' at 0.
        lValue = lValue - GetFreeStkDays(strObjNo)
        If lValue < 0 Then lValue = 0
        GetStockDays = lValue
    End Function
    Private Function GetFreeStkDays(ByVal strObjNo As String) As Integer
        Dim lDay As Integer = 0
        Dim rsData As Recordset
        ' An empty object number gives 0 free days without running a query.
        If strObjNo <> "" Then
            rsData = G_objService.DB_ExecSelectSQL("Select FreeStockDays From MTObject Where ObjectNo='" & Replace(strObjNo, "'", "''") & "'", False)
            If rsData.EOF = False Then
                lDay = G_objService.SB_MyVal(rsData.Fields("FreeStockDays").Value)
            End If
        End If
        GetFreeStkDays = lDay
    End Function
    ''' <summary>
    ''' Returns the FeeGroupNo of the first TsAutoFee row priced for the object, whose number is
    ''' matched against PriceMain.CarrierNo. A port value that is empty, with its flag False, adds
    ''' no condition. A non-empty value, or a True flag, requires an exact match, so "" with True
    ''' requires that port column to be empty. There is no ORDER BY, so when several rows qualify
    ''' the database decides which one wins. Returns "" when none qualifies.
    ''' </summary>
    Private Function GetFeeGroupFromAutoFee(ByVal CustomerNo As String, ByVal LoadingPortNo As String, ByVal bLoadingPortNo As Boolean, _
                                            ByVal DischargePortNo As String, ByVal bMustDischarge As Boolean, _
                                            ByVal DeliveryPortNo As String, ByVal bMustDelivery As Boolean, _
                                            ByVal FeeWeight As String, ByVal strAttach As String) As String
        Dim rsData As Recordset
        Dim strConditions As String
        Dim strSql As String
        Dim strFeeGroup As String
        ' The object is always required. The port conditions below are added one by one.
        strConditions = " And PriceMain.CarrierNo='" & Replace(CustomerNo, "'", "''") & "'"
        ' Values are quoted with single quotes doubled. strAttach is appended to the SQL as given.
        If Len(LoadingPortNo) > 0 Or bLoadingPortNo Then strConditions = strConditions & " And TsAutoFee.LoadingPortNo='" & Replace(LoadingPortNo, "'", "''") & "'"
        If Len(DischargePortNo) > 0 Or bMustDischarge Then strConditions = strConditions & " And TsAutoFee.DischargePortNo='" & Replace(DischargePortNo, "'", "''") & "'"
        If Len(DeliveryPortNo) > 0 Or bMustDelivery Then strConditions = strConditions & " And TsAutoFee.DeliveryPortNo='" & Replace(DeliveryPortNo, "'", "''") & "'"
        strSql = G_objService.SB_AddSQLString("Select TsAutoFee.* from TsAutoFee,PriceMain Where TsAutoFee.PriceID=PriceMain.PriceID", strConditions & strAttach)
        rsData = G_objService.DB_ExecSelectSQL(strSql, False)
        strFeeGroup = ""
        If Not rsData.EOF Then
            ' Only the first row's group is returned, so extra qualifying rows are ignored.
            strFeeGroup = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value)
        End If
        GetFeeGroupFromAutoFee = strFeeGroup
    End Function
    ''' <summary>
    ''' Pay type stays -1 until a record that carries one is loaded.
    ''' </summary>
    Public Sub New()
        lPayType = -1
    End Sub
    ''' <summary>
    ''' Unit above 1: UnitType 1000 gives PerType 1 and 20–99 gives 3; others are unchanged. Unit of
    ''' 1 or less with PerType 0: the default is 1, container types get 3, UnitType 1000 gets 1, and
    ''' fee weight gets 0.
    ''' </summary>
    Private Sub SetDefPerType(ByVal lFromType As Integer, ByRef oFeeItems As FunFeeItems)
        Dim i As Integer
        For i = 0 To oFeeItems.Count - 1
            ' Lines above one unit only get PerType changed for UnitType 1000 or 20 to 99. Any
            ' PerType they already had is otherwise kept.
            If oFeeItems.Item(i).Unit > 1 Then
                If oFeeItems.Item(i).UnitType = 1000 Then
                    oFeeItems.Item(i).PerType = 1
                End If
                If oFeeItems.Item(i).UnitType >= 20 And oFeeItems.Item(i).UnitType < 100 Then
                    oFeeItems.Item(i).PerType = 3
                End If
            Else
                If oFeeItems.Item(i).PerType = 0 Then
                    oFeeItems.Item(i).PerType = 1
                    Select Case oFeeItems.Item(i).UnitType
                        Case Is >= CalvoBex.SysConst.SvcUnitTypeConstants.sv20_40GP
                            oFeeItems.Item(i).PerType = 3
                    End Select
                    If oFeeItems.Item(i).UnitType = 1000 Then
                        oFeeItems.Item(i).PerType = 1
                    End If
                    If oFeeItems.Item(i).UnitType = CalvoBex.SysConst.SvcUnitTypeConstants.svFeeWeight Then
                        oFeeItems.Item(i).PerType = 0
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only WholePartType 1100 counts as by-container.
    ''' </summary>
    Private Function IsByContainer(ByVal lWPType As Integer) As Boolean
        If lWPType = 1100 Then Return True
        Return False
    End Function

    Structure tpConHBL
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


    ''' <summary>
    ''' Runs one fee's script rule. Inputs are set only for the variables the rule declares. A parse
    ''' error is logged, but evaluation is still attempted. Exceptions are logged and not raised, so
    ''' a failing rule leaves the line unchanged.
    ''' </summary>
    Private Function Rule_MakeFee(ByVal oFee As FunFeeItem, ByVal strRule As String) As Boolean
        Try
            Dim i As Integer
            Dim strRet As String
            Dim strRuleValue As String
            Dim strRuleMsg As String
            ' CRLF pairs become LF before the rule text reaches the parser.
            strRule = strRule.Replace(vbCrLf, vbLf)
            Dim oToken As New EvaluationEngine.Parser.Token(strRule)
            If oToken.AnyErrors Then
                G_objService.Sys_WriteDebug("Rule_MakeFee_Error", oToken.LastErrorMessage)
            End If
            ' Each input is offered by name. Rule_SetParameter ignores names the rule does not
            ' declare, so a rule needs to declare only the inputs it reads.
            Rule_SetParameter(oToken, "@WT", cWeight.ToString)
            Rule_SetParameter(oToken, "@VOL", cVolumn.ToString)
            Rule_SetParameter(oToken, "@QTY", lQuantity.ToString)
            Rule_SetParameter(oToken, "@FEEWT", cFeeWeight.ToString)
            Rule_SetParameter(oToken, "@AirSeaType", lAirSeaType)
            Rule_SetParameter(oToken, "@ImExType", lImExType)
            Rule_SetParameter(oToken, "@WholePartType", lWholePartType)
            Rule_SetParameter(oToken, "@CustomerNo", strCustomerNo)
            Rule_SetParameter(oToken, "@AgentNo", strAgentNo)
            Rule_SetParameter(oToken, "@CarrierNo", strCarrierNo)
            Rule_SetParameter(oToken, "@OrderAgentNo", strOrderAgentNo)
            Rule_SetParameter(oToken, "@CustomAgentNo", strCustomAgentNo)
            Rule_SetParameter(oToken, "@StockCompanyNo", strStockCompanyNo)
            Rule_SetParameter(oToken, "@TruckCompanyNo", strTruckCompanyNo)
            Rule_SetParameter(oToken, "@ConsigneeNo", strConsigneeNo)
            Rule_SetParameter(oToken, "@SubCustomerNo", strSubCustomerNo)
            Rule_SetParameter(oToken, "@DischargeAgentNo", strDischargeAgentNo)
            Rule_SetParameter(oToken, "@NominateAgentNo", strNominateAgentNo)
            Rule_SetParameter(oToken, "@LoadingPortNo", strLoadingPortNo)
            Rule_SetParameter(oToken, "@DischargePortNo", strDischargePortNo)
            Rule_SetParameter(oToken, "@DeliveryPortNo", strDeliveryPortNo)
            Rule_SetParameter(oToken, "@LinerNo", strLinerNo)
            Rule_SetParameter(oToken, "@PayType", lPayType)
            Rule_SetParameter(oToken, "@TruckLoadNo", strTruckLoadNo)
            Rule_SetParameter(oToken, "@TruckDestNo", strTruckDestNo)
            Rule_SetParameter(oToken, "@StockInDate", dtStockInDate)
            Rule_SetParameter(oToken, "@StockOutDate", dtStockOutDate)
            Rule_SetParameter(oToken, "@TEUCount", lTEUCount)
            ' Session values from LG_GetParaStr fill the @Curr inputs, read fresh on every rule
            ' run.
            Rule_SetParameter(oToken, "@CurrUser", G_objService.LG_GetParaStr(101))
            Rule_SetParameter(oToken, "@CurrDep", G_objService.LG_GetParaStr(100))
            Rule_SetParameter(oToken, "@CurrUserCompany", G_objService.LG_GetParaStr(104))
            Rule_SetParameter(oToken, "@CurrWH", G_objService.LG_GetParaStr(110))
            Rule_SetParameter(oToken, "@CurrSection", G_objService.LG_GetParaStr(111))
            Rule_SetParameter(oToken, "@FreeStockDays", lFreeStockDays)

            Dim oEval As New EvaluationEngine.Evaluate.Evaluator(oToken)
            strRet = ""
            strRuleMsg = ""
            ' Outputs are applied only when Evaluate returns True. A failed evaluation leaves the
            ' line unchanged, though the variables are still logged below.
            If oEval.Evaluate(strRet, strRuleMsg) Then
                strRuleValue = ""
                'unitprice
                If Rule_GetParameter(oToken, "@Ret_UnitPrice", strRuleValue) Then
                    oFee.UnitPrice = G_objService.SB_MyVal(strRuleValue)
                    oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
                End If
                'unit
                If Rule_GetParameter(oToken, "@Ret_Unit", strRuleValue) Then
                    oFee.Unit = G_objService.SB_MyVal(strRuleValue)
                    oFee.FeeAmount = oFee.UnitPrice * oFee.Unit
                End If
                'FeeAmount
                If Rule_GetParameter(oToken, "@Ret_FeeAmount", strRuleValue) Then
                    oFee.FeeAmount = G_objService.SB_MyVal(strRuleValue)
                End If
                'FeeObjectNo
                If Rule_GetParameter(oToken, "@Ret_FeeObjectNo", strRuleValue) Then
                    oFee.FeeObjectNo = strRuleValue
                End If
                'FeeTypeNo
                If Rule_GetParameter(oToken, "@Ret_FeeTypeNo", strRuleValue) Then
                    oFee.FeeTypeNo = G_objService.SB_MyTrim(strRuleValue)
                End If
                'TaxAmount
                If Rule_GetParameter(oToken, "@Ret_TaxAmount", strRuleValue) Then
                    oFee.TaxAmount = G_objService.SB_MyVal(strRuleValue)
                End If
                'UnitPriceCC
                If Rule_GetParameter(oToken, "@Ret_UnitPriceCC", strRuleValue) Then
                    oFee.UnitPriceCC = G_objService.SB_MyVal(strRuleValue)
                End If
                'AccountType
                If Rule_GetParameter(oToken, "@Ret_AccountType", strRuleValue) Then
                    ' Account, credit/debit, currency and PerType are converted with SB_MyVal, so
                    ' the rule must return their numeric codes.
                    oFee.AccountType = G_objService.SB_MyVal(strRuleValue)
                End If
                'ClassNo
                If Rule_GetParameter(oToken, "@Ret_ClassNo", strRuleValue) Then
                    oFee.ClassNo = G_objService.SB_MyTrim(strRuleValue)
                End If
                'CreditDebitType
                If Rule_GetParameter(oToken, "@Ret_CreditDebitType", strRuleValue) Then
                    oFee.CreditDebitType = G_objService.SB_MyVal(strRuleValue)
                End If
                'CurrencyType
                If Rule_GetParameter(oToken, "@Ret_CurrencyType", strRuleValue) Then
                    oFee.CurrencyType = G_objService.SB_MyVal(strRuleValue)
                End If
                'FeeNote
                If Rule_GetParameter(oToken, "@Ret_FeeNote", strRuleValue) Then
                    oFee.FeeNote = G_objService.SB_MyTrim(strRuleValue)
                End If
                'PerType
                If Rule_GetParameter(oToken, "@Ret_PerType", strRuleValue) Then
                    oFee.PerType = G_objService.SB_MyVal(strRuleValue)
                End If
            End If
            ' Every variable's final value is logged after each run, including runs where
            ' evaluation failed.
            strRuleMsg = ""
            For i = 0 To oToken.Variables.Count - 1
                strRuleMsg = strRuleMsg & oToken.Variables.Item(i).VariableName & "==" & oToken.Variables.Item(i).VariableValue & vbCrLf
            Next
            G_objService.Sys_WriteDebug("Rule_MakeFee_Debug", strRuleMsg)

        Catch ex As Exception
            ' Any exception, including one from parsing or from an output conversion, is logged
            ' here. Outputs already applied before the failure stay on the line.
            G_objService.Sys_WriteDebug("Rule_MakeFee_Exception", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Names match after trimming and ignoring case, and only the first match is set. A variable
    ''' the rule does not declare is skipped.
    ''' </summary>
    Private Function Rule_SetParameter(ByVal oToken As EvaluationEngine.Parser.Token, ByVal strParaName As String, ByVal strParaValue As String) As Boolean
        strParaName = strParaName.Trim.ToLower
        For i As Integer = 0 To oToken.Variables.Count - 1
            ' Only the searched name is trimmed. The rule's own variable names are compared
            ' lower-cased but not trimmed.
            If oToken.Variables.Item(i).VariableName.ToLower = strParaName Then
                oToken.Variables.Item(i).VariableValue = strParaValue
                Return True
            End If
        Next
        Return False
    End Function

    Private Function Rule_GetParameter(ByVal oToken As EvaluationEngine.Parser.Token, ByVal strParaName As String, ByRef strParaValue As String) As Boolean
        ' The output is reset first, so a name that is not declared leaves no value from an
        ' earlier call.
        strParaValue = ""
        strParaName = strParaName.Trim.ToLower
        For i As Integer = 0 To oToken.Variables.Count - 1
            If oToken.Variables.Item(i).VariableName.ToLower = strParaName Then
                strParaValue = oToken.Variables.Item(i).VariableValue
                Return True
            End If
        Next
        Return False
    End Function

End Class
