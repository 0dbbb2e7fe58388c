' Extends the partial SysConst class with numeric codes that tell order and bill kinds apart. The
' kinds are grouped in ranges such as 100, 200–271, 500, 600, 700 and 800.
Partial Public Class SysConst

    Public Enum SysOBLInnerType
        OrderBillNvocc = 0
        OrderBillTruck = 100
        OrderBillWMSIn = 200
        OrderBillWMSOut = 250
        OrderBillWMSStkFee = 257
        OrderBillWMSInventory = 258
        OrderBillWMSMorgage = 259
        OrderBillWMSPrc = 260
        OrderBillWMSSelect = 261
        OrderBillWMSValue = 270
        OrderBillWMSOther = 271
        OrderBillB2CBooking = 500
        OrderBillExprIn = 600
        OrderBillExprOut = 601
        OrderBillMMSIn = 700
        OrderBillMMSOut = 701
        OrderBillDRPFin = 800

        ''' <summary>
        ''' This member is listed last, but its value of 182 falls between the truck and
        ''' warehouse-in codes.
        ''' </summary>
        OrderBillTMSOrder = 182
    End Enum
End Class
