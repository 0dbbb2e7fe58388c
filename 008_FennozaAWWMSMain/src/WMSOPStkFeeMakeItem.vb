' Holds one item's data in memory: four integer identifiers, a pre-stock figure, several totals,
' 31 numbered slots and 31 numbered cost pairs, all stored as given with no arithmetic between
' them. Callers construct it, which runs SetDefaultNew, then hand it a SysServer through
' SetService, which is accepted only when DB_IsConnect reports a live connection. Every public
' setter other than StkFeeMakeItemID and ObjStatus ignores an unchanged value and otherwise stores
' the value and then calls ChangeObjStatus. Slots 1 to 14 have a full set of six properties, slot
' 15 has four, and slots 16 to 31 and all cost pairs are private fields only.
Imports CalvoBex
Imports AWSvcMain
Imports LanleTec
Imports System.Data.SqlClient


Partial Public Class WMSOPStkFeeMakeItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Backing field for ObjStatus. The literal 0 converts to the SysObjStatusConstants member
    ''' whose value is 0, so a new object starts there before SetDefaultNew runs. In this class it
    ''' is written only by the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Backing field for ErrorMessage. It starts as an empty string rather than Nothing, so reading
    ''' ErrorMessage on a fresh object returns an empty string, while the uninitialised String
    ''' fields further down start as Nothing.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Parameterless constructor. The field initialisers above (status 0, error text empty) have
    ''' already run when SetDefaultNew is called, so anything SetDefaultNew assigns overrides those
    ''' starting values.
    ''' </summary>
    Public Sub New()
        ' Runs before the caller can set any property, so defaults applied here pass through the
        ' same fields the properties use.
        SetDefaultNew()
    End Sub
    '初始化服务中心----------------------------------------------------
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' Calls DB_IsConnect on the argument before touching any state. If objSvc is Nothing, this
        ' call throws a NullReferenceException instead of returning False, so callers must pass an
        ' object.
        If objSvc.DB_IsConnect() Then
            ' G_objService is replaced only on this branch. A failed call leaves whatever service
            ' was stored earlier in place.
            G_objService = objSvc
            Return True
        Else
            ' Example: with a SysServer whose DB_IsConnect returns False, the method returns
            ' False, G_objService keeps its previous value, and the caller must check the result
            ' before relying on the service.
            Return False
        End If
    End Function
    '属性-----------------------------------------------------------------------
    '对象状态
    Public Overloads Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ' Returns the private field directly. The property is marked Overloads, so if
            ' SysBaseCargo declares an ObjStatus with the same signature, code holding this object
            ' as SysBaseCargo reaches the base member, not lObjStatus.
            Return lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            ' Assigning the current status is a no-op. Unlike the data properties, a real change
            ' here only stores the value and does not call ChangeObjStatus, so setting ObjStatus
            ' never re-enters that method through this setter.
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only to callers and backed by strErrorMsg. Only members inside the class can change the
    ''' text it returns.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    '库存计费ID
    Private lStkFeeMakeItemID As Integer
    ''' <summary>
    ''' The only data property without an equality guard or a ChangeObjStatus call. Assigning any
    ''' value, even a new one, leaves ObjStatus exactly as it was.
    ''' </summary>
    Public Property StkFeeMakeItemID() As Integer
        Get
            Return lStkFeeMakeItemID
        End Get
        Set(value As Integer)
            ' Plain store. Example: setting 0 to 57 after other edits changes the identifier but
            ' triggers no status update, unlike StkFeeMakeID below.
            lStkFeeMakeItemID = value
        End Set

    End Property

    '计费ID
    Private lStkFeeMakeID As Integer
    ''' <summary>
    ''' Sets the pattern used by every guarded setter in the class: compare, exit if equal, store,
    ''' then call ChangeObjStatus.
    ''' </summary>
    Public Property StkFeeMakeID() As Integer
        Get
            Return lStkFeeMakeID
        End Get
        Set(value As Integer)
            ' Example: on a fresh object lStkFeeMakeID is 0. Setting 0 exits here with no call,
            ' setting 12 stores it and calls ChangeObjStatus once, and setting 12 again exits
            ' without a call.
            If lStkFeeMakeID = value Then Exit Property
            lStkFeeMakeID = value
            ' The field is stored before this call, so any property read made while
            ' ChangeObjStatus runs already sees the new value.
            ChangeObjStatus()
        End Set

    End Property
    '入仓明细ID
    Private lInItemID As Integer
    ''' <summary>
    ''' An Integer backing field defaults to 0. No range check is made, so negative values are
    ''' stored and counted as changes like any other value.
    ''' </summary>
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(value As Integer)
            ' The guard compares by value, so reassigning the same identifier while reloading data
            ' does not count as a change.
            If lInItemID = value Then Exit Property
            lInItemID = value
            ChangeObjStatus()
        End Set

    End Property

    '单据号码
    Private lOrderFeeID As Integer
    ''' <summary>
    ''' Same guarded pattern as StkFeeMakeID. Its Integer value is compared by value, and a change
    ''' calls ChangeObjStatus once.
    ''' </summary>
    Public Property OrderFeeID() As Integer
        Get
            Return lOrderFeeID
        End Get
        Set(value As Integer)
            If lOrderFeeID = value Then Exit Property
            lOrderFeeID = value
            ChangeObjStatus()
        End Set

    End Property

    '费用说明
    Private strFeeItemDesc As String

    ''' <summary>
    ''' lPalletID and strFeeItemDesc, declared just above, have no properties, so only code inside
    ''' the class can read or set them. They start as 0 and Nothing, and assigning them directly
    ''' does not call ChangeObjStatus.
    ''' </summary>
    Private lPalletID As Integer

    ''' <summary>
    ''' The Decimal fields in this class default to 0 before SetDefaultNew runs.
    ''' </summary>
    Private cPreStkWT As Decimal
    ''' <summary>
    ''' Stored as given. No other property is computed from it inside this class.
    ''' </summary>
    Public Property PreStkWT() As Decimal
        Get
            Return cPreStkWT
        End Get
        Set(value As Decimal)
            ' Decimal equality ignores trailing zeros. If the field holds 12.5 and 12.50 is
            ' assigned, the guard exits, no call is made, and the stored value keeps its old
            ' scale.
            If cPreStkWT = value Then Exit Property
            cPreStkWT = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Like the other totals, TotalInWT is stored independently.
    ''' </summary>
    Private cTotalInWT As Decimal
    ''' <summary>
    ''' No setter here derives one total from another. A caller that changes TotalInWT or TotalOutWT
    ''' must also set TotalStkWT if the three are meant to agree.
    ''' </summary>
    Public Property TotalInWT() As Decimal
        Get
            Return cTotalInWT
        End Get
        Set(value As Decimal)
            If cTotalInWT = value Then Exit Property
            cTotalInWT = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Same guarded pattern. A change calls ChangeObjStatus once, and an equal value does nothing.
    ''' </summary>
    Private cTotalOutWT As Decimal
    Public Property TotalOutWT() As Decimal
        Get
            Return cTotalOutWT
        End Get
        Set(value As Decimal)
            If cTotalOutWT = value Then Exit Property
            cTotalOutWT = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Holds whatever the caller assigns. It is not recomputed when TotalInWT or TotalOutWT change.
    ''' </summary>
    Private cTotalStkWT As Decimal
    Public Property TotalStkWT() As Decimal
        Get
            Return cTotalStkWT
        End Get
        Set(value As Decimal)
            If cTotalStkWT = value Then Exit Property
            cTotalStkWT = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' TotalFeeCost and TotalFee below are separate fields. Setting one never touches the other.
    ''' </summary>
    Private cTotalFeeCost As Decimal
    Public Property TotalFeeCost() As Decimal
        Get
            Return cTotalFeeCost
        End Get
        Set(value As Decimal)
            If cTotalFeeCost = value Then Exit Property
            cTotalFeeCost = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Guarded like the other totals. Its value is independent of every numbered FeeTotal property.
    ''' </summary>
    Private cTotalFee As Decimal
    Public Property TotalFee() As Decimal
        Get
            Return cTotalFee
        End Get
        Set(value As Decimal)
            If cTotalFee = value Then Exit Property
            cTotalFee = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 1 begins here. Each numbered slot has the same six members in the same order, InWT,
    ''' OutWT, StkWT, StkDay, UnitPri and FeeTotal, and they differ only in the numeric suffix.
    ''' </summary>
    Private cInWT1 As Decimal
    Public Property InWT1() As Decimal
        Get
            Return cInWT1
        End Get
        Set(value As Decimal)
            If cInWT1 = value Then Exit Property
            cInWT1 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Not linked to InWT1 or StkWT1. Each slot member is its own field with its own guard.
    ''' </summary>
    Private cOutWT1 As Decimal
    Public Property OutWT1() As Decimal
        Get
            Return cOutWT1
        End Get
        Set(value As Decimal)
            If cOutWT1 = value Then Exit Property
            cOutWT1 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Stored as assigned. The setter does not compare it with InWT1 minus OutWT1.
    ''' </summary>
    Private cStkWT1 As Decimal
    Public Property StkWT1() As Decimal
        Get
            Return cStkWT1
        End Get
        Set(value As Decimal)
            If cStkWT1 = value Then Exit Property
            cStkWT1 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' StkDay members are Integer while the other five members of each slot are Decimal, so whole
    ''' numbers only.
    ''' </summary>
    Private lStkDay1 As Integer
    ''' <summary>
    ''' Integer comparison in the guard. A change from 0 to 30 calls ChangeObjStatus once.
    ''' </summary>
    Public Property StkDay1() As Integer
        Get
            Return lStkDay1
        End Get
        Set(value As Integer)
            If lStkDay1 = value Then Exit Property
            lStkDay1 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri1 As Decimal
    ''' <summary>
    ''' Decimal with the same trailing-zero rule as PreStkWT. Assigning 1.50 over 1.5 is treated as
    ''' no change.
    ''' </summary>
    Public Property UnitPri1() As Decimal
        Get
            Return cUnitPri1
        End Get
        Set(value As Decimal)
            If cUnitPri1 = value Then Exit Property
            cUnitPri1 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' No setter multiplies or sums slot values. FeeTotal1 holds exactly what the caller assigns
    ''' and stays unchanged when UnitPri1 or StkDay1 change.
    ''' </summary>
    Private cFeeTotal1 As Decimal
    Public Property FeeTotal1() As Decimal
        Get
            Return cFeeTotal1
        End Get
        Set(value As Decimal)
            If cFeeTotal1 = value Then Exit Property
            cFeeTotal1 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 2 repeats slot 1 member for member. An edit to the setter pattern must be repeated in
    ''' every slot to keep the behaviour the same.
    ''' </summary>
    Private cInWT2 As Decimal
    Public Property InWT2() As Decimal
        Get
            Return cInWT2
        End Get
        Set(value As Decimal)
            If cInWT2 = value Then Exit Property
            cInWT2 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT2 As Decimal
    Public Property OutWT2() As Decimal
        Get
            Return cOutWT2
        End Get
        Set(value As Decimal)
            If cOutWT2 = value Then Exit Property
            cOutWT2 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT2 As Decimal
    Public Property StkWT2() As Decimal
        Get
            Return cStkWT2
        End Get
        Set(value As Decimal)
            If cStkWT2 = value Then Exit Property
            cStkWT2 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Integer like StkDay1, and guarded the same way.
    ''' </summary>
    Private lStkDay2 As Integer
    Public Property StkDay2() As Integer
        Get
            Return lStkDay2
        End Get
        Set(value As Integer)
            If lStkDay2 = value Then Exit Property
            lStkDay2 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri2 As Decimal
    Public Property UnitPri2() As Decimal
        Get
            Return cUnitPri2
        End Get
        Set(value As Decimal)
            If cUnitPri2 = value Then Exit Property
            cUnitPri2 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal2 As Decimal
    Public Property FeeTotal2() As Decimal
        Get
            Return cFeeTotal2
        End Get
        Set(value As Decimal)
            If cFeeTotal2 = value Then Exit Property
            cFeeTotal2 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 3. Slots do not share fields, so writing one slot never changes a neighbouring slot.
    ''' </summary>
    Private cInWT3 As Decimal
    Public Property InWT3() As Decimal
        Get
            Return cInWT3
        End Get
        Set(value As Decimal)
            If cInWT3 = value Then Exit Property
            cInWT3 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT3 As Decimal
    Public Property OutWT3() As Decimal
        Get
            Return cOutWT3
        End Get
        Set(value As Decimal)
            If cOutWT3 = value Then Exit Property
            cOutWT3 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT3 As Decimal
    Public Property StkWT3() As Decimal
        Get
            Return cStkWT3
        End Get
        Set(value As Decimal)
            If cStkWT3 = value Then Exit Property
            cStkWT3 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' An Integer day value, stored as given with no range check.
    ''' </summary>
    Private lStkDay3 As Integer
    Public Property StkDay3() As Integer
        Get
            Return lStkDay3
        End Get
        Set(value As Integer)
            If lStkDay3 = value Then Exit Property
            lStkDay3 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri3 As Decimal
    Public Property UnitPri3() As Decimal
        Get
            Return cUnitPri3
        End Get
        Set(value As Decimal)
            If cUnitPri3 = value Then Exit Property
            cUnitPri3 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal3 As Decimal
    Public Property FeeTotal3() As Decimal
        Get
            Return cFeeTotal3
        End Get
        Set(value As Decimal)
            If cFeeTotal3 = value Then Exit Property
            cFeeTotal3 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 4. Example: setting all six slot 4 members from 0 to non-zero values calls
    ''' ChangeObjStatus six times, once per setter.
    ''' </summary>
    Private cInWT4 As Decimal
    Public Property InWT4() As Decimal
        Get
            Return cInWT4
        End Get
        Set(value As Decimal)
            If cInWT4 = value Then Exit Property
            cInWT4 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT4 As Decimal
    Public Property OutWT4() As Decimal
        Get
            Return cOutWT4
        End Get
        Set(value As Decimal)
            If cOutWT4 = value Then Exit Property
            cOutWT4 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT4 As Decimal
    Public Property StkWT4() As Decimal
        Get
            Return cStkWT4
        End Get
        Set(value As Decimal)
            If cStkWT4 = value Then Exit Property
            cStkWT4 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay4 As Integer
    Public Property StkDay4() As Integer
        Get
            Return lStkDay4
        End Get
        Set(value As Integer)
            If lStkDay4 = value Then Exit Property
            lStkDay4 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri4 As Decimal
    Public Property UnitPri4() As Decimal
        Get
            Return cUnitPri4
        End Get
        Set(value As Decimal)
            If cUnitPri4 = value Then Exit Property
            cUnitPri4 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Stored independently of UnitPri4 and StkWT4.
    ''' </summary>
    Private cFeeTotal4 As Decimal
    Public Property FeeTotal4() As Decimal
        Get
            Return cFeeTotal4
        End Get
        Set(value As Decimal)
            If cFeeTotal4 = value Then Exit Property
            cFeeTotal4 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 5 follows the same six-member layout.
    ''' </summary>
    Private cInWT5 As Decimal
    Public Property InWT5() As Decimal
        Get
            Return cInWT5
        End Get
        Set(value As Decimal)
            If cInWT5 = value Then Exit Property
            cInWT5 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT5 As Decimal
    Public Property OutWT5() As Decimal
        Get
            Return cOutWT5
        End Get
        Set(value As Decimal)
            If cOutWT5 = value Then Exit Property
            cOutWT5 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT5 As Decimal
    Public Property StkWT5() As Decimal
        Get
            Return cStkWT5
        End Get
        Set(value As Decimal)
            If cStkWT5 = value Then Exit Property
            cStkWT5 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay5 As Integer
    Public Property StkDay5() As Integer
        Get
            Return lStkDay5
        End Get
        Set(value As Integer)
            If lStkDay5 = value Then Exit Property
            lStkDay5 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri5 As Decimal
    Public Property UnitPri5() As Decimal
        Get
            Return cUnitPri5
        End Get
        Set(value As Decimal)
            If cUnitPri5 = value Then Exit Property
            cUnitPri5 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal5 As Decimal
    Public Property FeeTotal5() As Decimal
        Get
            Return cFeeTotal5
        End Get
        Set(value As Decimal)
            If cFeeTotal5 = value Then Exit Property
            cFeeTotal5 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 6. Filling every member of slots 1 to 14 from their zero defaults with non-zero values
    ''' makes 84 ChangeObjStatus calls, six per slot.
    ''' </summary>
    Private cInWT6 As Decimal
    Public Property InWT6() As Decimal
        Get
            Return cInWT6
        End Get
        Set(value As Decimal)
            If cInWT6 = value Then Exit Property
            cInWT6 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT6 As Decimal
    Public Property OutWT6() As Decimal
        Get
            Return cOutWT6
        End Get
        Set(value As Decimal)
            If cOutWT6 = value Then Exit Property
            cOutWT6 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT6 As Decimal
    Public Property StkWT6() As Decimal
        Get
            Return cStkWT6
        End Get
        Set(value As Decimal)
            If cStkWT6 = value Then Exit Property
            cStkWT6 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay6 As Integer
    Public Property StkDay6() As Integer
        Get
            Return lStkDay6
        End Get
        Set(value As Integer)
            If lStkDay6 = value Then Exit Property
            lStkDay6 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri6 As Decimal
    Public Property UnitPri6() As Decimal
        Get
            Return cUnitPri6
        End Get
        Set(value As Decimal)
            If cUnitPri6 = value Then Exit Property
            cUnitPri6 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal6 As Decimal
    Public Property FeeTotal6() As Decimal
        Get
            Return cFeeTotal6
        End Get
        Set(value As Decimal)
            If cFeeTotal6 = value Then Exit Property
            cFeeTotal6 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 7, the same guarded layout.
    ''' </summary>
    Private cInWT7 As Decimal
    Public Property InWT7() As Decimal
        Get
            Return cInWT7
        End Get
        Set(value As Decimal)
            If cInWT7 = value Then Exit Property
            cInWT7 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT7 As Decimal
    Public Property OutWT7() As Decimal
        Get
            Return cOutWT7
        End Get
        Set(value As Decimal)
            If cOutWT7 = value Then Exit Property
            cOutWT7 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT7 As Decimal
    Public Property StkWT7() As Decimal
        Get
            Return cStkWT7
        End Get
        Set(value As Decimal)
            If cStkWT7 = value Then Exit Property
            cStkWT7 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay7 As Integer
    Public Property StkDay7() As Integer
        Get
            Return lStkDay7
        End Get
        Set(value As Integer)
            If lStkDay7 = value Then Exit Property
            lStkDay7 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri7 As Decimal
    Public Property UnitPri7() As Decimal
        Get
            Return cUnitPri7
        End Get
        Set(value As Decimal)
            If cUnitPri7 = value Then Exit Property
            cUnitPri7 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal7 As Decimal
    Public Property FeeTotal7() As Decimal
        Get
            Return cFeeTotal7
        End Get
        Set(value As Decimal)
            If cFeeTotal7 = value Then Exit Property
            cFeeTotal7 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 8. Assigning values equal to the current ones, for example during a reload, makes no
    ''' calls.
    ''' </summary>
    Private cInWT8 As Decimal
    Public Property InWT8() As Decimal
        Get
            Return cInWT8
        End Get
        Set(value As Decimal)
            If cInWT8 = value Then Exit Property
            cInWT8 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT8 As Decimal
    Public Property OutWT8() As Decimal
        Get
            Return cOutWT8
        End Get
        Set(value As Decimal)
            If cOutWT8 = value Then Exit Property
            cOutWT8 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT8 As Decimal
    Public Property StkWT8() As Decimal
        Get
            Return cStkWT8
        End Get
        Set(value As Decimal)
            If cStkWT8 = value Then Exit Property
            cStkWT8 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay8 As Integer
    Public Property StkDay8() As Integer
        Get
            Return lStkDay8
        End Get
        Set(value As Integer)
            If lStkDay8 = value Then Exit Property
            lStkDay8 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri8 As Decimal
    Public Property UnitPri8() As Decimal
        Get
            Return cUnitPri8
        End Get
        Set(value As Decimal)
            If cUnitPri8 = value Then Exit Property
            cUnitPri8 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal8 As Decimal
    Public Property FeeTotal8() As Decimal
        Get
            Return cFeeTotal8
        End Get
        Set(value As Decimal)
            If cFeeTotal8 = value Then Exit Property
            cFeeTotal8 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 9, the same layout.
    ''' </summary>
    Private cInWT9 As Decimal
    Public Property InWT9() As Decimal
        Get
            Return cInWT9
        End Get
        Set(value As Decimal)
            If cInWT9 = value Then Exit Property
            cInWT9 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT9 As Decimal
    Public Property OutWT9() As Decimal
        Get
            Return cOutWT9
        End Get
        Set(value As Decimal)
            If cOutWT9 = value Then Exit Property
            cOutWT9 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT9 As Decimal
    Public Property StkWT9() As Decimal
        Get
            Return cStkWT9
        End Get
        Set(value As Decimal)
            If cStkWT9 = value Then Exit Property
            cStkWT9 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay9 As Integer
    Public Property StkDay9() As Integer
        Get
            Return lStkDay9
        End Get
        Set(value As Integer)
            If lStkDay9 = value Then Exit Property
            lStkDay9 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri9 As Decimal
    Public Property UnitPri9() As Decimal
        Get
            Return cUnitPri9
        End Get
        Set(value As Decimal)
            If cUnitPri9 = value Then Exit Property
            cUnitPri9 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal9 As Decimal
    Public Property FeeTotal9() As Decimal
        Get
            Return cFeeTotal9
        End Get
        Set(value As Decimal)
            If cFeeTotal9 = value Then Exit Property
            cFeeTotal9 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 10 begins the two-digit suffixes. The member order is unchanged.
    ''' </summary>
    Private cInWT10 As Decimal
    Public Property InWT10() As Decimal
        Get
            Return cInWT10
        End Get
        Set(value As Decimal)
            If cInWT10 = value Then Exit Property
            cInWT10 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT10 As Decimal
    Public Property OutWT10() As Decimal
        Get
            Return cOutWT10
        End Get
        Set(value As Decimal)
            If cOutWT10 = value Then Exit Property
            cOutWT10 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT10 As Decimal
    Public Property StkWT10() As Decimal
        Get
            Return cStkWT10
        End Get
        Set(value As Decimal)
            If cStkWT10 = value Then Exit Property
            cStkWT10 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay10 As Integer
    Public Property StkDay10() As Integer
        Get
            Return lStkDay10
        End Get
        Set(value As Integer)
            If lStkDay10 = value Then Exit Property
            lStkDay10 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri10 As Decimal
    Public Property UnitPri10() As Decimal
        Get
            Return cUnitPri10
        End Get
        Set(value As Decimal)
            If cUnitPri10 = value Then Exit Property
            cUnitPri10 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal10 As Decimal
    Public Property FeeTotal10() As Decimal
        Get
            Return cFeeTotal10
        End Get
        Set(value As Decimal)
            If cFeeTotal10 = value Then Exit Property
            cFeeTotal10 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 11, the same guarded layout.
    ''' </summary>
    Private cInWT11 As Decimal
    Public Property InWT11() As Decimal
        Get
            Return cInWT11
        End Get
        Set(value As Decimal)
            If cInWT11 = value Then Exit Property
            cInWT11 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT11 As Decimal
    Public Property OutWT11() As Decimal
        Get
            Return cOutWT11
        End Get
        Set(value As Decimal)
            If cOutWT11 = value Then Exit Property
            cOutWT11 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT11 As Decimal
    Public Property StkWT11() As Decimal
        Get
            Return cStkWT11
        End Get
        Set(value As Decimal)
            If cStkWT11 = value Then Exit Property
            cStkWT11 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay11 As Integer
    Public Property StkDay11() As Integer
        Get
            Return lStkDay11
        End Get
        Set(value As Integer)
            If lStkDay11 = value Then Exit Property
            lStkDay11 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri11 As Decimal
    Public Property UnitPri11() As Decimal
        Get
            Return cUnitPri11
        End Get
        Set(value As Decimal)
            If cUnitPri11 = value Then Exit Property
            cUnitPri11 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal11 As Decimal
    Public Property FeeTotal11() As Decimal
        Get
            Return cFeeTotal11
        End Get
        Set(value As Decimal)
            If cFeeTotal11 = value Then Exit Property
            cFeeTotal11 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 12, the same layout.
    ''' </summary>
    Private cInWT12 As Decimal
    Public Property InWT12() As Decimal
        Get
            Return cInWT12
        End Get
        Set(value As Decimal)
            If cInWT12 = value Then Exit Property
            cInWT12 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT12 As Decimal
    Public Property OutWT12() As Decimal
        Get
            Return cOutWT12
        End Get
        Set(value As Decimal)
            If cOutWT12 = value Then Exit Property
            cOutWT12 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT12 As Decimal
    Public Property StkWT12() As Decimal
        Get
            Return cStkWT12
        End Get
        Set(value As Decimal)
            If cStkWT12 = value Then Exit Property
            cStkWT12 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay12 As Integer
    Public Property StkDay12() As Integer
        Get
            Return lStkDay12
        End Get
        Set(value As Integer)
            If lStkDay12 = value Then Exit Property
            lStkDay12 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri12 As Decimal
    Public Property UnitPri12() As Decimal
        Get
            Return cUnitPri12
        End Get
        Set(value As Decimal)
            If cUnitPri12 = value Then Exit Property
            cUnitPri12 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal12 As Decimal
    Public Property FeeTotal12() As Decimal
        Get
            Return cFeeTotal12
        End Get
        Set(value As Decimal)
            If cFeeTotal12 = value Then Exit Property
            cFeeTotal12 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 13, the same layout.
    ''' </summary>
    Private cInWT13 As Decimal
    Public Property InWT13() As Decimal
        Get
            Return cInWT13
        End Get
        Set(value As Decimal)
            If cInWT13 = value Then Exit Property
            cInWT13 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT13 As Decimal
    Public Property OutWT13() As Decimal
        Get
            Return cOutWT13
        End Get
        Set(value As Decimal)
            If cOutWT13 = value Then Exit Property
            cOutWT13 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT13 As Decimal
    Public Property StkWT13() As Decimal
        Get
            Return cStkWT13
        End Get
        Set(value As Decimal)
            If cStkWT13 = value Then Exit Property
            cStkWT13 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay13 As Integer
    Public Property StkDay13() As Integer
        Get
            Return lStkDay13
        End Get
        Set(value As Integer)
            If lStkDay13 = value Then Exit Property
            lStkDay13 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri13 As Decimal
    Public Property UnitPri13() As Decimal
        Get
            Return cUnitPri13
        End Get
        Set(value As Decimal)
            If cUnitPri13 = value Then Exit Property
            cUnitPri13 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal13 As Decimal
    Public Property FeeTotal13() As Decimal
        Get
            Return cFeeTotal13
        End Get
        Set(value As Decimal)
            If cFeeTotal13 = value Then Exit Property
            cFeeTotal13 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 14 is the last slot with all six members exposed as properties.
    ''' </summary>
    Private cInWT14 As Decimal
    Public Property InWT14() As Decimal
        Get
            Return cInWT14
        End Get
        Set(value As Decimal)
            If cInWT14 = value Then Exit Property
            cInWT14 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT14 As Decimal
    Public Property OutWT14() As Decimal
        Get
            Return cOutWT14
        End Get
        Set(value As Decimal)
            If cOutWT14 = value Then Exit Property
            cOutWT14 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT14 As Decimal
    Public Property StkWT14() As Decimal
        Get
            Return cStkWT14
        End Get
        Set(value As Decimal)
            If cStkWT14 = value Then Exit Property
            cStkWT14 = value
            ChangeObjStatus()
        End Set

    End Property

    Private lStkDay14 As Integer
    Public Property StkDay14() As Integer
        Get
            Return lStkDay14
        End Get
        Set(value As Integer)
            If lStkDay14 = value Then Exit Property
            lStkDay14 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cUnitPri14 As Decimal
    Public Property UnitPri14() As Decimal
        Get
            Return cUnitPri14
        End Get
        Set(value As Decimal)
            If cUnitPri14 = value Then Exit Property
            cUnitPri14 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cFeeTotal14 As Decimal
    Public Property FeeTotal14() As Decimal
        Get
            Return cFeeTotal14
        End Get
        Set(value As Decimal)
            If cFeeTotal14 = value Then Exit Property
            cFeeTotal14 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' Slot 15 has properties only for InWT15, OutWT15, StkWT15 and StkDay15. Its price and total,
    ''' below, are private fields.
    ''' </summary>
    Private cInWT15 As Decimal
    Public Property InWT15() As Decimal
        Get
            Return cInWT15
        End Get
        Set(value As Decimal)
            If cInWT15 = value Then Exit Property
            cInWT15 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cOutWT15 As Decimal
    Public Property OutWT15() As Decimal
        Get
            Return cOutWT15
        End Get
        Set(value As Decimal)
            If cOutWT15 = value Then Exit Property
            cOutWT15 = value
            ChangeObjStatus()
        End Set

    End Property

    Private cStkWT15 As Decimal
    Public Property StkWT15() As Decimal
        Get
            Return cStkWT15
        End Get
        Set(value As Decimal)
            If cStkWT15 = value Then Exit Property
            cStkWT15 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' The last public property in the class. Every member after it is a private field without a
    ''' guard or a ChangeObjStatus call.
    ''' </summary>
    Private lStkDay15 As Integer
    Public Property StkDay15() As Integer
        Get
            Return lStkDay15
        End Get
        Set(value As Integer)
            If lStkDay15 = value Then Exit Property
            lStkDay15 = value
            ChangeObjStatus()
        End Set

    End Property

    ''' <summary>
    ''' cUnitPri15 and cFeeTotal15 have no properties. Only code inside the class can read or set
    ''' them, and writing them directly does not call ChangeObjStatus.
    ''' </summary>
    Private cUnitPri15 As Decimal
    Private cFeeTotal15 As Decimal

    ''' <summary>
    ''' Slots 16 to 31 start here. That is 16 slots of six private fields each, 96 fields in total,
    ''' in the same InWT, OutWT, StkWT, StkDay, UnitPri, FeeTotal order as the public slots.
    ''' </summary>
    Private cInWT16 As Decimal
    Private cOutWT16 As Decimal
    Private cStkWT16 As Decimal
    Private lStkDay16 As Integer
    Private cUnitPri16 As Decimal
    Private cFeeTotal16 As Decimal

    Private cInWT17 As Decimal
    Private cOutWT17 As Decimal
    Private cStkWT17 As Decimal
    Private lStkDay17 As Integer
    Private cUnitPri17 As Decimal
    Private cFeeTotal17 As Decimal

    Private cInWT18 As Decimal
    Private cOutWT18 As Decimal
    Private cStkWT18 As Decimal
    Private lStkDay18 As Integer
    Private cUnitPri18 As Decimal
    Private cFeeTotal18 As Decimal

    Private cInWT19 As Decimal
    Private cOutWT19 As Decimal
    Private cStkWT19 As Decimal
    Private lStkDay19 As Integer
    Private cUnitPri19 As Decimal
    Private cFeeTotal19 As Decimal

    ''' <summary>
    ''' Slot 20. Like all the private slots, its Decimal fields start at 0 and lStkDay20 starts at
    ''' Integer 0.
    ''' </summary>
    Private cInWT20 As Decimal
    Private cOutWT20 As Decimal
    Private cStkWT20 As Decimal
    Private lStkDay20 As Integer
    Private cUnitPri20 As Decimal
    Private cFeeTotal20 As Decimal

    Private cInWT21 As Decimal
    Private cOutWT21 As Decimal
    Private cStkWT21 As Decimal
    Private lStkDay21 As Integer
    Private cUnitPri21 As Decimal
    Private cFeeTotal21 As Decimal

    Private cInWT22 As Decimal
    Private cOutWT22 As Decimal
    Private cStkWT22 As Decimal
    Private lStkDay22 As Integer
    Private cUnitPri22 As Decimal
    Private cFeeTotal22 As Decimal

    Private cInWT23 As Decimal
    Private cOutWT23 As Decimal
    Private cStkWT23 As Decimal
    Private lStkDay23 As Integer
    Private cUnitPri23 As Decimal
    Private cFeeTotal23 As Decimal

    Private cInWT24 As Decimal
    Private cOutWT24 As Decimal
    Private cStkWT24 As Decimal
    Private lStkDay24 As Integer
    Private cUnitPri24 As Decimal
    Private cFeeTotal24 As Decimal

    ''' <summary>
    ''' Slot 25. The same six private fields, reachable only from inside the class.
    ''' </summary>
    Private cInWT25 As Decimal
    Private cOutWT25 As Decimal
    Private cStkWT25 As Decimal
    Private lStkDay25 As Integer
    Private cUnitPri25 As Decimal
    Private cFeeTotal25 As Decimal

    Private cInWT26 As Decimal
    Private cOutWT26 As Decimal
    Private cStkWT26 As Decimal
    Private lStkDay26 As Integer
    Private cUnitPri26 As Decimal
    Private cFeeTotal26 As Decimal

    Private cInWT27 As Decimal
    Private cOutWT27 As Decimal
    Private cStkWT27 As Decimal
    Private lStkDay27 As Integer
    Private cUnitPri27 As Decimal
    Private cFeeTotal27 As Decimal

    Private cInWT28 As Decimal
    Private cOutWT28 As Decimal
    Private cStkWT28 As Decimal
    Private lStkDay28 As Integer
    Private cUnitPri28 As Decimal
    Private cFeeTotal28 As Decimal

    Private cInWT29 As Decimal
    Private cOutWT29 As Decimal
    Private cStkWT29 As Decimal
    Private lStkDay29 As Integer
    Private cUnitPri29 As Decimal
    Private cFeeTotal29 As Decimal

    Private cInWT30 As Decimal
    Private cOutWT30 As Decimal
    Private cStkWT30 As Decimal
    Private lStkDay30 As Integer
    Private cUnitPri30 As Decimal
    Private cFeeTotal30 As Decimal

    ''' <summary>
    ''' Slot 31 is the highest numbered slot, so any loop or mapping over slots must stop at suffix
    ''' 31.
    ''' </summary>
    Private cInWT31 As Decimal
    Private cOutWT31 As Decimal
    Private cStkWT31 As Decimal
    Private lStkDay31 As Integer
    Private cUnitPri31 As Decimal
    Private cFeeTotal31 As Decimal

    ''' <summary>
    ''' Cost pairs start here. There are 31 pairs, numbered 1 to 31 like the slots, each a
    ''' UnitPriCost field followed by a FeeTotalCost field, and all of them are private with no
    ''' properties.
    ''' </summary>
    Private cUnitPriCost1 As Decimal
    Private cFeeTotalCost1 As Decimal
    Private cUnitPriCost2 As Decimal
    Private cFeeTotalCost2 As Decimal
    Private cUnitPriCost3 As Decimal
    Private cFeeTotalCost3 As Decimal
    Private cUnitPriCost4 As Decimal
    Private cFeeTotalCost4 As Decimal
    Private cUnitPriCost5 As Decimal
    Private cFeeTotalCost5 As Decimal
    Private cUnitPriCost6 As Decimal
    Private cFeeTotalCost6 As Decimal
    Private cUnitPriCost7 As Decimal
    Private cFeeTotalCost7 As Decimal
    Private cUnitPriCost8 As Decimal
    Private cFeeTotalCost8 As Decimal
    Private cUnitPriCost9 As Decimal
    Private cFeeTotalCost9 As Decimal
    Private cUnitPriCost10 As Decimal
    Private cFeeTotalCost10 As Decimal
    Private cUnitPriCost11 As Decimal
    Private cFeeTotalCost11 As Decimal
    Private cUnitPriCost12 As Decimal
    Private cFeeTotalCost12 As Decimal
    Private cUnitPriCost13 As Decimal
    Private cFeeTotalCost13 As Decimal
    Private cUnitPriCost14 As Decimal
    Private cFeeTotalCost14 As Decimal
    ''' <summary>
    ''' Pair 15. It has no properties, the same as the slot 15 price and total fields above.
    ''' </summary>
    Private cUnitPriCost15 As Decimal
    Private cFeeTotalCost15 As Decimal
    Private cUnitPriCost16 As Decimal
    Private cFeeTotalCost16 As Decimal
    Private cUnitPriCost17 As Decimal
    Private cFeeTotalCost17 As Decimal
    Private cUnitPriCost18 As Decimal
    Private cFeeTotalCost18 As Decimal
    Private cUnitPriCost19 As Decimal
    Private cFeeTotalCost19 As Decimal
    Private cUnitPriCost20 As Decimal
    Private cFeeTotalCost20 As Decimal
    Private cUnitPriCost21 As Decimal
    Private cFeeTotalCost21 As Decimal
    Private cUnitPriCost22 As Decimal
    Private cFeeTotalCost22 As Decimal
    Private cUnitPriCost23 As Decimal
    Private cFeeTotalCost23 As Decimal
    Private cUnitPriCost24 As Decimal
    Private cFeeTotalCost24 As Decimal
    Private cUnitPriCost25 As Decimal
    Private cFeeTotalCost25 As Decimal
    Private cUnitPriCost26 As Decimal
    Private cFeeTotalCost26 As Decimal
    Private cUnitPriCost27 As Decimal
    Private cFeeTotalCost27 As Decimal
    Private cUnitPriCost28 As Decimal
    Private cFeeTotalCost28 As Decimal
    Private cUnitPriCost29 As Decimal
    Private cFeeTotalCost29 As Decimal
    Private cUnitPriCost30 As Decimal
    Private cFeeTotalCost30 As Decimal
    ''' <summary>
    ''' The last cost pair. Like TotalFeeCost, none of these pair fields is summed into any total by
    ''' code in this class.
    ''' </summary>
    Private cUnitPriCost31 As Decimal
    Private cFeeTotalCost31 As Decimal

End Class
