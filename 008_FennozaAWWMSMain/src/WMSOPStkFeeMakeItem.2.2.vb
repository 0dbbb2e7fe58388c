' Holds per-suffix figures as public read-write Decimal and Integer properties that compute
' nothing themselves. Suffixes 15 through 31 each have InWT, OutWT, StkWT, StkDay, UnitPri and
' FeeTotal, suffix 14 has StkDay, UnitPri and FeeTotal, and suffixes 1 through 10 each have a
' UnitPriCost and FeeTotalCost pair. Each setter compares the incoming value with the stored one,
' stores it only when they differ, and then calls ChangeObjStatus, so reads and equal assignments
' never reach that call. No property validates, derives or updates another, so callers must keep
' totals and related values consistent themselves. Option Strict Off lets callers assign other
' types, which are converted before each setter body runs.
Option Strict Off
Option Explicit On


Partial Public Class WMSOPStkFeeMakeItem
	Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Every property in this class follows one pattern. The getter returns its backing field. The
    ''' setter writes the field and calls ChangeObjStatus only when the new value differs from the
    ''' stored one. Assigning an equal value leaves both the field and ChangeObjStatus untouched.
    ''' </summary>
    Public Property StkDay14() As Integer
        Get
            ' Assigning to the property name inside Get sets the value to return. It does not call
            ' the setter and does not recurse.
            StkDay14 = lStkDay14
        End Get
        Set(ByVal Value As Integer)
            ' Under Option Strict Off, a Decimal or Double assigned here is converted to Integer
            ' before this body runs, rounding halves to even. For example, 2.5 becomes 2 and 3.5
            ' becomes 4. So with 2 stored, assigning 2.5 counts as no change.
            If lStkDay14 <> Value Then
                ' Integer comparison is exact, so any whole-number difference passes the guard,
                ' even 0 to 1 or 5 to -5. A negative day count is stored the same way as a
                ' positive one.
                lStkDay14 = Value
                ' The field is written before ChangeObjStatus runs. Anything that reads the
                ' property during that call sees the new value. If the call throws, the new value
                ' stays stored.
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Prices are held as Decimal, which keeps base-10 fractions exact. For example, 0.1 plus 0.2
    ''' in Decimal is exactly 0.3, so comparing a stored price with a sum of Decimal parts gives an
    ''' exact match, which Double arithmetic would not.
    ''' </summary>
    Public Property UnitPri14() As Decimal
        Get
            ' Reading a property never calls ChangeObjStatus, so getters can be used freely for
            ' display or totals without affecting the record state.
            UnitPri14 = cUnitPri14
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros. With 2.5 stored, assigning 2.50 is treated
            ' as no change. The field keeps the scale of 2.5 and ChangeObjStatus is not called.
            If cUnitPri14 <> Value Then
                ' Display text follows the stored scale. The same price can therefore show as 2.5
                ' or as 2.50, depending on which form was assigned first, because a later
                ' assignment of the other form is skipped by the guard.
                cUnitPri14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If the caller's Decimal arithmetic that builds this total leaves the Decimal range, it
    ''' throws OverflowException on its own. The setter never receives such a value.
    ''' </summary>
    Public Property FeeTotal14() As Decimal
        Get
            ' The getter returns the stored total directly, with no rounding and no recomputation.
            ' Two reads with no assignment between them return equal values.
            FeeTotal14 = cFeeTotal14
        End Get
        Set(ByVal Value As Decimal)
            ' No setter recalculates another field. Changing UnitPri14 or StkDay14 leaves
            ' FeeTotal14 at whatever value was last assigned to it.
            If cFeeTotal14 <> Value Then
                cFeeTotal14 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Suffix 15 starts the run of full groups. From here through 31, each suffix has six
    ''' properties in the same order: InWT, OutWT, StkWT, StkDay, UnitPri and FeeTotal. All six use
    ''' the same guard, so any change to that pattern has to be repeated in every group to keep
    ''' behaviour uniform.
    ''' </summary>
    Public Property InWT15() As Decimal
        Get
            InWT15 = cInWT15
        End Get
        Set(ByVal Value As Decimal)
            ' No range check is made. Zero and negative weights are stored, and they call
            ' ChangeObjStatus like any other differing value.
            If cInWT15 <> Value Then
                ' Weights are Decimal, so a fractional weight such as 12.345 is stored exactly as
                ' given, with no rounding to any unit.
                cInWT15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A Decimal? that holds no value throws InvalidOperationException while it is being converted
    ''' for this setter. The setter body does not run, and the stored weight is unchanged.
    ''' </summary>
    Public Property OutWT15() As Decimal
        Get
            OutWT15 = cOutWT15
        End Get
        Set(ByVal Value As Decimal)
            ' Assigning Nothing to a Decimal property stores 0. If the field already holds 0, the
            ' guard treats it as no change.
            If cOutWT15 <> Value Then
                cOutWT15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Numeric strings are parsed with the current culture. A text such as "1.5" can therefore be
    ''' read with a different meaning, or rejected, on a machine whose decimal separator is a comma.
    ''' </summary>
    Public Property StkWT15() As Decimal
        Get
            StkWT15 = cStkWT15
        End Get
        Set(ByVal Value As Decimal)
            ' Under Option Strict Off, a String argument is converted at run time before this body
            ' runs. A non-numeric string throws InvalidCastException, and the field stays as it
            ' was.
            If cStkWT15 <> Value Then
                cStkWT15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Day counts accept the full Integer range, from -2,147,483,648 to 2,147,483,647. No lower
    ''' bound of 0 or 1 is applied.
    ''' </summary>
    Public Property StkDay15() As Integer
        Get
            StkDay15 = lStkDay15
        End Get
        Set(ByVal Value As Integer)
            ' Only whole days fit here. Under Option Strict Off, a Long above 2,147,483,647 passed
            ' in throws OverflowException during conversion, so lStkDay15 is left unchanged.
            If lStkDay15 <> Value Then
                ' A Double such as 2147483647.5 also overflows. Conversion rounds it half to even
                ' to 2147483648, which is outside Integer, and the exception is thrown before this
                ' line runs.
                lStkDay15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A Single argument is converted to Decimal keeping about seven significant digits. So 0.1F
    ''' arrives as 0.1, not as its longer binary expansion.
    ''' </summary>
    Public Property UnitPri15() As Decimal
        Get
            UnitPri15 = cUnitPri15
        End Get
        Set(ByVal Value As Decimal)
            ' Changing a value and then setting it back, for example 5 to 6 to 5, calls
            ' ChangeObjStatus twice. The guard compares only with the current field, not with any
            ' earlier value.
            If cUnitPri15 <> Value Then
                cUnitPri15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' This setter, like every other one here, never reads another property. The order in which a
    ''' caller assigns UnitPri15, StkDay15 and FeeTotal15 therefore changes neither the stored
    ''' values nor how many times ChangeObjStatus runs.
    ''' </summary>
    Public Property FeeTotal15() As Decimal
        Get
            FeeTotal15 = cFeeTotal15
        End Get
        Set(ByVal Value As Decimal)
            ' Under Option Strict Off, a Double beyond the Decimal range of about plus or minus
            ' 7.9E28 throws OverflowException during conversion. This happens before the
            ' comparison, and the field is not touched.
            If cFeeTotal15 <> Value Then
                cFeeTotal15 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT16() As Decimal
        Get
            InWT16 = cInWT16
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal zero and Decimal negative zero compare equal. With 0 stored, assigning a
            ' negative zero is treated as no change, and ChangeObjStatus is not called.
            If cInWT16 <> Value Then
                cInWT16 = Value
                ' Setting several fields of one day calls ChangeObjStatus once for each field that
                ' actually changes. Giving InWT16, OutWT16 and StkWT16 new values makes three
                ' calls.
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT16() As Decimal
        Get
            OutWT16 = cOutWT16
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT16 <> Value Then
                cOutWT16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkWT16() As Decimal
        Get
            StkWT16 = cStkWT16
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT16 <> Value Then
                cStkWT16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay16() As Integer
        Get
            StkDay16 = lStkDay16
        End Get
        Set(ByVal Value As Integer)
            ' StkDay is Integer while the weights and prices are Decimal. A fractional day count
            ' cannot be held here; it is rounded on the way in, as noted at StkDay14.
            If lStkDay16 <> Value Then
                lStkDay16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' A Double argument is converted to Decimal keeping at most 15 significant digits. For
    ''' example, 1/3 computed as a Double arrives as 0.333333333333333, which compares unequal to
    ''' the Decimal result of 1D / 3D, because that carries 28 digits.
    ''' </summary>
    Public Property UnitPri16() As Decimal
        Get
            UnitPri16 = cUnitPri16
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri16 <> Value Then
                cUnitPri16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal16() As Decimal
        Get
            FeeTotal16 = cFeeTotal16
        End Get
        Set(ByVal Value As Decimal)
            ' The setter stores the full precision it receives. A value such as 3.3333333 stays as
            ' is, so any rounding to a currency unit has to be applied before assignment.
            If cFeeTotal16 <> Value Then
                cFeeTotal16 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Each property is reached through its own name, so late-bound code can choose a suffix by
    ''' building the name, for example CallByName(item, "InWT" &amp; 17, CallType.Let, value). Such
    ''' a call goes through the same conversion, guard and ChangeObjStatus call as a direct
    ''' assignment.
    ''' </summary>
    Public Property InWT17() As Decimal
        Get
            InWT17 = cInWT17
        End Get
        Set(ByVal Value As Decimal)
            If cInWT17 <> Value Then
                cInWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT17() As Decimal
        Get
            OutWT17 = cOutWT17
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT17 <> Value Then
                cOutWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkWT17() As Decimal
        Get
            StkWT17 = cStkWT17
        End Get
        Set(ByVal Value As Decimal)
            ' StkWT17 is not checked against InWT17 and OutWT17. The three weights are independent
            ' fields, so In 10, Out 4 and Stk 9 are stored exactly as given.
            If cStkWT17 <> Value Then
                cStkWT17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay17() As Integer
        Get
            StkDay17 = lStkDay17
        End Get
        Set(ByVal Value As Integer)
            ' Option Strict Off allows a Boolean to be assigned here. True converts to -1 and
            ' False to 0, so assigning True over a stored 0 stores -1 and calls ChangeObjStatus.
            If lStkDay17 <> Value Then
                lStkDay17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri17() As Decimal
        Get
            UnitPri17 = cUnitPri17
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri17 <> Value Then
                cUnitPri17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal17() As Decimal
        Get
            FeeTotal17 = cFeeTotal17
        End Get
        Set(ByVal Value As Decimal)
            ' FeeTotal17 is never compared with UnitPri17 or StkDay17 here. A total that disagrees
            ' with its inputs is accepted and kept.
            If cFeeTotal17 <> Value Then
                cFeeTotal17 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The Decimal argument is passed by value. Later changes to the caller's variable do not reach
    ''' the stored weight; only another assignment through this setter does.
    ''' </summary>
    Public Property InWT18() As Decimal
        Get
            InWT18 = cInWT18
        End Get
        Set(ByVal Value As Decimal)
            If cInWT18 <> Value Then
                cInWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT18() As Decimal
        Get
            OutWT18 = cOutWT18
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT18 <> Value Then
                cOutWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT18() As Decimal
        Get
            StkWT18 = cStkWT18
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT18 <> Value Then
                cStkWT18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay18() As Integer
        Get
            StkDay18 = lStkDay18
        End Get
        Set(ByVal Value As Integer)
            ' A numeric string is parsed as a Double and then rounded half to even. So "12.5"
            ' stores 12 and "13.5" stores 14, and with 12 stored, assigning "12.5" is not a
            ' change.
            If lStkDay18 <> Value Then
                lStkDay18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri18() As Decimal
        Get
            UnitPri18 = cUnitPri18
        End Get
        Set(ByVal Value As Decimal)
            ' With 4.00 stored, assigning the Integer 4 converts it to the Decimal 4, which
            ' compares equal. The guard skips the assignment, and the stored 4.00 keeps its two
            ' decimal places.
            If cUnitPri18 <> Value Then
                cUnitPri18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal18() As Decimal
        Get
            FeeTotal18 = cFeeTotal18
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal18 <> Value Then
                cFeeTotal18 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT19() As Decimal
        Get
            InWT19 = cInWT19
        End Get
        Set(ByVal Value As Decimal)
            If cInWT19 <> Value Then
                cInWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT19() As Decimal
        Get
            OutWT19 = cOutWT19
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT19 <> Value Then
                cOutWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkWT19() As Decimal
        Get
            StkWT19 = cStkWT19
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT19 <> Value Then
                cStkWT19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay19() As Integer
        Get
            StkDay19 = lStkDay19
        End Get
        Set(ByVal Value As Integer)
            ' Short, Byte and other whole types of Integer size or smaller widen to Integer
            ' without loss, so they never throw on the way in. Only wider types and fractional
            ' types can overflow or be rounded.
            If lStkDay19 <> Value Then
                lStkDay19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri19() As Decimal
        Get
            UnitPri19 = cUnitPri19
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri19 <> Value Then
                cUnitPri19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal19() As Decimal
        Get
            FeeTotal19 = cFeeTotal19
        End Get
        Set(ByVal Value As Decimal)
            ' A Double NaN or infinity cannot become a Decimal. The conversion throws
            ' OverflowException before this comparison runs, and the stored total is left as it
            ' was.
            If cFeeTotal19 <> Value Then
                cFeeTotal19 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT20() As Decimal
        Get
            InWT20 = cInWT20
        End Get
        Set(ByVal Value As Decimal)
            If cInWT20 <> Value Then
                cInWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT20() As Decimal
        Get
            OutWT20 = cOutWT20
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT20 <> Value Then
                cOutWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT20() As Decimal
        Get
            StkWT20 = cStkWT20
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT20 <> Value Then
                cStkWT20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay20() As Integer
        Get
            StkDay20 = lStkDay20
        End Get
        Set(ByVal Value As Integer)
            ' Assigning Nothing to an Integer property yields 0, just as for the Decimal
            ' properties. If 0 is already stored, the assignment is skipped; otherwise it resets
            ' the day count to 0 and calls ChangeObjStatus.
            If lStkDay20 <> Value Then
                lStkDay20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' UnitPri20 and UnitPri21 are unrelated fields. Copying a price across suffixes means
    ''' assigning each property in turn, and each assignment is guarded on its own, so it may or may
    ''' not call ChangeObjStatus.
    ''' </summary>
    Public Property UnitPri20() As Decimal
        Get
            UnitPri20 = cUnitPri20
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri20 <> Value Then
                cUnitPri20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal20() As Decimal
        Get
            FeeTotal20 = cFeeTotal20
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal20 <> Value Then
                cFeeTotal20 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT21() As Decimal
        Get
            InWT21 = cInWT21
        End Get
        Set(ByVal Value As Decimal)
            If cInWT21 <> Value Then
                cInWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT21() As Decimal
        Get
            OutWT21 = cOutWT21
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT21 <> Value Then
                cOutWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT21() As Decimal
        Get
            StkWT21 = cStkWT21
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT21 <> Value Then
                cStkWT21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay21() As Integer
        Get
            StkDay21 = lStkDay21
        End Get
        Set(ByVal Value As Integer)
            If lStkDay21 <> Value Then
                lStkDay21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri21() As Decimal
        Get
            UnitPri21 = cUnitPri21
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri21 <> Value Then
                cUnitPri21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal21() As Decimal
        Get
            FeeTotal21 = cFeeTotal21
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal21 <> Value Then
                cFeeTotal21 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT22() As Decimal
        Get
            InWT22 = cInWT22
        End Get
        Set(ByVal Value As Decimal)
            If cInWT22 <> Value Then
                ' The compare happens before the write. If ChangeObjStatus assigned InWT22 the
                ' value just stored, the guard would find no difference and would not call
                ' ChangeObjStatus again, so that path cannot recurse.
                cInWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT22() As Decimal
        Get
            OutWT22 = cOutWT22
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT22 <> Value Then
                cOutWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT22() As Decimal
        Get
            StkWT22 = cStkWT22
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT22 <> Value Then
                cStkWT22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay22() As Integer
        Get
            StkDay22 = lStkDay22
        End Get
        Set(ByVal Value As Integer)
            If lStkDay22 <> Value Then
                lStkDay22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri22() As Decimal
        Get
            UnitPri22 = cUnitPri22
        End Get
        Set(ByVal Value As Decimal)
            ' An Object argument is converted at run time. An Object holding a boxed numeric is
            ' converted to Decimal, and an Object holding Nothing becomes 0. An Object holding a
            ' non-numeric type, such as a Date, throws InvalidCastException before this line runs.
            If cUnitPri22 <> Value Then
                cUnitPri22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal22() As Decimal
        Get
            FeeTotal22 = cFeeTotal22
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal22 <> Value Then
                cFeeTotal22 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT23() As Decimal
        Get
            InWT23 = cInWT23
        End Get
        Set(ByVal Value As Decimal)
            If cInWT23 <> Value Then
                cInWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT23() As Decimal
        Get
            OutWT23 = cOutWT23
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT23 <> Value Then
                cOutWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT23() As Decimal
        Get
            StkWT23 = cStkWT23
        End Get
        Set(ByVal Value As Decimal)
            ' A Long such as 5000000000 is accepted here, because Long to Decimal widens without
            ' loss. The Integer StkDay properties throw OverflowException on the same value.
            If cStkWT23 <> Value Then
                cStkWT23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay23() As Integer
        Get
            StkDay23 = lStkDay23
        End Get
        Set(ByVal Value As Integer)
            If lStkDay23 <> Value Then
                lStkDay23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri23() As Decimal
        Get
            UnitPri23 = cUnitPri23
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri23 <> Value Then
                cUnitPri23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal23() As Decimal
        Get
            ' No rounding is applied when the value is read either. The getter returns exactly the
            ' digits that were stored, so any formatting for currency belongs to the caller.
            FeeTotal23 = cFeeTotal23
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal23 <> Value Then
                cFeeTotal23 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT24() As Decimal
        Get
            InWT24 = cInWT24
        End Get
        Set(ByVal Value As Decimal)
            If cInWT24 <> Value Then
                cInWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT24() As Decimal
        Get
            OutWT24 = cOutWT24
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT24 <> Value Then
                cOutWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT24() As Decimal
        Get
            StkWT24 = cStkWT24
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT24 <> Value Then
                cStkWT24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay24() As Integer
        Get
            StkDay24 = lStkDay24
        End Get
        Set(ByVal Value As Integer)
            If lStkDay24 <> Value Then
                lStkDay24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri24() As Decimal
        Get
            UnitPri24 = cUnitPri24
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri24 <> Value Then
                cUnitPri24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal24() As Decimal
        Get
            FeeTotal24 = cFeeTotal24
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal24 <> Value Then
                cFeeTotal24 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' The properties raise no events of their own. The only side effect of an assignment that
    ''' changes a value is the ChangeObjStatus call, so anything that reacts to edits depends on
    ''' that call alone.
    ''' </summary>
    Public Property InWT25() As Decimal
        Get
            InWT25 = cInWT25
        End Get
        Set(ByVal Value As Decimal)
            If cInWT25 <> Value Then
                cInWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT25() As Decimal
        Get
            OutWT25 = cOutWT25
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT25 <> Value Then
                cOutWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT25() As Decimal
        Get
            StkWT25 = cStkWT25
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT25 <> Value Then
                cStkWT25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay25() As Integer
        Get
            StkDay25 = lStkDay25
        End Get
        Set(ByVal Value As Integer)
            If lStkDay25 <> Value Then
                lStkDay25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri25() As Decimal
        Get
            UnitPri25 = cUnitPri25
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri25 <> Value Then
                cUnitPri25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal25() As Decimal
        Get
            FeeTotal25 = cFeeTotal25
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal25 <> Value Then
                cFeeTotal25 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT26() As Decimal
        Get
            InWT26 = cInWT26
        End Get
        Set(ByVal Value As Decimal)
            If cInWT26 <> Value Then
                cInWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT26() As Decimal
        Get
            OutWT26 = cOutWT26
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT26 <> Value Then
                cOutWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT26() As Decimal
        Get
            StkWT26 = cStkWT26
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT26 <> Value Then
                cStkWT26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay26() As Integer
        Get
            StkDay26 = lStkDay26
        End Get
        Set(ByVal Value As Integer)
            If lStkDay26 <> Value Then
                lStkDay26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri26() As Decimal
        Get
            UnitPri26 = cUnitPri26
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri26 <> Value Then
                cUnitPri26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal26() As Decimal
        Get
            FeeTotal26 = cFeeTotal26
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal26 <> Value Then
                cFeeTotal26 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT27() As Decimal
        Get
            InWT27 = cInWT27
        End Get
        Set(ByVal Value As Decimal)
            If cInWT27 <> Value Then
                cInWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT27() As Decimal
        Get
            OutWT27 = cOutWT27
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT27 <> Value Then
                cOutWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT27() As Decimal
        Get
            StkWT27 = cStkWT27
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT27 <> Value Then
                cStkWT27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay27() As Integer
        Get
            StkDay27 = lStkDay27
        End Get
        Set(ByVal Value As Integer)
            If lStkDay27 <> Value Then
                lStkDay27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri27() As Decimal
        Get
            UnitPri27 = cUnitPri27
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri27 <> Value Then
                cUnitPri27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal27() As Decimal
        Get
            FeeTotal27 = cFeeTotal27
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal27 <> Value Then
                cFeeTotal27 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InWT28() As Decimal
        Get
            InWT28 = cInWT28
        End Get
        Set(ByVal Value As Decimal)
            If cInWT28 <> Value Then
                cInWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT28() As Decimal
        Get
            OutWT28 = cOutWT28
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT28 <> Value Then
                cOutWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT28() As Decimal
        Get
            StkWT28 = cStkWT28
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT28 <> Value Then
                cStkWT28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay28() As Integer
        Get
            StkDay28 = lStkDay28
        End Get
        Set(ByVal Value As Integer)
            If lStkDay28 <> Value Then
                lStkDay28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri28() As Decimal
        Get
            UnitPri28 = cUnitPri28
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri28 <> Value Then
                cUnitPri28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal28() As Decimal
        Get
            FeeTotal28 = cFeeTotal28
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal28 <> Value Then
                cFeeTotal28 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InWT29() As Decimal
        Get
            InWT29 = cInWT29
        End Get
        Set(ByVal Value As Decimal)
            If cInWT29 <> Value Then
                cInWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT29() As Decimal
        Get
            OutWT29 = cOutWT29
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT29 <> Value Then
                cOutWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT29() As Decimal
        Get
            StkWT29 = cStkWT29
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT29 <> Value Then
                cStkWT29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay29() As Integer
        Get
            StkDay29 = lStkDay29
        End Get
        Set(ByVal Value As Integer)
            If lStkDay29 <> Value Then
                lStkDay29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri29() As Decimal
        Get
            UnitPri29 = cUnitPri29
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri29 <> Value Then
                cUnitPri29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal29() As Decimal
        Get
            FeeTotal29 = cFeeTotal29
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal29 <> Value Then
                cFeeTotal29 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InWT30() As Decimal
        Get
            InWT30 = cInWT30
        End Get
        Set(ByVal Value As Decimal)
            If cInWT30 <> Value Then
                cInWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT30() As Decimal
        Get
            OutWT30 = cOutWT30
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT30 <> Value Then
                cOutWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT30() As Decimal
        Get
            StkWT30 = cStkWT30
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT30 <> Value Then
                cStkWT30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay30() As Integer
        Get
            StkDay30 = lStkDay30
        End Get
        Set(ByVal Value As Integer)
            If lStkDay30 <> Value Then
                lStkDay30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri30() As Decimal
        Get
            UnitPri30 = cUnitPri30
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri30 <> Value Then
                cUnitPri30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal30() As Decimal
        Get
            FeeTotal30 = cFeeTotal30
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotal30 <> Value Then
                cFeeTotal30 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InWT31() As Decimal
        Get
            InWT31 = cInWT31
        End Get
        Set(ByVal Value As Decimal)
            If cInWT31 <> Value Then
                cInWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutWT31() As Decimal
        Get
            OutWT31 = cOutWT31
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT31 <> Value Then
                cOutWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StkWT31() As Decimal
        Get
            StkWT31 = cStkWT31
        End Get
        Set(ByVal Value As Decimal)
            If cStkWT31 <> Value Then
                cStkWT31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property StkDay31() As Integer
        Get
            StkDay31 = lStkDay31
        End Get
        Set(ByVal Value As Integer)
            ' Nothing here ties day 29, 30 or 31 to the length of a month. StkDay31 and the other
            ' day-31 fields accept any value the same way as day 14.
            If lStkDay31 <> Value Then
                lStkDay31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPri31() As Decimal
        Get
            UnitPri31 = cUnitPri31
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPri31 <> Value Then
                cUnitPri31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotal31() As Decimal
        Get
            FeeTotal31 = cFeeTotal31
        End Get
        Set(ByVal Value As Decimal)
            ' FeeTotal31 is the last of the suffixed daily properties. The cost pairs that follow
            ' use the same guard but a separate numbering.
            If cFeeTotal31 <> Value Then
                cFeeTotal31 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '应付
    Public Property UnitPriCost1() As Decimal

        Get
            UnitPriCost1 = cUnitPriCost1
        End Get
        Set(ByVal Value As Decimal)
            ' UnitPriCost1 and FeeTotalCost1 are stored independently. Neither setter reads or
            ' adjusts the other, so the pair can disagree until both are assigned.
            If cUnitPriCost1 <> Value Then
                cUnitPriCost1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost1() As Decimal

        Get
            FeeTotalCost1 = cFeeTotalCost1
        End Get
        Set(ByVal Value As Decimal)
            ' FeeTotalCost1 is not derived from UnitPriCost1 or from any daily weight. It holds
            ' exactly the last differing value assigned to it.
            If cFeeTotalCost1 <> Value Then
                cFeeTotalCost1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The cost pairs are numbered 1 to 10 and share no suffix scheme with the daily properties 14
    ''' to 31. Nothing in this class maps a cost pair to a day suffix.
    ''' </summary>
    Public Property UnitPriCost2() As Decimal

        Get
            UnitPriCost2 = cUnitPriCost2
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost2 <> Value Then
                cUnitPriCost2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost2() As Decimal

        Get
            FeeTotalCost2 = cFeeTotalCost2
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost2 <> Value Then
                cFeeTotalCost2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost3() As Decimal

        Get
            UnitPriCost3 = cUnitPriCost3
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost3 <> Value Then
                cUnitPriCost3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost3() As Decimal

        Get
            FeeTotalCost3 = cFeeTotalCost3
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost3 <> Value Then
                cFeeTotalCost3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The cost properties use the same compare, store, then ChangeObjStatus order as the daily
    ''' ones. A change to a cost field therefore triggers the same call as a change to a weight or
    ''' price, and an equal assignment triggers none.
    ''' </summary>
    Public Property UnitPriCost4() As Decimal

        Get
            UnitPriCost4 = cUnitPriCost4
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost4 <> Value Then
                cUnitPriCost4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost4() As Decimal

        Get
            FeeTotalCost4 = cFeeTotalCost4
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost4 <> Value Then
                cFeeTotalCost4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost5() As Decimal

        Get
            UnitPriCost5 = cUnitPriCost5
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost5 <> Value Then
                cUnitPriCost5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost5() As Decimal

        Get
            FeeTotalCost5 = cFeeTotalCost5
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost5 <> Value Then
                cFeeTotalCost5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost6() As Decimal

        Get
            UnitPriCost6 = cUnitPriCost6
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost6 <> Value Then
                cUnitPriCost6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost6() As Decimal

        Get
            FeeTotalCost6 = cFeeTotalCost6
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost6 <> Value Then
                cFeeTotalCost6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost7() As Decimal

        Get
            UnitPriCost7 = cUnitPriCost7
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost7 <> Value Then
                cUnitPriCost7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost7() As Decimal

        Get
            FeeTotalCost7 = cFeeTotalCost7
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost7 <> Value Then
                cFeeTotalCost7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost8() As Decimal

        Get
            UnitPriCost8 = cUnitPriCost8
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost8 <> Value Then
                cUnitPriCost8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost8() As Decimal

        Get
            FeeTotalCost8 = cFeeTotalCost8
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost8 <> Value Then
                cFeeTotalCost8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriCost9() As Decimal

        Get
            UnitPriCost9 = cUnitPriCost9
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriCost9 <> Value Then
                cUnitPriCost9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeTotalCost9() As Decimal

        Get
            FeeTotalCost9 = cFeeTotalCost9
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost9 <> Value Then
                cFeeTotalCost9 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property UnitPriCost10() As Decimal

        Get
            UnitPriCost10 = cUnitPriCost10
        End Get
        Set(ByVal Value As Decimal)
            ' The cost fields are separate from the daily UnitPri fields. Setting UnitPriCost10
            ' does not change any UnitPri property, and setting a daily UnitPri does not change
            ' any cost field.
            If cUnitPriCost10 <> Value Then
                cUnitPriCost10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' No sum is kept across FeeTotalCost1 to FeeTotalCost10, or across the daily FeeTotal
    ''' properties. Any grand total has to be computed by the caller from the individual properties.
    ''' </summary>
    Public Property FeeTotalCost10() As Decimal

        Get
            FeeTotalCost10 = cFeeTotalCost10
        End Get
        Set(ByVal Value As Decimal)
            If cFeeTotalCost10 <> Value Then
                cFeeTotalCost10 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
End Class
