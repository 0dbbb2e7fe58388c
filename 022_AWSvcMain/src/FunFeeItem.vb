' Holds one fee line as private fields behind properties and tracks whether the line has changed
' since it was loaded. Most setters assign only when the new value differs, then call
' ChangeObjStatus, which moves the status from LOAD to EDIT and leaves any other status as it is.
' ClearData resets every private field to its default and sets the status to EMPTY, and the
' constructor calls it, so a new item starts with no pending edit. The eight Out IDs and the three
' auto-properties (MaxFee, BusinessType, ProfitCenterNo) take no part in this tracking.
Imports CalvoBex.SysConst
Public Class FunFeeItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Edit-tracking state. ClearData sets it to EMPTY and ChangeObjStatus moves it only from LOAD
    ''' to EDIT; nothing in this class sets LOAD or ADD.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The selection flag is tracked like the data fields, so toggling it on a loaded item marks
    ''' the item as edited.
    ''' </summary>
    Private bSelect As Boolean
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    ''' <summary>
    ''' The money and quantity fields are Decimal. ClearData resets them to 0 (Nothing for a Decimal
    ''' is 0), except cTaxAmount, which starts at 1.
    ''' </summary>
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As SvcCreditDebitConstants
    Private lCurrencyType As SvcCurrencyTypeConstants
    Private lAccountType As SvcAccountTypeConstants
    Private strFeeNote As String
    Private lFeePayType As SvcFeePayTypeConstants
    Private lFeeObjectType As SvcTabFeeObjectConstants
    Private lUnitType As SvcUnitTypeConstants
    Private cDiscount As Decimal
    Private cUnitPriceReal As Decimal
    Private cMinFee As Decimal
    ''' <summary>
    ''' A plain Integer, yet ClearData seeds it with the container constant of SvcUnitTypeConstants,
    ''' so it holds unit-type enum values as numbers.
    ''' </summary>
    Private lUnitType1 As Integer
    Private strClassNo As String
    Private cUnitPriceCC As Decimal
    Private cTaxAmount As Decimal
    Private lPerType As Integer
    Private strFeeRule As String

    ''' <summary>
    ''' ClearData resets all eight IDs to -1 rather than 0. Their setters never call
    ''' ChangeObjStatus.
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
    ''' Runs ClearData, so a new item starts EMPTY with every default in place. Edits made
    ''' afterwards leave it EMPTY, because ChangeObjStatus advances only a LOAD status.
    ''' </summary>
    Public Sub New()
        ClearData(False)
    End Sub


    Public Property Selected() As Boolean
        Get
            Selected = bSelect
        End Get
        Set(ByVal Value As Boolean)
            ' Comparing before assigning means re-assigning the current value never calls
            ' ChangeObjStatus, so a loaded item stays LOAD unless a value actually changes. The
            ' other tracked setters follow the same pattern.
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
            ' Only the field is updated here, with no ChangeObjStatus call, so changing this ID
            ' does not mark a loaded item as edited. Out2ID to Out8ID behave the same way.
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
            ' VB string comparison treats Nothing and "" as equal, so switching between them is
            ' not seen as a change and the status is left alone.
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

    Public Property CreditDebitType() As SvcCreditDebitConstants
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As SvcCreditDebitConstants)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As SvcCurrencyTypeConstants
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As SvcCurrencyTypeConstants)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountType() As SvcAccountTypeConstants
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As SvcAccountTypeConstants)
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

    Public Property FeeObjectType() As SvcTabFeeObjectConstants
        Get
            FeeObjectType = lFeeObjectType
        End Get
        Set(ByVal Value As SvcTabFeeObjectConstants)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As SvcUnitTypeConstants
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As SvcUnitTypeConstants)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeePayType() As SvcFeePayTypeConstants
        Get
            FeePayType = lFeePayType
        End Get
        Set(ByVal Value As SvcFeePayTypeConstants)
            If lFeePayType <> Value Then
                lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The property is spelled DisCount while its field is cDiscount; callers must use the property
    ''' name as it stands.
    ''' </summary>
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

    ''' <summary>
    ''' Taken over from the fee template (TsInputFee) by 014's fee making.
    ''' </summary>
    Public Property MaxFee As Decimal
    ''' <summary>
    ''' These auto-properties are outside the status tracking and are not touched by ClearData, so
    ''' they keep their values when an item is cleared. BusinessType starts at 0 and ProfitCenterNo
    ''' at "".
    ''' </summary>
    Public Property BusinessType As Integer
    Public Property ProfitCenterNo As String = ""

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

    ''' <summary>
    ''' Exposed as Integer rather than the unit-type enum, so callers can assign any number without
    ''' a cast.
    ''' </summary>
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
    ''' Typed Decimal but backed by the Integer lPerType. The setter narrows the value with VB's
    ''' round-half-to-even conversion, so 2.5 is stored as 2 and 3.5 as 4, and a value outside the
    ''' Integer range raises an overflow. The comparison uses the unrounded value: setting 2.4 when
    ''' the field holds 2 still calls ChangeObjStatus, though the stored value stays 2.
    ''' </summary>
    Public Property PerType() As Decimal
        Get
            PerType = lPerType
        End Get
        Set(ByVal Value As Decimal)
            If lPerType <> Value Then
                lPerType = Value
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

    ''' <summary>
    ''' The two day counts have separate setters, and each is tracked on its own. Both reset to 0.
    ''' </summary>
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
    ''' Resets every private field and sets the status to EMPTY directly, without ChangeObjStatus,
    ''' so clearing never counts as an edit. MaxFee, BusinessType and ProfitCenterNo keep their
    ''' current values.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.K_OBJ_STATUS_EMPTY
        bSelect = False
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        ' For Decimal fields, Nothing is the type's default value, so these reset to 0, the same
        ' value cUnit gets on the line above.
        cUnitPriceReal = Nothing
        cUnitPrice = Nothing
        cFeeAmount = Nothing
        ' These enum defaults are what a cleared item reports until a setter replaces them. For
        ' example, the currency stays USD.
        lCreditDebitType = SvcCreditDebitConstants.K_SVC_CREDITDEBIT_DEBIG
        lCurrencyType = SvcCurrencyTypeConstants.K_SVC_CURRENCY_TYPE_USD
        lAccountType = SvcAccountTypeConstants.K_SVC_ACCOUNTTYPE_OTHER
        strFeeNote = ""
        lFeePayType = SvcFeePayTypeConstants.K_SVC_FEEPAY_NONAME
        lFeeObjectType = SvcTabFeeObjectConstants.K_SVC_FEEOBJECT_CO
        lUnitType = SvcUnitTypeConstants.K_SVC_UNIT_CONTAINER
        cMinFee = Nothing
        cDiscount = 0

        ' The enum constant is converted to Integer here, so UnitType1 and UnitType start out with
        ' the same numeric value.
        lUnitType1 = SvcUnitTypeConstants.K_SVC_UNIT_CONTAINER
        strClassNo = ""
        cUnitPriceCC = Nothing
        ' TaxAmount starts at 1, not 0, unlike the other Decimal fields.
        cTaxAmount = 1
        lPerType = 0
        strFeeRule = ""
        ' -1 is the cleared value for every Out ID, so code reading them must not treat 0 as the
        ' cleared state.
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
        strDepartmentNo = ""
    End Sub

    ''' <summary>
    ''' Called only from tracked setters, after a value has changed.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.K_OBJ_STATUS_EMPTY

            Case SysObjStatusConstants.K_OBJ_STATUS_ADD

            ' Only a loaded item moves to EDIT. EMPTY, ADD, EDIT and any other value fall through
            ' unchanged, so further changes leave an edited item in EDIT.
            Case SysObjStatusConstants.K_OBJ_STATUS_LOAD
                lObjStatus = SysObjStatusConstants.K_OBJ_STATUS_EDIT

            Case SysObjStatusConstants.K_OBJ_STATUS_EDIT

            Case Else

        End Select
    End Sub

End Class
