' Copies one fee item, picked by index from a FunFeeItems collection, into a new persistence
' object and writes it to the database, for three destinations: order fees, price-customer fees
' and house-bill fees. Each function creates a fresh object and binds it to the passed service
' with SetService before setting any field. It then maps the item's fields across, stamps audit
' fields where the destination has them, and returns the Boolean from SaveToDB. The collection is
' only read; callers choose which item to copy and which destination keys to use.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

Module modAddToDest
    ''' <summary>
    ''' Saves item lIndex as an order fee linked to the given order bill, house bill and five Out
    ''' IDs. It returns SaveToDB's result, so False means the row was not written.
    ''' </summary>
    Public Function AddToOrderFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByRef oOrderFees As FunFeeItems, ByVal lOrderBillID As Integer _
                                , ByVal lHBillID As Integer, ByVal lOut1ID As Integer, ByVal lOut2ID As Integer, ByVal lOut3ID As Integer, ByVal lOut4ID As Integer _
                                , ByVal lOut5ID As Integer) As Boolean
        Dim objSvcOrderFee As New SvcOrderFee
        ' SetService runs first so the object has its service before any field is set or saved.
        objSvcOrderFee.SetService(G_objService)
        Dim oAFee As FunFeeItem
        oAFee = oOrderFees.Item(lIndex)
        objSvcOrderFee.OrderBillID = lOrderBillID
        objSvcOrderFee.HBillID = lHBillID
        objSvcOrderFee.FeeObjectNo = oAFee.FeeObjectNo
        objSvcOrderFee.FeeTypeNo = oAFee.FeeTypeNo
        objSvcOrderFee.Unit = oAFee.Unit
        objSvcOrderFee.UnitPrice = oAFee.UnitPrice
        objSvcOrderFee.FeeAmount = oAFee.FeeAmount
        objSvcOrderFee.CreditDebitType = oAFee.CreditDebitType
        objSvcOrderFee.CurrencyType = oAFee.CurrencyType
        objSvcOrderFee.AccountType = oAFee.AccountType
        objSvcOrderFee.FeeNote = oAFee.FeeNote
        objSvcOrderFee.FeePayType = oAFee.FeePayType
        ' The printed amount starts equal to the fee amount just copied, so a fee of 300 prints
        ' 300.
        objSvcOrderFee.PrintAmount = objSvcOrderFee.FeeAmount
        objSvcOrderFee.MakingDate = Today
        objSvcOrderFee.LatestDate = Today
        ' The last-editor number is read from system parameter 101; the same parameter can also
        ' fill MakingPersonNo below.
        objSvcOrderFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        objSvcOrderFee.ClassNo = oAFee.ClassNo
        objSvcOrderFee.Out1ID = lOut1ID
        objSvcOrderFee.Out2ID = lOut2ID
        objSvcOrderFee.Out3ID = lOut3ID
        objSvcOrderFee.Out4ID = lOut4ID
        objSvcOrderFee.Out5ID = lOut5ID

        ' Department and maker are filled from parameters 100 and 101 only when the new object
        ' holds an empty string there, so a value it already carries is kept.
        If objSvcOrderFee.DepartmentNo = "" Then objSvcOrderFee.DepartmentNo = G_objService.LG_GetParaStr(100)
        If objSvcOrderFee.MakingPersonNo = "" Then objSvcOrderFee.MakingPersonNo = G_objService.LG_GetParaStr(101)

        Return objSvcOrderFee.SaveToDB
    End Function
    ''' <summary>
    ''' Saves item lIndex as a fee of the given price-customer record. Unlike AddToOrderFee,
    ''' department and maker are set unconditionally, and there is no ClassNo or Out ID.
    ''' </summary>
    Public Function AddToPriCusFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByRef oOrderFees As FunFeeItems, ByVal lPriCustomerID As Integer) As Boolean
        Dim objPriCusFee As New PriceCustomerFee
        objPriCusFee.SetService(G_objService)
        Dim oAFee As FunFeeItem
        oAFee = oOrderFees.Item(lIndex)
        objPriCusFee.PriCustomerID = lPriCustomerID
        objPriCusFee.FeeObjectNo = oAFee.FeeObjectNo
        objPriCusFee.FeeTypeNo = oAFee.FeeTypeNo
        objPriCusFee.Unit = oAFee.Unit
        objPriCusFee.UnitPrice = oAFee.UnitPrice
        objPriCusFee.FeeAmount = oAFee.FeeAmount
        objPriCusFee.CreditDebitType = oAFee.CreditDebitType
        objPriCusFee.CurrencyType = oAFee.CurrencyType
        objPriCusFee.AccountType = oAFee.AccountType
        objPriCusFee.FeeNote = oAFee.FeeNote
        objPriCusFee.FeePayType = oAFee.FeePayType
        objPriCusFee.PrintAmount = oAFee.FeeAmount
        objPriCusFee.MakingDate = Today
        objPriCusFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objPriCusFee.LatestDate = Today
        objPriCusFee.LatestPersonNo = G_objService.LG_GetParaStr(101)
        objPriCusFee.DepartmentNo = G_objService.LG_GetParaStr(100)
        Return objPriCusFee.SaveToDB
    End Function
    ''' <summary>
    ''' Saves item lIndex as a house-bill fee. It carries fewer fields than the order fee: no
    ''' credit/debit type, account type, note or audit stamps.
    ''' </summary>
    Public Function AddToHBLFee(ByVal G_objService As CalvoBex.SysServer, ByVal lIndex As Integer, ByVal oOrderFees As FunFeeItems, ByVal lOrderBillID As Integer _
                                , ByVal lHBillID As Integer) As Boolean
        Dim objHBLFee As New SvcHBLFee
        objHBLFee.SetService(G_objService)
        Dim oAFee As FunFeeItem
        oAFee = oOrderFees.Item(lIndex)
        objHBLFee.OrderBillID = lOrderBillID
        objHBLFee.HBillID = lHBillID
        objHBLFee.FeeTypeNo = oAFee.FeeTypeNo
        ' The fee type name is looked up in the TsFeeName maintenance list by the fee type number,
        ' so the saved row holds both the number and the name.
        objHBLFee.FeeTypeName = G_objService.MT_GetFieldContent(MaintainTypeConstants.TsFeeName, objHBLFee.FeeTypeNo)
        objHBLFee.Unit = oAFee.Unit
        objHBLFee.UnitPrice = oAFee.UnitPrice
        objHBLFee.UnitType = oAFee.UnitType
        objHBLFee.PerType = oAFee.UnitType1       '计费数量单位 
        objHBLFee.FeeAmount = oAFee.FeeAmount
        objHBLFee.CurrencyType = oAFee.CurrencyType
        objHBLFee.FeePayType = oAFee.FeePayType
        Return objHBLFee.SaveToDB
    End Function
End Module
