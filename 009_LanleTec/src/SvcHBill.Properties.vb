' Keeps the column values of one bill record as typed properties on top of the
' CalvoBex.SysBaseCargo base. Every property reads a private backing field directly. On write, it
' compares the incoming value with the stored one; only when they differ does it store the value
' and then call ChangeObjStatus, so assigning an equal value does nothing. The backing fields are
' the only state, and no accessor checks ranges or ties one property to another, so related flags,
' dates and operator numbers must each be assigned by the caller. Visual Basic's own equality for
' Integer, String, Decimal and Date decides what counts as a change.
Partial Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

#Region " 属性 "

#Region "数据库字段属性"

    ''' <summary>
    ''' Integer comparison is exact. With 0 stored, assigning 5 stores 5 and calls ChangeObjStatus
    ''' once. Assigning 5 a second time finds the values equal and leaves both the field and the
    ''' status call alone.
    ''' </summary>
    Public Property OrderCusQtyID() As Integer
        Get
            ' The getter returns the field with no conversion or default substitution, so a caller
            ' sees exactly what the last effective assignment left there.
            Return lOrderCusQtyID
        End Get
        Set(ByVal value As Integer)
            ' The inequality test comes before the store. Without it, ChangeObjStatus would be
            ' called on every assignment, including re-assigning the value already held.
            If lOrderCusQtyID <> value Then
                lOrderCusQtyID = value
                ' ChangeObjStatus runs after the field has been updated, so if it reads this
                ' property it already sees the new value.
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The accessors never increment this stamp or compare it with anything but its own current
    ''' value. Whatever Integer the caller assigns is kept as is.
    ''' </summary>
    Public Property EditTimeStamp() As Integer
        Get
            Return lEditTimeStamp
        End Get
        Set(ByVal value As Integer)
            If lEditTimeStamp <> value Then
                lEditTimeStamp = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored separately from OrderCusQtyID and OMSLSOrderID; assigning one identifier never alters
    ''' another.
    ''' </summary>
    Public Property OrderSeaID() As Integer
        Get
            Return lOrderSeaID
        End Get
        Set(ByVal value As Integer)
            If lOrderSeaID <> value Then
                lOrderSeaID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' String inequality follows Visual Basic rules, under which Nothing and an empty string are
    ''' equal. If the field holds "" and Nothing is assigned, the setter sees no change, keeps ""
    ''' and does not call ChangeObjStatus.
    ''' </summary>
    Public Property UserDefined1() As String
        Get
            ' Returns the field as is. If it holds Nothing, callers receive Nothing rather than an
            ' empty string and must allow for that before calling string methods on it.
            Return strUserDefined1
        End Get
        Set(ByVal value As String)
            ' Under Option Compare Binary the test is case-sensitive, so changing "abc" to "ABC"
            ' counts as a change. Under Option Compare Text the two compare equal and the old
            ' spelling is kept.
            If strUserDefined1 <> value Then
                strUserDefined1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whitespace is significant in a binary comparison. "A" and "A " differ, so a trailing space
    ''' stores the new value and triggers ChangeObjStatus.
    ''' </summary>
    Public Property UserDefined2() As String
        Get
            Return strUserDefined2
        End Get
        Set(ByVal value As String)
            If strUserDefined2 <> value Then
                strUserDefined2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserDefined3() As String
        Get
            Return strUserDefined3
        End Get
        Set(ByVal value As String)
            If strUserDefined3 <> value Then
                strUserDefined3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' UserDefined1 to UserDefined4 are four independent text slots. No length or content is
    ''' checked on assignment, so any limit must be enforced by the caller.
    ''' </summary>
    Public Property UserDefined4() As String
        Get
            Return strUserDefined4
        End Get
        Set(ByVal value As String)
            If strUserDefined4 <> value Then
                strUserDefined4 = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality is by numeric value, not scale. With 2.5 stored, assigning 2.50 compares
    ''' equal, so the field keeps 2.5 with scale 1 and ChangeObjStatus is not called. Assigning 2.51
    ''' is stored.
    ''' </summary>
    Public Property UserDefined5() As Decimal
        Get
            Return cUserDefined5
        End Get
        Set(ByVal value As Decimal)
            ' Because scale is ignored, a caller that needs a particular number of decimal places
            ' in the stored value cannot force it by re-assigning the same amount.
            If cUserDefined5 <> value Then
                cUserDefined5 = value
                ChangeObjStatus()
            End If
        End Set

    End Property

    ''' <summary>
    ''' Same value-based test as UserDefined5. If the field still holds 0, assigning 0 records
    ''' nothing.
    ''' </summary>
    Public Property UserDefined6() As Decimal
        Get
            Return cUserDefined6
        End Get
        Set(ByVal value As Decimal)
            If cUserDefined6 <> value Then
                cUserDefined6 = value
                ChangeObjStatus()
            End If
        End Set

    End Property

    ''' <summary>
    ''' Date comparison uses ticks only and ignores DateTimeKind. A Local and a Utc value with the
    ''' same clock reading are equal, so changing only the Kind neither stores the new value nor
    ''' calls ChangeObjStatus.
    ''' </summary>
    Public Property UserDefined7() As Date
        Get
            Return dtUserDefined7
        End Get
        Set(ByVal value As Date)
            ' The full tick count is compared. A value that differs from the stored one by a few
            ' milliseconds counts as a change even if a display shows the same time.
            If dtUserDefined7 <> value Then
                dtUserDefined7 = value
                ChangeObjStatus()
            End If
        End Set


    End Property

    ''' <summary>
    ''' Assigning Nothing to a Date gives Date.MinValue. If the field already holds Date.MinValue,
    ''' that assignment is treated as no change.
    ''' </summary>
    Public Property UserDefined8() As Date
        Get
            Return dtUserDefined8
        End Get
        Set(ByVal value As Date)
            If dtUserDefined8 <> value Then
                dtUserDefined8 = value
                ChangeObjStatus()
            End If
        End Set

    End Property

    ''' <summary>
    ''' The signer number and SignDate live in separate fields. Setting one leaves the other
    ''' untouched, and each produces its own ChangeObjStatus call when it changes.
    ''' </summary>
    Public Property SignPersonNo() As String
        Get
            Return strSignPersonNo
        End Get
        Set(ByVal value As String)
            If strSignPersonNo <> value Then
                strSignPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The time of day is stored and compared along with the date. Assigning Now twice, one second
    ''' apart, therefore records two changes.
    ''' </summary>
    Public Property SignDate() As Date
        Get
            Return dtSignDate
        End Get
        Set(ByVal value As Date)
            If dtSignDate <> value Then
                dtSignDate = value
                ChangeObjStatus()
            End If
        End Set

    End Property

    ''' <summary>
    ''' DepartmentNo, SectionNo, SDepNo, OPDepNo and OPDep1No each have their own field. None is
    ''' derived from another or kept in step with it by these accessors.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' OpNo, HOPNo, BLOPNo and OPSessionNo are distinct fields despite their similar names. A value
    ''' written through one is not visible through the others.
    ''' </summary>
    Public Property OpNo() As String
        Get
            Return strOpNo
        End Get
        Set(ByVal value As String)
            If strOpNo <> value Then
                strOpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Independent of ImExTypes and IOType further down. The three can hold different values, and
    ''' code reading one will not see assignments made to another.
    ''' </summary>
    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal value As Integer)
            If lImExType <> value Then
                lImExType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is stored, with no mapping or check of codes, and the field is separate from
    ''' AirSeaTypes.
    ''' </summary>
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal value As Integer)
            If lAirSeaType <> value Then
                lAirSeaType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Integer; the meaning of each value is left to the code that reads it.
    ''' </summary>
    Public Property SupplyType() As Integer
        Get
            Return lSupplyType
        End Get
        Set(ByVal value As Integer)
            If lSupplyType <> value Then
                lSupplyType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '-- 请款标志

    Public Property CashFlag() As Integer
        Get
            ' CashFlag and CashDate are not coupled. Raising the flag does not stamp a date, so
            ' callers that need both must assign CashDate too.
            Return lCashFlag
        End Get
        Set(ByVal value As Integer)
            If lCashFlag <> value Then
                lCashFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CashDate() As Date
        Get
            Return dtCashDate
        End Get
        Set(ByVal value As Date)
            ' An unchanged CashDate is skipped even when CashFlag changes in the same operation.
            ' Each field records its own change only.
            If dtCashDate <> value Then
                dtCashDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- MBL 制单标志
    Public Property MBLCloseFlag() As Integer
        Get
            ' The MBL close flag, date and operator are set by three separate assignments.
            ' Together they may call ChangeObjStatus up to three times, once for each field that
            ' actually changes.
            Return lMBLCloseFlag
        End Get
        Set(ByVal value As Integer)
            If lMBLCloseFlag <> value Then
                lMBLCloseFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- MBL 制单日期
    Public Property MBLCloseDate() As Date
        Get
            ' Reading MBLCloseDate does not check MBLCloseFlag. A date can be present while the
            ' flag is clear, or the other way round, depending on what callers assigned.
            Return dtMBLCloseDate
        End Get
        Set(ByVal value As Date)
            If dtMBLCloseDate <> value Then
                dtMBLCloseDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- MBL 制单者
    Public Property MBLClosePerNo() As String
        Get
            Return strMBLClosePerNo
        End Get
        Set(ByVal value As String)
            If strMBLClosePerNo <> value Then
                strMBLClosePerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 锁费标志
    Public Property LockFeeFlag() As Integer
        Get
            ' No setter in this class checks LockFeeFlag. Fee-related and other properties still
            ' accept writes while the flag is set.
            Return lLockFeeFlag
        End Get
        Set(ByVal value As Integer)
            If lLockFeeFlag <> value Then
                lLockFeeFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 锁费日期
    Public Property LockFeeDate() As Date
        Get
            ' As with the other flag and date pairs, setting LockFeeDate does not set LockFeeFlag
            ' or LockFeePersonNo.
            Return dtLockFeeDate
        End Get
        Set(ByVal value As Date)
            If dtLockFeeDate <> value Then
                dtLockFeeDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 锁费者
    Public Property LockFeePersonNo() As String
        Get
            Return strLockFeePersonNo
        End Get
        Set(ByVal value As String)
            If strLockFeePersonNo <> value Then
                strLockFeePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 结关标志
    Public Property OverFlag() As Integer
        Get
            ' OverFlag has its own field and is unrelated to OverType further down, even though
            ' the names are alike.
            Return lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 结关日期
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 结关者
    Public Property OverPerNo() As String
        Get
            Return strOverPerNo
        End Get
        Set(ByVal value As String)
            If strOverPerNo <> value Then
                strOverPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 进出标志：进口/出口
    Public Property IOType() As Integer
        Get
            ' IOType, ImExType and ImExTypes are three independent Integers. None is computed from
            ' another here.
            Return lIOType
        End Get
        Set(ByVal value As Integer)
            If lIOType <> value Then
                lIOType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 进出日期：进口/出口
    Public Property IODate() As Date
        Get
            ' IODate and IOPerNo are assigned on their own. Clearing IOType leaves both of them as
            ' they were.
            Return dtIODate
        End Get
        Set(ByVal value As Date)
            If dtIODate <> value Then
                dtIODate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 进出者：进口/出口
    Public Property IOPerNo() As String
        Get
            Return strIOPerNo
        End Get
        Set(ByVal value As String)
            If strIOPerNo <> value Then
                strIOPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 海关放行
    Public Property ChFlag() As Integer
        Get
            ' The customs-release flag, date and operator follow the same pattern as the other
            ' flag, date and operator groups: three independent fields, each marking a change only
            ' when its own value differs.
            Return lChFlag
        End Get
        Set(ByVal value As Integer)
            If lChFlag <> value Then
                lChFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 海关放行日期
    Public Property ChDate() As Date
        Get
            Return dtChDate
        End Get
        Set(ByVal value As Date)
            If dtChDate <> value Then
                dtChDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 海关放行人
    Public Property ChPerNo() As String
        Get
            Return strChPerNo
        End Get
        Set(ByVal value As String)
            If strChPerNo <> value Then
                strChPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行
    Public Property FinFlag() As Integer
        Get
            ' FinFlag and FinancialOKflag both describe a financial release but use separate
            ' fields, as do their dates and operator numbers. Updating one group leaves the other
            ' unchanged.
            Return lFinFlag
        End Get
        Set(ByVal value As Integer)
            If lFinFlag <> value Then
                lFinFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行日期
    Public Property FinDate() As Date
        Get
            Return dtFinDate
        End Get
        Set(ByVal value As Date)
            If dtFinDate <> value Then
                dtFinDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行者
    Public Property FinPerNo() As String
        Get
            Return strFinPerNo
        End Get
        Set(ByVal value As String)
            If strFinPerNo <> value Then
                strFinPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 操作序号
    Public Property BLOPNo() As String
        Get
            ' Held apart from OPSessionNo, which carries the same descriptive comment.
            Return strBLOPNo
        End Get
        Set(ByVal value As String)
            If strBLOPNo <> value Then
                strBLOPNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 订舱日期
    Public Property OrderDate() As Date
        Get
            ' OrderDate, BookingDate and ReservationDate are separate Date fields, and no accessor
            ' copies one into another.
            Return dtOrderDate
        End Get
        Set(ByVal value As Date)
            If dtOrderDate <> value Then
                dtOrderDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 部门协助
    Public Property SDepNo() As String
        Get
            Return strSDepNo
        End Get
        Set(ByVal value As String)
            If strSDepNo <> value Then
                strSDepNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 开航(起飞)日期：空的(船的)
    Public Property PlanDate() As Date
        Get
            ' PlanDate and FlightDate are independent. Setting the estimated departure does not
            ' alter the recorded one.
            Return dtPlanDate
        End Get
        Set(ByVal value As Date)
            If dtPlanDate <> value Then
                dtPlanDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- MBL保存日期
    Public Property MBLSaveDate() As Date
        Get
            Return dtMBLSaveDate
        End Get
        Set(ByVal value As Date)
            If dtMBLSaveDate <> value Then
                dtMBLSaveDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- MBL添加日期
    Public Property MBLAddDate() As Date
        Get
            Return dtMBLAddDate
        End Get
        Set(ByVal value As Date)
            If dtMBLAddDate <> value Then
                dtMBLAddDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- OMSLSOrderID
    Public Property OMSLSOrderID() As Integer
        Get
            ' An external order identifier stored as a plain Integer. Assigning 0 to a field that
            ' holds 0 is not a change.
            Return lOMSLSOrderID
        End Get
        Set(ByVal value As Integer)
            If lOMSLSOrderID <> value Then
                lOMSLSOrderID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 订单号码
    Public Property POSONO() As String
        Get
            ' Compared as a String, so "007" and "7" differ and each is kept exactly as written.
            ' The setter does no trimming or padding.
            Return strPOSONO
        End Get
        Set(ByVal value As String)
            If strPOSONO <> value Then
                strPOSONO = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预计到货日期(船的)
    Public Property ETDDate() As Date
        Get
            ' ETDDate, ETADate, ETD and ETA are four distinct fields. Setting ETD does not update
            ' ETDDate, and the reverse is also true.
            Return dtETDDate
        End Get
        Set(ByVal value As Date)
            If dtETDDate <> value Then
                dtETDDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预计到货日期(空的)
    Public Property ETADate() As Date
        Get
            Return dtETADate
        End Get
        Set(ByVal value As Date)
            If dtETADate <> value Then
                dtETADate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--2006.05.13 增加
    '-- 操作附注
    Public Property WMSNote() As String
        Get
            ' The note properties accept text of any length, including line breaks. The stored
            ' reference is the assigned string itself.
            Return strWMSNote
        End Get
        Set(ByVal value As String)
            If strWMSNote <> value Then
                strWMSNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 订舱附注
    Public Property BookingNote() As String
        Get
            ' Booking, customs, truck, port and WMS notes are separate fields. Editing one note
            ' marks a change only when that note's own text differs.
            Return strBookingNote
        End Get
        Set(ByVal value As String)
            If strBookingNote <> value Then
                strBookingNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 单证附注
    Public Property CustomsNote() As String
        Get
            Return strCustomsNote
        End Get
        Set(ByVal value As String)
            If strCustomsNote <> value Then
                strCustomsNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 拖车附注
    Public Property TrkNote() As String
        Get
            Return strTrkNote
        End Get
        Set(ByVal value As String)
            If strTrkNote <> value Then
                strTrkNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 报港/报关附注
    Public Property TepNote() As String
        Get
            Return strTepNote
        End Get
        Set(ByVal value As String)
            If strTepNote <> value Then
                strTepNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---2007
    '-- 提单类型
    Public Property HBLPayType() As Integer
        Get
            ' A code stored with no range check. The accessors do not interpret it, and values
            ' outside any expected set are kept as they are.
            Return lHBLPayType
        End Get
        Set(ByVal value As Integer)
            If lHBLPayType <> value Then
                lHBLPayType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 贸易方式
    Public Property TradeModeType() As Integer
        Get
            Return lTradeModeType
        End Get
        Set(ByVal value As Integer)
            If lTradeModeType <> value Then
                lTradeModeType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 货物类型
    Public Property CargoType() As Integer
        Get
            Return lCargoType
        End Get
        Set(ByVal value As Integer)
            If lCargoType <> value Then
                lCargoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '-- 预计开航(起飞)日期
    Public Property FlightDate() As Date
        Get
            ' The planned departure is stored apart from PlanDate and ETD, and no ordering between
            ' these dates is enforced.
            Return dtFlightDate
        End Get
        Set(ByVal value As Date)
            If dtFlightDate <> value Then
                dtFlightDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '-- 运输方式:
    Public Property TransType() As Integer
        Get
            ' Transport mode has its own Integer and is not derived from AirSeaType or
            ' AirSeaTypes.
            Return lTransType
        End Get
        Set(ByVal value As Integer)
            If lTransType <> value Then
                lTransType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 事业部序号
    Public Property HBLObjIdx() As Integer
        Get
            ' An index compared exactly as an Integer. Negative values are stored like any other.
            Return lHBLObjIdx
        End Get
        Set(ByVal value As Integer)
            If lHBLObjIdx <> value Then
                lHBLObjIdx = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 分单好：LMS用
    Public Property HBLSalesNo() As String
        Get
            ' A text number compared as a String, so leading zeros and case matter under a binary
            ' comparison.
            Return strHBLSalesNo
        End Get
        Set(ByVal value As String)
            If strHBLSalesNo <> value Then
                strHBLSalesNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- EDI发送日期
    Public Property EDISendDate() As Date
        Get
            ' Stores whatever send time the caller supplies. Nothing here sets it automatically
            ' when data is sent.
            Return dtEDISendDate
        End Get
        Set(ByVal value As Date)
            If dtEDISendDate <> value Then
                dtEDISendDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CusPerNo() As String
        Get
            ' Uses the same compare-then-store rule as the other operator numbers, and Nothing is
            ' treated as equal to an empty string.
            Return strCusPerNo
        End Get
        Set(ByVal value As String)
            If strCusPerNo <> value Then
                strCusPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 提单操作员
    Public Property HOPNo() As String
        Get
            Return strHOPNo
        End Get
        Set(ByVal value As String)
            If strHOPNo <> value Then
                strHOPNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 操作部门
    Public Property OPDepNo() As String
        Get
            Return strOPDepNo
        End Get
        Set(ByVal value As String)
            If strOPDepNo <> value Then
                strOPDepNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 仓库
    Public Property WearHouseNo() As String
        Get
            ' The warehouse number is a free String with no lookup or check against other data.
            Return strWearHouseNo
        End Get
        Set(ByVal value As String)
            If strWearHouseNo <> value Then
                strWearHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预计到货日期
    Public Property ETD() As Date
        Get
            Return dtETD
        End Get
        Set(ByVal value As Date)
            If dtETD <> value Then
                dtETD = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预计到货日期
    Public Property ETA() As Date
        Get
            ' ETA is separate from ETADate and ATADate. Recording one arrival date does not update
            ' the others.
            Return dtETA
        End Get
        Set(ByVal value As Date)
            If dtETA <> value Then
                dtETA = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 操作站点
    Public Property OPDep1No() As String
        Get
            Return strOPDep1No
        End Get
        Set(ByVal value As String)
            If strOPDep1No <> value Then
                strOPDep1No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 订舱标志
    Public Property OrderFlag() As Integer
        Get
            ' OrderFlag and OrderPerNo are independent. Setting the booking flag does not record
            ' who made the booking.
            Return lOrderFlag
        End Get
        Set(ByVal value As Integer)
            If lOrderFlag <> value Then
                lOrderFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 订舱人
    Public Property OrderPerNo() As String
        Get
            Return strOrderPerNo
        End Get
        Set(ByVal value As String)
            If strOrderPerNo <> value Then
                strOrderPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 删除标志
    Public Property DeleteFlag() As Integer
        Get
            ' Setting DeleteFlag only changes the stored Integer and calls ChangeObjStatus. These
            ' accessors do not remove the object or clear any other property.
            Return lDeleteFlag
        End Get
        Set(ByVal value As Integer)
            If lDeleteFlag <> value Then
                lDeleteFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 删除日期
    Public Property DeleteDate() As Date
        Get
            ' DeleteDate and DeletePersonNo must be assigned separately if they should match the
            ' flag.
            Return dtDeleteDate
        End Get
        Set(ByVal value As Date)
            If dtDeleteDate <> value Then
                dtDeleteDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 删除人员
    Public Property DeletePersonNo() As String
        Get
            Return strDeletePersonNo
        End Get
        Set(ByVal value As String)
            If strDeletePersonNo <> value Then
                strDeletePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 客服放行人
    Public Property CustomRelPerNo() As String
        Get
            Return strCustomRelPerNo
        End Get
        Set(ByVal value As String)
            If strCustomRelPerNo <> value Then
                strCustomRelPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 客服放行日期
    Public Property CustomRelDate() As Date
        Get
            ' The customer-service release date is separate from CustomRelFlag and CustomRelPerNo,
            ' which are set through their own properties.
            Return dtCustomRelDate
        End Get
        Set(ByVal value As Date)
            If dtCustomRelDate <> value Then
                dtCustomRelDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 操作序号
    Public Property OPSessionNo() As String
        Get
            Return strOPSessionNo
        End Get
        Set(ByVal value As String)
            If strOPSessionNo <> value Then
                strOPSessionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 优先操作标志
    Public Property SuperFlag() As Integer
        Get
            ' A priority marker held as an Integer; any value is accepted.
            Return lSuperFlag
        End Get
        Set(ByVal value As Integer)
            If lSuperFlag <> value Then
                lSuperFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 交货日期，客户收到货物的时间
    Public Property DeliveryDate() As Date
        Get
            ' The delivery date is compared down to the tick, like every other Date here.
            Return dtDeliveryDate
        End Get
        Set(ByVal value As Date)
            If dtDeliveryDate <> value Then
                dtDeliveryDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 抽查标志
    Public Property RadomFile() As Integer
        Get
            ' RadomFile and RadomFileFlag are two separate Integers. Changing one does not change
            ' the other.
            Return lRadomFile
        End Get
        Set(ByVal value As Integer)
            If lRadomFile <> value Then
                lRadomFile = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预配件数
    Public Property PreQty() As Decimal
        Get
            ' PreQty, PreWT and PreVol are Decimals compared by value, so 10 and 10.000 count as
            ' equal. Changing them does not set PreFlag.
            Return cPreQty
        End Get
        Set(ByVal value As Decimal)
            If cPreQty <> value Then
                cPreQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预配重量
    Public Property PreWT() As Decimal
        Get
            Return cPreWT
        End Get
        Set(ByVal value As Decimal)
            If cPreWT <> value Then
                cPreWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预配体积
    Public Property PreVol() As Decimal
        Get
            Return cPreVol
        End Get
        Set(ByVal value As Decimal)
            If cPreVol <> value Then
                cPreVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 预配标志
    Public Property PreFlag() As Integer
        Get
            ' PreFlag is stored independently of the pre-allocation quantities. It is not raised
            ' or cleared when they change.
            Return lPreFlag
        End Get
        Set(ByVal value As Integer)
            If lPreFlag <> value Then
                lPreFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 顾问附注
    Public Property ShipNote() As String
        Get
            Return strShipNote
        End Get
        Set(ByVal value As String)
            If strShipNote <> value Then
                strShipNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 专案附注
    Public Property SPNote() As String
        Get
            Return strSPNote
        End Get
        Set(ByVal value As String)
            If strSPNote <> value Then
                strSPNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 费用附注
    Public Property HBLFeeNote() As String
        Get
            Return strHBLFeeNote
        End Get
        Set(ByVal value As String)
            If strHBLFeeNote <> value Then
                strHBLFeeNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 未配件数
    Public Property RemQty() As Integer
        Get
            ' RemQty is an Integer while PreQty is a Decimal, so a fractional remaining count
            ' cannot be held here. Nothing recomputes RemQty when PreQty changes.
            Return lRemQty
        End Get
        Set(ByVal value As Integer)
            If lRemQty <> value Then
                lRemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 客服放行标志
    Public Property CustomRelFlag() As Integer
        Get
            Return lCustomRelFlag
        End Get
        Set(ByVal value As Integer)
            If lCustomRelFlag <> value Then
                lCustomRelFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 谁配标志
    Public Property PlanFlag() As Integer
        Get
            ' PlanFlag and PlanPerNo are separate fields. Assigning a planner does not change the
            ' flag.
            Return lPlanFlag
        End Get
        Set(ByVal value As Integer)
            If lPlanFlag <> value Then
                lPlanFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 箱单配舱人
    Public Property PlanPerNo() As String
        Get
            Return strPlanPerNo
        End Get
        Set(ByVal value As String)
            If strPlanPerNo <> value Then
                strPlanPerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 线路标志
    Public Property LineFlag() As Integer
        Get
            Return lLineFlag
        End Get
        Set(ByVal value As Integer)
            If lLineFlag <> value Then
                lLineFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 到货货物类型
    Public Property ArrCargoType() As Integer
        Get
            Return lArrCargoType
        End Get
        Set(ByVal value As Integer)
            If lArrCargoType <> value Then
                lArrCargoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 保险(有:1/无:-1)
    Public Property Insurance() As Integer
        Get
            ' The setter does not restrict the value to 1 or -1. Zero or any other Integer is
            ' stored and counts as a change like any other value.
            Return lInsurance
        End Get
        Set(ByVal value As Integer)
            If lInsurance <> value Then
                lInsurance = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 小票数
    Public Property SmallNum() As Decimal
        Get
            ' A count held as a Decimal, so fractional values are accepted. Equality is by value,
            ' not scale.
            Return cSmallNum
        End Get
        Set(ByVal value As Decimal)
            If cSmallNum <> value Then
                cSmallNum = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 超期类型
    Public Property OverType() As Integer
        Get
            ' Any Integer is stored; the accessors attach no meaning to particular overdue-type
            ' codes.
            Return lOverType
        End Get
        Set(ByVal value As Integer)
            If lOverType <> value Then
                lOverType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 已录入件数重量
    Public Property PreFeeWeightCount() As Decimal
        Get
            ' A Decimal total compared by value. It is not recalculated from PreQty or PreWT here.
            Return cPreFeeWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cPreFeeWeightCount <> value Then
                cPreFeeWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '2009
    '-- 抽查件数
    Public Property RadomFileFlag() As Integer
        Get
            Return lRadomFileFlag
        End Get
        Set(ByVal value As Integer)
            If lRadomFileFlag <> value Then
                lRadomFileFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否集装箱
    Public Property isCon() As Integer
        Get
            ' The is-prefixed properties are Integers, not Booleans, so each can hold more than
            ' two states. Comparison is exact Integer equality.
            Return lisCon
        End Get
        Set(ByVal value As Integer)
            If lisCon <> value Then
                lisCon = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否派车
    Public Property isTruck() As Integer
        Get
            ' Stored independently of isAbroadTruck. Marking local trucking does not affect the
            ' overseas delivery setting.
            Return lisTruck
        End Get
        Set(ByVal value As Integer)
            If lisTruck <> value Then
                lisTruck = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否报关
    Public Property isDanger() As Integer
        Get
            Return lisDanger
        End Get
        Set(ByVal value As Integer)
            If lisDanger <> value Then
                lisDanger = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否报检
    Public Property isCustom() As Integer
        Get
            Return lisCustom
        End Get
        Set(ByVal value As Integer)
            If lisCustom <> value Then
                lisCustom = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否国外派送 
    Public Property isAbroadTruck() As Integer
        Get
            Return lisAbroadTruck
        End Get
        Set(ByVal value As Integer)
            If lisAbroadTruck <> value Then
                lisAbroadTruck = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 是否上库
    Public Property isStock() As Integer
        Get
            Return lisStock
        End Get
        Set(ByVal value As Integer)
            If lisStock <> value Then
                lisStock = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 放货标记
    Public Property CODFlag() As Integer
        Get
            ' CODFlag and CODDate form a pair set by two assignments. The flag does not stamp its
            ' own time.
            Return lCODFlag
        End Get
        Set(ByVal value As Integer)
            If lCODFlag <> value Then
                lCODFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 放货时间
    Public Property CODDate() As Date
        Get
            Return dtCODDate
        End Get
        Set(ByVal value As Date)
            If dtCODDate <> value Then
                dtCODDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property




    '-- 船名
    Public Property VessleName() As String
        Get
            ' VessleName is separate from CarrierName. Setting the vessel does not fill in the
            ' carrier.
            Return strVessleName
        End Get
        Set(ByVal value As String)
            If strVessleName <> value Then
                strVessleName = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 航次 
    Public Property ShiprevotionNo() As String
        Get
            ' ShiprevotionNo and Voyage have separate fields, so a voyage number set through one
            ' is not seen through the other.
            Return strShiprevotionNo
        End Get
        Set(ByVal value As String)
            If strShiprevotionNo <> value Then
                strShiprevotionNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--’舣℃村焦备 
    Public Property SmallPackageNo() As String
        Get
            ' A free text number compared as a String, with no format check.
            Return strSmallPackageNo
        End Get
        Set(ByVal value As String)
            If strSmallPackageNo <> value Then
                strSmallPackageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 提单收回放行
    Public Property HReceiptFlag() As Integer
        Get
            ' The bill-receipt release flag, date and operator are three independent fields. Each
            ' one calls ChangeObjStatus only for its own change.
            Return lHReceiptFlag
        End Get
        Set(ByVal value As Integer)
            If lHReceiptFlag <> value Then
                lHReceiptFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 提单收回放行时间
    Public Property HReceiptDate() As Date
        Get
            Return dtHReceiptDate
        End Get
        Set(ByVal value As Date)
            If dtHReceiptDate <> value Then
                dtHReceiptDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 提单收回放行操作员
    Public Property HReceiptNo() As String
        Get
            Return strHReceiptNo
        End Get
        Set(ByVal value As String)
            If strHReceiptNo <> value Then
                strHReceiptNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行
    Public Property FinancialOKflag() As Integer
        Get
            ' FinancialOKflag, FinancialOKDate and FinancialOKPerSonNo form a group of their own,
            ' separate from FinFlag, FinDate and FinPerNo.
            Return lFinancialOKflag
        End Get
        Set(ByVal value As Integer)
            If lFinancialOKflag <> value Then
                lFinancialOKflag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行时间
    Public Property FinancialOKDate() As Date
        Get
            Return dtFinancialOKDate
        End Get
        Set(ByVal value As Date)
            If dtFinancialOKDate <> value Then
                dtFinancialOKDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 财务放行操作员
    Public Property FinancialOKPerSonNo() As String
        Get
            Return strFinancialOKPerSonNo
        End Get
        Set(ByVal value As String)
            If strFinancialOKPerSonNo <> value Then
                strFinancialOKPerSonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 进出口业务
    Public Property ImExTypes() As Integer
        Get
            ' ImExTypes uses a field of its own and does not mirror ImExType or IOType.
            Return lImExTypes
        End Get
        Set(ByVal value As Integer)
            If lImExTypes <> value Then
                lImExTypes = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-- 海空业务：20航空;10海运
    Public Property AirSeaTypes() As Integer
        Get
            ' The codes named in the comment are not checked. Any Integer is stored, and
            ' AirSeaType is not updated.
            Return lAirSeaTypes
        End Get
        Set(ByVal value As Integer)
            If lAirSeaTypes <> value Then
                lAirSeaTypes = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The full-container flag is an Integer compared exactly, and it is stored apart from isCon.
    ''' </summary>
    Public Property FCLFlag() As Integer  ' - 整柜标志 
        Get
            Return lFCLFlag
        End Get
        Set(ByVal value As Integer)
            If lFCLFlag <> value Then
                lFCLFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Integer is kept. The accessors give no meaning to particular mode values.
    ''' </summary>
    Public Property Mode() As Integer
        Get
            Return lMode
        End Get
        Set(ByVal value As Integer)
            If lMode <> value Then
                lMode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Voyage text is compared under Visual Basic string rules, so Nothing and "" count as the same
    ''' value.
    ''' </summary>
    Public Property Voyage() As String

        Get
            Return strVoyage
        End Get
        Set(ByVal value As String)
            If strVoyage <> value Then
                strVoyage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierName() As String

        Get
            Return strCarrierName
        End Get
        Set(ByVal value As String)
            If strCarrierName <> value Then
                strCarrierName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CarrierNo and CarrierName are kept apart. Changing the number does not clear or look up the
    ''' name.
    ''' </summary>
    Public Property CarrierNo() As String

        Get
            Return strCarrierNo
        End Get
        Set(ByVal value As String)
            If strCarrierNo <> value Then
                strCarrierNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Decimal measure compared by value. Re-assigning the same amount with a different scale is
    ''' not recorded.
    ''' </summary>
    Public Property WMCount() As Decimal

        Get
            Return cWMCount
        End Get
        Set(ByVal value As Decimal)
            If cWMCount <> value Then
                cWMCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The actual arrival date is stored apart from ETA and ETADate. Recording it does not change
    ''' the estimates.
    ''' </summary>
    Public Property ATADate() As Date

        Get
            Return dtATADate
        End Get
        Set(ByVal value As Date)
            If dtATADate <> value Then
                dtATADate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Any Date is accepted, with no ordering check against the other dates on this record.
    ''' </summary>
    Public Property ChangeDocDate() As Date

        Get
            Return dtChangeDocDate
        End Get
        Set(ByVal value As Date)
            If dtChangeDocDate <> value Then
                dtChangeDocDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReservationDate() As Date

        Get
            Return dtReservationDate
        End Get
        Set(ByVal value As Date)
            If dtReservationDate <> value Then
                dtReservationDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like every other date here, the arrival notice date is not filled in automatically. It holds
    ''' whatever the caller last assigned with a different tick count.
    ''' </summary>
    Public Property ArrivalNoticeDate() As Date

        Get
            Return dtArrivalNoticeDate
        End Get
        Set(ByVal value As Date)
            If dtArrivalNoticeDate <> value Then
                dtArrivalNoticeDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BookingDate() As Date

        Get
            Return dtBookingDate
        End Get
        Set(ByVal value As Date)
            If dtBookingDate <> value Then
                dtBookingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Under a binary comparison a shipper name differing only in case or trailing spaces is stored
    ''' as a change.
    ''' </summary>
    Public Property ShipperName() As String

        Get
            Return strShipperName
        End Get
        Set(ByVal value As String)
            If strShipperName <> value Then
                strShipperName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#End Region

End Class
