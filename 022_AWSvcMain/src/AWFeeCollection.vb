''' <summary>
''' Holds one fee line with its object and fee type numbers, unit count, prices, amounts, enum-typed
''' classifications and eight out IDs, plus FunFeeItems, a plain index-ordered list of such lines.
''' Each FunFeeItem setter writes its field only when the new value differs. Every setter except
''' Out1ID to Out8ID then calls ChangeObjStatus, which moves a Synchoronized item to Changed so
''' later code can tell it was edited. The constructor runs ClearData, so a new item starts in the
''' Null status, where edits do not mark it Changed. FunFeeItems adds no checks of its own:
''' positions, bounds and duplicates follow ArrayList rules.
''' </summary>
Public Class FunFeeItem
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Edit-tracking state, read only by ChangeObjStatus and reset to Null by ClearData; in
    ''' ReadOnly the setters still store their values, and only this status stays as it is.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Selection flag; toggling it counts as an edit, because the Selected setter also calls
    ''' ChangeObjStatus like the data fields do.
    ''' </summary>
    Private bSelect As Boolean
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As CalvoBex.SysConst.SvcCreditDebitConstants
    Private lCurrencyType As CalvoBex.SysConst.SvcCurrencyTypeConstants
    Private lAccountType As CalvoBex.SysConst.SvcAccountTypeConstants
    Private strFeeNote As String
    Private lFeePayType As CalvoBex.SysConst.SvcFeePayTypeConstants

    Private lFeeObjectType As CalvoBex.SysConst.SvcTabFeeObjectConstants
    Private lUnitType As CalvoBex.SysConst.SvcUnitTypeConstants
    Private cDiscount As Decimal
    Private cUnitPriceReal As Decimal
    Private cMinFee As Decimal
    ''' <summary>
    ''' Plain Integer rather than an enum like UnitType; ClearData starts it at 3.
    ''' </summary>
    Private lUnitType1 As Integer
    Private strClassNo As String
    Private cUnitPriceCC As Decimal
    Private cTaxAmount As Decimal
    ''' <summary>
    ''' Stored as Integer although the PerType property exposes it as Decimal; see the PerType
    ''' setter for how values are rounded on the way in.
    ''' </summary>
    Private lPerType As Integer
    Private strFeeRule As String

    ''' <summary>
    ''' The out IDs use -1 as their cleared value (set in ClearData), and their setters do not call
    ''' ChangeObjStatus, so changing them alone never moves an item to Changed.
    ''' </summary>
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer
    Private lOut6ID As Integer
    Private lOut7ID As Integer
    Private lOut8ID As Integer
    Private lStkFromDayCount As Integer
    Private lStkToDayCount As Integer
    Private lCarType As Integer
    Private strDepartmentNo As String

    ''' <summary>
    ''' Every field, including the status, gets its starting value from ClearData rather than from
    ''' field initializers.
    ''' </summary>
    Public Sub New()
        ClearData()
    End Sub
    Public Property Selected() As Boolean
        Get
            Selected = bSelect
        End Get
        Set(ByVal Value As Boolean)
            ' The inequality guard keeps an equal assignment from counting as an edit, e.g.
            ' setting Selected to False on a fresh item leaves the status untouched.
            If bSelect <> Value Then
                bSelect = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            ' Stores the value only; no status change for the out IDs.
            If lOut1ID <> Value Then
                lOut1ID = Value
            End If
        End Set
    End Property
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
            End If
        End Set
    End Property
    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
            End If
        End Set
    End Property
    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value
            End If
        End Set
    End Property
    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value
            End If
        End Set
    End Property
    Public Property Out6ID() As Integer
        Get
            Out6ID = lOut6ID
        End Get
        Set(ByVal Value As Integer)
            If lOut6ID <> Value Then
                lOut6ID = Value
            End If
        End Set
    End Property
    Public Property Out7ID() As Integer
        Get
            Out7ID = lOut7ID
        End Get
        Set(ByVal Value As Integer)
            If lOut7ID <> Value Then
                lOut7ID = Value
            End If
        End Set
    End Property
    Public Property Out8ID() As Integer
        Get
            Out8ID = lOut8ID
        End Get
        Set(ByVal Value As Integer)
            If lOut8ID <> Value Then
                lOut8ID = Value
            End If
        End Set
    End Property
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to a
            ' cleared item (field "") is skipped and the field keeps "" rather than becoming
            ' Nothing.
            If strFeeObjectNo <> Value Then
                strFeeObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so 1.0 and 1.00 count as equal: the guard skips the
            ' assignment and the item is not marked changed.
            If cUnit <> Value Then
                cUnit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriceReal() As Decimal
        Get
            UnitPriceReal = cUnitPriceReal
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriceReal <> Value Then
                cUnitPriceReal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreditDebitType() As CalvoBex.SysConst.SvcCreditDebitConstants
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcCreditDebitConstants)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As CalvoBex.SysConst.SvcCurrencyTypeConstants
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcCurrencyTypeConstants)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountType() As CalvoBex.SysConst.SvcAccountTypeConstants
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcAccountTypeConstants)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeNote() As String
        Get
            FeeNote = strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote <> Value Then
                strFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeObjectType() As CalvoBex.SysConst.SvcTabFeeObjectConstants
        Get
            FeeObjectType = lFeeObjectType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcTabFeeObjectConstants)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As CalvoBex.SysConst.SvcUnitTypeConstants
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcUnitTypeConstants)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeePayType() As CalvoBex.SysConst.SvcFeePayTypeConstants
        Get
            FeePayType = lFeePayType
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SvcFeePayTypeConstants)
            If lFeePayType <> Value Then
                lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisCount() As Decimal
        Get
            DisCount = cDiscount
        End Get
        Set(ByVal Value As Decimal)
            If cDiscount <> Value Then
                cDiscount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MinFee() As Decimal
        Get
            MinFee = cMinFee
        End Get
        Set(ByVal Value As Decimal)
            If cMinFee <> Value Then
                cMinFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType1() As Integer
        Get
            UnitType1 = lUnitType1
        End Get
        Set(ByVal Value As Integer)
            If lUnitType1 <> Value Then
                lUnitType1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPriceCC() As Decimal
        Get
            UnitPriceCC = cUnitPriceCC
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriceCC <> Value Then
                cUnitPriceCC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxAmount() As Decimal
        Get
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Exposed as Decimal but backed by the Integer lPerType; the getter widens the stored Integer
    ''' and the setter narrows with CInt.
    ''' </summary>
    Public Property PerType() As Decimal
        Get
            PerType = lPerType
        End Get
        Set(ByVal Value As Decimal)
            ' The comparison is done in Decimal before rounding, so a fraction that rounds to the
            ' current value still passes: with lPerType = 2, setting 2.4 stores CInt(2.4) = 2 and
            ' still calls ChangeObjStatus.
            If lPerType <> Value Then
                ' CInt rounds to nearest with halves to even: 2.5 becomes 2 and 3.5 becomes 4; a
                ' value outside the Integer range raises OverflowException.
                lPerType = CInt(Value)
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeRule() As String
        Get
            FeeRule = strFeeRule
        End Get
        Set(ByVal Value As String)
            If strFeeRule <> Value Then
                strFeeRule = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkFromDayCount() As Integer
        Get
            StkFromDayCount = lStkFromDayCount
        End Get
        Set(ByVal Value As Integer)
            If lStkFromDayCount <> Value Then
                lStkFromDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkToDayCount() As Integer
        Get
            StkToDayCount = lStkToDayCount
        End Get
        Set(ByVal Value As Integer)
            If lStkToDayCount <> Value Then
                lStkToDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarType() As Integer
        Get
            CarType = lCarType
        End Get
        Set(ByVal Value As Integer)
            If lCarType <> Value Then
                lCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Resets the item to its starting state by writing the fields directly, not through the
    ''' property setters, so no status change is triggered. Most fields become empty, zero or their
    ''' enum Null member; the non-zero defaults are UnitType PerBill, UnitType1 3, TaxAmount 1 and
    ''' -1 for each out ID.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Null status means setter edits made after a clear do not mark the item Changed until the
        ' status is moved to Synchoronized.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_Null
        bSelect = False
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPriceReal = 0
        cUnitPrice = 0
        cFeeAmount = 0
        lCreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Null
        lCurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.Null
        lAccountType = CalvoBex.SysConst.SvcAccountTypeConstants.Null
        strFeeNote = ""
        lFeePayType = CalvoBex.SysConst.SvcFeePayTypeConstants.Null
        lFeeObjectType = CalvoBex.SysConst.SvcTabFeeObjectConstants.Null
        lUnitType = CalvoBex.SysConst.SvcUnitTypeConstants.PerBill
        cMinFee = 0
        cDiscount = 0
        lUnitType1 = 3
        strClassNo = ""
        cUnitPriceCC = 0
        ' TaxAmount starts at 1, unlike the other amounts, which start at 0.
        cTaxAmount = 1
        lPerType = 0
        strFeeRule = ""
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lOut6ID = -1
        lOut7ID = -1
        lOut8ID = -1
        lStkFromDayCount = 0
        lStkToDayCount = 0
        lCarType = 0
    End Sub

    ''' <summary>
    ''' Status transition shared by the setters: Synchoronized becomes Changed, while Null, Changed
    ''' and ReadOnly are left as they are, so nothing here moves an item out of Changed. Any other
    ''' status value falls through the Select Case untouched.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_Null
                '   Do Nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_Changed
                '  Do Nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_Synchoronized
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_Changed

            Case CalvoBex.SysConst.SysObjStatusConstants.lOBJSTATUS_ReadOnly
                ''Can not change any date
        End Select
    End Sub
End Class
''' <summary>
''' Ordered list of FunFeeItem over an untyped ArrayList; keys are zero-based positions, so Remove
''' and Insert shift the positions of later items.
''' </summary>
Public Class FunFeeItems
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Created with the instance, so a new list has Count 0 rather than failing.
    ''' </summary>
    Private oFeeItems As New ArrayList


    Public ReadOnly Property Count() As Integer
        Get
            Count = oFeeItems.Count
        End Get
    End Property
    ''' <summary>
    ''' Casts the stored object back to FunFeeItem; an index below 0 or at or past Count raises
    ''' ArgumentOutOfRangeException from the ArrayList.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal lKey As Integer) As FunFeeItem
        Get
            Item = CType(oFeeItems.Item(lKey), FunFeeItem)
        End Get
    End Property
    ''' <summary>
    ''' Appends the reference, so later edits through the caller's variable show in the list; the
    ''' same item can be added twice, and Nothing is accepted and comes back as Nothing from Item.
    ''' </summary>
    Public Sub Add(ByRef Item As FunFeeItem)
        oFeeItems.Add(Item)
    End Sub

    Public Sub Remove(ByVal lKey As Integer)
        ' Removing index 0 from [A, B, C] leaves [B, C], with B now at index 0.
        oFeeItems.RemoveAt(lKey)
    End Sub
    Public Sub RemoveAll()
        oFeeItems.Clear()
    End Sub

    ''' <summary>
    ''' index may equal Count, which appends at the end; a negative index or one beyond Count raises
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Insert(ByVal index As Integer, ByRef Item As FunFeeItem)
        oFeeItems.Insert(index, Item)
    End Sub

End Class
