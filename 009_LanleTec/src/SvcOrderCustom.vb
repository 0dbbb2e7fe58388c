' Holds one row of the SvcOrderCustom table in memory as typed fields, and moves it to and from
' the database using SQL text the class builds itself. A status field tracks four states: new,
' loaded, saved, or edited since saving. Property setters move a saved object back to needing an
' update, LoadFromDB marks it loaded, SaveToDB picks INSERT or UPDATE from the status, and Delete
' and ClearData return it to new. Every database call, and the string formatting inside both SQL
' builders, goes through G_objService, so SetService must succeed first. The column order is
' repeated in the loader, both SQL builders and ClearData, and all four must change together.
Imports System
Imports System.Data


''' <summary>
''' Instances are mutable and keep their values until a reset. ClearData, a failed LoadFromDB or a
''' successful Delete resets them, so one instance can be reused for many rows by calling LoadFromDB
''' with different keys.
''' </summary>
Public Class SvcOrderCustom
    Inherits CalvoBex.SysBaseCargo
    '----------------------------------------------------------------------------------------
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the last failure from SaveToDB or Delete, or an exception message they
    ''' caught. Nothing in this class clears it, so after a later successful call it can still
    ''' describe an earlier failure.
    ''' </summary>
    Private strErrorMsg As String
    '----------------------------------------------------------------------------------------
    Private lOrderCustomID As Integer
    ''' <summary>
    ''' Integer fields default to 0 in ClearData and go into the SQL text as bare numbers without
    ''' quotes.
    ''' </summary>
    Private lCustomType As Integer
    ''' <summary>
    ''' String fields default to an empty string in ClearData. In both SQL builders they are written
    ''' between single quotes after passing through SB_FormatSQLString.
    ''' </summary>
    Private strCustomAgentNo As String
    Private lCustomResultType As Integer
    Private strCustomNote As String
    Private lCustomDestType As Integer
    Private lDocGetType As Integer
    Private strDocGetTime As String
    Private strDocGetContactor As String
    Private strDocGetAddress As String
    Private strDocGetTel As String
    ''' <summary>
    ''' Date fields default to a fixed placeholder date from ClearData rather than to Date's own
    ''' default value. That placeholder is written into the row like any real date, so an unset date
    ''' reaches the table as that value and not as NULL.
    ''' </summary>
    Private dtOverPortDate As Date
    Private dtOverCusDate As Date
    Private strCheckAgentNo As String
    Private strCheckNote As String
    Private lCustomDocIndex As Integer
    Private strCustomRefCode As String
    Private strCustomPreCode As String
    Private dtCustomCommitDate As Date
    Private dtCustomExmDate As Date
    Private dtCustomExmRlsDate As Date
    Private dtCustomOverDate As Date
    Private dtCustomTaxDate As Date
    Private strCustomStaffName As String
    Private strCheckRefCode As String
    Private dtCheckCommitDate As Date
    Private dtCheckExmDate As Date
    Private dtCheckExmRlsDate As Date
    Private lCheckInspectType As Integer
    Private lCheckUnInspectType As Integer
    Private strCheckSubCode1 As String
    Private strCheckSubCode2 As String
    Private strCheckSubCode3 As String
    Private strCheckSubCode4 As String
    Private strCheckSubCode5 As String
    Private strCheckSubCode6 As String
    Private strCheckStaffName As String
    Private lCheckType As Integer
    Private lCheckResultType As Integer
    Private strReleaseCode As String
    Private strCustomDocCode As String
    Private strCheckDocCode As String
    Private strCustomStaffNo As String
    Private strCheckStaffNo As String
    ''' <summary>
    ''' From here most fields come as a PerNo string followed by a matching Date. Each half of a
    ''' pair has its own setter and column, and nothing in this class checks that the two halves
    ''' agree.
    ''' </summary>
    Private strCustomDeClearPerNo As String
    Private dtCustomDeClearDate As Date
    Private strQuaClearPerNo As String
    Private dtQuaClearDate As Date
    Private strCustomsInsPerNo As String
    Private dtCustomsInsDate As Date
    Private strQuaCheckPerNo As String
    Private dtQuaCheckDate As Date
    Private strCustomRelPerNo As String
    Private dtCustomRelDate As Date
    Private strQuaRelPerNo As String
    Private dtQuaRelDate As Date
    Private strCustomClearPerNo As String
    Private dtCustomClearDate As Date
    Private strOrdersPersonNo As String
    Private dtOrdersDate As Date
    Private strAFRDeclarePerNo As String
    Private dtAFRDeclareDate As Date
    Private strChaOrdersPerNo As String
    Private dtChaOrdersDate As Date
    Private strAMSDeclarePerNo As String
    Private dtAMSDeclareDate As Date
    Private strDelOrderPerNo As String
    Private dtDelOrderDate As Date
    Private dtATaxDate As Date
    Private dtPayTaxDate As Date
    Private strInspectionNote As String
    Private strElectronRelNews As String
    Private strCustomRequire As String
    Private lInspFlag As Integer
    Private lCusChkFlag As Integer
    Private dtCustomRateDate As Date
    Private dtCustomRatePayDate As Date
    Private strCustomRatePersonNo As String
    Private strCustomRatePayPersonNo As String
    Private lCustomRateFlag As Integer
    Private lCustomRatePayFlag As Integer
    Private lCustomRelFlag As Integer
    ''' <summary>
    ''' The field, the property and the column all use the name CustomEDIFalg. The column name is
    ''' written as text in LoadDataFromDB, GetUpdateSQL and GetInsertSQL, so any rename must change
    ''' all three as well as the property.
    ''' </summary>
    Private lCustomEDIFalg As Integer
    Private dtCustomEDIDate As Date
    '----------------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------------
    Sub New()
        ' SetDefaultNew runs ClearData, leaving ID -1 and Status_New, so a SaveToDB right after
        ' construction runs an INSERT. The service still has to be supplied through SetService
        ' before that save.
        SetDefaultNew()
    End Sub

    '----------------------------------------------------------------------------------------
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A service whose connection is down is refused, and the previous G_objService stays in
        ' place. A Nothing argument raises NullReferenceException on this line instead of
        ' returning False.
        If objSvc.DB_IsConnect = False Then Return False

        ' Every load, save, delete and SQL-building call reads G_objService, so this assignment
        ' must happen before any of them.
        G_objService = objSvc
        Return True
    End Function

    '----------------------------------------------------------------------------------------
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As CalvoBex.SysConst.SysObjStatusConstants)
            ' This amounts to a plain assignment with no side effects, because ChangeObjStatus is
            ' not called. A caller can force Status_Exist so the next SaveToDB runs an UPDATE, or
            ' Status_New so it runs an INSERT again.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Read only. SaveToDB and Delete set the text when they return False; a success sets
            ' nothing, so check the return value before reading this.
            Return strErrorMsg
        End Get

    End Property

    '----------------------------------------------------------------------------------------
    Public Property OrderCustomID() As Integer
        Get
            Return lOrderCustomID
        End Get
        Set(value As Integer)
            ' Unlike the other setters, this one has no equality guard and does not call
            ' ChangeObjStatus, so changing the ID alone leaves the status as it was. With
            ' Status_Exist, the next SaveToDB then updates the row that has the new ID.
            lOrderCustomID = value
        End Set
    End Property
    '----------------------------------------------------------------------------------------
    Public Property CustomType() As Integer
        Get
            Return lCustomType
        End Get
        Set(value As Integer)
            ' The early return on an equal value keeps a saved object in Status_Add when a form
            ' writes back the value it already had, so no needless UPDATE is triggered. Every
            ' setter after this one follows the same guard-then-mark pattern.
            If lCustomType = value Then Exit Property

            lCustomType = value
            ' After a real change, a saved object is marked as edited. For example, after SaveToDB
            ' succeeds the status is Status_Add; setting CustomType from 1 to 2 then turns it into
            ' Status_Exist, and the next SaveToDB runs GetUpdateSQL. Status_New and Status_Exist
            ' are left as they are.
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomAgentNo() As String
        Get
            Return strCustomAgentNo
        End Get
        Set(value As String)
            ' The guard uses the Visual Basic string = operator, which treats Nothing and an empty
            ' string as equal. Assigning Nothing to a field that holds an empty string is
            ' therefore ignored, and the field stays empty.
            If strCustomAgentNo = value Then Exit Property

            strCustomAgentNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomResultType() As Integer
        Get
            Return lCustomResultType
        End Get
        Set(value As Integer)
            ' Type and result fields are stored as plain integers. This class checks no range, so
            ' any Integer, including a negative one, is accepted, marks the object and is written
            ' back unchanged.
            If lCustomResultType = value Then Exit Property

            lCustomResultType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomNote() As String
        Get
            Return strCustomNote
        End Get
        Set(value As String)
            If strCustomNote = value Then Exit Property

            strCustomNote = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomDestType() As Integer
        Get
            Return lCustomDestType
        End Get
        Set(value As Integer)
            If lCustomDestType = value Then Exit Property

            lCustomDestType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DocGetType() As Integer
        Get
            Return lDocGetType
        End Get
        Set(value As Integer)
            If lDocGetType = value Then Exit Property

            lDocGetType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DocGetTime() As String
        Get
            Return strDocGetTime
        End Get
        Set(value As String)
            ' DocGetTime is held as text, not as a Date. It is compared and written as a quoted
            ' string with no date formatting, unlike OverPortDate and the other Date fields.
            If strDocGetTime = value Then Exit Property

            strDocGetTime = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DocGetContactor() As String
        Get
            Return strDocGetContactor
        End Get
        Set(value As String)
            If strDocGetContactor = value Then Exit Property

            strDocGetContactor = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DocGetAddress() As String
        Get
            Return strDocGetAddress
        End Get
        Set(value As String)
            ' Free-text fields like this one go through SB_FormatSQLString in both SQL builders.
            ' This class applies no length limit before writing them.
            If strDocGetAddress = value Then Exit Property

            strDocGetAddress = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DocGetTel() As String
        Get
            Return strDocGetTel
        End Get
        Set(value As String)
            If strDocGetTel = value Then Exit Property

            strDocGetTel = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property OverPortDate() As Date
        Get
            Return dtOverPortDate
        End Get
        Set(value As Date)
            ' Date values compare by their full tick count. Setting the same day with a different
            ' time, or a different fraction of a second, counts as a change and marks a saved
            ' object as edited.
            If dtOverPortDate = value Then Exit Property

            dtOverPortDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property OverCusDate() As Date
        Get
            Return dtOverCusDate
        End Get
        Set(value As Date)
            If dtOverCusDate = value Then Exit Property

            dtOverCusDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckAgentNo() As String
        Get
            Return strCheckAgentNo
        End Get
        Set(value As String)
            If strCheckAgentNo = value Then Exit Property

            strCheckAgentNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckNote() As String
        Get
            Return strCheckNote
        End Get
        Set(value As String)
            If strCheckNote = value Then Exit Property

            strCheckNote = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomDocIndex() As Integer
        Get
            Return lCustomDocIndex
        End Get
        Set(value As Integer)
            ' Integer setters compare by value. Setting 0 on a freshly cleared object is ignored
            ' because ClearData already put 0 there, and the status stays Status_New either way.
            If lCustomDocIndex = value Then Exit Property

            lCustomDocIndex = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRefCode() As String
        Get
            Return strCustomRefCode
        End Get
        Set(value As String)
            If strCustomRefCode = value Then Exit Property

            strCustomRefCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomPreCode() As String
        Get
            Return strCustomPreCode
        End Get
        Set(value As String)
            If strCustomPreCode = value Then Exit Property

            strCustomPreCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomCommitDate() As Date
        Get
            Return dtCustomCommitDate
        End Get
        Set(value As Date)
            ' Setting a date back to the ClearData placeholder counts as a change like any other
            ' date, so it marks a saved object for update.
            If dtCustomCommitDate = value Then Exit Property

            dtCustomCommitDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomExmDate() As Date
        Get
            Return dtCustomExmDate
        End Get
        Set(value As Date)
            If dtCustomExmDate = value Then Exit Property

            dtCustomExmDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomExmRlsDate() As Date
        Get
            Return dtCustomExmRlsDate
        End Get
        Set(value As Date)
            If dtCustomExmRlsDate = value Then Exit Property

            dtCustomExmRlsDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomOverDate() As Date
        Get
            Return dtCustomOverDate
        End Get
        Set(value As Date)
            If dtCustomOverDate = value Then Exit Property

            dtCustomOverDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomTaxDate() As Date
        Get
            Return dtCustomTaxDate
        End Get
        Set(value As Date)
            If dtCustomTaxDate = value Then Exit Property

            dtCustomTaxDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomStaffName() As String
        Get
            Return strCustomStaffName
        End Get
        Set(value As String)
            If strCustomStaffName = value Then Exit Property

            strCustomStaffName = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckRefCode() As String
        Get
            Return strCheckRefCode
        End Get
        Set(value As String)
            If strCheckRefCode = value Then Exit Property

            strCheckRefCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckCommitDate() As Date
        Get
            Return dtCheckCommitDate
        End Get
        Set(value As Date)
            If dtCheckCommitDate = value Then Exit Property

            dtCheckCommitDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckExmDate() As Date
        Get
            Return dtCheckExmDate
        End Get
        Set(value As Date)
            If dtCheckExmDate = value Then Exit Property

            dtCheckExmDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckExmRlsDate() As Date
        Get
            Return dtCheckExmRlsDate
        End Get
        Set(value As Date)
            If dtCheckExmRlsDate = value Then Exit Property

            dtCheckExmRlsDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckInspectType() As Integer
        Get
            Return lCheckInspectType
        End Get
        Set(value As Integer)
            If lCheckInspectType = value Then Exit Property

            lCheckInspectType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckUnInspectType() As Integer
        Get
            Return lCheckUnInspectType
        End Get
        Set(value As Integer)
            If lCheckUnInspectType = value Then Exit Property

            lCheckUnInspectType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode1() As String
        Get
            Return strCheckSubCode1
        End Get
        Set(value As String)
            ' The six CheckSubCode properties are independent fields, each with its own column in
            ' the loader and in both SQL builders. Nothing here orders, validates or deduplicates
            ' them.
            If strCheckSubCode1 = value Then Exit Property

            strCheckSubCode1 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode2() As String
        Get
            Return strCheckSubCode2
        End Get
        Set(value As String)
            If strCheckSubCode2 = value Then Exit Property

            strCheckSubCode2 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode3() As String
        Get
            Return strCheckSubCode3
        End Get
        Set(value As String)
            If strCheckSubCode3 = value Then Exit Property

            strCheckSubCode3 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode4() As String
        Get
            Return strCheckSubCode4
        End Get
        Set(value As String)
            If strCheckSubCode4 = value Then Exit Property

            strCheckSubCode4 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode5() As String
        Get
            Return strCheckSubCode5
        End Get
        Set(value As String)
            If strCheckSubCode5 = value Then Exit Property

            strCheckSubCode5 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckSubCode6() As String
        Get
            Return strCheckSubCode6
        End Get
        Set(value As String)
            If strCheckSubCode6 = value Then Exit Property

            strCheckSubCode6 = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckStaffName() As String
        Get
            Return strCheckStaffName
        End Get
        Set(value As String)
            If strCheckStaffName = value Then Exit Property

            strCheckStaffName = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckType() As Integer
        Get
            Return lCheckType
        End Get
        Set(value As Integer)
            If lCheckType = value Then Exit Property

            lCheckType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckResultType() As Integer
        Get
            Return lCheckResultType
        End Get
        Set(value As Integer)
            If lCheckResultType = value Then Exit Property

            lCheckResultType = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property ReleaseCode() As String
        Get
            Return strReleaseCode
        End Get
        Set(value As String)
            If strReleaseCode = value Then Exit Property

            strReleaseCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomDocCode() As String
        Get
            Return strCustomDocCode
        End Get
        Set(value As String)
            If strCustomDocCode = value Then Exit Property

            strCustomDocCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckDocCode() As String
        Get
            Return strCheckDocCode
        End Get
        Set(value As String)
            If strCheckDocCode = value Then Exit Property

            strCheckDocCode = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomStaffNo() As String
        Get
            Return strCustomStaffNo
        End Get
        Set(value As String)
            If strCustomStaffNo = value Then Exit Property

            strCustomStaffNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CheckStaffNo() As String
        Get
            Return strCheckStaffNo
        End Get
        Set(value As String)
            If strCheckStaffNo = value Then Exit Property

            strCheckStaffNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomDeClearPerNo() As String
        Get
            Return strCustomDeClearPerNo
        End Get
        Set(value As String)
            ' Each half of a PerNo and Date pair marks the object on its own. Setting only the
            ' PerNo still causes a full UPDATE that writes the current Date as well.
            If strCustomDeClearPerNo = value Then Exit Property

            strCustomDeClearPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomDeClearDate() As Date
        Get
            Return dtCustomDeClearDate
        End Get
        Set(value As Date)
            If dtCustomDeClearDate = value Then Exit Property

            dtCustomDeClearDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaClearPerNo() As String
        Get
            Return strQuaClearPerNo
        End Get
        Set(value As String)
            If strQuaClearPerNo = value Then Exit Property

            strQuaClearPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaClearDate() As Date
        Get
            Return dtQuaClearDate
        End Get
        Set(value As Date)
            If dtQuaClearDate = value Then Exit Property

            dtQuaClearDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomsInsPerNo() As String
        Get
            Return strCustomsInsPerNo
        End Get
        Set(value As String)
            If strCustomsInsPerNo = value Then Exit Property

            strCustomsInsPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomsInsDate() As Date
        Get
            Return dtCustomsInsDate
        End Get
        Set(value As Date)
            If dtCustomsInsDate = value Then Exit Property

            dtCustomsInsDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaCheckPerNo() As String
        Get
            Return strQuaCheckPerNo
        End Get
        Set(value As String)
            If strQuaCheckPerNo = value Then Exit Property

            strQuaCheckPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaCheckDate() As Date
        Get
            Return dtQuaCheckDate
        End Get
        Set(value As Date)
            If dtQuaCheckDate = value Then Exit Property

            dtQuaCheckDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRelPerNo() As String
        Get
            Return strCustomRelPerNo
        End Get
        Set(value As String)
            If strCustomRelPerNo = value Then Exit Property

            strCustomRelPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRelDate() As Date
        Get
            Return dtCustomRelDate
        End Get
        Set(value As Date)
            If dtCustomRelDate = value Then Exit Property

            dtCustomRelDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaRelPerNo() As String
        Get
            Return strQuaRelPerNo
        End Get
        Set(value As String)
            If strQuaRelPerNo = value Then Exit Property

            strQuaRelPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property QuaRelDate() As Date
        Get
            Return dtQuaRelDate
        End Get
        Set(value As Date)
            If dtQuaRelDate = value Then Exit Property

            dtQuaRelDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomClearPerNo() As String
        Get
            Return strCustomClearPerNo
        End Get
        Set(value As String)
            If strCustomClearPerNo = value Then Exit Property

            strCustomClearPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomClearDate() As Date
        Get
            Return dtCustomClearDate
        End Get
        Set(value As Date)
            If dtCustomClearDate = value Then Exit Property

            dtCustomClearDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property OrdersPersonNo() As String
        Get
            Return strOrdersPersonNo
        End Get
        Set(value As String)
            If strOrdersPersonNo = value Then Exit Property

            strOrdersPersonNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property OrdersDate() As Date
        Get
            Return dtOrdersDate
        End Get
        Set(value As Date)
            If dtOrdersDate = value Then Exit Property

            dtOrdersDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property AFRDeclarePerNo() As String
        Get
            Return strAFRDeclarePerNo
        End Get
        Set(value As String)
            If strAFRDeclarePerNo = value Then Exit Property

            strAFRDeclarePerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property AFRDeclareDate() As Date
        Get
            Return dtAFRDeclareDate
        End Get
        Set(value As Date)
            If dtAFRDeclareDate = value Then Exit Property

            dtAFRDeclareDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property ChaOrdersPerNo() As String
        Get
            Return strChaOrdersPerNo
        End Get
        Set(value As String)
            If strChaOrdersPerNo = value Then Exit Property

            strChaOrdersPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property ChaOrdersDate() As Date
        Get
            Return dtChaOrdersDate
        End Get
        Set(value As Date)
            If dtChaOrdersDate = value Then Exit Property

            dtChaOrdersDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property AMSDeclarePerNo() As String
        Get
            Return strAMSDeclarePerNo
        End Get
        Set(value As String)
            If strAMSDeclarePerNo = value Then Exit Property

            strAMSDeclarePerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property AMSDeclareDate() As Date
        Get
            Return dtAMSDeclareDate
        End Get
        Set(value As Date)
            If dtAMSDeclareDate = value Then Exit Property

            dtAMSDeclareDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DelOrderPerNo() As String
        Get
            Return strDelOrderPerNo
        End Get
        Set(value As String)
            If strDelOrderPerNo = value Then Exit Property

            strDelOrderPerNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property DelOrderDate() As Date
        Get
            Return dtDelOrderDate
        End Get
        Set(value As Date)
            If dtDelOrderDate = value Then Exit Property

            dtDelOrderDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property ATaxDate() As Date
        Get
            Return dtATaxDate
        End Get
        Set(value As Date)
            If dtATaxDate = value Then Exit Property

            dtATaxDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property PayTaxDate() As Date
        Get
            Return dtPayTaxDate
        End Get
        Set(value As Date)
            If dtPayTaxDate = value Then Exit Property

            dtPayTaxDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property InspectionNote() As String
        Get
            Return strInspectionNote
        End Get
        Set(value As String)
            If strInspectionNote = value Then Exit Property

            strInspectionNote = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property ElectronRelNews() As String
        Get
            Return strElectronRelNews
        End Get
        Set(value As String)
            If strElectronRelNews = value Then Exit Property

            strElectronRelNews = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRequire() As String
        Get
            Return strCustomRequire
        End Get
        Set(value As String)
            If strCustomRequire = value Then Exit Property

            strCustomRequire = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property InspFlag() As Integer
        Get
            Return lInspFlag
        End Get
        Set(value As Integer)
            ' Flag fields are plain integers with no range check. Whatever Integer is set, for
            ' example 2 or -1, is written into the SQL text as those digits.
            If lInspFlag = value Then Exit Property

            lInspFlag = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CusChkFlag() As Integer
        Get
            Return lCusChkFlag
        End Get
        Set(value As Integer)
            If lCusChkFlag = value Then Exit Property

            lCusChkFlag = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRateDate() As Date
        Get
            Return dtCustomRateDate
        End Get
        Set(value As Date)
            If dtCustomRateDate = value Then Exit Property

            dtCustomRateDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRatePayDate() As Date
        Get
            Return dtCustomRatePayDate
        End Get
        Set(value As Date)
            If dtCustomRatePayDate = value Then Exit Property

            dtCustomRatePayDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRatePersonNo() As String
        Get
            Return strCustomRatePersonNo
        End Get
        Set(value As String)
            If strCustomRatePersonNo = value Then Exit Property

            strCustomRatePersonNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRatePayPersonNo() As String
        Get
            Return strCustomRatePayPersonNo
        End Get
        Set(value As String)
            If strCustomRatePayPersonNo = value Then Exit Property

            strCustomRatePayPersonNo = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRateFlag() As Integer
        Get
            Return lCustomRateFlag
        End Get
        Set(value As Integer)
            If lCustomRateFlag = value Then Exit Property

            lCustomRateFlag = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRatePayFlag() As Integer
        Get
            Return lCustomRatePayFlag
        End Get
        Set(value As Integer)
            If lCustomRatePayFlag = value Then Exit Property

            lCustomRatePayFlag = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomRelFlag() As Integer
        Get
            Return lCustomRelFlag
        End Get
        Set(value As Integer)
            If lCustomRelFlag = value Then Exit Property

            lCustomRelFlag = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomEDIFalg() As Integer
        Get
            Return lCustomEDIFalg
        End Get
        Set(value As Integer)
            If lCustomEDIFalg = value Then Exit Property

            lCustomEDIFalg = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Property CustomEDIDate() As Date
        Get
            Return dtCustomEDIDate
        End Get
        Set(value As Date)
            ' This is the last column in both SQL builders, which is why its clause in each
            ' builder ends without a comma. A new column added after it must add that comma.
            If dtCustomEDIDate = value Then Exit Property

            dtCustomEDIDate = value
            ChangeObjStatus()

        End Set
    End Property

    '----------------------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A negative key means "use the current ID". For example, after an earlier load of row 42,
        ' LoadFromDB() reloads row 42. On a cleared object whose ID is -1, the next line returns
        ' False and leaves every field and the status untouched.
        If lKey < 0 Then lKey = lOrderCustomID
        ' Only negative keys are rejected here. A key of 0 passes and is queried like any other
        ' number.
        If lKey < 0 Then Return False

        ' LoadDataFromDB fills the fields but never touches the ID or the status, so both are set
        ' here, and only after it succeeds.
        If LoadDataFromDB(lKey) Then
            lOrderCustomID = lKey
            ' Status_Exist makes the next SaveToDB run an UPDATE even if no property changes,
            ' because setters leave Status_Exist as it is.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist

            Return True
        Else
            ' A missing row or a read error wipes the object, including the ID and any unsaved
            ' edits, and puts it in Status_New. ErrorMessage is not set on this path, so the
            ' caller sees only False.
            ClearData()

            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' The key is resolved as in LoadFromDB: no key means the current ID, and an ID of -1 fails
        ' without changing anything.
        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then Return False

        ' This path runs when the same record was just saved and not edited since. It turns
        ' the record into a new copy in place. No query runs and the fields stay as they are;
        ' as on the load path, the ID drops to -1 and the status to Status_New, so the next
        ' SaveToDB inserts them as another row.
        If (lKey = lOrderCustomID) And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Add) Then
            lOrderCustomID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
            Return True
        End If

        ' When the object holds unsaved edits (Status_Exist) or a different key is given, the row
        ' is read back from the database, so the copy reflects the stored row. For example, with
        ' row 42 loaded and CustomNote changed in memory, CopyFromDB() rereads row 42. The next
        ' SaveToDB then inserts a fresh row carrying the stored note, not the edited one.
        If LoadFromDB(lKey) Then
            ' LoadFromDB has just set the ID to the key and the status to Status_Exist. Both are
            ' overridden here so that the object no longer points at the source row.
            lOrderCustomID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
            Return True
        Else
            ' On failure LoadFromDB has already cleared the object, so the caller is left with a
            ' blank Status_New object and not the data it held before the call.
            Return False
        End If
    End Function

    '----------------------------------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            ' The status alone decides what happens. The fields are never compared with what the
            ' database holds.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
                    ' The SQL is built inside the Try. An exception while formatting, for example
                    ' from a G_objService that was never set, ends up in ErrorMessage instead of
                    ' leaving this method.
                    strSQL = GetInsertSQL()

                    ' The value from DB_GetInsertID is stored before it is checked. After a failed
                    ' insert the ID therefore holds that returned value instead of -1, while the
                    ' status stays Status_New.
                    lOrderCustomID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success. For example, a returned 57 makes the
                    ' ID 57 and the status Status_Add, and a second SaveToDB with no edits then
                    ' returns True without touching the database.
                    If lOrderCustomID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Add
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
                    ' The UPDATE writes every column from the current fields and targets
                    ' lOrderCustomID. The ID must therefore be the one the row was loaded or
                    ' inserted with.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After an update the object is marked as saved, the same as after an
                        ' insert. The next real setter change moves it back to Status_Exist.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Add
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.Status_Add
                    ' Nothing has changed since the last save, so no query runs and the call
                    ' succeeds.
                    Return True

                Case Else
                    ' This branch is reached for Status_MarkDel or any other value.
                    ' ChangeObjStatus never leaves such a state, so saving only works again after
                    ' the ObjStatus property is set or a reset runs, such as ClearData, LoadFromDB
                    ' or a successful Delete.
                    strErrorMsg = "当前对象状态错误!"
                    Return False

            End Select

        Catch expErr As Exception
            ' Any exception, whether from building the SQL or from the database call, becomes the
            ' error text. The status and the ID are left as they were before the call, because the
            ' assignments come after the calls that can throw.
            strErrorMsg = expErr.Message
            Return False
        End Try

    End Function

    '----------------------------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty

        ' The key falls back to the current ID, as in LoadFromDB. A new object with ID -1 and no
        ' key fails with a message and sends no query.
        If lKey < 0 Then lKey = lOrderCustomID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' This checks that the row exists before deleting it, but LoadDataFromDB also copies that
        ' row's values into this object's fields without changing its ID or status. For example,
        ' with row 10 loaded, Delete(20) first overwrites the fields with row 20's data. If the
        ' DELETE then fails, the object holds row 20's values under ID 10.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Integer, so it is concatenated as digits; key 42 gives a statement ending
        ' in OrderCustomID= 42.
        strSQL = "Delete From SvcOrderCustom Where OrderCustomID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData, called next, also sets Status_New and an ID of -1. After a successful
                ' delete the object is therefore blank, and a SaveToDB would insert a new row of
                ' default values.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New
                ClearData()

                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch expErr As Exception
            ' Exceptions from the delete statement are reported through ErrorMessage. A failure
            ' inside LoadDataFromDB above never reaches this Catch, because that method catches
            ' its own exceptions.
            strErrorMsg = expErr.Message
            Return False
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim dt As DataTable

        ' The integer key is placed straight into the query text. This method only reads; it never
        ' sets lOrderCustomID or lObjStatus and leaves both to its callers.
        strSQL = "Select * From SvcOrderCustom Where OrderCustomID= " & lKey


        Try
            ' The result is checked for Nothing first; both Nothing and an empty table are treated
            ' as "no such row" and return False without changing any field.
            dt = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If dt Is Nothing Then Return False
            If dt.Rows.Count = 0 Then Return False

            ' Only the first row is read, so if the key matched several rows the rest are ignored.
            ' Each column is looked up by name. A missing column raises an exception that the
            ' Catch below turns into False, and by then the fields before it have already been
            ' overwritten.
            lCustomType = G_objService.SB_MyVal(dt.Rows(0).Item("CustomType"))
            strCustomAgentNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomAgentNo"))
            lCustomResultType = G_objService.SB_MyVal(dt.Rows(0).Item("CustomResultType"))
            strCustomNote = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomNote"))
            lCustomDestType = G_objService.SB_MyVal(dt.Rows(0).Item("CustomDestType"))
            lDocGetType = G_objService.SB_MyVal(dt.Rows(0).Item("DocGetType"))
            strDocGetTime = G_objService.SB_MyTrim(dt.Rows(0).Item("DocGetTime"))
            strDocGetContactor = G_objService.SB_MyTrim(dt.Rows(0).Item("DocGetContactor"))
            strDocGetAddress = G_objService.SB_MyTrim(dt.Rows(0).Item("DocGetAddress"))
            strDocGetTel = G_objService.SB_MyTrim(dt.Rows(0).Item("DocGetTel"))
            ' Date columns go through DB_MyDate, integer columns through SB_MyVal and string
            ' columns through SB_MyTrim. A new column needs the helper that matches its field's
            ' type.
            dtOverPortDate = G_objService.DB_MyDate(dt.Rows(0).Item("OverPortDate"))
            dtOverCusDate = G_objService.DB_MyDate(dt.Rows(0).Item("OverCusDate"))
            strCheckAgentNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckAgentNo"))
            strCheckNote = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckNote"))
            lCustomDocIndex = G_objService.SB_MyVal(dt.Rows(0).Item("CustomDocIndex"))
            strCustomRefCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomRefCode"))
            strCustomPreCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomPreCode"))
            dtCustomCommitDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomCommitDate"))
            dtCustomExmDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomExmDate"))
            dtCustomExmRlsDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomExmRlsDate"))
            dtCustomOverDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomOverDate"))
            dtCustomTaxDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomTaxDate"))
            strCustomStaffName = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomStaffName"))
            strCheckRefCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckRefCode"))
            dtCheckCommitDate = G_objService.DB_MyDate(dt.Rows(0).Item("CheckCommitDate"))
            dtCheckExmDate = G_objService.DB_MyDate(dt.Rows(0).Item("CheckExmDate"))
            dtCheckExmRlsDate = G_objService.DB_MyDate(dt.Rows(0).Item("CheckExmRlsDate"))
            lCheckInspectType = G_objService.SB_MyVal(dt.Rows(0).Item("CheckInspectType"))
            lCheckUnInspectType = G_objService.SB_MyVal(dt.Rows(0).Item("CheckUnInspectType"))
            strCheckSubCode1 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode1"))
            strCheckSubCode2 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode2"))
            strCheckSubCode3 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode3"))
            strCheckSubCode4 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode4"))
            strCheckSubCode5 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode5"))
            strCheckSubCode6 = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckSubCode6"))
            strCheckStaffName = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckStaffName"))
            lCheckType = G_objService.SB_MyVal(dt.Rows(0).Item("CheckType"))
            lCheckResultType = G_objService.SB_MyVal(dt.Rows(0).Item("CheckResultType"))
            strReleaseCode = G_objService.SB_MyTrim(dt.Rows(0).Item("ReleaseCode"))
            strCustomDocCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomDocCode"))
            strCheckDocCode = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckDocCode"))
            strCustomStaffNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomStaffNo"))
            strCheckStaffNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CheckStaffNo"))
            strCustomDeClearPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomDeClearPerNo"))
            dtCustomDeClearDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomDeClearDate"))
            strQuaClearPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("QuaClearPerNo"))
            dtQuaClearDate = G_objService.DB_MyDate(dt.Rows(0).Item("QuaClearDate"))
            strCustomsInsPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomsInsPerNo"))
            dtCustomsInsDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomsInsDate"))
            strQuaCheckPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("QuaCheckPerNo"))
            dtQuaCheckDate = G_objService.DB_MyDate(dt.Rows(0).Item("QuaCheckDate"))
            strCustomRelPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomRelPerNo"))
            dtCustomRelDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomRelDate"))
            strQuaRelPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("QuaRelPerNo"))
            dtQuaRelDate = G_objService.DB_MyDate(dt.Rows(0).Item("QuaRelDate"))
            strCustomClearPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomClearPerNo"))
            dtCustomClearDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomClearDate"))
            strOrdersPersonNo = G_objService.SB_MyTrim(dt.Rows(0).Item("OrdersPersonNo"))
            dtOrdersDate = G_objService.DB_MyDate(dt.Rows(0).Item("OrdersDate"))
            strAFRDeclarePerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("AFRDeclarePerNo"))
            dtAFRDeclareDate = G_objService.DB_MyDate(dt.Rows(0).Item("AFRDeclareDate"))
            strChaOrdersPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("ChaOrdersPerNo"))
            dtChaOrdersDate = G_objService.DB_MyDate(dt.Rows(0).Item("ChaOrdersDate"))
            strAMSDeclarePerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("AMSDeclarePerNo"))
            dtAMSDeclareDate = G_objService.DB_MyDate(dt.Rows(0).Item("AMSDeclareDate"))
            strDelOrderPerNo = G_objService.SB_MyTrim(dt.Rows(0).Item("DelOrderPerNo"))
            dtDelOrderDate = G_objService.DB_MyDate(dt.Rows(0).Item("DelOrderDate"))
            dtATaxDate = G_objService.DB_MyDate(dt.Rows(0).Item("ATaxDate"))
            dtPayTaxDate = G_objService.DB_MyDate(dt.Rows(0).Item("PayTaxDate"))
            strInspectionNote = G_objService.SB_MyTrim(dt.Rows(0).Item("InspectionNote"))
            strElectronRelNews = G_objService.SB_MyTrim(dt.Rows(0).Item("ElectronRelNews"))
            strCustomRequire = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomRequire"))
            lInspFlag = G_objService.SB_MyVal(dt.Rows(0).Item("InspFlag"))
            lCusChkFlag = G_objService.SB_MyVal(dt.Rows(0).Item("CusChkFlag"))
            dtCustomRateDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomRateDate"))
            dtCustomRatePayDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomRatePayDate"))
            strCustomRatePersonNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomRatePersonNo"))
            strCustomRatePayPersonNo = G_objService.SB_MyTrim(dt.Rows(0).Item("CustomRatePayPersonNo"))
            lCustomRateFlag = G_objService.SB_MyVal(dt.Rows(0).Item("CustomRateFlag"))
            lCustomRatePayFlag = G_objService.SB_MyVal(dt.Rows(0).Item("CustomRatePayFlag"))
            lCustomRelFlag = G_objService.SB_MyVal(dt.Rows(0).Item("CustomRelFlag"))
            lCustomEDIFalg = G_objService.SB_MyVal(dt.Rows(0).Item("CustomEDIFalg"))
            dtCustomEDIDate = G_objService.DB_MyDate(dt.Rows(0).Item("CustomEDIDate"))
            ' Reaching this line means every listed column was read. The caller still has to set
            ' the ID and the status.
            Return True

        Catch expErr As Exception
            ' The failure is logged under this method's name through Sys_WriteDebug and is not
            ' copied to ErrorMessage, so LoadFromDB and Delete callers see only the False.
            G_objService.Sys_WriteDebug("SvcOrderCustom.LoadDataFromDB", expErr.Message)
            Return False
        End Try
    End Function

    '----------------------------------------------------------------------------------------
    Public Function GetUpdateSQL() As String
        Dim strTemp As String

        ' This method is Public, so a caller can inspect or run the text itself; SaveToDB calls it
        ' only for Status_Exist. The SET list writes every column, not only the ones whose setters
        ' ran.
        strTemp = "Update SvcOrderCustom Set "

        ' Integer fields go in without quotes. With CustomType 3, this clause reads CustomType =3
        ' followed by a comma.
        strTemp = strTemp & "CustomType =" & lCustomType & ","
        ' String fields are wrapped in single quotes around whatever SB_FormatSQLString returns
        ' for the field.
        strTemp = strTemp & "CustomAgentNo ='" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strTemp = strTemp & "CustomResultType =" & lCustomResultType & ","
        strTemp = strTemp & "CustomNote ='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strTemp = strTemp & "CustomDestType =" & lCustomDestType & ","
        strTemp = strTemp & "DocGetType =" & lDocGetType & ","
        strTemp = strTemp & "DocGetTime ='" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strTemp = strTemp & "DocGetContactor ='" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strTemp = strTemp & "DocGetAddress ='" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strTemp = strTemp & "DocGetTel ='" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        ' Dates are written as year-month-day and 24-hour time to the second, so any fraction of a
        ' second in the field is lost in the stored value. The ClearData placeholder is written
        ' like a real date.
        strTemp = strTemp & "OverPortDate ='" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "OverCusDate ='" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CheckAgentNo ='" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strTemp = strTemp & "CheckNote ='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strTemp = strTemp & "CustomDocIndex =" & lCustomDocIndex & ","
        strTemp = strTemp & "CustomRefCode ='" & G_objService.SB_FormatSQLString(strCustomRefCode) & "',"
        strTemp = strTemp & "CustomPreCode ='" & G_objService.SB_FormatSQLString(strCustomPreCode) & "',"
        strTemp = strTemp & "CustomCommitDate ='" & Format(dtCustomCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomExmDate ='" & Format(dtCustomExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomExmRlsDate ='" & Format(dtCustomExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomOverDate ='" & Format(dtCustomOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomTaxDate ='" & Format(dtCustomTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomStaffName ='" & G_objService.SB_FormatSQLString(strCustomStaffName) & "',"
        strTemp = strTemp & "CheckRefCode ='" & G_objService.SB_FormatSQLString(strCheckRefCode) & "',"
        strTemp = strTemp & "CheckCommitDate ='" & Format(dtCheckCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CheckExmDate ='" & Format(dtCheckExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CheckExmRlsDate ='" & Format(dtCheckExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CheckInspectType =" & lCheckInspectType & ","
        strTemp = strTemp & "CheckUnInspectType =" & lCheckUnInspectType & ","
        strTemp = strTemp & "CheckSubCode1 ='" & G_objService.SB_FormatSQLString(strCheckSubCode1) & "',"
        strTemp = strTemp & "CheckSubCode2 ='" & G_objService.SB_FormatSQLString(strCheckSubCode2) & "',"
        strTemp = strTemp & "CheckSubCode3 ='" & G_objService.SB_FormatSQLString(strCheckSubCode3) & "',"
        strTemp = strTemp & "CheckSubCode4 ='" & G_objService.SB_FormatSQLString(strCheckSubCode4) & "',"
        strTemp = strTemp & "CheckSubCode5 ='" & G_objService.SB_FormatSQLString(strCheckSubCode5) & "',"
        strTemp = strTemp & "CheckSubCode6 ='" & G_objService.SB_FormatSQLString(strCheckSubCode6) & "',"
        strTemp = strTemp & "CheckStaffName ='" & G_objService.SB_FormatSQLString(strCheckStaffName) & "',"
        strTemp = strTemp & "CheckType =" & lCheckType & ","
        strTemp = strTemp & "CheckResultType =" & lCheckResultType & ","
        strTemp = strTemp & "ReleaseCode ='" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strTemp = strTemp & "CustomDocCode ='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strTemp = strTemp & "CheckDocCode ='" & G_objService.SB_FormatSQLString(strCheckDocCode) & "',"
        strTemp = strTemp & "CustomStaffNo ='" & G_objService.SB_FormatSQLString(strCustomStaffNo) & "',"
        strTemp = strTemp & "CheckStaffNo ='" & G_objService.SB_FormatSQLString(strCheckStaffNo) & "',"
        strTemp = strTemp & "CustomDeClearPerNo ='" & G_objService.SB_FormatSQLString(strCustomDeClearPerNo) & "',"
        strTemp = strTemp & "CustomDeClearDate ='" & Format(dtCustomDeClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "QuaClearPerNo ='" & G_objService.SB_FormatSQLString(strQuaClearPerNo) & "',"
        strTemp = strTemp & "QuaClearDate ='" & Format(dtQuaClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomsInsPerNo ='" & G_objService.SB_FormatSQLString(strCustomsInsPerNo) & "',"
        strTemp = strTemp & "CustomsInsDate ='" & Format(dtCustomsInsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "QuaCheckPerNo ='" & G_objService.SB_FormatSQLString(strQuaCheckPerNo) & "',"
        strTemp = strTemp & "QuaCheckDate ='" & Format(dtQuaCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomRelPerNo ='" & G_objService.SB_FormatSQLString(strCustomRelPerNo) & "',"
        strTemp = strTemp & "CustomRelDate ='" & Format(dtCustomRelDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "QuaRelPerNo ='" & G_objService.SB_FormatSQLString(strQuaRelPerNo) & "',"
        strTemp = strTemp & "QuaRelDate ='" & Format(dtQuaRelDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomClearPerNo ='" & G_objService.SB_FormatSQLString(strCustomClearPerNo) & "',"
        strTemp = strTemp & "CustomClearDate ='" & Format(dtCustomClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "OrdersPersonNo ='" & G_objService.SB_FormatSQLString(strOrdersPersonNo) & "',"
        strTemp = strTemp & "OrdersDate ='" & Format(dtOrdersDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "AFRDeclarePerNo ='" & G_objService.SB_FormatSQLString(strAFRDeclarePerNo) & "',"
        strTemp = strTemp & "AFRDeclareDate ='" & Format(dtAFRDeclareDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "ChaOrdersPerNo ='" & G_objService.SB_FormatSQLString(strChaOrdersPerNo) & "',"
        strTemp = strTemp & "ChaOrdersDate ='" & Format(dtChaOrdersDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "AMSDeclarePerNo ='" & G_objService.SB_FormatSQLString(strAMSDeclarePerNo) & "',"
        strTemp = strTemp & "AMSDeclareDate ='" & Format(dtAMSDeclareDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "DelOrderPerNo ='" & G_objService.SB_FormatSQLString(strDelOrderPerNo) & "',"
        strTemp = strTemp & "DelOrderDate ='" & Format(dtDelOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "ATaxDate ='" & Format(dtATaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "PayTaxDate ='" & Format(dtPayTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "InspectionNote ='" & G_objService.SB_FormatSQLString(strInspectionNote) & "',"
        strTemp = strTemp & "ElectronRelNews ='" & G_objService.SB_FormatSQLString(strElectronRelNews) & "',"
        strTemp = strTemp & "CustomRequire ='" & G_objService.SB_FormatSQLString(strCustomRequire) & "',"
        strTemp = strTemp & "InspFlag =" & lInspFlag & ","
        strTemp = strTemp & "CusChkFlag =" & lCusChkFlag & ","
        strTemp = strTemp & "CustomRateDate ='" & Format(dtCustomRateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomRatePayDate ='" & Format(dtCustomRatePayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "CustomRatePersonNo ='" & G_objService.SB_FormatSQLString(strCustomRatePersonNo) & "',"
        strTemp = strTemp & "CustomRatePayPersonNo ='" & G_objService.SB_FormatSQLString(strCustomRatePayPersonNo) & "',"
        strTemp = strTemp & "CustomRateFlag =" & lCustomRateFlag & ","
        strTemp = strTemp & "CustomRatePayFlag =" & lCustomRatePayFlag & ","
        strTemp = strTemp & "CustomRelFlag =" & lCustomRelFlag & ","
        strTemp = strTemp & "CustomEDIFalg =" & lCustomEDIFalg & ","
        ' The last clause has no trailing comma. Appending a column means adding a comma here and
        ' a new clause after it.
        strTemp = strTemp & "CustomEDIDate ='" & Format(dtCustomEDIDate, "yyyy-MM-dd HH:mm:ss") & "'"

        ' The WHERE clause uses lOrderCustomID as it stands at call time. The object must hold the
        ' ID of the row to change, which LoadFromDB or a successful insert provides.
        strTemp = strTemp & " Where OrderCustomID =" & lOrderCustomID

        Return strTemp
    End Function


    '----------------------------------------------------------------------------------------
    Public Function GetInsertSQL() As String
        Dim strTemp As String

        ' The ID column is left out of the column list; SaveToDB takes the new ID from
        ' DB_GetInsertID instead. Every other column is written from the current fields, as in
        ' GetUpdateSQL.
        strTemp = "Insert Into SvcOrderCustom ("

        ' The column names here and the values after Values( must stay in the same order, because
        ' the statement pairs them by position. A column added to one list but not the other
        ' shifts every later value into the wrong column.
        strTemp = strTemp & "CustomType,"
        strTemp = strTemp & "CustomAgentNo,"
        strTemp = strTemp & "CustomResultType,"
        strTemp = strTemp & "CustomNote,"
        strTemp = strTemp & "CustomDestType,"
        strTemp = strTemp & "DocGetType,"
        strTemp = strTemp & "DocGetTime,"
        strTemp = strTemp & "DocGetContactor,"
        strTemp = strTemp & "DocGetAddress,"
        strTemp = strTemp & "DocGetTel,"
        strTemp = strTemp & "OverPortDate,"
        strTemp = strTemp & "OverCusDate,"
        strTemp = strTemp & "CheckAgentNo,"
        strTemp = strTemp & "CheckNote,"
        strTemp = strTemp & "CustomDocIndex,"
        strTemp = strTemp & "CustomRefCode,"
        strTemp = strTemp & "CustomPreCode,"
        strTemp = strTemp & "CustomCommitDate,"
        strTemp = strTemp & "CustomExmDate,"
        strTemp = strTemp & "CustomExmRlsDate,"
        strTemp = strTemp & "CustomOverDate,"
        strTemp = strTemp & "CustomTaxDate,"
        strTemp = strTemp & "CustomStaffName,"
        strTemp = strTemp & "CheckRefCode,"
        strTemp = strTemp & "CheckCommitDate,"
        strTemp = strTemp & "CheckExmDate,"
        strTemp = strTemp & "CheckExmRlsDate,"
        strTemp = strTemp & "CheckInspectType,"
        strTemp = strTemp & "CheckUnInspectType,"
        strTemp = strTemp & "CheckSubCode1,"
        strTemp = strTemp & "CheckSubCode2,"
        strTemp = strTemp & "CheckSubCode3,"
        strTemp = strTemp & "CheckSubCode4,"
        strTemp = strTemp & "CheckSubCode5,"
        strTemp = strTemp & "CheckSubCode6,"
        strTemp = strTemp & "CheckStaffName,"
        strTemp = strTemp & "CheckType,"
        strTemp = strTemp & "CheckResultType,"
        strTemp = strTemp & "ReleaseCode,"
        strTemp = strTemp & "CustomDocCode,"
        strTemp = strTemp & "CheckDocCode,"
        strTemp = strTemp & "CustomStaffNo,"
        strTemp = strTemp & "CheckStaffNo,"
        strTemp = strTemp & "CustomDeClearPerNo,"
        strTemp = strTemp & "CustomDeClearDate,"
        strTemp = strTemp & "QuaClearPerNo,"
        strTemp = strTemp & "QuaClearDate,"
        strTemp = strTemp & "CustomsInsPerNo,"
        strTemp = strTemp & "CustomsInsDate,"
        strTemp = strTemp & "QuaCheckPerNo,"
        strTemp = strTemp & "QuaCheckDate,"
        strTemp = strTemp & "CustomRelPerNo,"
        strTemp = strTemp & "CustomRelDate,"
        strTemp = strTemp & "QuaRelPerNo,"
        strTemp = strTemp & "QuaRelDate,"
        strTemp = strTemp & "CustomClearPerNo,"
        strTemp = strTemp & "CustomClearDate,"
        strTemp = strTemp & "OrdersPersonNo,"
        strTemp = strTemp & "OrdersDate,"
        strTemp = strTemp & "AFRDeclarePerNo,"
        strTemp = strTemp & "AFRDeclareDate,"
        strTemp = strTemp & "ChaOrdersPerNo,"
        strTemp = strTemp & "ChaOrdersDate,"
        strTemp = strTemp & "AMSDeclarePerNo,"
        strTemp = strTemp & "AMSDeclareDate,"
        strTemp = strTemp & "DelOrderPerNo,"
        strTemp = strTemp & "DelOrderDate,"
        strTemp = strTemp & "ATaxDate,"
        strTemp = strTemp & "PayTaxDate,"
        strTemp = strTemp & "InspectionNote,"
        strTemp = strTemp & "ElectronRelNews,"
        strTemp = strTemp & "CustomRequire,"
        strTemp = strTemp & "InspFlag,"
        strTemp = strTemp & "CusChkFlag,"
        strTemp = strTemp & "CustomRateDate,"
        strTemp = strTemp & "CustomRatePayDate,"
        strTemp = strTemp & "CustomRatePersonNo,"
        strTemp = strTemp & "CustomRatePayPersonNo,"
        strTemp = strTemp & "CustomRateFlag,"
        strTemp = strTemp & "CustomRatePayFlag,"
        strTemp = strTemp & "CustomRelFlag,"
        strTemp = strTemp & "CustomEDIFalg,"
        strTemp = strTemp & "CustomEDIDate"
        ' The values start here, in the same order as the names above. They follow the same
        ' quoting rules as GetUpdateSQL: integers bare, strings quoted after SB_FormatSQLString,
        ' and dates quoted in the fixed format.
        strTemp = strTemp & ") Values("

        strTemp = strTemp & lCustomType & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomAgentNo) & "',"
        strTemp = strTemp & lCustomResultType & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strTemp = strTemp & lCustomDestType & ","
        strTemp = strTemp & lDocGetType & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDocGetTime) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDocGetContactor) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDocGetAddress) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDocGetTel) & "',"
        strTemp = strTemp & "'" & Format(dtOverPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtOverCusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckAgentNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strTemp = strTemp & lCustomDocIndex & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomRefCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomPreCode) & "',"
        strTemp = strTemp & "'" & Format(dtCustomCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCustomExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCustomExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCustomOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCustomTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomStaffName) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckRefCode) & "',"
        strTemp = strTemp & "'" & Format(dtCheckCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCheckExmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCheckExmRlsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & lCheckInspectType & ","
        strTemp = strTemp & lCheckUnInspectType & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode1) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode2) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode3) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode4) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode5) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckSubCode6) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckStaffName) & "',"
        strTemp = strTemp & lCheckType & ","
        strTemp = strTemp & lCheckResultType & ","
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strReleaseCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckDocCode) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomStaffNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCheckStaffNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomDeClearPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtCustomDeClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strQuaClearPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtQuaClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomsInsPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtCustomsInsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strQuaCheckPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtQuaCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomRelPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtCustomRelDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strQuaRelPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtQuaRelDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomClearPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtCustomClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strOrdersPersonNo) & "',"
        strTemp = strTemp & "'" & Format(dtOrdersDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strAFRDeclarePerNo) & "',"
        strTemp = strTemp & "'" & Format(dtAFRDeclareDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strChaOrdersPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtChaOrdersDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strAMSDeclarePerNo) & "',"
        strTemp = strTemp & "'" & Format(dtAMSDeclareDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strDelOrderPerNo) & "',"
        strTemp = strTemp & "'" & Format(dtDelOrderDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtATaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtPayTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strInspectionNote) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strElectronRelNews) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomRequire) & "',"
        strTemp = strTemp & lInspFlag & ","
        strTemp = strTemp & lCusChkFlag & ","
        strTemp = strTemp & "'" & Format(dtCustomRateDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & Format(dtCustomRatePayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomRatePersonNo) & "',"
        strTemp = strTemp & "'" & G_objService.SB_FormatSQLString(strCustomRatePayPersonNo) & "',"
        strTemp = strTemp & lCustomRateFlag & ","
        strTemp = strTemp & lCustomRatePayFlag & ","
        strTemp = strTemp & lCustomRelFlag & ","
        strTemp = strTemp & lCustomEDIFalg & ","
        ' CustomEDIDate closes both lists, so its entries carry no comma in either one.
        strTemp = strTemp & "'" & Format(dtCustomEDIDate, "yyyy-MM-dd HH:mm:ss") & "'"

        strTemp = strTemp & ")"

        Return strTemp
    End Function


    '----------------------------------------------------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' This can be called at any time. It discards unsaved values and resets the status to
        ' Status_New, so the next SaveToDB inserts rather than updates. The fields are assigned
        ' directly, so no setter and no ChangeObjStatus runs.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_New

        ' -1 is the "no row" marker that LoadFromDB, CopyFromDB and Delete test for when they are
        ' called without a key.
        lOrderCustomID = -1
        lCustomType = 0
        ' Strings become empty rather than Nothing, so the setters' equality guards and
        ' SB_FormatSQLString both receive an actual string after a clear.
        strCustomAgentNo = ""
        lCustomResultType = 0
        strCustomNote = ""
        lCustomDestType = 0
        lDocGetType = 0
        strDocGetTime = ""
        strDocGetContactor = ""
        strDocGetAddress = ""
        strDocGetTel = ""
        ' Dates get the fixed placeholder instead of Date's default value. This placeholder is
        ' what an unset date writes to the database.
        dtOverPortDate = CDate("1900-01-01")
        dtOverCusDate = CDate("1900-01-01")
        strCheckAgentNo = ""
        strCheckNote = ""
        lCustomDocIndex = 0
        strCustomRefCode = ""
        strCustomPreCode = ""
        dtCustomCommitDate = CDate("1900-01-01")
        dtCustomExmDate = CDate("1900-01-01")
        dtCustomExmRlsDate = CDate("1900-01-01")
        dtCustomOverDate = CDate("1900-01-01")
        dtCustomTaxDate = CDate("1900-01-01")
        strCustomStaffName = ""
        strCheckRefCode = ""
        dtCheckCommitDate = CDate("1900-01-01")
        dtCheckExmDate = CDate("1900-01-01")
        dtCheckExmRlsDate = CDate("1900-01-01")
        lCheckInspectType = 0
        lCheckUnInspectType = 0
        strCheckSubCode1 = ""
        strCheckSubCode2 = ""
        strCheckSubCode3 = ""
        strCheckSubCode4 = ""
        strCheckSubCode5 = ""
        strCheckSubCode6 = ""
        strCheckStaffName = ""
        lCheckType = 0
        lCheckResultType = 0
        strReleaseCode = ""
        strCustomDocCode = ""
        strCheckDocCode = ""
        strCustomStaffNo = ""
        strCheckStaffNo = ""
        strCustomDeClearPerNo = ""
        dtCustomDeClearDate = CDate("1900-01-01")
        strQuaClearPerNo = ""
        dtQuaClearDate = CDate("1900-01-01")
        strCustomsInsPerNo = ""
        dtCustomsInsDate = CDate("1900-01-01")
        strQuaCheckPerNo = ""
        dtQuaCheckDate = CDate("1900-01-01")
        strCustomRelPerNo = ""
        dtCustomRelDate = CDate("1900-01-01")
        strQuaRelPerNo = ""
        dtQuaRelDate = CDate("1900-01-01")
        strCustomClearPerNo = ""
        dtCustomClearDate = CDate("1900-01-01")
        strOrdersPersonNo = ""
        dtOrdersDate = CDate("1900-01-01")
        strAFRDeclarePerNo = ""
        dtAFRDeclareDate = CDate("1900-01-01")
        strChaOrdersPerNo = ""
        dtChaOrdersDate = CDate("1900-01-01")
        strAMSDeclarePerNo = ""
        dtAMSDeclareDate = CDate("1900-01-01")
        strDelOrderPerNo = ""
        dtDelOrderDate = CDate("1900-01-01")
        dtATaxDate = CDate("1900-01-01")
        dtPayTaxDate = CDate("1900-01-01")
        strInspectionNote = ""
        strElectronRelNews = ""
        strCustomRequire = ""
        lInspFlag = 0
        lCusChkFlag = 0
        dtCustomRateDate = CDate("1900-01-01")
        dtCustomRatePayDate = CDate("1900-01-01")
        strCustomRatePersonNo = ""
        strCustomRatePayPersonNo = ""
        lCustomRateFlag = 0
        lCustomRatePayFlag = 0
        lCustomRelFlag = 0
        lCustomEDIFalg = 0
        ' Every field declared at the top is reset here. A new field needs a line here as well, or
        ' a cleared object keeps the value from its last load.
        dtCustomEDIDate = CDate("1900-01-01")

    End Sub

    '----------------------------------------------------------------------------------------
    Private Sub SetDefaultNew()

        ' This is the constructor's only step. Reusing ClearData means a new object and a cleared
        ' one start in exactly the same state.
        ClearData()

    End Sub

    '----------------------------------------------------------------------------------------
    Private Sub ChangeObjStatus()

        ' Every setter except those of OrderCustomID and ObjStatus calls this after a real value
        ' change. It only ever changes Status_Add.
        Select Case lObjStatus
            ' Status_New stays as it is: the pending action is already an INSERT, and that INSERT
            ' will include the new value.
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_New
            ' Status_Exist stays as it is: the pending UPDATE already writes every column.
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_Add
                ' A saved object becomes unsaved again. For example, after an insert that returned
                ' 57 (Status_Add), setting CheckType from 0 to 1 gives Status_Exist, so the next
                ' SaveToDB sends an UPDATE for row 57.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Status_Exist
            ' Status_MarkDel stays as it is, so edits to such an object still make SaveToDB fail
            ' through its Case Else branch.
            Case CalvoBex.SysConst.SysObjStatusConstants.Status_MarkDel
        End Select

    End Sub

End Class
