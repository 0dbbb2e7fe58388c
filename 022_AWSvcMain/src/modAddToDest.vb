' Turns one fee item from a FunFeeItems collection, picked by index, into a saved fee record of
' one of three kinds: an order fee, a price-customer fee or an HBL fee. Each function creates the
' record object and calls SetService on it before filling any field. It then copies the item's fee
' fields, adds the bill or customer ids from its arguments, and returns the Boolean result of
' SaveToDB. The order and price-customer functions also stamp today's date and the service
' parameter strings 100 and 101.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst


Module modAddToDest

    ''' <summary>
    ''' Besides the item's fields, the record gets the order and HBL bill ids and five Out ids. The
    ''' value of service parameter 101 is written as LatestPersonNo here and may also become
    ''' MakingPersonNo below.
    ''' </summary>
    Function AddToOrderFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByRef oOrderFees As FunFeeItems, ByVal lOrderBillID As Integer, ByVal lHBillID As Integer, ByVal lOut1ID As Integer, ByVal lOut2ID As Integer, ByVal lOut3ID As Integer, ByVal lOut4ID As Integer, ByVal lOut5ID As Integer) As Boolean
        '== 本函数根据传入的lindex找到数组中相应的单元，再装入费用等到单票费用表
        Dim oTemptOrderFee As SvcOrderFee
        Dim oTempFee As FunFeeItem

        oTemptOrderFee = New SvcOrderFee
        oTemptOrderFee.SetService(G_objService)
        oTempFee = oOrderFees.Item(lIndex)
        oTemptOrderFee.OrderBillID = lOrderBillID
        oTemptOrderFee.HBillID = lHBillID
        oTemptOrderFee.FeeObjectNo = oTempFee.FeeObjectNo
        oTemptOrderFee.FeeTypeNo = oTempFee.FeeTypeNo
        oTemptOrderFee.Unit = oTempFee.Unit
        oTemptOrderFee.UnitPrice = oTempFee.UnitPrice
        oTemptOrderFee.FeeAmount = oTempFee.FeeAmount
        oTemptOrderFee.CreditDebitType = oTempFee.CreditDebitType
        oTemptOrderFee.CurrencyType = oTempFee.CurrencyType
        oTemptOrderFee.AccountType = oTempFee.AccountType
        oTemptOrderFee.FeeNote = oTempFee.FeeNote
        oTemptOrderFee.FeePayType = oTempFee.FeePayType
        ' PrintAmount is read back from the FeeAmount just copied, so it always equals the item's
        ' amount.
        oTemptOrderFee.PrintAmount = oTemptOrderFee.FeeAmount
        oTemptOrderFee.MakingDate = DateAndTime.Today
        oTemptOrderFee.LatestDate = DateAndTime.Today
        oTemptOrderFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        oTemptOrderFee.ClassNo = oTempFee.ClassNo
        oTemptOrderFee.Out1ID = lOut1ID
        oTemptOrderFee.Out2ID = lOut2ID
        oTemptOrderFee.Out3ID = lOut3ID
        oTemptOrderFee.Out4ID = lOut4ID
        oTemptOrderFee.Out5ID = lOut5ID
        ' Department and making person are filled only when the new object still holds an empty
        ' string, so values the object already has are kept.
        If oTemptOrderFee.DepartmentNo = "" Then oTemptOrderFee.DepartmentNo = G_objService.LG_GetParaStr(100)
        If oTemptOrderFee.MakingPersonNo = "" Then oTemptOrderFee.MakingPersonNo = G_objService.LG_GetParaStr(101)

        AddToOrderFee = oTemptOrderFee.SaveToDB()
    End Function

    ''' <summary>
    ''' Unlike AddToOrderFee, department and making person are set unconditionally, and no ClassNo
    ''' or Out ids are copied; the record is keyed only by lPriCustomerID.
    ''' </summary>
    Function AddToPriCusFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByRef oOrderFees As FunFeeItems, ByVal lPriCustomerID As Integer) As Boolean
        Dim oTempFee As FunFeeItem
        Dim oPreCusFee As PriceCustomerFee

        oPreCusFee = New PriceCustomerFee
        oPreCusFee.SetService(G_objService)
        '== get row ,and add
        oTempFee = oOrderFees.Item(lIndex)
        oPreCusFee.PriCustomerID = lPriCustomerID
        oPreCusFee.FeeObjectNo = oTempFee.FeeObjectNo
        oPreCusFee.FeeTypeNo = oTempFee.FeeTypeNo
        oPreCusFee.Unit = oTempFee.Unit
        oPreCusFee.UnitPrice = oTempFee.UnitPrice
        oPreCusFee.FeeAmount = oTempFee.FeeAmount
        oPreCusFee.CreditDebitType = oTempFee.CreditDebitType
        oPreCusFee.CurrencyType = oTempFee.CurrencyType
        oPreCusFee.AccountType = oTempFee.AccountType
        oPreCusFee.FeeNote = oTempFee.FeeNote
        oPreCusFee.FeePayType = oTempFee.FeePayType
        oPreCusFee.PrintAmount = oTempFee.FeeAmount
        oPreCusFee.MakingDate = DateAndTime.Today
        oPreCusFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        oPreCusFee.LatestDate = DateAndTime.Today
        oPreCusFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        oPreCusFee.DepartmentNo = G_objService.LG_GetParaStr(100)

        AddToPriCusFee = oPreCusFee.SaveToDB()
    End Function

    ''' <summary>
    ''' Only a subset of fields is copied, and no dates or person numbers are stamped. The item's
    ''' UnitType1 is stored as PerType.
    ''' </summary>
    Function AddToHBLFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByVal oOrderFees As FunFeeItems, ByVal lOrderBillID As Integer, ByVal lHBillID As Integer) As Boolean
        Dim oTempFee As FunFeeItem
        Dim oHBLFee As SvcHBLFee

        oHBLFee = New SvcHBLFee
        oHBLFee.SetService(G_objService)
        oTempFee = oOrderFees.Item(lIndex)
        oHBLFee.OrderBillID = lOrderBillID
        oHBLFee.HBillID = lHBillID
        oHBLFee.FeeTypeNo = oTempFee.FeeTypeNo
        ' This must follow the FeeTypeNo assignment, because the fee type name is looked up from
        ' the record's own FeeTypeNo through MT_GetFieldContent.
        oHBLFee.FeeTypeName = G_objService.MT_GetFieldContent(MaintainTypeConstants.FEETYPE_ID, oHBLFee.FeeTypeNo)
        oHBLFee.Unit = oTempFee.Unit
        oHBLFee.UnitPrice = oTempFee.UnitPrice
        oHBLFee.UnitType = oTempFee.UnitType
        oHBLFee.PerType = oTempFee.UnitType1
        oHBLFee.FeeAmount = oTempFee.FeeAmount
        oHBLFee.CurrencyType = oTempFee.CurrencyType
        oHBLFee.FeePayType = oTempFee.FeePayType
        AddToHBLFee = oHBLFee.SaveToDB()
    End Function

End Module
