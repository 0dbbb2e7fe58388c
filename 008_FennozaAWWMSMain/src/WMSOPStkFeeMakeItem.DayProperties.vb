' Holds one record's per-day storage and fee figures as plain stored properties. For days 16 to 31
' it keeps received, shipped and stocked weight, days stored, a unit price and a fee total; for
' day 15 only the unit price and fee total; and for days 1 to 18 a cost unit price and a cost fee
' total. Every setter compares the incoming value with its own backing field and, only when they
' differ, writes the field and then calls ChangeObjStatus. No property reads, derives or adjusts
' any other, so callers may assign them in any order and must assign each one they want changed.
Imports System
Imports System.DateTime
Imports System.String
Imports Infragistics.Win.UltraWinGrid
Imports NPOI.SS.UserModel
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.POIFS.FileSystem
Imports NPOI.SS
Imports CalvoBex.SysDefines
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.SysBaseService
Imports CalvoBex.SysBaseForm

Partial Public Class WMSOPStkFeeMakeItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Each property here holds one stored field and follows the same rule. The getter returns the
    ''' field as it is. The setter writes the field and calls ChangeObjStatus only when the new
    ''' value differs from the old one. Assigning the value a property already holds leaves the
    ''' record's status untouched, so reloading unchanged values into this object does not mark it
    ''' modified.
    ''' </summary>
    Public Property UnitPri15() As Decimal
        Get
            ' Nothing is computed on read; the value is whatever the last differing assignment
            ' stored.
            Return cUnitPri15
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality compares numeric value, not scale. If the field holds 2.5 and 2.50
            ' is assigned, the two are equal, so the field keeps 2.5 and no status change is
            ' raised. Formatting afterwards still shows 2.5.
            If Not (cUnitPri15 = Value) Then
                ' The field is written before ChangeObjStatus is called, so anything that runs
                ' from that call reads the new value.
                cUnitPri15 = Value
                ' This is called once per differing assignment. Setting several fields of one day
                ' in a row calls it once for each field that actually changed.
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal15 is stored as given. Setting UnitPri15, or any weight or day count of day 15,
    ''' leaves it unchanged, so a caller that changes those inputs has to assign the fee total
    ''' itself.
    ''' </summary>
    Public Property FeeTotal15() As Decimal
        Get
            ' Decimal is a value type, so the caller gets its own copy of the fee total. Changing
            ' that copy later cannot alter cFeeTotal15 or cause a status call.
            Return cFeeTotal15
        End Get
        Set(ByVal Value As Decimal)
            ' If the field already holds 0 and 0 is assigned, this test is false and
            ' ChangeObjStatus is not reached. Only a differing fee, for example 12.40 over 0, gets
            ' through.
            If Not (cFeeTotal15 = Value) Then
                cFeeTotal15 = Value
                ' The assignment above has already run, so if ChangeObjStatus throws, cFeeTotal15
                ' still holds the new value even though the status call did not complete.
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 16 repeats the day 15 layout: received, shipped and stocked weight, days stored, unit
    ''' price and fee, each behind the same compare-then-mark rule.
    ''' </summary>
    Public Property InWT16() As Decimal
        Get
            ' The received weight comes back exactly as stored. No rounding, unit conversion or
            ' lookup takes place on the way out.
            Return cInWT16
        End Get
        Set(ByVal Value As Decimal)
            ' A negative weight such as -3.5 differs from the stored value like any other number,
            ' so it is written. This setter has no range check.
            If Not (cInWT16 = Value) Then
                cInWT16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' OutWT16 is never compared with InWT16. Storing 25 as the shipped weight while the received
    ''' weight is 10 is accepted, and each of the two assignments raises its own status call.
    ''' </summary>
    Public Property OutWT16() As Decimal
        Get
            Return cOutWT16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT16 = Value) Then
                cOutWT16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkWT16 is its own field. Assigning InWT16 or OutWT16 does not move it, and nothing here
    ''' ties it to those two weights.
    ''' </summary>
    Public Property StkWT16() As Decimal
        Get
            ' After InWT16 = 10 and OutWT16 = 4 are assigned, this getter still returns the last
            ' value stored through StkWT16 itself. It does not return 6 or any other figure worked
            ' out from them.
            Return cStkWT16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT16 = Value) Then
                cStkWT16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Days stored is an Integer, unlike the Decimal weights and prices beside it, so a fractional
    ''' day count cannot be held here.
    ''' </summary>
    Public Property StkDay16() As Integer
        Get
            ' In this class, day counts sit in Integer fields whose names start with l, and
            ' weights, prices and fees sit in Decimal fields whose names start with c. Keep to
            ' that pairing when a property is added.
            Return lStkDay16
        End Get
        Set(ByVal Value As Integer)
            ' Any Integer is accepted, zero and negatives included; the only test is whether it
            ' differs from the stored count.
            If Not (lStkDay16 = Value) Then
                lStkDay16 = Value
                ' Worked case: with lStkDay16 at 3, assigning 4 writes the field and calls
                ' ChangeObjStatus once. Assigning 4 again finds the values equal and does nothing.
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A unit price of zero is stored and marks the record like any other change; this setter gives
    ''' zero no special meaning.
    ''' </summary>
    Public Property UnitPri16() As Decimal
        Get
            ' The getter applies no rounding, so a price stored as 1.23456 reads back with all
            ' five decimal places.
            Return cUnitPri16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri16 = Value) Then
                cUnitPri16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal16 depends on none of the day 16 weights, days or price above it. A caller that
    ''' works a fee out of those values has to write the result here itself, and that write raises
    ''' one more status call if the fee differs.
    ''' </summary>
    Public Property FeeTotal16() As Decimal
        Get
            Return cFeeTotal16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal16 = Value) Then
                cFeeTotal16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each day's fields are independent of every other day's. Setting a day 17 value never changes
    ''' day 16 or day 18, even where one day's stock carries into the next.
    ''' </summary>
    Public Property InWT17() As Decimal
        Get
            ' InWT17 repeats InWT16 with only the backing field changed. A change to this setter
            ' pattern has to be made in every day's property separately, because nothing here
            ' shares the code.
            Return cInWT17
        End Get
        Set(ByVal Value As Decimal)
            ' A value that is changed and then changed back still counts twice. Holding 5,
            ' assigning 7 and then 5 calls ChangeObjStatus on both assignments, because the setter
            ' compares only with the current field, not with any earlier value.
            If Not (cInWT17 = Value) Then
                cInWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shipped weight for day 17 may be larger than that day's received or stocked weight. The
    ''' setter looks only at cOutWT17 and the incoming value.
    ''' </summary>
    Public Property OutWT17() As Decimal
        Get
            Return cOutWT17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT17 = Value) Then
                cOutWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Equality is checked against cStkWT17 alone. Assigning StkWT17 the same number StkWT16 holds
    ''' still raises a status call if cStkWT17 held something different.
    ''' </summary>
    Public Property StkWT17() As Decimal
        Get
            Return cStkWT17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT17 = Value) Then
                cStkWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The property type limits the count to the Integer range, -2147483648 to 2147483647. Any
    ''' conversion that produces that Integer happens in the caller before this setter runs.
    ''' </summary>
    Public Property StkDay17() As Integer
        Get
            Return lStkDay17
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay17 = Value) Then
                lStkDay17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal stores base-10 digits exactly, so a price of 0.1 is held without the binary rounding
    ''' a Double would add. Assigning 0.1 again therefore compares equal and causes no status call.
    ''' </summary>
    Public Property UnitPri17() As Decimal
        Get
            Return cUnitPri17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri17 = Value) Then
                cUnitPri17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal17 is stored with no rounding and no cap. Any value within the Decimal range,
    ''' negative totals included, reaches the field.
    ''' </summary>
    Public Property FeeTotal17() As Decimal
        Get
            Return cFeeTotal17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal17 = Value) Then
                cFeeTotal17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 18 opens a block of six properties laid out like day 17. Each one has its own field and
    ''' the same inequality test before the write.
    ''' </summary>
    Public Property InWT18() As Decimal
        Get
            Return cInWT18
        End Get
        Set(ByVal Value As Decimal)
            ' Not (cInWT18 = Value) behaves as cInWT18 <> Value for Decimal operands. Both compare
            ' numeric value only.
            If Not (cInWT18 = Value) Then
                cInWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT18() As Decimal
        Get
            Return cOutWT18
        End Get
        Set(ByVal Value As Decimal)
            ' OutWT18 does not read InWT18, StkWT18 or any day 17 value. Its only input is the new
            ' weight, and its only effects are the field write and one status call.
            If Not (cOutWT18 = Value) Then
                cOutWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT18() As Decimal
        Get
            Return cStkWT18
        End Get
        Set(ByVal Value As Decimal)
            ' Assigning a stocked weight of 0 over 40 is a normal change. It writes 0 and calls
            ' ChangeObjStatus; zero has no special handling.
            If Not (cStkWT18 = Value) Then
                cStkWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A day count of zero is an ordinary stored value. Assigning 0 over 5 writes 0 and marks the
    ''' change like any other.
    ''' </summary>
    Public Property StkDay18() As Integer
        Get
            Return lStkDay18
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay18 = Value) Then
                lStkDay18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing UnitPri18 leaves UnitPriCost18, further down, untouched. The billing price and cost
    ''' price for day 18 are separate fields, each with its own status call.
    ''' </summary>
    Public Property UnitPri18() As Decimal
        Get
            Return cUnitPri18
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri18 = Value) Then
                cUnitPri18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal18 and FeeTotalCost18 are both stored as given and never computed here, so the two
    ''' totals for day 18 can disagree by any amount.
    ''' </summary>
    Public Property FeeTotal18() As Decimal
        Get
            Return cFeeTotal18
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal18 = Value) Then
                cFeeTotal18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No property in this class adds, subtracts or multiplies anything. A large weight such as
    ''' 9999999.999 is stored as is, and no arithmetic here can overflow.
    ''' </summary>
    Public Property InWT19() As Decimal
        Get
            Return cInWT19
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT19 = Value) Then
                cInWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning exactly the stored value, for example 8 over 8, leaves the field and status alone.
    ''' A caller that writes back every value on save therefore triggers ChangeObjStatus only for
    ''' values that really changed.
    ''' </summary>
    Public Property OutWT19() As Decimal
        Get
            Return cOutWT19
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT19 = Value) Then
                cOutWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkWT19 reads back the last differing assignment. Earlier assignments of the same number are
    ''' not recorded anywhere.
    ''' </summary>
    Public Property StkWT19() As Decimal
        Get
            Return cStkWT19
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT19 = Value) Then
                cStkWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Negative day counts such as -1 are stored unchanged. Nothing here clamps the count to zero
    ''' or to the number of days in a month.
    ''' </summary>
    Public Property StkDay19() As Integer
        Get
            Return lStkDay19
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay19 = Value) Then
                lStkDay19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A unit price can be assigned before or after the weights of the same day. The stored result
    ''' is the same, because no setter reads another property.
    ''' </summary>
    Public Property UnitPri19() As Decimal
        Get
            Return cUnitPri19
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri19 = Value) Then
                cUnitPri19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A fee of 0 assigned over 150 writes 0 and raises a status call. The setter treats it only as
    ''' a differing value.
    ''' </summary>
    Public Property FeeTotal19() As Decimal
        Get
            Return cFeeTotal19
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal19 = Value) Then
                cFeeTotal19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Worked case for day 20: assigning new, differing values to all six day 20 properties calls
    ''' ChangeObjStatus six times, once per setter.
    ''' </summary>
    Public Property InWT20() As Decimal
        Get
            Return cInWT20
        End Get
        Set(ByVal Value As Decimal)
            ' If a caller assigns all six day 20 properties but only InWT20 actually differs, the
            ' other five tests fail and ChangeObjStatus runs exactly once.
            If Not (cInWT20 = Value) Then
                cInWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT20() As Decimal
        Get
            Return cOutWT20
        End Get
        Set(ByVal Value As Decimal)
            ' A shipped weight of 0 is stored like any other value. Assigning 0 over 0 does
            ' nothing, and assigning 0 over 7.5 writes and marks the change.
            If Not (cOutWT20 = Value) Then
                cOutWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT20() As Decimal
        Get
            Return cStkWT20
        End Get
        Set(ByVal Value As Decimal)
            ' This setter ignores OutWT20 and InWT20 entirely. Storing 100 here while those hold
            ' 10 and 4 is accepted without complaint.
            If Not (cStkWT20 = Value) Then
                cStkWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay20 is Integer while StkWT20 beside it is Decimal. Assigning a weight-like Decimal
    ''' value here depends on how the caller converts it, because this setter only sees the final
    ''' Integer.
    ''' </summary>
    Public Property StkDay20() As Integer
        Get
            Return lStkDay20
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay20 = Value) Then
                lStkDay20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' UnitPri20 holds the billing price only. The cost price, where one exists, has its own
    ''' property and field.
    ''' </summary>
    Public Property UnitPri20() As Decimal
        Get
            Return cUnitPri20
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri20 = Value) Then
                cUnitPri20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative fee such as -50 passes the inequality test and is stored. The setter gives no
    ''' special treatment to sign.
    ''' </summary>
    Public Property FeeTotal20() As Decimal
        Get
            Return cFeeTotal20
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal20 = Value) Then
                cFeeTotal20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Getters never call ChangeObjStatus. Reading InWT21, or any other property here, any number
    ''' of times leaves the record's status as it was.
    ''' </summary>
    Public Property InWT21() As Decimal
        Get
            Return cInWT21
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT21 = Value) Then
                cInWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The shipped weight for day 21 is taken as given. Nothing limits it to the stock of day 20 or
    ''' day 21.
    ''' </summary>
    Public Property OutWT21() As Decimal
        Get
            Return cOutWT21
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT21 = Value) Then
                cOutWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A stocked weight of -2 is accepted and stored. No property here keeps stock at or above
    ''' zero.
    ''' </summary>
    Public Property StkWT21() As Decimal
        Get
            Return cStkWT21
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT21 = Value) Then
                cStkWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing StkDay21 from 30 to 31 is one differing assignment and one status call. The count
    ''' is not checked against any calendar.
    ''' </summary>
    Public Property StkDay21() As Integer
        Get
            Return lStkDay21
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay21 = Value) Then
                lStkDay21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning 3.00 over 3 compares equal, so cUnitPri21 keeps its earlier scale and no status
    ''' call is made.
    ''' </summary>
    Public Property UnitPri21() As Decimal
        Get
            Return cUnitPri21
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri21 = Value) Then
                cUnitPri21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal21 keeps whatever the caller last assigned, even after the price or weights for day
    ''' 21 change.
    ''' </summary>
    Public Property FeeTotal21() As Decimal
        Get
            Return cFeeTotal21
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal21 = Value) Then
                cFeeTotal21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The order in which a caller sets the day 22 fields does not matter. Any order ends with the
    ''' same stored values and the same number of status calls.
    ''' </summary>
    Public Property InWT22() As Decimal
        Get
            Return cInWT22
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT22 = Value) Then
                cInWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT22() As Decimal
        Get
            Return cOutWT22
        End Get
        Set(ByVal Value As Decimal)
            ' Each setter is independent of the others, so assigning OutWT22 twice in a row with 6
            ' and then 9 calls ChangeObjStatus twice, once for each differing value.
            If Not (cOutWT22 = Value) Then
                cOutWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT22() As Decimal
        Get
            Return cStkWT22
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT22 = Value) Then
                cStkWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day counts compare as whole numbers, so there is no scale question as there is with the
    ''' Decimal fields. 2 over 2 is always equal.
    ''' </summary>
    Public Property StkDay22() As Integer
        Get
            Return lStkDay22
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay22 = Value) Then
                lStkDay22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri22() As Decimal
        Get
            Return cUnitPri22
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri22 = Value) Then
                cUnitPri22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The day 22 fee total has no link to FeeTotal21 or FeeTotal23. Changing one day's fee never
    ''' moves a neighbouring day's.
    ''' </summary>
    Public Property FeeTotal22() As Decimal
        Get
            Return cFeeTotal22
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal22 = Value) Then
                cFeeTotal22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 23 follows the same six-property layout. Only the digits in the property and field names
    ''' change from day 22.
    ''' </summary>
    Public Property InWT23() As Decimal
        Get
            Return cInWT23
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT23 = Value) Then
                cInWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT23() As Decimal
        Get
            Return cOutWT23
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT23 = Value) Then
                cOutWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkWT23 is read and written only through its own field, cStkWT23. Renaming or retyping that
    ''' field means updating both the getter and the setter.
    ''' </summary>
    Public Property StkWT23() As Decimal
        Get
            Return cStkWT23
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT23 = Value) Then
                cStkWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' With lStkDay23 at 0, assigning 0 is a no-op, and assigning 1 writes the field and calls
    ''' ChangeObjStatus once.
    ''' </summary>
    Public Property StkDay23() As Integer
        Get
            Return lStkDay23
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay23 = Value) Then
                lStkDay23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri23() As Decimal
        Get
            Return cUnitPri23
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri23 = Value) Then
                cUnitPri23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A caller that recomputes FeeTotal23 and gets the same amount it already holds, for example
    ''' 240 over 240, leaves the record unmarked.
    ''' </summary>
    Public Property FeeTotal23() As Decimal
        Get
            Return cFeeTotal23
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal23 = Value) Then
                cFeeTotal23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 24 reads and writes exactly like day 23. Every property maps one-to-one onto a single
    ''' backing field.
    ''' </summary>
    Public Property InWT24() As Decimal
        Get
            Return cInWT24
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT24 = Value) Then
                cInWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT24() As Decimal
        Get
            Return cOutWT24
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT24 = Value) Then
                cOutWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT24() As Decimal
        Get
            Return cStkWT24
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT24 = Value) Then
                cStkWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter takes the Integer it is given, including values far beyond any month length such
    ''' as 400, and stores it if it differs.
    ''' </summary>
    Public Property StkDay24() As Integer
        Get
            Return lStkDay24
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay24 = Value) Then
                lStkDay24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri24() As Decimal
        Get
            Return cUnitPri24
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri24 = Value) Then
                cUnitPri24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The fee total for day 24 is independent of the cost total for day 24 and of every other fee
    ''' total in this class.
    ''' </summary>
    Public Property FeeTotal24() As Decimal
        Get
            Return cFeeTotal24
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal24 = Value) Then
                cFeeTotal24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 25 weights are stored without reference to earlier days. A caller carrying stock forward
    ''' from day 24 has to assign these values itself.
    ''' </summary>
    Public Property InWT25() As Decimal
        Get
            Return cInWT25
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT25 = Value) Then
                cInWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT25() As Decimal
        Get
            Return cOutWT25
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT25 = Value) Then
                cOutWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT25() As Decimal
        Get
            Return cStkWT25
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT25 = Value) Then
                cStkWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay25 changes only lStkDay25. The stocked weight of day 25 is not touched when the count
    ''' changes.
    ''' </summary>
    Public Property StkDay25() As Integer
        Get
            Return lStkDay25
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay25 = Value) Then
                lStkDay25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri25() As Decimal
        Get
            Return cUnitPri25
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri25 = Value) Then
                cUnitPri25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning FeeTotal25 the value it already holds, such as 75.00 over 75, neither writes the
    ''' field nor calls ChangeObjStatus.
    ''' </summary>
    Public Property FeeTotal25() As Decimal
        Get
            Return cFeeTotal25
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal25 = Value) Then
                cFeeTotal25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 26 repeats the pattern. InWT26 stores a received weight of any sign and any Decimal
    ''' magnitude.
    ''' </summary>
    Public Property InWT26() As Decimal
        Get
            Return cInWT26
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT26 = Value) Then
                cInWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT26() As Decimal
        Get
            Return cOutWT26
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT26 = Value) Then
                cOutWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT26() As Decimal
        Get
            Return cStkWT26
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT26 = Value) Then
                cStkWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A day count for day 26 may be set before the weights it might refer to. Nothing here
    ''' enforces an order.
    ''' </summary>
    Public Property StkDay26() As Integer
        Get
            Return lStkDay26
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay26 = Value) Then
                lStkDay26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri26() As Decimal
        Get
            Return cUnitPri26
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri26 = Value) Then
                cUnitPri26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal26 holds the figure given to it. No total over all days is kept or updated in this
    ''' class.
    ''' </summary>
    Public Property FeeTotal26() As Decimal
        Get
            Return cFeeTotal26
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal26 = Value) Then
                cFeeTotal26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 27 follows the same layout. Its received weight is independent of the shipped and
    ''' stocked weights beside it.
    ''' </summary>
    Public Property InWT27() As Decimal
        Get
            Return cInWT27
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT27 = Value) Then
                cInWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT27() As Decimal
        Get
            Return cOutWT27
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT27 = Value) Then
                cOutWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT27() As Decimal
        Get
            Return cStkWT27
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT27 = Value) Then
                cStkWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning 7 then 7 then 8 to StkDay27 produces one write for the first 7, none for the
    ''' second, and one for the 8, so two status calls in all if the field started elsewhere.
    ''' </summary>
    Public Property StkDay27() As Integer
        Get
            Return lStkDay27
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay27 = Value) Then
                lStkDay27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri27() As Decimal
        Get
            Return cUnitPri27
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri27 = Value) Then
                cUnitPri27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal27 performs no check against UnitPri27. Any total can be stored with any price.
    ''' </summary>
    Public Property FeeTotal27() As Decimal
        Get
            Return cFeeTotal27
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal27 = Value) Then
                cFeeTotal27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 28 properties behave exactly like the other days. Reading them has no side effect.
    ''' </summary>
    Public Property InWT28() As Decimal
        Get
            Return cInWT28
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT28 = Value) Then
                cInWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT28() As Decimal
        Get
            Return cOutWT28
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT28 = Value) Then
                cOutWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT28() As Decimal
        Get
            Return cStkWT28
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT28 = Value) Then
                cStkWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay28 stores 28 or any other Integer. The number in the property name does not limit the
    ''' value.
    ''' </summary>
    Public Property StkDay28() As Integer
        Get
            Return lStkDay28
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay28 = Value) Then
                lStkDay28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri28() As Decimal
        Get
            Return cUnitPri28
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri28 = Value) Then
                cUnitPri28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A fee of 0.005 is kept at full precision. This setter does not round to currency units.
    ''' </summary>
    Public Property FeeTotal28() As Decimal
        Get
            Return cFeeTotal28
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal28 = Value) Then
                cFeeTotal28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter does not check whether the month has a 29th day. In February of a non-leap year,
    ''' InWT29 still stores whatever is assigned.
    ''' </summary>
    Public Property InWT29() As Decimal
        Get
            Return cInWT29
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT29 = Value) Then
                cInWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT29() As Decimal
        Get
            Return cOutWT29
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT29 = Value) Then
                cOutWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT29() As Decimal
        Get
            Return cStkWT29
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT29 = Value) Then
                cStkWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay29 can hold any count even when day 29 does not occur in the month being worked on.
    ''' Callers decide whether such values are meaningful.
    ''' </summary>
    Public Property StkDay29() As Integer
        Get
            Return lStkDay29
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay29 = Value) Then
                lStkDay29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri29() As Decimal
        Get
            Return cUnitPri29
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri29 = Value) Then
                cUnitPri29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal29 is stored even for months without a 29th day. Including or excluding it from any
    ''' total is up to the code that reads it.
    ''' </summary>
    Public Property FeeTotal29() As Decimal
        Get
            Return cFeeTotal29
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal29 = Value) Then
                cFeeTotal29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 30 weights are accepted in any month, 28-day and 29-day months included. No date is
    ''' consulted.
    ''' </summary>
    Public Property InWT30() As Decimal
        Get
            Return cInWT30
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT30 = Value) Then
                cInWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT30() As Decimal
        Get
            Return cOutWT30
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT30 = Value) Then
                cOutWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT30() As Decimal
        Get
            Return cStkWT30
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT30 = Value) Then
                cStkWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay30 accepts 31, 0 or a negative count alike. Only inequality with the stored value
    ''' matters.
    ''' </summary>
    Public Property StkDay30() As Integer
        Get
            Return lStkDay30
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay30 = Value) Then
                lStkDay30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri30() As Decimal
        Get
            Return cUnitPri30
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri30 = Value) Then
                cUnitPri30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Each day's fee total stands alone. Setting FeeTotal30 has no effect on FeeTotal31 or on any
    ''' cost total.
    ''' </summary>
    Public Property FeeTotal30() As Decimal
        Get
            Return cFeeTotal30
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal30 = Value) Then
                cFeeTotal30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 31 is the last billing day with properties here. Its setters store values regardless of
    ''' the month's length, for example in April or June.
    ''' </summary>
    Public Property InWT31() As Decimal
        Get
            Return cInWT31
        End Get
        Set(ByVal Value As Decimal)
            If Not (cInWT31 = Value) Then
                cInWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutWT31() As Decimal
        Get
            Return cOutWT31
        End Get
        Set(ByVal Value As Decimal)
            If Not (cOutWT31 = Value) Then
                cOutWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkWT31() As Decimal
        Get
            Return cStkWT31
        End Get
        Set(ByVal Value As Decimal)
            If Not (cStkWT31 = Value) Then
                cStkWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' StkDay31 follows the Integer rule of the other day counts. A differing count is written and
    ''' then marked.
    ''' </summary>
    Public Property StkDay31() As Integer
        Get
            Return lStkDay31
        End Get
        Set(ByVal Value As Integer)
            If Not (lStkDay31 = Value) Then
                lStkDay31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPri31() As Decimal
        Get
            Return cUnitPri31
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPri31 = Value) Then
                cUnitPri31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeTotal31 closes the billing block. From here on the properties hold cost values rather
    ''' than billing values.
    ''' </summary>
    Public Property FeeTotal31() As Decimal
        Get
            Return cFeeTotal31
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotal31 = Value) Then
                cFeeTotal31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' From here on each day has a cost pair, a cost unit price and a cost total. These are kept
    ''' apart from the billing price and fee of the same day, and setting one never changes the
    ''' other or the billing fields.
    ''' </summary>
    Public Property UnitPriCost1() As Decimal
        Get
            Return cUnitPriCost1
        End Get
        Set(ByVal Value As Decimal)
            ' This uses the same compare-then-mark rule as the billing fields. Me.ChangeObjStatus
            ' is the same call as the unqualified ChangeObjStatus used above.
            If Not (cUnitPriCost1 = Value) Then
                ' The field is written before Me.ChangeObjStatus is called, as in the billing
                ' setters, so the new cost is already in place if that call fails.
                cUnitPriCost1 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost1 is not derived from UnitPriCost1 here. Both are plain stored values, and each
    ''' must be assigned on its own.
    ''' </summary>
    Public Property FeeTotalCost1() As Decimal
        Get
            Return cFeeTotalCost1
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost1 = Value) Then
                cFeeTotalCost1 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A cost price for day 2 may be higher than, lower than or equal to any billing price. The
    ''' setter compares only with cUnitPriCost2.
    ''' </summary>
    Public Property UnitPriCost2() As Decimal
        Get
            Return cUnitPriCost2
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost2 = Value) Then
                cUnitPriCost2 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning 0 to FeeTotalCost2 over a nonzero cost writes 0 and marks the change. Assigning 0
    ''' over 0 does nothing.
    ''' </summary>
    Public Property FeeTotalCost2() As Decimal
        Get
            Return cFeeTotalCost2
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost2 = Value) Then
                cFeeTotalCost2 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost3() As Decimal
        Get
            Return cUnitPriCost3
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost3 = Value) Then
                cUnitPriCost3 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost3 keeps its value when UnitPriCost3 changes. Setting the price to 4.2 leaves the
    ''' cost total at whatever was last assigned.
    ''' </summary>
    Public Property FeeTotalCost3() As Decimal
        Get
            Return cFeeTotalCost3
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost3 = Value) Then
                cFeeTotalCost3 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost4() As Decimal
        Get
            Return cUnitPriCost4
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost4 = Value) Then
                cUnitPriCost4 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative cost total such as -20 is stored like a positive one. No sign check is made.
    ''' </summary>
    Public Property FeeTotalCost4() As Decimal
        Get
            Return cFeeTotalCost4
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost4 = Value) Then
                cFeeTotalCost4 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost5() As Decimal
        Get
            Return cUnitPriCost5
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost5 = Value) Then
                cUnitPriCost5 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cost values have no billing counterpart for day 5 in this class, and none is touched when
    ''' FeeTotalCost5 changes.
    ''' </summary>
    Public Property FeeTotalCost5() As Decimal
        Get
            Return cFeeTotalCost5
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost5 = Value) Then
                cFeeTotalCost5 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost6() As Decimal
        Get
            Return cUnitPriCost6
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost6 = Value) Then
                cUnitPriCost6 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning the same cost total twice, for example 310 and then 310, makes one status call at
    ''' most, on the first assignment if it differed.
    ''' </summary>
    Public Property FeeTotalCost6() As Decimal
        Get
            Return cFeeTotalCost6
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost6 = Value) Then
                cFeeTotalCost6 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost7() As Decimal
        Get
            Return cUnitPriCost7
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost7 = Value) Then
                cUnitPriCost7 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost7 is stored at full Decimal precision. 12.3456 is not rounded to two places.
    ''' </summary>
    Public Property FeeTotalCost7() As Decimal
        Get
            Return cFeeTotalCost7
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost7 = Value) Then
                cFeeTotalCost7 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost8() As Decimal
        Get
            Return cUnitPriCost8
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost8 = Value) Then
                cUnitPriCost8 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cost totals for different days are independent. Changing FeeTotalCost8 leaves FeeTotalCost7
    ''' and FeeTotalCost9 as they were.
    ''' </summary>
    Public Property FeeTotalCost8() As Decimal
        Get
            Return cFeeTotalCost8
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost8 = Value) Then
                cFeeTotalCost8 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost9() As Decimal
        Get
            Return cUnitPriCost9
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost9 = Value) Then
                cUnitPriCost9 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A caller that writes all cost pairs for days 1 to 9 with new values triggers eighteen status
    ''' calls, one for each property.
    ''' </summary>
    Public Property FeeTotalCost9() As Decimal
        Get
            Return cFeeTotalCost9
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost9 = Value) Then
                cFeeTotalCost9 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost10() As Decimal
        Get
            Return cUnitPriCost10
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost10 = Value) Then
                cUnitPriCost10 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost10 is a plain stored Decimal. The cost price beside it neither sets it nor
    ''' limits it.
    ''' </summary>
    Public Property FeeTotalCost10() As Decimal
        Get
            Return cFeeTotalCost10
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost10 = Value) Then
                cFeeTotalCost10 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost11() As Decimal
        Get
            Return cUnitPriCost11
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost11 = Value) Then
                cUnitPriCost11 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Equal values, such as 5.0 assigned over 5, compare equal, so the stored cost total and the
    ''' record status stay as they were.
    ''' </summary>
    Public Property FeeTotalCost11() As Decimal
        Get
            Return cFeeTotalCost11
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost11 = Value) Then
                cFeeTotalCost11 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost12() As Decimal
        Get
            Return cUnitPriCost12
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost12 = Value) Then
                cUnitPriCost12 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost12 stores any value within the Decimal range. No cap or floor applies.
    ''' </summary>
    Public Property FeeTotalCost12() As Decimal
        Get
            Return cFeeTotalCost12
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost12 = Value) Then
                cFeeTotalCost12 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost13() As Decimal
        Get
            Return cUnitPriCost13
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost13 = Value) Then
                cUnitPriCost13 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The day 13 cost total changes only when a different number is assigned. Reading it never
    ''' affects status.
    ''' </summary>
    Public Property FeeTotalCost13() As Decimal
        Get
            Return cFeeTotalCost13
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost13 = Value) Then
                cFeeTotalCost13 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost14() As Decimal
        Get
            Return cUnitPriCost14
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost14 = Value) Then
                cUnitPriCost14 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Cost pairs from day 1 to day 14 follow one pattern: a price and a total, each written and
    ''' marked only on a difference.
    ''' </summary>
    Public Property FeeTotalCost14() As Decimal
        Get
            Return cFeeTotalCost14
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost14 = Value) Then
                cFeeTotalCost14 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' UnitPriCost15 sits in a different field from UnitPri15. A cost change marks the record
    ''' modified but leaves the billed price and FeeTotal15 as they were.
    ''' </summary>
    Public Property UnitPriCost15() As Decimal
        Get
            Return cUnitPriCost15
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost15 = Value) Then
                cUnitPriCost15 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost15 and FeeTotal15 can hold different amounts. Neither setter reads or adjusts
    ''' the other.
    ''' </summary>
    Public Property FeeTotalCost15() As Decimal
        Get
            Return cFeeTotalCost15
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost15 = Value) Then
                cFeeTotalCost15 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' From day 16 the cost price sits beside a full set of day 16 billing fields. Changing it
    ''' still affects only cUnitPriCost16.
    ''' </summary>
    Public Property UnitPriCost16() As Decimal
        Get
            Return cUnitPriCost16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost16 = Value) Then
                cUnitPriCost16 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost16() As Decimal
        Get
            Return cFeeTotalCost16
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost16 = Value) Then
                cFeeTotalCost16 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' UnitPriCost17 can be assigned before or after UnitPri17. The order changes neither field's
    ''' final value nor the number of status calls.
    ''' </summary>
    Public Property UnitPriCost17() As Decimal
        Get
            Return cUnitPriCost17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost17 = Value) Then
                cUnitPriCost17 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTotalCost17() As Decimal
        Get
            Return cFeeTotalCost17
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost17 = Value) Then
                cFeeTotalCost17 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Day 18 is the last day with a cost pair here. Its cost price follows the same
    ''' compare-then-write rule.
    ''' </summary>
    Public Property UnitPriCost18() As Decimal
        Get
            Return cUnitPriCost18
        End Get
        Set(ByVal Value As Decimal)
            If Not (cUnitPriCost18 = Value) Then
                cUnitPriCost18 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' FeeTotalCost18 is the final property of the class. Like the rest, it stores a differing
    ''' value and then calls Me.ChangeObjStatus.
    ''' </summary>
    Public Property FeeTotalCost18() As Decimal
        Get
            Return cFeeTotalCost18
        End Get
        Set(ByVal Value As Decimal)
            If Not (cFeeTotalCost18 = Value) Then
                cFeeTotalCost18 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
End Class
