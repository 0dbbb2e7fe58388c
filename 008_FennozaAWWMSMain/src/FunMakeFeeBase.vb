' Turns a list of fee rules into order fees for one shipment, either income or cost. A caller
' first fills the public fields with the shipment's parties, quantities, weights and car type,
' then calls MakeAutoFee with the rule list. MakeAutoFee fills each rule's missing fee object from
' the party fields and its missing unit count from the quantity fields. It then prices each rule
' with a minimum-fee floor, drops truck-count rules for other car types, and passes the rest to
' SubMakeToOrderFee. Check messages build up in strErrorMsg and are read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex
Imports AWSvcMain
Imports CalvoBex.basConstant
Imports CalvoBex.SysConst

Partial Public Class FunMakeFeeBase
    Inherits SysBaseCargo

    '生成费用,通用函数
    '用途:1:生成应收  2:生成应付

    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' SubCheckFeeItemValid appends one line per checked fee to this text, and ErrorMessage returns
    ''' it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Rule list set by MakeAutoFee, then read and changed by SubCheckFeeItems and the car-type
    ''' filter.
    ''' </summary>
    Private oFeeRuleList As FunFeeItems

    ''' <summary>
    ''' Cleared at the start of each MakeAutoFee call; FunMakeFeeFM.CopyFeeItems reads its items as
    ''' SvcOrderFee.
    ''' </summary>
    Public oDestFeeList As New ArrayList  '结果 SvcOrderFee

    '以下为根据具体情况传入的变量

    '公共
    Public lAirSeaType As Integer = 0       '空运海运
    Public lImExType As Integer = 0       '进出口
    Public lWholePartType As Integer = 1101  '整拼类型 1101:整柜  1102:拼箱
    Public strCustomerNo As String = ""         '客户编号
    Public strFeeObjectNo As String = ""        '费用对象编号

    Public strAgentNo As String = ""       'WMSOutMain.AgentNo,        WMSInMain.AgentNo     
    Public strCarrierNo As String = ""       'WMSOutMain.CarrierNo,     WMSInMain.CarrierNo
    Public strOrderAgentNo As String = ""       'WMSOutMain.OrderAgentNo,  WMSInMain.OrderAgentNo
    Public strCustomAgentNo As String = ""       'WMSOutMain.CustomAgentNo, WMSInMain.CustomAgentNo
    Public strStockCompanyNo As String = ""       'WMSOutMain.WareHouseNo,   WMSInMain.WareHouseNo
    Public strTruckCompanyNo As String = ""       'WMSOutMain.TruckCompanyNo,    WMSInMain.TruckCompanyNo
    Public strConsigneeNo As String = ""       'WMSOutMain.ConsigneeNo,   WMSInMain.ConsigneeNo
    Public strSubCustomerNo As String = ""       'WMSOutMain.SubCustomerNo,   WMSInMain.SubCustomerNo

    Public strDischargeAgentNo As String = ""       'WMSOutMain.DischargeAgentNo  WMSInMain.DischargeAgentNo
    Public strNominateAgentNo As String = ""       'WMSOutMain.NominateAgentNo   WMSInMain.NominateAgentNo
    Public strShipperNo As String = ""       'WMSOutMain.ShipperNo         WMSInMain.ShipperNo
    Public strNotifierNo As String = ""       'WMSOutMain.NotifierNo        WMSInMain.NotifierNo

    Public strLoadingPortNo As String = ""
    Public strDischargePortNo As String = ""
    Public strDeliveryPortNo As String = ""
    Public strLinerNo As String = ""

    Public lPayType As Integer              'WMSOutMain.PayType
    Public lLEACount As Integer = 0
    Public lSEACount As Integer = 0
    Public lCertifyFlag As Integer = 0
    Public lTranshipFlag As Integer = 0
    Public lNominate As Integer = 0         '指定Nominate 出货时由WMSOutMain.NominateFlag
    Public dtStockInDate As Date          '入库时间
    Public dtStockOutDate As Date          '出库时间
    Public lFreeStockDays As Integer = 0    '免仓租天数

    Public lQuantity As Decimal = 0  '数量
    ''' <summary>
    ''' cWeight and cVolumn feed SubCvtUnit in three ways: the weight and volume units use them
    ''' directly, the _Ton units divide them by 1000, and the M3OrTon unit compares the charge on
    ''' each to pick one.
    ''' </summary>
    Public cWeight As Decimal = 0    '根据搬运单位计算后的重量或体积(20~59)
    Public cVolumn As Decimal = 0    '根据搬运单位计算后的重量或体积(20~59)
    Public cFeeWeight As Decimal = 0    '计费重量
    Public cNewWtCount As Decimal = 0    '码单重量
    Public cConQtyCount As Decimal = 0    '集装箱数量  (等于 TEU+FEU  )

    Public cWMSPalletCount As Decimal = 0    'Pallet数量
    Public cWMSPkgQty As Decimal = 0    '包装数量

    Public strWMSInVenderNo As String = ""       'WMSInMain.VenderNo
    Public strWMSInBuyAgentNo As String = ""       'WMSInMain.BuyAgentNo
    Public strWMSOutBuyerNo As String = ""       'WMSOutMain.BuyerNo
    Public strWMSOutBuyAgentNo As String = ""       'WMSOutMain.BuyAgentNo
    Public strWMSOutVenderNo As String = ""       'WMSOutMain.VenderNo

    Public lTEUCount As Integer = 0         '20英尺个数
    Public lFEUCount As Integer = 0         '40英尺个数
    Public strAllConTypeNo As String = ""         '所有集装箱类型编号，分号分隔
    Public strAllConCount As String = ""         '所有集装箱数量，钢琴分号分隔
    Public strAllConCost As String = ""
    Public strAllConStatus As String = ""

    Public lOut1ID As Integer = -1
    Public lOut2ID As Integer = -1
    Public lOut3ID As Integer = -1
    Public lOut4ID As Integer = -1
    Public lOut5ID As Integer = -1

    Public lCarMatchType As Integer = 0
    ''' <summary>
    ''' New sets this to -1, overriding the 0 initializer. MakeAutoFee keeps a truck-count rule only
    ''' when its CarType equals this value, so callers set it before the call.
    ''' </summary>
    Public lCarType As Integer = 0
    Public strCarCode As String = ""
    Public strDriverNo As String = ""
    Public strDriverObjNo As String = ""
    Public strDriver1No As String = ""
    Public strDriver1ObjNo As String = ""
    Public strGuardNo As String = ""
    Public strGuardObjNo As String = ""

    Public strTruckLoadNo As String = ""         '装货地
    Public strTruckDestNo As String = ""         '目的地

    Public lB2CCount As Integer = 0

#Region "Function"
    ''' <summary>
    ''' Stores the server in the shared G_objService only when its database is connected; for a
    ''' disconnected server it returns False and leaves G_objService as it was.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    '-------------------------------------------
    ' Property       : ObjStatus
    '-------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    '-----------------------------------------------
    'Property      : ErrorMessage
    'Function      : 返回错误信息。
    '-----------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '-----------------------------------------------
    'Method        : MakeAutoFee
    'Function      : Fee Rule List Check 规则
    '-----------------------------------------------
    Public Function MakeAutoFee(ByVal oFeeRule As FunFeeItems) As Boolean
        ' The order matters: SubCheckFeeItems fills and prices every rule, then the car-type
        ' filter removes rules, and only then does SubMakeToOrderFee run on what is left. Returns
        ' True once these steps finish.
        Dim J As Integer

        ''Fee Rule List Check 规则 ,生成自动费用项目
        oFeeRuleList = oFeeRule

        'Class全局变量赋予初值，防止混淆   ''strCustomerNo Public重载
        oDestFeeList.Clear()


        SubCheckFeeItems()

        '按车型，不符合的清除
        For J = oFeeRuleList.Count - 1 To 0 Step -1
            ' The loop walks from the end so Remove(J) only shifts items already visited. Example:
            ' with lCarType 2, a truck-count rule with CarType 2 stays and one with CarType 0 is
            ' dropped; rules of other unit types stay whatever their CarType.
            If oFeeRuleList.Item(J).UnitType = SvcUnitTypeConstants.iUnitTypeTruckCount Then
                If oFeeRuleList.Item(J).CarType <> lCarType Then
                    oFeeRuleList.Remove(J)
                End If
            End If
        Next
        SubMakeToOrderFee()


        Return True

    End Function


    ' 功能: 检查FeeItem项目
    ' 参数:  oFeeItem As FunFeeItem：   [in]  
    ' 返回: 
    Private Function SubCheckFeeItemValid(ByRef oFeeItem As FunFeeItem, ByVal lIndex As Integer) As Boolean


        ' Fee object, fee type and amount must all be present. An amount whose absolute value is
        ' under 0.001 counts as empty, so 0.0005 fails while a negative amount passes. Either way
        ' one line numbered lIndex + 1 (from 1) is appended to strErrorMsg.
        Dim strMsg As String = ""
        Dim bAll As Boolean
        bAll = True
        If oFeeItem.FeeObjectNo = "" Then
            strMsg = strMsg & "费用对象-"
            bAll = False
        End If
        If oFeeItem.FeeTypeNo = "" Then
            strMsg = strMsg & "费用类型-"
            bAll = False
        End If

        If System.Math.Abs(oFeeItem.FeeAmount) < 0.001 Then
            strMsg = strMsg & "费用金额-"
            bAll = False
        End If

        If Not bAll Then
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用: " & strMsg & "不能为空!" & vbCrLf
        Else
            strErrorMsg = strErrorMsg & "第" & lIndex + 1 & "个费用添加成功!" & vbCrLf
        End If

        Return bAll

    End Function

    ' 功能: 检查FeeItem项目
    ' 参数:  oFeeItems As FunFeeItems：   [in]  
    ' 返回: 
    Private Sub SubCheckFeeItems()
        ' Fee object and unit are derived only when blank or zero, so values already set on a rule
        ' take precedence.
        Dim J As Integer
        Dim oFeeItem As FunFeeItem

        For J = 0 To oFeeRuleList.Count - 1
            oFeeItem = oFeeRuleList.Item(J)
            If oFeeItem.FeeObjectNo.Length = 0 Then
                oFeeItem.FeeObjectNo = SubCvtObjectNo(oFeeItem.FeeObjectType)
            End If


            If oFeeItem.Unit = 0 Then
                oFeeItem.Unit = SubCvtUnit(oFeeItem.UnitType, oFeeItem.FeeObjectNo, oFeeItem)
            End If

            ' FeeAmount is recomputed only when both price and unit are nonzero; otherwise any
            ' preset amount is kept. Example: Unit 3.5 times UnitPrice 10 gives 35.00.
            If oFeeItem.UnitPrice <> 0 And oFeeItem.Unit <> 0 Then
                oFeeItem.FeeAmount = System.Math.Round(oFeeItem.Unit * oFeeItem.UnitPrice, 2)
            End If

            '自动计算最低收费 Add  2008/06/08
            If oFeeItem.MinFee > 0 Then
                ' A minimum fee above the amount turns the item into one unit at the minimum
                ' price: with MinFee 50, the 35.00 above becomes Unit 1, UnitPrice 50, FeeAmount
                ' 50. A MinFee of 0 or less skips this.
                If oFeeItem.FeeAmount < oFeeItem.MinFee Then
                    oFeeItem.Unit = 1
                    oFeeItem.UnitPrice = oFeeItem.MinFee
                    oFeeItem.FeeAmount = System.Math.Round(oFeeItem.MinFee, 2)
                End If
            End If
        Next J
    End Sub

    '转换数量 默认转Out搬运单位转数量
    ' Ret:  Decimal
    ' Args: lUnitType As SvcUnitTypeConstants     :   [in]  
    Private Function SubCvtUnit(ByVal lUnitType As SvcUnitTypeConstants, ByVal strObjNo As String, ByVal oFeeItem As FunFeeItem) As Decimal

        ' Picks the quantity field that matches the unit type; types not listed return 0. Select
        ' Case takes the first match, so the named types are tested before the catch-all at or
        ' above iUnitTypeFixAmount.
        SubCvtUnit = 0

        Select Case lUnitType
            Case SvcUnitTypeConstants.iUnitTypeWeight  '吨 KGS
                SubCvtUnit = cWeight
            Case SvcUnitTypeConstants.iUnitTypeVolume  '立方米 CMB
                SubCvtUnit = cVolumn
            Case SvcUnitTypeConstants.iUnitTypeTEU
                SubCvtUnit = lTEUCount
            Case SvcUnitTypeConstants.iUnitTypeTruckCount '车趟数 CAR
                SubCvtUnit = 1
            Case SvcUnitTypeConstants.iUnitTypeFeeCalcWT
                SubCvtUnit = cFeeWeight

            Case SvcUnitTypeConstants.iUnitTypeQty    '数量  ''2008/05/22
                SubCvtUnit = lQuantity

            Case SvcUnitTypeConstants.iUnitTypeFEU
                SubCvtUnit = lFEUCount

            Case SvcUnitTypeConstants.iUnitTypeWMSPallets  'WMS Pallets  WMSPalletCount
                SubCvtUnit = cWMSPalletCount

            Case SvcUnitTypeConstants.iUnitTypeWMSPkgQty  'WMS PKG个数 根据寄存户定义的包装
                SubCvtUnit = cWMSPkgQty

            Case SvcUnitTypeConstants.iUnitTypeB2CCount  ' B2C客户 专用
                SubCvtUnit = lB2CCount
            Case SvcUnitTypeConstants.iUnitTypeFeeCalcWT_Ton
                ' The _Ton variants divide by 1000: cFeeWeight 2500 gives 2.5.
                SubCvtUnit = cFeeWeight / 1000
            Case SvcUnitTypeConstants.iUnitTypeWeight_Ton '吨 KGS
                SubCvtUnit = cWeight / 1000
            Case SvcUnitTypeConstants.iUnitTypeQty_Ton    '数量  ''2008/05/22
                SubCvtUnit = lQuantity / 1000
            Case SvcUnitTypeConstants.iUnitTypeM3OrTon
                ' Charges whichever basis costs more and sets UnitPrice to match. Example:
                ' UnitPrice 10, cWeight 2, UnitPriceCC 8, cVolumn 3 compares 20 with 24, so volume
                ' wins with UnitPrice 8 and unit 3. A tie also goes to volume.
                If oFeeItem.UnitPrice * cWeight > (oFeeItem.UnitPriceCC) * cVolumn Then
                    oFeeItem.UnitPrice = oFeeItem.UnitPrice
                    SubCvtUnit = cWeight
                Else
                    oFeeItem.UnitPrice = oFeeItem.UnitPriceCC
                    SubCvtUnit = cVolumn
                End If
            Case Is >= SvcUnitTypeConstants.iUnitTypeFixAmount 'Fix Amount 只有20个Out搬运单位
                ' Any type from iUnitTypeFixAmount up counts as one unit, so the fee equals the
                ' unit price.
                SubCvtUnit = 1

        End Select

    End Function

    '转换费用对象编号 
    'args: lObjectType As SvcTabFeeObjectConstants    费用对象类型
    Private Function SubCvtObjectNo(ByVal lObjectType As SvcTabFeeObjectConstants) As String


        ' Object types not listed give an empty string, so such a rule keeps no fee object.
        SubCvtObjectNo = ""

        Select Case lObjectType

            Case SvcTabFeeObjectConstants.iTypeFeeObject
                SubCvtObjectNo = strFeeObjectNo

            Case SvcTabFeeObjectConstants.iTypeStockCompany
                SubCvtObjectNo = strStockCompanyNo

            Case SvcTabFeeObjectConstants.iTypeTruckCompany
                SubCvtObjectNo = strTruckCompanyNo

            Case SvcTabFeeObjectConstants.iTypeConsigneeNo
                SubCvtObjectNo = strConsigneeNo

            Case SvcTabFeeObjectConstants.iTypeWMSInVender
                SubCvtObjectNo = strWMSInVenderNo

            Case SvcTabFeeObjectConstants.iTypeWMSInBuyAgent
                SubCvtObjectNo = strWMSInBuyAgentNo

            Case SvcTabFeeObjectConstants.iTypeWMSOutBuyer
                SubCvtObjectNo = strWMSOutBuyerNo

            Case SvcTabFeeObjectConstants.iTypeWMSOutBuyAgent
                SubCvtObjectNo = strWMSOutBuyAgentNo

        End Select


    End Function

#End Region


#Region "Class Init Terminate Events"

    Private Sub Class_Initialize_Renamed()

        ' Runs from New after the field initializers, so these -1 values replace them.
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1

        lCarType = -1
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


#End Region

    Dim lOPTabType As Integer = 0  '0:OrderFee 1:Out 2:In 3:ToCar
End Class
