' Holds one stock-fee item record in memory, on top of CalvoBex.SysBaseCargo. The record has four
' integer identifiers, five overall decimal totals, and numbered blocks of in, out and stock
' weights with a day count, unit price and fee total. Each property stores and returns its own
' backing field, and no member computes one value from another, so totals and per-block figures
' stay exactly as callers set them. Most setters call ChangeObjStatus only when the new value
' differs from the stored one; StkFeeMakeItemID and ObjStatus assign without that call. SetService
' attaches a server to G_objService only when it reports a live database connection, and
' ErrorMessage exposes strErrorMsg read-only.
Partial Public Class WMSOPStkFeeMakeItem
    Inherits CalvoBex.SysBaseCargo

    '-- 对象状态 --'
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CType(0, CalvoBex.SysConst.SysObjStatusConstants)

    '-- 错误信息接收变量 --'

    '-- 表段变量 --'

    Dim strWareHouseNo As String

    ''' <summary>
    ''' Leaves all initial field setup to SetDefaultNew and assigns nothing itself. The weights,
    ''' days and prices therefore start with whatever values that call leaves. lObjStatus starts at
    ''' the enum member numbered 0, as declared, unless SetDefaultNew changes it.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Returns whether the server was accepted. The connection check runs before any assignment, so
    ''' a server that reports no connection never replaces G_objService. If a connected server was
    ''' set earlier and a disconnected one is passed now, the earlier one stays and the caller gets
    ''' False. Passing Nothing makes the DB_IsConnect call raise a NullReferenceException instead of
    ''' returning False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            ' A True return guarantees that G_objService now refers to this exact objSvc instance.
            G_objService = objSvc
            Return True
        Else
            ' This path does not write strErrorMsg, so ErrorMessage gives no reason for a False
            ' result from this method.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Unlike the data properties, assigning this never calls ChangeObjStatus. Code can therefore
    ''' set a status value directly without the assignment itself counting as a data change.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The guard only skips a redundant write; in both branches lObjStatus equals Value
            ' afterwards.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns strErrorMsg as it currently stands. The property has no setter, so callers can read
    ''' the text but cannot clear it through this property.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '-- 表段属性 --'

#Region "表段属性"

#Region "0"

#Region "StkFeeMakeItemID 属性"
    ''' <summary>
    ''' This is the one data setter that neither compares with the old value nor calls
    ''' ChangeObjStatus. Changing the identifier, for example from 0 to 42, therefore replaces the
    ''' key without touching ObjStatus.
    ''' </summary>
    Public Property StkFeeMakeItemID() As Integer
        Get
            Return lStkFeeMakeItemID
        End Get
        Set(ByVal Value As Integer)
            lStkFeeMakeItemID = Value
        End Set
    End Property
#End Region

#Region "StkFeeMakeID 属性"
    ''' <summary>
    ''' Identifier changes count as data changes here. With 7 stored, assigning 7 does nothing,
    ''' while assigning 8 stores 8 and then calls ChangeObjStatus.
    ''' </summary>
    Public Property StkFeeMakeID() As Integer
        Get
            Return lStkFeeMakeID
        End Get
        Set(ByVal Value As Integer)
            If lStkFeeMakeID <> Value Then
                lStkFeeMakeID = Value
                ' ChangeObjStatus runs after the field is updated, so at the moment of the call
                ' the new value is already in place. The same order holds for every guarded setter
                ' below.
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "InItemID 属性"
    ''' <summary>
    ''' Integer equality decides the change. Writing back the value that was just read leaves the
    ''' status alone.
    ''' </summary>
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OrderFeeID 属性"
    ''' <summary>
    ''' No range is checked: 0 or a negative number is stored, and it still calls ChangeObjStatus if
    ''' it differs from the old value.
    ''' </summary>
    Public Property OrderFeeID() As Integer
        Get
            Return lOrderFeeID
        End Get
        Set(ByVal Value As Integer)
            If lOrderFeeID <> Value Then
                lOrderFeeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "TotalInWT 属性"
    ''' <summary>
    ''' Stored as given, not summed from InWT1 through InWT14. After InWT3 changes from 10 to 12,
    ''' this total still shows the old figure until a caller assigns it.
    ''' </summary>
    Public Property TotalInWT() As Decimal
        Get
            Return cTotalInWT
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by numeric value, not scale. With 5.0 stored, assigning 5.00
            ' counts as equal, so neither the field nor the status changes and the stored value
            ' keeps its one-decimal scale when formatted. The same holds for every decimal setter
            ' in the class.
            If cTotalInWT <> Value Then
                cTotalInWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "TotalOutWT 属性"
    ''' <summary>
    ''' Nothing checks this against TotalInWT, so an out weight larger than the in weight is
    ''' accepted.
    ''' </summary>
    Public Property TotalOutWT() As Decimal
        Get
            Return cTotalOutWT
        End Get
        Set(ByVal Value As Decimal)
            If cTotalOutWT <> Value Then
                cTotalOutWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "TotalStkWT 属性"
    ''' <summary>
    ''' Not derived from the other totals. With TotalInWT at 100 and TotalOutWT at 30, this property
    ''' keeps whatever was last assigned rather than becoming 70.
    ''' </summary>
    Public Property TotalStkWT() As Decimal
        Get
            Return cTotalStkWT
        End Get
        Set(ByVal Value As Decimal)
            If cTotalStkWT <> Value Then
                cTotalStkWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "TotalFeeCost 属性"
    ''' <summary>
    ''' TotalFeeCost and TotalFee are separate fields. Neither setter touches the other, so they may
    ''' differ, and each change calls ChangeObjStatus on its own.
    ''' </summary>
    Public Property TotalFeeCost() As Decimal
        Get
            Return cTotalFeeCost
        End Get
        Set(ByVal Value As Decimal)
            If cTotalFeeCost <> Value Then
                cTotalFeeCost = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "TotalFee 属性"
    ''' <summary>
    ''' Not recomputed from the FeeTotal block values. With FeeTotal1 at 50 and FeeTotal2 at 25,
    ''' this reads 75 only if a caller writes 75.
    ''' </summary>
    Public Property TotalFee() As Decimal
        Get
            Return cTotalFee
        End Get
        Set(ByVal Value As Decimal)
            If cTotalFee <> Value Then
                cTotalFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "1"

#Region "InWT1 属性"
    ''' <summary>
    ''' Blocks 1 through 13 each hold InWT, OutWT, StkWT, StkDay, UnitPri and FeeTotal with the
    ''' block number as suffix. Block 14 holds only the three weights.
    ''' </summary>
    Public Property InWT1() As Decimal
        Get
            Return cInWT1
        End Get
        Set(ByVal Value As Decimal)
            If cInWT1 <> Value Then
                cInWT1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT1 属性"
    ''' <summary>
    ''' No sign or bound check applies, so a negative out weight is stored like any other value.
    ''' </summary>
    Public Property OutWT1() As Decimal
        Get
            Return cOutWT1
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT1 <> Value Then
                cOutWT1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT1 属性"
    ''' <summary>
    ''' Not InWT1 minus OutWT1. With InWT1 at 20 and OutWT1 at 5, StkWT1 keeps whatever was assigned
    ''' rather than becoming 15.
    ''' </summary>
    Public Property StkWT1() As Decimal
        Get
            Return cStkWT1
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT1 <> Value Then
                cStkWT1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay1 属性"
    ''' <summary>
    ''' The day counts are Integer while their sibling values are Decimal. A caller converting a
    ''' fractional day count with CInt gets banker's rounding before this setter compares: 2.5
    ''' becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Public Property StkDay1() As Integer
        Get
            Return lStkDay1
        End Get
        Set(ByVal Value As Integer)
            If lStkDay1 <> Value Then
                lStkDay1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri1 属性"
    ''' <summary>
    ''' Changing the unit price, for example from 1.2 to 1.5, leaves FeeTotal1 and TotalFee
    ''' unchanged; no multiplication is done here.
    ''' </summary>
    Public Property UnitPri1() As Decimal
        Get
            Return cUnitPri1
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri1 <> Value Then
                cUnitPri1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal1 属性"
    ''' <summary>
    ''' Stored as given. No product or sum of the block 1 values is formed, so a caller who changes
    ''' the weight, days or price must also assign the fee if the two should agree.
    ''' </summary>
    Public Property FeeTotal1() As Decimal
        Get
            Return cFeeTotal1
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal1 <> Value Then
                cFeeTotal1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "2"

#Region "InWT2 属性"
    ''' <summary>
    ''' Block 2 is isolated from block 1 and from the totals. Assigning InWT2 writes only cInWT2 and
    ''' may call ChangeObjStatus; cInWT1, cTotalInWT and cStkWT2 keep their values.
    ''' </summary>
    Public Property InWT2() As Decimal
        Get
            Return cInWT2
        End Get
        Set(ByVal Value As Decimal)
            If cInWT2 <> Value Then
                cInWT2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT2 属性"
    ''' <summary>
    ''' With cOutWT2 already 0, assigning 0 again leaves the status as it was. Clearing blocks that
    ''' are already empty is therefore not counted as a change.
    ''' </summary>
    Public Property OutWT2() As Decimal
        Get
            Return cOutWT2
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT2 <> Value Then
                cOutWT2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT2 属性"
    Public Property StkWT2() As Decimal
        Get
            Return cStkWT2
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT2 <> Value Then
                cStkWT2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay2 属性"
    ''' <summary>
    ''' Integer comparison again: writing 4 over a stored 4 is skipped, while writing 4 over 5 calls
    ''' ChangeObjStatus. No upper or lower limit is enforced.
    ''' </summary>
    Public Property StkDay2() As Integer
        Get
            Return lStkDay2
        End Get
        Set(ByVal Value As Integer)
            If lStkDay2 <> Value Then
                lStkDay2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri2 属性"
    Public Property UnitPri2() As Decimal
        Get
            Return cUnitPri2
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri2 <> Value Then
                cUnitPri2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal2 属性"
    Public Property FeeTotal2() As Decimal
        Get
            Return cFeeTotal2
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal2 <> Value Then
                cFeeTotal2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "3"

#Region "InWT3 属性"
    ''' <summary>
    ''' Each setter in block 3 calls ChangeObjStatus on its own. Assigning six new values calls it
    ''' six times, and assigning three changed and three equal values calls it three times.
    ''' </summary>
    Public Property InWT3() As Decimal
        Get
            Return cInWT3
        End Get
        Set(ByVal Value As Decimal)
            If cInWT3 <> Value Then
                cInWT3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT3 属性"
    Public Property OutWT3() As Decimal
        Get
            Return cOutWT3
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT3 <> Value Then
                cOutWT3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT3 属性"
    Public Property StkWT3() As Decimal
        Get
            Return cStkWT3
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT3 <> Value Then
                cStkWT3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay3 属性"
    Public Property StkDay3() As Integer
        Get
            Return lStkDay3
        End Get
        Set(ByVal Value As Integer)
            If lStkDay3 <> Value Then
                lStkDay3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri3 属性"
    ''' <summary>
    ''' The setter applies no rounding, so a price such as 0.125 is stored with all three decimals.
    ''' </summary>
    Public Property UnitPri3() As Decimal
        Get
            Return cUnitPri3
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri3 <> Value Then
                cUnitPri3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal3 属性"
    Public Property FeeTotal3() As Decimal
        Get
            Return cFeeTotal3
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal3 <> Value Then
                cFeeTotal3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "4"

#Region "InWT4 属性"
    ''' <summary>
    ''' Each property reads and writes only the field with the same suffix: InWT4 uses cInWT4, never
    ''' a neighbouring block's field.
    ''' </summary>
    Public Property InWT4() As Decimal
        Get
            Return cInWT4
        End Get
        Set(ByVal Value As Decimal)
            If cInWT4 <> Value Then
                cInWT4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT4 属性"
    Public Property OutWT4() As Decimal
        Get
            Return cOutWT4
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT4 <> Value Then
                cOutWT4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT4 属性"
    Public Property StkWT4() As Decimal
        Get
            Return cStkWT4
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT4 <> Value Then
                cStkWT4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay4 属性"
    Public Property StkDay4() As Integer
        Get
            Return lStkDay4
        End Get
        Set(ByVal Value As Integer)
            If lStkDay4 <> Value Then
                lStkDay4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri4 属性"
    Public Property UnitPri4() As Decimal
        Get
            Return cUnitPri4
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri4 <> Value Then
                cUnitPri4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal4 属性"
    ''' <summary>
    ''' Raising FeeTotal4 from 10 to 15 does not adjust TotalFee. If TotalFee matched the sum of the
    ''' block fees before, it now falls short of that sum by 5 until it is assigned again.
    ''' </summary>
    Public Property FeeTotal4() As Decimal
        Get
            Return cFeeTotal4
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal4 <> Value Then
                cFeeTotal4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "5"

#Region "InWT5 属性"
    ''' <summary>
    ''' The getters have no side effects, so reading any block value, such as InWT5, never calls
    ''' ChangeObjStatus or changes ObjStatus.
    ''' </summary>
    Public Property InWT5() As Decimal
        Get
            Return cInWT5
        End Get
        Set(ByVal Value As Decimal)
            If cInWT5 <> Value Then
                cInWT5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT5 属性"
    Public Property OutWT5() As Decimal
        Get
            Return cOutWT5
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT5 <> Value Then
                cOutWT5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT5 属性"
    Public Property StkWT5() As Decimal
        Get
            Return cStkWT5
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT5 <> Value Then
                cStkWT5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay5 属性"
    ''' <summary>
    ''' A zero day count is accepted. Setting 0 over a stored 3 counts as a change like any other.
    ''' </summary>
    Public Property StkDay5() As Integer
        Get
            Return lStkDay5
        End Get
        Set(ByVal Value As Integer)
            If lStkDay5 <> Value Then
                lStkDay5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri5 属性"
    Public Property UnitPri5() As Decimal
        Get
            Return cUnitPri5
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri5 <> Value Then
                cUnitPri5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal5 属性"
    Public Property FeeTotal5() As Decimal
        Get
            Return cFeeTotal5
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal5 <> Value Then
                cFeeTotal5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "6"

#Region "InWT6 属性"
    Public Property InWT6() As Decimal
        Get
            Return cInWT6
        End Get
        Set(ByVal Value As Decimal)
            If cInWT6 <> Value Then
                cInWT6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT6 属性"
    Public Property OutWT6() As Decimal
        Get
            Return cOutWT6
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT6 <> Value Then
                cOutWT6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT6 属性"
    Public Property StkWT6() As Decimal
        Get
            Return cStkWT6
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT6 <> Value Then
                cStkWT6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay6 属性"
    ''' <summary>
    ''' Because this is an Integer property, converting a value above 2,147,483,647 for it raises
    ''' OverflowException in the conversion, before the setter runs.
    ''' </summary>
    Public Property StkDay6() As Integer
        Get
            Return lStkDay6
        End Get
        Set(ByVal Value As Integer)
            If lStkDay6 <> Value Then
                lStkDay6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri6 属性"
    Public Property UnitPri6() As Decimal
        Get
            Return cUnitPri6
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri6 <> Value Then
                cUnitPri6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal6 属性"
    Public Property FeeTotal6() As Decimal
        Get
            Return cFeeTotal6
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal6 <> Value Then
                cFeeTotal6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "7"

#Region "InWT7 属性"
    ''' <summary>
    ''' None of these setters reads another field. Assigning OutWT7 before or after InWT7 gives the
    ''' same stored values and the same number of ChangeObjStatus calls.
    ''' </summary>
    Public Property InWT7() As Decimal
        Get
            Return cInWT7
        End Get
        Set(ByVal Value As Decimal)
            If cInWT7 <> Value Then
                cInWT7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT7 属性"
    Public Property OutWT7() As Decimal
        Get
            Return cOutWT7
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT7 <> Value Then
                cOutWT7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT7 属性"
    Public Property StkWT7() As Decimal
        Get
            Return cStkWT7
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT7 <> Value Then
                cStkWT7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay7 属性"
    Public Property StkDay7() As Integer
        Get
            Return lStkDay7
        End Get
        Set(ByVal Value As Integer)
            If lStkDay7 <> Value Then
                lStkDay7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri7 属性"
    Public Property UnitPri7() As Decimal
        Get
            Return cUnitPri7
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri7 <> Value Then
                cUnitPri7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal7 属性"
    Public Property FeeTotal7() As Decimal
        Get
            Return cFeeTotal7
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal7 <> Value Then
                cFeeTotal7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "8"

#Region "InWT8 属性"
    Public Property InWT8() As Decimal
        Get
            Return cInWT8
        End Get
        Set(ByVal Value As Decimal)
            If cInWT8 <> Value Then
                cInWT8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT8 属性"
    Public Property OutWT8() As Decimal
        Get
            Return cOutWT8
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT8 <> Value Then
                cOutWT8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT8 属性"
    ''' <summary>
    ''' The setter only compares and assigns and does no arithmetic, so it cannot overflow even for
    ''' values near Decimal.MaxValue.
    ''' </summary>
    Public Property StkWT8() As Decimal
        Get
            Return cStkWT8
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT8 <> Value Then
                cStkWT8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay8 属性"
    Public Property StkDay8() As Integer
        Get
            Return lStkDay8
        End Get
        Set(ByVal Value As Integer)
            If lStkDay8 <> Value Then
                lStkDay8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri8 属性"
    Public Property UnitPri8() As Decimal
        Get
            Return cUnitPri8
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri8 <> Value Then
                cUnitPri8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal8 属性"
    Public Property FeeTotal8() As Decimal
        Get
            Return cFeeTotal8
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal8 <> Value Then
                cFeeTotal8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "9"

#Region "InWT9 属性"
    Public Property InWT9() As Decimal
        Get
            Return cInWT9
        End Get
        Set(ByVal Value As Decimal)
            If cInWT9 <> Value Then
                cInWT9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT9 属性"
    Public Property OutWT9() As Decimal
        Get
            Return cOutWT9
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT9 <> Value Then
                cOutWT9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT9 属性"
    Public Property StkWT9() As Decimal
        Get
            Return cStkWT9
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT9 <> Value Then
                cStkWT9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay9 属性"
    ''' <summary>
    ''' The day counts of different blocks are independent. StkDay9 can differ from StkDay8, and
    ''' nothing here requires them to be ordered or equal.
    ''' </summary>
    Public Property StkDay9() As Integer
        Get
            Return lStkDay9
        End Get
        Set(ByVal Value As Integer)
            If lStkDay9 <> Value Then
                lStkDay9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri9 属性"
    Public Property UnitPri9() As Decimal
        Get
            Return cUnitPri9
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri9 <> Value Then
                cUnitPri9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal9 属性"
    Public Property FeeTotal9() As Decimal
        Get
            Return cFeeTotal9
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal9 <> Value Then
                cFeeTotal9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "10"

#Region "InWT10 属性"
    Public Property InWT10() As Decimal
        Get
            Return cInWT10
        End Get
        Set(ByVal Value As Decimal)
            If cInWT10 <> Value Then
                cInWT10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT10 属性"
    Public Property OutWT10() As Decimal
        Get
            Return cOutWT10
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT10 <> Value Then
                cOutWT10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT10 属性"
    Public Property StkWT10() As Decimal
        Get
            Return cStkWT10
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT10 <> Value Then
                cStkWT10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay10 属性"
    Public Property StkDay10() As Integer
        Get
            Return lStkDay10
        End Get
        Set(ByVal Value As Integer)
            If lStkDay10 <> Value Then
                lStkDay10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri10 属性"
    Public Property UnitPri10() As Decimal
        Get
            Return cUnitPri10
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri10 <> Value Then
                cUnitPri10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal10 属性"
    Public Property FeeTotal10() As Decimal
        Get
            Return cFeeTotal10
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal10 <> Value Then
                cFeeTotal10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "11"

#Region "InWT11 属性"
    ''' <summary>
    ''' Restoring a value does not undo the status. Changing InWT11 from 5 to 6 and back to 5 calls
    ''' ChangeObjStatus twice, and nothing here returns ObjStatus to its earlier value.
    ''' </summary>
    Public Property InWT11() As Decimal
        Get
            Return cInWT11
        End Get
        Set(ByVal Value As Decimal)
            If cInWT11 <> Value Then
                cInWT11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT11 属性"
    Public Property OutWT11() As Decimal
        Get
            Return cOutWT11
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT11 <> Value Then
                cOutWT11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT11 属性"
    Public Property StkWT11() As Decimal
        Get
            Return cStkWT11
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT11 <> Value Then
                cStkWT11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay11 属性"
    Public Property StkDay11() As Integer
        Get
            Return lStkDay11
        End Get
        Set(ByVal Value As Integer)
            If lStkDay11 <> Value Then
                lStkDay11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri11 属性"
    Public Property UnitPri11() As Decimal
        Get
            Return cUnitPri11
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri11 <> Value Then
                cUnitPri11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal11 属性"
    Public Property FeeTotal11() As Decimal
        Get
            Return cFeeTotal11
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal11 <> Value Then
                cFeeTotal11 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "12"

#Region "InWT12 属性"
    Public Property InWT12() As Decimal
        Get
            Return cInWT12
        End Get
        Set(ByVal Value As Decimal)
            If cInWT12 <> Value Then
                cInWT12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT12 属性"
    Public Property OutWT12() As Decimal
        Get
            Return cOutWT12
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT12 <> Value Then
                cOutWT12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT12 属性"
    Public Property StkWT12() As Decimal
        Get
            Return cStkWT12
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT12 <> Value Then
                cStkWT12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay12 属性"
    Public Property StkDay12() As Integer
        Get
            Return lStkDay12
        End Get
        Set(ByVal Value As Integer)
            If lStkDay12 <> Value Then
                lStkDay12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri12 属性"
    ''' <summary>
    ''' The price is compared exactly. 2.50 over a stored 2.5 is skipped, while 2.51 calls
    ''' ChangeObjStatus.
    ''' </summary>
    Public Property UnitPri12() As Decimal
        Get
            Return cUnitPri12
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri12 <> Value Then
                cUnitPri12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal12 属性"
    Public Property FeeTotal12() As Decimal
        Get
            Return cFeeTotal12
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal12 <> Value Then
                cFeeTotal12 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "13"

#Region "InWT13 属性"
    Public Property InWT13() As Decimal
        Get
            Return cInWT13
        End Get
        Set(ByVal Value As Decimal)
            If cInWT13 <> Value Then
                cInWT13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT13 属性"
    Public Property OutWT13() As Decimal
        Get
            Return cOutWT13
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT13 <> Value Then
                cOutWT13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT13 属性"
    Public Property StkWT13() As Decimal
        Get
            Return cStkWT13
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT13 <> Value Then
                cStkWT13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkDay13 属性"
    ''' <summary>
    ''' StkDay13 is the highest-numbered day count in the class; block 14 has no StkDay, UnitPri or
    ''' FeeTotal property.
    ''' </summary>
    Public Property StkDay13() As Integer
        Get
            Return lStkDay13
        End Get
        Set(ByVal Value As Integer)
            If lStkDay13 <> Value Then
                lStkDay13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "UnitPri13 属性"
    Public Property UnitPri13() As Decimal
        Get
            Return cUnitPri13
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri13 <> Value Then
                cUnitPri13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "FeeTotal13 属性"
    Public Property FeeTotal13() As Decimal
        Get
            Return cFeeTotal13
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal13 <> Value Then
                cFeeTotal13 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#Region "14"

#Region "InWT14 属性"
    ''' <summary>
    ''' Block 14 holds only InWT14, OutWT14 and StkWT14. Code that walks the blocks by name suffix
    ''' for days, prices or fees has to stop at 13, while weight lookups can run to 14.
    ''' </summary>
    Public Property InWT14() As Decimal
        Get
            Return cInWT14
        End Get
        Set(ByVal Value As Decimal)
            If cInWT14 <> Value Then
                cInWT14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "OutWT14 属性"
    Public Property OutWT14() As Decimal
        Get
            Return cOutWT14
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT14 <> Value Then
                cOutWT14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "StkWT14 属性"
    ''' <summary>
    ''' StkWT14 is the last weight and is stored as given like the others. It is not InWT14 minus
    ''' OutWT14, and it is not added into TotalStkWT.
    ''' </summary>
    Public Property StkWT14() As Decimal
        Get
            Return cStkWT14
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT14 <> Value Then
                cStkWT14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#End Region

#End Region

End Class
