' Maps one row of the SvcTruckBill table, keyed by TruckBillID, onto private fields exposed as
' properties, and moves it between memory and the database through the service object held in
' G_objService. Rows come in through LoadDataFromDB, which writes the fields directly. They go out
' through GetInsertSQL or GetUpdateSQL, and SaveToDB picks between them from lObjStatus. The
' setters, ClearData, the load methods, SaveToDB and Delete all read or write that status field,
' and together with lTruckBillID it decides whether the next save inserts, updates or does
' nothing. SetService has to succeed before any call that reaches the database. LoadDataFromDB,
' both SQL builders and ClearData must handle the same 132 data columns in the same order.
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' One row of SvcTruckBill held in memory, with a status that decides what SaveToDB does. New
''' inserts, Changed updates every column, and Unchanged writes nothing. Setters move Unchanged to
''' Changed. Loading, saving, deleting and ClearData set the status directly.
''' </summary>
Public Class SvcTruckBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' After construction SaveToDB would insert a blank row. All database calls go through
    ''' G_objService, which needs a connected service, as set by SetService, before any of them.
    ''' </summary>
    Public Sub New()
        '缺省为自动添加
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Assigns the service only when it reports a connection. Otherwise it returns False and leaves
    ''' G_objService as it was.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' DB_IsConnect is checked before anything is stored, so a service that reports no
        ' connection never replaces the one already held. objSvc is passed ByRef but only read, so
        ' the caller's variable is left as it was. Passing Nothing throws on this call rather than
        ' returning False, because the method is called on the argument before anything else looks
        ' at it.
        If Not objSvc.DB_IsConnect() Then
            Return False
        End If
        ' Every query and statement in this class goes through G_objService. Delete passes this
        ' same field to the SetService of its checking object, so that check can only go ahead
        ' while this service still reports a connection.
        G_objService = objSvc
        Return True
    End Function
    ''' <summary>
    ''' Status changes made in this class: ClearData and CopyFromDB set New, LoadFromDB sets
    ''' Changed, a successful SaveToDB sets Unchanged from New or Changed, ChangeObjStatus moves
    ''' Unchanged to Changed, and Delete ends at New through ClearData. No line here ever assigns
    ''' Deleted, so that value can only arrive through the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The setter stores any status directly, bypassing ChangeObjStatus, and SaveToDB acts on
    ''' whatever value is set here. Forcing Changed on a record with key -1 sends an UPDATE for key
    ''' -1.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' The comparison only avoids a redundant write, and nothing else changes here. Forcing
            ' Unchanged after editing fields therefore suppresses the next save entirely: SaveToDB
            ' returns True and writes nothing.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Starts as Nothing on a new object, and ClearData does not touch it, so an old message
    ''' survives LoadFromDB, CopyFromDB and a successful Delete. A message is either a fixed text
    ''' set by SaveToDB or Delete, or the Message of a caught exception. LoadDataFromDB never writes
    ''' here.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Holds the text of the last failure from SaveToDB or Delete. A later success does not clear
    ''' it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '属性定义
    Private lTruckBillID As Integer
    ''' <summary>
    ''' Setting the key never calls ChangeObjStatus, so it does not mark the record as changed.
    ''' GetUpdateSQL puts this value in its WHERE clause. LoadFromDB, CopyFromDB and Delete fall
    ''' back to it when no key is passed, and treat -1 as no row.
    ''' </summary>
    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal value As Integer)
            ' Example: on a New object, TruckBillID = 42 followed by SaveToDB still inserts, and
            ' the key then becomes whatever DB_GetInsertID returned, not 42. On an Unchanged
            ' object the same assignment followed by SaveToDB writes nothing, because the status
            ' was left alone.
            lTruckBillID = value
        End Set
    End Property
    '属性定义
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Its blank value after ClearData is -1, so a record saved without setting it writes
    ''' OrderBillID = -1. It is loaded through SB_MyVal and written unquoted as the first value of
    ''' both SQL builders.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            ' This setter, like every one below, marks the record only when the value really
            ' differs. Assigning the current value leaves an Unchanged object Unchanged. For
            ' String properties VB's <> treats Nothing and "" as equal, so switching between them
            ' is not a change.
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lHBillID As Integer
    ''' <summary>
    ''' A second reference key, also -1 when blank and second in every column list. With OrderBillID
    ''' it forms the only pair of unquoted values before the first quoted string in the INSERT.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckBillCode As String
    ''' <summary>
    ''' First quoted string in both SQL builders. Strings are compared with VB's &lt;&gt; under the
    ''' project's Option Compare setting, which decides whether 'abc' and 'ABC' count as different
    ''' and so mark the record. Under binary comparison they differ.
    ''' </summary>
    Public Property TruckBillCode() As String
        Get
            Return strTruckBillCode
        End Get
        Set(ByVal value As String)
            If strTruckBillCode <> value Then
                strTruckBillCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCompanyNo As String
    ''' <summary>
    ''' Code strings such as TruckCompanyNo, MakingPersonNo, DepartmentNo and ClassNo are stored as
    ''' given. No setter checks length, format or whether the code exists anywhere else, so any text
    ''' reaches the SQL builders.
    ''' </summary>
    Public Property TruckCompanyNo() As String
        Get
            Return strTruckCompanyNo
        End Get
        Set(ByVal value As String)
            If strTruckCompanyNo <> value Then
                strTruckCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtMakingDate As Date
    ''' <summary>
    ''' Date properties compare the full value including time. Their blank value after ClearData is
    ''' 1900-01-01, which is also what gets saved if they are never set.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDepartmentNo As String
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
    '属性定义
    Private strClassNo As String
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal value As String)
            If strClassNo <> value Then
                strClassNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strArrangePersonNo As String
    Public Property ArrangePersonNo() As String
        Get
            Return strArrangePersonNo
        End Get
        Set(ByVal value As String)
            If strArrangePersonNo <> value Then
                strArrangePersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtArrangeDate As Date
    ''' <summary>
    ''' Both SQL builders write dates in the pattern yyyy-MM-dd HH:mm:ss, so any fraction of a
    ''' second held in memory is not saved. A time of 08:30:15.7 goes out as 08:30:15, and a later
    ''' LoadFromDB brings back the shorter value.
    ''' </summary>
    Public Property ArrangeDate() As Date
        Get
            Return dtArrangeDate
        End Get
        Set(ByVal value As Date)
            If dtArrangeDate <> value Then
                dtArrangeDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lStatusTruckFlag As Integer
    ''' <summary>
    ''' Flag and type fields start at 0 after ClearData.
    ''' </summary>
    Public Property StatusTruckFlag() As Integer
        Get
            Return lStatusTruckFlag
        End Get
        Set(ByVal value As Integer)
            ' Any Integer is accepted. Nothing here limits the flag to known values, and both SQL
            ' builders write the number unquoted.
            If lStatusTruckFlag <> value Then
                lStatusTruckFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strOverPersonNo As String
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtOverDate As Date
    ''' <summary>
    ''' OverDate goes with OverPersonNo, and ArrangeDate with ArrangePersonNo, only by position. No
    ''' code here sets one when the other changes.
    ''' </summary>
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
    '属性定义
    Private strGetCompanyNo As String
    ''' <summary>
    ''' The Get, Load, Send and Ret fields form four groups of company code, address, contact,
    ''' telephone and fax. Each group keeps that order in LoadDataFromDB, both SQL builders and
    ''' ClearData, which helps when checking positions in the INSERT.
    ''' </summary>
    Public Property GetCompanyNo() As String
        Get
            Return strGetCompanyNo
        End Get
        Set(ByVal value As String)
            If strGetCompanyNo <> value Then
                strGetCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strGettingAddress As String
    Public Property GettingAddress() As String
        Get
            Return strGettingAddress
        End Get
        Set(ByVal value As String)
            If strGettingAddress <> value Then
                strGettingAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strGetContactor As String
    Public Property GetContactor() As String
        Get
            Return strGetContactor
        End Get
        Set(ByVal value As String)
            If strGetContactor <> value Then
                strGetContactor = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strGetTel As String
    Public Property GetTel() As String
        Get
            Return strGetTel
        End Get
        Set(ByVal value As String)
            If strGetTel <> value Then
                strGetTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strGetFax As String
    Public Property GetFax() As String
        Get
            Return strGetFax
        End Get
        Set(ByVal value As String)
            If strGetFax <> value Then
                strGetFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadCompanyNo As String
    Public Property LoadCompanyNo() As String
        Get
            Return strLoadCompanyNo
        End Get
        Set(ByVal value As String)
            If strLoadCompanyNo <> value Then
                strLoadCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadingAddress As String
    Public Property LoadingAddress() As String
        Get
            Return strLoadingAddress
        End Get
        Set(ByVal value As String)
            If strLoadingAddress <> value Then
                strLoadingAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadContactor As String
    Public Property LoadContactor() As String
        Get
            Return strLoadContactor
        End Get
        Set(ByVal value As String)
            If strLoadContactor <> value Then
                strLoadContactor = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadTel As String
    Public Property LoadTel() As String
        Get
            Return strLoadTel
        End Get
        Set(ByVal value As String)
            If strLoadTel <> value Then
                strLoadTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadFax As String
    Public Property LoadFax() As String
        Get
            Return strLoadFax
        End Get
        Set(ByVal value As String)
            If strLoadFax <> value Then
                strLoadFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendCompanyNo As String
    Public Property SendCompanyNo() As String
        Get
            Return strSendCompanyNo
        End Get
        Set(ByVal value As String)
            If strSendCompanyNo <> value Then
                strSendCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendingAddress As String
    Public Property SendingAddress() As String
        Get
            Return strSendingAddress
        End Get
        Set(ByVal value As String)
            If strSendingAddress <> value Then
                strSendingAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendContactor As String
    Public Property SendContactor() As String
        Get
            Return strSendContactor
        End Get
        Set(ByVal value As String)
            If strSendContactor <> value Then
                strSendContactor = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendTel As String
    Public Property SendTel() As String
        Get
            Return strSendTel
        End Get
        Set(ByVal value As String)
            If strSendTel <> value Then
                strSendTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendFax As String
    Public Property SendFax() As String
        Get
            Return strSendFax
        End Get
        Set(ByVal value As String)
            If strSendFax <> value Then
                strSendFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strRetCompanyNo As String
    ''' <summary>
    ''' RetCompanyNo is its own column, separate from ReturnCompanyNo further down. Each is loaded
    ''' and saved by itself, and setting one never changes the other.
    ''' </summary>
    Public Property RetCompanyNo() As String
        Get
            Return strRetCompanyNo
        End Get
        Set(ByVal value As String)
            If strRetCompanyNo <> value Then
                strRetCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strReturnAddress As String
    Public Property ReturnAddress() As String
        Get
            Return strReturnAddress
        End Get
        Set(ByVal value As String)
            If strReturnAddress <> value Then
                strReturnAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strRetContactor As String
    Public Property RetContactor() As String
        Get
            Return strRetContactor
        End Get
        Set(ByVal value As String)
            If strRetContactor <> value Then
                strRetContactor = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strRetTel As String
    Public Property RetTel() As String
        Get
            Return strRetTel
        End Get
        Set(ByVal value As String)
            If strRetTel <> value Then
                strRetTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strRetFax As String
    Public Property RetFax() As String
        Get
            Return strRetFax
        End Get
        Set(ByVal value As String)
            If strRetFax <> value Then
                strRetFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckNote As String
    ''' <summary>
    ''' Free text like the other note fields. The only handling on save is the pass through
    ''' SB_FormatSQLString, and this class applies no length check.
    ''' </summary>
    Public Property TruckNote() As String
        Get
            Return strTruckNote
        End Get
        Set(ByVal value As String)
            If strTruckNote <> value Then
                strTruckNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtProcessFrmDate As Date
    ''' <summary>
    ''' ProcessFrmDate and ProcessToDate are not checked against each other. A range whose start is
    ''' later than its end is stored as given.
    ''' </summary>
    Public Property ProcessFrmDate() As Date
        Get
            Return dtProcessFrmDate
        End Get
        Set(ByVal value As Date)
            If dtProcessFrmDate <> value Then
                dtProcessFrmDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtProcessToDate As Date
    Public Property ProcessToDate() As Date
        Get
            Return dtProcessToDate
        End Get
        Set(ByVal value As Date)
            If dtProcessToDate <> value Then
                dtProcessToDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strProcessNote As String
    Public Property ProcessNote() As String
        Get
            Return strProcessNote
        End Get
        Set(ByVal value As String)
            If strProcessNote <> value Then
                strProcessNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckFeeNote As String
    Public Property TruckFeeNote() As String
        Get
            Return strTruckFeeNote
        End Get
        Set(ByVal value As String)
            If strTruckFeeNote <> value Then
                strTruckFeeNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTkContainerChar As String
    ''' <summary>
    ''' The three Tk strings are saved quoted, in the order char, code, seal, right after
    ''' TruckFeeNote in every list.
    ''' </summary>
    Public Property TkContainerChar() As String
        Get
            Return strTkContainerChar
        End Get
        Set(ByVal value As String)
            If strTkContainerChar <> value Then
                strTkContainerChar = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTkContainerCode As String
    Public Property TkContainerCode() As String
        Get
            Return strTkContainerCode
        End Get
        Set(ByVal value As String)
            If strTkContainerCode <> value Then
                strTkContainerCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTkSealCode As String
    Public Property TkSealCode() As String
        Get
            Return strTkSealCode
        End Get
        Set(ByVal value As String)
            If strTkSealCode <> value Then
                strTkSealCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtGetBegDate As Date
    ''' <summary>
    ''' The four BegDate fields follow the Get, Load, Send, Ret order of the company groups and sit
    ''' together after TkSealCode in each list.
    ''' </summary>
    Public Property GetBegDate() As Date
        Get
            Return dtGetBegDate
        End Get
        Set(ByVal value As Date)
            If dtGetBegDate <> value Then
                dtGetBegDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtLoadBegDate As Date
    Public Property LoadBegDate() As Date
        Get
            Return dtLoadBegDate
        End Get
        Set(ByVal value As Date)
            If dtLoadBegDate <> value Then
                dtLoadBegDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtSendBegDate As Date
    Public Property SendBegDate() As Date
        Get
            Return dtSendBegDate
        End Get
        Set(ByVal value As Date)
            If dtSendBegDate <> value Then
                dtSendBegDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtRetBegDate As Date
    Public Property RetBegDate() As Date
        Get
            Return dtRetBegDate
        End Get
        Set(ByVal value As Date)
            If dtRetBegDate <> value Then
                dtRetBegDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCode As String
    Public Property TruckCode() As String
        Get
            Return strTruckCode
        End Get
        Set(ByVal value As String)
            If strTruckCode <> value Then
                strTruckCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTruckCarType As Integer
    ''' <summary>
    ''' TruckCarType is the last Integer before the block of eight Decimal quantities in each SQL
    ''' list. Every value in that stretch is unquoted, so a value put in the wrong place there can
    ''' land in a neighbouring numeric column.
    ''' </summary>
    Public Property TruckCarType() As Integer
        Get
            Return lTruckCarType
        End Get
        Set(ByVal value As Integer)
            If lTruckCarType <> value Then
                lTruckCarType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cDistantCount As Decimal
    ''' <summary>
    ''' Decimal quantities start at 0 after ClearData and are saved unquoted.
    ''' </summary>
    Public Property DistantCount() As Decimal
        Get
            Return cDistantCount
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality ignores trailing zeros. Assigning 1.00 when the field holds 1.0 is
            ' not a change and leaves an Unchanged record Unchanged.
            If cDistantCount <> value Then
                cDistantCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cOilCount As Decimal
    Public Property OilCount() As Decimal
        Get
            Return cOilCount
        End Get
        Set(ByVal value As Decimal)
            If cOilCount <> value Then
                cOilCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cTrkQtyCount As Decimal
    Public Property TrkQtyCount() As Decimal
        Get
            Return cTrkQtyCount
        End Get
        Set(ByVal value As Decimal)
            If cTrkQtyCount <> value Then
                cTrkQtyCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cCarQtyCount As Decimal
    Public Property CarQtyCount() As Decimal
        Get
            Return cCarQtyCount
        End Get
        Set(ByVal value As Decimal)
            If cCarQtyCount <> value Then
                cCarQtyCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cBadQtyCount As Decimal
    Public Property BadQtyCount() As Decimal
        Get
            Return cBadQtyCount
        End Get
        Set(ByVal value As Decimal)
            If cBadQtyCount <> value Then
                cBadQtyCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cTrkWeightCount As Decimal
    Public Property TrkWeightCount() As Decimal
        Get
            Return cTrkWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cTrkWeightCount <> value Then
                cTrkWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cTrkVolumnCount As Decimal
    Public Property TrkVolumnCount() As Decimal
        Get
            Return cTrkVolumnCount
        End Get
        Set(ByVal value As Decimal)
            If cTrkVolumnCount <> value Then
                cTrkVolumnCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private cFeeWeightCount As Decimal
    ''' <summary>
    ''' FeeWeightCount is the last of the eight Decimal fields. They run from DistantCount to here
    ''' in the same order in every list.
    ''' </summary>
    Public Property FeeWeightCount() As Decimal
        Get
            Return cFeeWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cFeeWeightCount <> value Then
                cFeeWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckDriverName As String
    Public Property TruckDriverName() As String
        Get
            Return strTruckDriverName
        End Get
        Set(ByVal value As String)
            If strTruckDriverName <> value Then
                strTruckDriverName = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadingProvinceNo As String
    ''' <summary>
    ''' The Loading and Delivery fields form two parallel groups of province, city, area and
    ''' destination, in that order in every list. No field is checked against the others.
    ''' </summary>
    Public Property LoadingProvinceNo() As String
        Get
            Return strLoadingProvinceNo
        End Get
        Set(ByVal value As String)
            If strLoadingProvinceNo <> value Then
                strLoadingProvinceNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadingCityNo As String
    Public Property LoadingCityNo() As String
        Get
            Return strLoadingCityNo
        End Get
        Set(ByVal value As String)
            If strLoadingCityNo <> value Then
                strLoadingCityNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadingAreaNo As String
    Public Property LoadingAreaNo() As String
        Get
            Return strLoadingAreaNo
        End Get
        Set(ByVal value As String)
            If strLoadingAreaNo <> value Then
                strLoadingAreaNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLoadingDestination As String
    Public Property LoadingDestination() As String
        Get
            Return strLoadingDestination
        End Get
        Set(ByVal value As String)
            If strLoadingDestination <> value Then
                strLoadingDestination = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDeliveryProvinceNo As String
    Public Property DeliveryProvinceNo() As String
        Get
            Return strDeliveryProvinceNo
        End Get
        Set(ByVal value As String)
            If strDeliveryProvinceNo <> value Then
                strDeliveryProvinceNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDeliveryCityNo As String
    Public Property DeliveryCityNo() As String
        Get
            Return strDeliveryCityNo
        End Get
        Set(ByVal value As String)
            If strDeliveryCityNo <> value Then
                strDeliveryCityNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDeliveryAreaNo As String
    Public Property DeliveryAreaNo() As String
        Get
            Return strDeliveryAreaNo
        End Get
        Set(ByVal value As String)
            If strDeliveryAreaNo <> value Then
                strDeliveryAreaNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDeliveryDestination As String
    Public Property DeliveryDestination() As String
        Get
            Return strDeliveryDestination
        End Get
        Set(ByVal value As String)
            If strDeliveryDestination <> value Then
                strDeliveryDestination = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOut1ID As Integer
    ''' <summary>
    ''' Out1ID to Out5ID start at -1 after ClearData, not 0, and are saved as -1 if never set.
    ''' </summary>
    Public Property Out1ID() As Integer
        Get
            Return lOut1ID
        End Get
        Set(ByVal value As Integer)
            ' Example: a loaded record whose column held 5 becomes Changed when this is set to -1,
            ' and the next UPDATE writes -1. These columns are always written as numbers and never
            ' as NULL.
            If lOut1ID <> value Then
                lOut1ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOut2ID As Integer
    Public Property Out2ID() As Integer
        Get
            Return lOut2ID
        End Get
        Set(ByVal value As Integer)
            If lOut2ID <> value Then
                lOut2ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOut3ID As Integer
    Public Property Out3ID() As Integer
        Get
            Return lOut3ID
        End Get
        Set(ByVal value As Integer)
            If lOut3ID <> value Then
                lOut3ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOut4ID As Integer
    Public Property Out4ID() As Integer
        Get
            Return lOut4ID
        End Get
        Set(ByVal value As Integer)
            If lOut4ID <> value Then
                lOut4ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOut5ID As Integer
    Public Property Out5ID() As Integer
        Get
            Return lOut5ID
        End Get
        Set(ByVal value As Integer)
            If lOut5ID <> value Then
                lOut5ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTruckBillType As Integer
    ''' <summary>
    ''' Type code, 0 after ClearData. Any Integer is stored as given.
    ''' </summary>
    Public Property TruckBillType() As Integer
        Get
            Return lTruckBillType
        End Get
        Set(ByVal value As Integer)
            If lTruckBillType <> value Then
                lTruckBillType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckLoadNo As String
    Public Property TruckLoadNo() As String
        Get
            Return strTruckLoadNo
        End Get
        Set(ByVal value As String)
            If strTruckLoadNo <> value Then
                strTruckLoadNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckDestNo As String
    Public Property TruckDestNo() As String
        Get
            Return strTruckDestNo
        End Get
        Set(ByVal value As String)
            If strTruckDestNo <> value Then
                strTruckDestNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTransferResult As Integer
    ''' <summary>
    ''' TransferResult, TrkResultPerSon, TrkResultDate and TrkResultNote are separate fields.
    ''' Setting the result number does not fill in a person or a date.
    ''' </summary>
    Public Property TransferResult() As Integer
        Get
            Return lTransferResult
        End Get
        Set(ByVal value As Integer)
            If lTransferResult <> value Then
                lTransferResult = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkResultPerSon As String
    Public Property TrkResultPerSon() As String
        Get
            Return strTrkResultPerSon
        End Get
        Set(ByVal value As String)
            If strTrkResultPerSon <> value Then
                strTrkResultPerSon = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtTrkResultDate As Date
    Public Property TrkResultDate() As Date
        Get
            Return dtTrkResultDate
        End Get
        Set(ByVal value As Date)
            If dtTrkResultDate <> value Then
                dtTrkResultDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkResultNote As String
    Public Property TrkResultNote() As String
        Get
            Return strTrkResultNote
        End Get
        Set(ByVal value As String)
            If strTrkResultNote <> value Then
                strTrkResultNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCompanyContactNo As String
    Public Property TruckCompanyContactNo() As String
        Get
            Return strTruckCompanyContactNo
        End Get
        Set(ByVal value As String)
            If strTruckCompanyContactNo <> value Then
                strTruckCompanyContactNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCompanyTel As String
    Public Property TruckCompanyTel() As String
        Get
            Return strTruckCompanyTel
        End Get
        Set(ByVal value As String)
            If strTruckCompanyTel <> value Then
                strTruckCompanyTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCompanyFax As String
    Public Property TruckCompanyFax() As String
        Get
            Return strTruckCompanyFax
        End Get
        Set(ByVal value As String)
            If strTruckCompanyFax <> value Then
                strTruckCompanyFax = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTruckCompanyEmail As String
    Public Property TruckCompanyEmail() As String
        Get
            Return strTruckCompanyEmail
        End Get
        Set(ByVal value As String)
            If strTruckCompanyEmail <> value Then
                strTruckCompanyEmail = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTransportType As Integer
    ''' <summary>
    ''' TransportType, TrkAirSeaType, TrkRoadType and TruckWholeType are separate Integer codes,
    ''' each 0 after ClearData. Nothing checks that their combination fits together.
    ''' </summary>
    Public Property TransportType() As Integer
        Get
            Return lTransportType
        End Get
        Set(ByVal value As Integer)
            If lTransportType <> value Then
                lTransportType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTrkAirSeaType As Integer
    Public Property TrkAirSeaType() As Integer
        Get
            Return lTrkAirSeaType
        End Get
        Set(ByVal value As Integer)
            If lTrkAirSeaType <> value Then
                lTrkAirSeaType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTrkRoadType As Integer
    Public Property TrkRoadType() As Integer
        Get
            Return lTrkRoadType
        End Get
        Set(ByVal value As Integer)
            If lTrkRoadType <> value Then
                lTrkRoadType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTruckWholeType As Integer
    Public Property TruckWholeType() As Integer
        Get
            Return lTruckWholeType
        End Get
        Set(ByVal value As Integer)
            If lTruckWholeType <> value Then
                lTruckWholeType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lPrcGetID As Integer
    ''' <summary>
    ''' PrcGetID and PrcSendID start at -1 after ClearData like the other reference keys. The type
    ''' codes around them start at 0.
    ''' </summary>
    Public Property PrcGetID() As Integer
        Get
            Return lPrcGetID
        End Get
        Set(ByVal value As Integer)
            If lPrcGetID <> value Then
                lPrcGetID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lPrcSendID As Integer
    Public Property PrcSendID() As Integer
        Get
            Return lPrcSendID
        End Get
        Set(ByVal value As Integer)
            If lPrcSendID <> value Then
                lPrcSendID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLatestPersonNo As String
    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtLatestDate As Date
    ''' <summary>
    ''' No code here fills in LatestPersonNo or LatestDate when saving. They hold only what was
    ''' loaded or what a caller set, and SaveToDB writes them back as they are.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkCustomerNo As String
    ''' <summary>
    ''' TrkCustomerNo, CusWearHouseNo, CargoAddress and CusWHAddress are free strings saved quoted.
    ''' CusWearHouseNo and CusWHAddress are two different columns.
    ''' </summary>
    Public Property TrkCustomerNo() As String
        Get
            Return strTrkCustomerNo
        End Get
        Set(ByVal value As String)
            If strTrkCustomerNo <> value Then
                strTrkCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strCusWearHouseNo As String
    Public Property CusWearHouseNo() As String
        Get
            Return strCusWearHouseNo
        End Get
        Set(ByVal value As String)
            If strCusWearHouseNo <> value Then
                strCusWearHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strCargoAddress As String
    Public Property CargoAddress() As String
        Get
            Return strCargoAddress
        End Get
        Set(ByVal value As String)
            If strCargoAddress <> value Then
                strCargoAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strCusWHAddress As String
    Public Property CusWHAddress() As String
        Get
            Return strCusWHAddress
        End Get
        Set(ByVal value As String)
            If strCusWHAddress <> value Then
                strCusWHAddress = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDisPersonNo As String
    Public Property DisPersonNo() As String
        Get
            Return strDisPersonNo
        End Get
        Set(ByVal value As String)
            If strDisPersonNo <> value Then
                strDisPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtDisDate As Date
    Public Property DisDate() As Date
        Get
            Return dtDisDate
        End Get
        Set(ByVal value As Date)
            If dtDisDate <> value Then
                dtDisDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lOverFlag As Integer
    ''' <summary>
    ''' OverFlag starts at 0 and is independent of OverPersonNo and OverDate. No setter links them.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkLinkMan As String
    Public Property TrkLinkMan() As String
        Get
            Return strTrkLinkMan
        End Get
        Set(ByVal value As String)
            If strTrkLinkMan <> value Then
                strTrkLinkMan = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkTel As String
    Public Property TrkTel() As String
        Get
            Return strTrkTel
        End Get
        Set(ByVal value As String)
            If strTrkTel <> value Then
                strTrkTel = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkOPNo As String
    Public Property TrkOPNo() As String
        Get
            Return strTrkOPNo
        End Get
        Set(ByVal value As String)
            If strTrkOPNo <> value Then
                strTrkOPNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkSendName As String
    Public Property TrkSendName() As String
        Get
            Return strTrkSendName
        End Get
        Set(ByVal value As String)
            If strTrkSendName <> value Then
                strTrkSendName = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strWMSNote As String
    Public Property WMSNote() As String
        Get
            Return strWMSNote
        End Get
        Set(ByVal value As String)
            If strWMSNote <> value Then
                strWMSNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkResultDoc As String
    Public Property TrkResultDoc() As String
        Get
            Return strTrkResultDoc
        End Get
        Set(ByVal value As String)
            If strTrkResultDoc <> value Then
                strTrkResultDoc = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkManNo1 As String
    ''' <summary>
    ''' LinkManNo, LinkTel, LinkFax and LinkMail repeat for slots 1 to 4. Slot 4 is separated from
    ''' slot 3 by ReturnCompanyNo in every list, so positions cannot be worked out with a fixed
    ''' step.
    ''' </summary>
    Public Property LinkManNo1() As String
        Get
            Return strLinkManNo1
        End Get
        Set(ByVal value As String)
            If strLinkManNo1 <> value Then
                strLinkManNo1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkTel1 As String
    Public Property LinkTel1() As String
        Get
            Return strLinkTel1
        End Get
        Set(ByVal value As String)
            If strLinkTel1 <> value Then
                strLinkTel1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkFax1 As String
    Public Property LinkFax1() As String
        Get
            Return strLinkFax1
        End Get
        Set(ByVal value As String)
            If strLinkFax1 <> value Then
                strLinkFax1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkMail1 As String
    Public Property LinkMail1() As String
        Get
            Return strLinkMail1
        End Get
        Set(ByVal value As String)
            If strLinkMail1 <> value Then
                strLinkMail1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkManNo2 As String
    Public Property LinkManNo2() As String
        Get
            Return strLinkManNo2
        End Get
        Set(ByVal value As String)
            If strLinkManNo2 <> value Then
                strLinkManNo2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkTel2 As String
    Public Property LinkTel2() As String
        Get
            Return strLinkTel2
        End Get
        Set(ByVal value As String)
            If strLinkTel2 <> value Then
                strLinkTel2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkFax2 As String
    Public Property LinkFax2() As String
        Get
            Return strLinkFax2
        End Get
        Set(ByVal value As String)
            If strLinkFax2 <> value Then
                strLinkFax2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkMail2 As String
    Public Property LinkMail2() As String
        Get
            Return strLinkMail2
        End Get
        Set(ByVal value As String)
            If strLinkMail2 <> value Then
                strLinkMail2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkManNo3 As String
    Public Property LinkManNo3() As String
        Get
            Return strLinkManNo3
        End Get
        Set(ByVal value As String)
            If strLinkManNo3 <> value Then
                strLinkManNo3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkTel3 As String
    Public Property LinkTel3() As String
        Get
            Return strLinkTel3
        End Get
        Set(ByVal value As String)
            If strLinkTel3 <> value Then
                strLinkTel3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkFax3 As String
    Public Property LinkFax3() As String
        Get
            Return strLinkFax3
        End Get
        Set(ByVal value As String)
            If strLinkFax3 <> value Then
                strLinkFax3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkMail3 As String
    Public Property LinkMail3() As String
        Get
            Return strLinkMail3
        End Get
        Set(ByVal value As String)
            If strLinkMail3 <> value Then
                strLinkMail3 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strReturnCompanyNo As String
    ''' <summary>
    ''' ReturnCompanyNo is a separate column from RetCompanyNo, and it sits between LinkMail3 and
    ''' LinkManNo4 in all lists.
    ''' </summary>
    Public Property ReturnCompanyNo() As String
        Get
            Return strReturnCompanyNo
        End Get
        Set(ByVal value As String)
            If strReturnCompanyNo <> value Then
                strReturnCompanyNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkManNo4 As String
    Public Property LinkManNo4() As String
        Get
            Return strLinkManNo4
        End Get
        Set(ByVal value As String)
            If strLinkManNo4 <> value Then
                strLinkManNo4 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkTel4 As String
    Public Property LinkTel4() As String
        Get
            Return strLinkTel4
        End Get
        Set(ByVal value As String)
            If strLinkTel4 <> value Then
                strLinkTel4 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkFax4 As String
    Public Property LinkFax4() As String
        Get
            Return strLinkFax4
        End Get
        Set(ByVal value As String)
            If strLinkFax4 <> value Then
                strLinkFax4 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strLinkMail4 As String
    Public Property LinkMail4() As String
        Get
            Return strLinkMail4
        End Get
        Set(ByVal value As String)
            If strLinkMail4 <> value Then
                strLinkMail4 = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strCarAgentNo As String
    Public Property CarAgentNo() As String
        Get
            Return strCarAgentNo
        End Get
        Set(ByVal value As String)
            If strCarAgentNo <> value Then
                strCarAgentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strTrkAgentNo As String
    Public Property TrkAgentNo() As String
        Get
            Return strTrkAgentNo
        End Get
        Set(ByVal value As String)
            If strTrkAgentNo <> value Then
                strTrkAgentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtSingleDate As Date
    ''' <summary>
    ''' SingleDate, ClearanceDate, ActDevDate and ActSendDate are four consecutive Date columns in
    ''' every list. ActDepDate is not part of this run; it comes after CarBillID.
    ''' </summary>
    Public Property SingleDate() As Date
        Get
            Return dtSingleDate
        End Get
        Set(ByVal value As Date)
            If dtSingleDate <> value Then
                dtSingleDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtClearanceDate As Date
    Public Property ClearanceDate() As Date
        Get
            Return dtClearanceDate
        End Get
        Set(ByVal value As Date)
            If dtClearanceDate <> value Then
                dtClearanceDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtActDevDate As Date
    Public Property ActDevDate() As Date
        Get
            Return dtActDevDate
        End Get
        Set(ByVal value As Date)
            If dtActDevDate <> value Then
                dtActDevDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtActSendDate As Date
    Public Property ActSendDate() As Date
        Get
            Return dtActSendDate
        End Get
        Set(ByVal value As Date)
            If dtActSendDate <> value Then
                dtActSendDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strDevPlace As String
    Public Property DevPlace() As String
        Get
            Return strDevPlace
        End Get
        Set(ByVal value As String)
            If strDevPlace <> value Then
                strDevPlace = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strZipCode As String
    Public Property ZipCode() As String
        Get
            Return strZipCode
        End Get
        Set(ByVal value As String)
            If strZipCode <> value Then
                strZipCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private strSendNote As String
    Public Property SendNote() As String
        Get
            Return strSendNote
        End Get
        Set(ByVal value As String)
            If strSendNote <> value Then
                strSendNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lTrkOpType As Integer
    ''' <summary>
    ''' Type code starting at 0, written unquoted just before CarBillID.
    ''' </summary>
    Public Property TrkOpType() As Integer
        Get
            Return lTrkOpType
        End Get
        Set(ByVal value As Integer)
            If lTrkOpType <> value Then
                lTrkOpType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lCarBillID As Integer
    ''' <summary>
    ''' CarBillID starts at -1 like the other reference keys and is written unquoted right after
    ''' TrkOpType.
    ''' </summary>
    Public Property CarBillID() As Integer
        Get
            Return lCarBillID
        End Get
        Set(ByVal value As Integer)
            If lCarBillID <> value Then
                lCarBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private dtActDepDate As Date
    ''' <summary>
    ''' ActDepDate is a Date column of its own. It sits between CarBillID and BadQty in every list.
    ''' </summary>
    Public Property ActDepDate() As Date
        Get
            Return dtActDepDate
        End Get
        Set(ByVal value As Date)
            If dtActDepDate <> value Then
                dtActDepDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lBadQty As Integer
    ''' <summary>
    ''' BadQty is an Integer, separate from the Decimal BadQtyCount; both are loaded and saved as
    ''' their own columns.
    ''' </summary>
    Public Property BadQty() As Integer
        Get
            Return lBadQty
        End Get
        Set(ByVal value As Integer)
            If lBadQty <> value Then
                lBadQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '属性定义
    Private lUnloadingType As Integer
    ''' <summary>
    ''' UnloadingType is the last column in every list: the final assignment in LoadDataFromDB and
    ''' ClearData, the final SET item in GetUpdateSQL, and the final column and value in
    ''' GetInsertSQL.
    ''' </summary>
    Public Property UnloadingType() As Integer
        Get
            Return lUnloadingType
        End Get
        Set(ByVal value As Integer)
            If lUnloadingType <> value Then
                lUnloadingType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads one row into this object, by lKey or by the object's current key. On success the key
    ''' is set and the status becomes Changed.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A missing or negative key falls back to the object's own key. A fresh or cleared object
        ' holds -1, so the call then returns False without touching any field. Key 0 passes this
        ' check and is looked up.
        If lKey < 0 Then
            ' Example: LoadFromDB() on an object holding key 42 rereads row 42 and throws away
            ' unsaved edits. LoadFromDB(7) loads row 7 whatever the current key is.
            lKey = lTruckBillID
        End If
        If lKey < 0 Then
            Return False
        Else
            ' LoadDataFromDB writes the fields one by one, and the key is stored only after the
            ' whole read has succeeded. A read that fails part-way does not replace the old key
            ' here, but ClearData below then clears the object anyway.
            If Me.LoadDataFromDB(lKey) Then
                lTruckBillID = lKey
                ' A record read from the database is marked Changed, not Unchanged. A SaveToDB
                ' straight after loading therefore still sends the full UPDATE. A CopyFromDB for
                ' the same key then takes its database path instead of the in-memory shortcut.
                lObjStatus = SysObjStatusConstants.sys_ObjStatusChanged
                LoadFromDB = True
            Else
                ' A missing or unreadable row wipes the object to a blank New record with key -1,
                ' and all its earlier values are lost.
                ClearData()
                LoadFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored record: same field values, status New.
    ''' Returns False for a negative key without touching the object. If the row cannot be read, the
    ''' object has already been cleared by LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lTruckBillID
        End If
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTruckBillID And lObjStatus = SysObjStatusConstants.sys_ObjStatusUnchanged Then
            lTruckBillID = -1
            lObjStatus = SysObjStatusConstants.sys_ObjStatusNew
            Return True
        Else
            ' In every other case the row is read again, so unsaved edits in memory are replaced
            ' by the stored values before the copy is made.
            If Me.LoadFromDB(lKey) Then
                ' These two lines must run after LoadFromDB, which has just set the key and the
                ' Changed status. Key -1 with status New makes the next SaveToDB insert a new row
                ' instead of updating the source row.
                lTruckBillID = -1
                lObjStatus = SysObjStatusConstants.sys_ObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status. It returns True also when nothing needed writing,
    ''' and on False the reason is in ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        strSQL = String.Empty
        ' An exception while building or running the SQL becomes a False return, with the
        ' exception text in ErrorMessage. The status is left as it was, so the same save can be
        ' retried.
        Try
            ' Only the status read here decides which statement, if any, is sent; the key is not
            ' consulted. A New object holding a positive key still inserts, and a Changed object
            ' with key -1 still sends an UPDATE.
            Select Case lObjStatus
                Case SysObjStatusConstants.sys_ObjStatusNew
                    ' The INSERT is built from the current fields, so saving a blank object writes
                    ' exactly the values ClearData set.
                    strSQL = Me.GetInsertSQL()
                    ' The INSERT leaves TruckBillID out. The new key comes back from
                    ' DB_GetInsertID and replaces whatever lTruckBillID held.
                    lTruckBillID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a key above zero counts as success. On failure lTruckBillID keeps
                    ' whatever DB_GetInsertID returned and the status stays New, so calling
                    ' SaveToDB again sends another INSERT.
                    If lTruckBillID > 0 Then
                        ' The status becomes Unchanged only here and after a successful UPDATE.
                        ' These are the two points where memory and the row are known to match.
                        lObjStatus = SysObjStatusConstants.sys_ObjStatusUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.sys_ObjStatusChanged
                    ' The statement writes every column, not only the ones whose setters ran.
                    strSQL = Me.GetUpdateSQL()
                    ' No row count is checked. The Boolean from DB_ExecUpdateSQL is the whole
                    ' test, so what the service returns for an UPDATE that matches no row decides
                    ' the result.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful write the object is Unchanged. Further SaveToDB calls
                        ' write nothing until a setter changes a value.
                        lObjStatus = SysObjStatusConstants.sys_ObjStatusUnchanged
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                ' Nothing is written when nothing changed, and the call still reports success.
                Case SysObjStatusConstants.sys_ObjStatusUnchanged
                    SaveToDB = True
                ' This covers Deleted, which ChangeObjStatus never leaves, and any other status
                ' value. Such an object is refused until its status is set again, through
                ' ObjStatus, ClearData or a successful load.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            ' strErrorMsg is only written on failure and never cleared. ErrorMessage is therefore
            ' meaningful only right after a call returned False.
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function
    ''' <summary>
    ''' Deletes the row for lKey, or for the object's own key when none is given, after checking
    ''' that the row exists. On success the object is cleared to a blank New record, even when lKey
    ''' named a different row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        ' A second object does the existence check, so this object's own fields and status stay as
        ' they are if the row is missing. Its constructor leaves it blank with key -1 before
        ' SetService and LoadFromDB run on it.
        Dim objChk As New SvcTruckBill

        strSQL = String.Empty
        ' The checking object reaches the database through the same service as this one.
        objChk.SetService(G_objService)
        If lKey < 0 Then
            lKey = lTruckBillID
        End If
        ' A blank or cleared object holds -1, so Delete without a key on such an object fails
        ' here.
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
        ElseIf Not objChk.LoadFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
        Else
            ' lKey is an Integer, so only digits and an optional minus sign reach the statement.
            strSQL = "Delete From SvcTruckBill Where TruckBillID= " & lKey
            Try
                ' This object is cleared only when the statement succeeds. On failure or exception
                ' it keeps its fields, key and status, so the caller can try again.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' After a delete the object becomes a blank New record with key -1. A later
                    ' SaveToDB then inserts instead of updating a row that no longer exists.
                    lObjStatus = SysObjStatusConstants.sys_ObjStatusNew
                    ' ClearData sets New too, so the status ends the same whichever of the two
                    ' lines runs last.
                    ClearData()
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    Delete = False
                End If
            Catch ex As Exception
                strErrorMsg = ex.Message
                Delete = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Fills the fields straight from the first row for lKey, bypassing the setters so that loading
    ''' marks nothing as changed. It sets neither lTruckBillID nor the status; the callers do that.
    ''' A Nothing table or an empty result gives False with the fields untouched.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim tblTmp As DataTable

        Try
            ' lKey is an Integer, so the text added to the statement is only digits and an
            ' optional minus sign.
            tblTmp = G_objService.DB_ExecSelectSQLTable("Select * From SvcTruckBill Where TruckBillID= " & lKey, False)
            ' A Nothing table and an empty one are handled alike: the fields keep their previous
            ' values and the caller decides what follows.
            If tblTmp Is Nothing Then
                LoadDataFromDB = False
            ElseIf tblTmp.Rows.Count = 0 Then
                LoadDataFromDB = False
            Else
                ' Fields are assigned one at a time. If a read throws part-way, the fields above
                ' keep the new row's values and the rest keep the old ones, and the function
                ' returns False.
                lOrderBillID = G_objService.SB_MyVal(tblTmp.Rows(0)("OrderBillID"))
                lHBillID = G_objService.SB_MyVal(tblTmp.Rows(0)("HBillID"))
                ' The helper used depends only on the field's type: DB_MyDate for Date fields,
                ' SB_MyTrim for String fields and SB_MyVal for both Integer and Decimal fields.
                strTruckBillCode = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckBillCode"))
                strTruckCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCompanyNo"))
                strMakingPersonNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("MakingPersonNo"))
                dtMakingDate = G_objService.DB_MyDate(tblTmp.Rows(0)("MakingDate"))
                strDepartmentNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("DepartmentNo"))
                strClassNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("ClassNo"))
                strArrangePersonNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("ArrangePersonNo"))
                dtArrangeDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ArrangeDate"))
                lStatusTruckFlag = G_objService.SB_MyVal(tblTmp.Rows(0)("StatusTruckFlag"))
                strOverPersonNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("OverPersonNo"))
                dtOverDate = G_objService.DB_MyDate(tblTmp.Rows(0)("OverDate"))
                strGetCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("GetCompanyNo"))
                strGettingAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("GettingAddress"))
                strGetContactor = G_objService.SB_MyTrim(tblTmp.Rows(0)("GetContactor"))
                strGetTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("GetTel"))
                strGetFax = G_objService.SB_MyTrim(tblTmp.Rows(0)("GetFax"))
                strLoadCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadCompanyNo"))
                strLoadingAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadingAddress"))
                strLoadContactor = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadContactor"))
                strLoadTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadTel"))
                strLoadFax = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadFax"))
                strSendCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendCompanyNo"))
                strSendingAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendingAddress"))
                strSendContactor = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendContactor"))
                strSendTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendTel"))
                strSendFax = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendFax"))
                strRetCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("RetCompanyNo"))
                strReturnAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("ReturnAddress"))
                strRetContactor = G_objService.SB_MyTrim(tblTmp.Rows(0)("RetContactor"))
                strRetTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("RetTel"))
                strRetFax = G_objService.SB_MyTrim(tblTmp.Rows(0)("RetFax"))
                strTruckNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckNote"))
                dtProcessFrmDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ProcessFrmDate"))
                dtProcessToDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ProcessToDate"))
                strProcessNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("ProcessNote"))
                strTruckFeeNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckFeeNote"))
                strTkContainerChar = G_objService.SB_MyTrim(tblTmp.Rows(0)("TkContainerChar"))
                strTkContainerCode = G_objService.SB_MyTrim(tblTmp.Rows(0)("TkContainerCode"))
                strTkSealCode = G_objService.SB_MyTrim(tblTmp.Rows(0)("TkSealCode"))
                dtGetBegDate = G_objService.DB_MyDate(tblTmp.Rows(0)("GetBegDate"))
                dtLoadBegDate = G_objService.DB_MyDate(tblTmp.Rows(0)("LoadBegDate"))
                dtSendBegDate = G_objService.DB_MyDate(tblTmp.Rows(0)("SendBegDate"))
                dtRetBegDate = G_objService.DB_MyDate(tblTmp.Rows(0)("RetBegDate"))
                strTruckCode = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCode"))
                lTruckCarType = G_objService.SB_MyVal(tblTmp.Rows(0)("TruckCarType"))
                ' The Decimal fields are read through the same SB_MyVal as the Integer fields, and
                ' this assignment converts the result to Decimal.
                cDistantCount = G_objService.SB_MyVal(tblTmp.Rows(0)("DistantCount"))
                cOilCount = G_objService.SB_MyVal(tblTmp.Rows(0)("OilCount"))
                cTrkQtyCount = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkQtyCount"))
                cCarQtyCount = G_objService.SB_MyVal(tblTmp.Rows(0)("CarQtyCount"))
                cBadQtyCount = G_objService.SB_MyVal(tblTmp.Rows(0)("BadQtyCount"))
                cTrkWeightCount = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkWeightCount"))
                cTrkVolumnCount = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkVolumnCount"))
                cFeeWeightCount = G_objService.SB_MyVal(tblTmp.Rows(0)("FeeWeightCount"))
                strTruckDriverName = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckDriverName"))
                strLoadingProvinceNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadingProvinceNo"))
                strLoadingCityNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadingCityNo"))
                strLoadingAreaNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadingAreaNo"))
                strLoadingDestination = G_objService.SB_MyTrim(tblTmp.Rows(0)("LoadingDestination"))
                strDeliveryProvinceNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("DeliveryProvinceNo"))
                strDeliveryCityNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("DeliveryCityNo"))
                strDeliveryAreaNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("DeliveryAreaNo"))
                strDeliveryDestination = G_objService.SB_MyTrim(tblTmp.Rows(0)("DeliveryDestination"))
                ' Out1ID to Out5ID come back as stored. A row saved from a blank object holds -1
                ' in each, and that -1 is loaded unchanged.
                lOut1ID = G_objService.SB_MyVal(tblTmp.Rows(0)("Out1ID"))
                lOut2ID = G_objService.SB_MyVal(tblTmp.Rows(0)("Out2ID"))
                lOut3ID = G_objService.SB_MyVal(tblTmp.Rows(0)("Out3ID"))
                lOut4ID = G_objService.SB_MyVal(tblTmp.Rows(0)("Out4ID"))
                lOut5ID = G_objService.SB_MyVal(tblTmp.Rows(0)("Out5ID"))
                lTruckBillType = G_objService.SB_MyVal(tblTmp.Rows(0)("TruckBillType"))
                strTruckLoadNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckLoadNo"))
                strTruckDestNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckDestNo"))
                lTransferResult = G_objService.SB_MyVal(tblTmp.Rows(0)("TransferResult"))
                strTrkResultPerSon = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkResultPerSon"))
                dtTrkResultDate = G_objService.DB_MyDate(tblTmp.Rows(0)("TrkResultDate"))
                strTrkResultNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkResultNote"))
                strTruckCompanyContactNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCompanyContactNo"))
                strTruckCompanyTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCompanyTel"))
                strTruckCompanyFax = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCompanyFax"))
                strTruckCompanyEmail = G_objService.SB_MyTrim(tblTmp.Rows(0)("TruckCompanyEmail"))
                lTransportType = G_objService.SB_MyVal(tblTmp.Rows(0)("TransportType"))
                lTrkAirSeaType = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkAirSeaType"))
                lTrkRoadType = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkRoadType"))
                lTruckWholeType = G_objService.SB_MyVal(tblTmp.Rows(0)("TruckWholeType"))
                lPrcGetID = G_objService.SB_MyVal(tblTmp.Rows(0)("PrcGetID"))
                lPrcSendID = G_objService.SB_MyVal(tblTmp.Rows(0)("PrcSendID"))
                strLatestPersonNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("LatestPersonNo"))
                dtLatestDate = G_objService.DB_MyDate(tblTmp.Rows(0)("LatestDate"))
                strTrkCustomerNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkCustomerNo"))
                strCusWearHouseNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("CusWearHouseNo"))
                strCargoAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("CargoAddress"))
                strCusWHAddress = G_objService.SB_MyTrim(tblTmp.Rows(0)("CusWHAddress"))
                strDisPersonNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("DisPersonNo"))
                dtDisDate = G_objService.DB_MyDate(tblTmp.Rows(0)("DisDate"))
                lOverFlag = G_objService.SB_MyVal(tblTmp.Rows(0)("OverFlag"))
                strTrkLinkMan = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkLinkMan"))
                strTrkTel = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkTel"))
                strTrkOPNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkOPNo"))
                strTrkSendName = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkSendName"))
                strWMSNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("WMSNote"))
                strTrkResultDoc = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkResultDoc"))
                strLinkManNo1 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkManNo1"))
                strLinkTel1 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkTel1"))
                strLinkFax1 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkFax1"))
                strLinkMail1 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkMail1"))
                strLinkManNo2 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkManNo2"))
                strLinkTel2 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkTel2"))
                strLinkFax2 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkFax2"))
                strLinkMail2 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkMail2"))
                strLinkManNo3 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkManNo3"))
                strLinkTel3 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkTel3"))
                strLinkFax3 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkFax3"))
                strLinkMail3 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkMail3"))
                strReturnCompanyNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("ReturnCompanyNo"))
                strLinkManNo4 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkManNo4"))
                strLinkTel4 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkTel4"))
                strLinkFax4 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkFax4"))
                strLinkMail4 = G_objService.SB_MyTrim(tblTmp.Rows(0)("LinkMail4"))
                strCarAgentNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("CarAgentNo"))
                strTrkAgentNo = G_objService.SB_MyTrim(tblTmp.Rows(0)("TrkAgentNo"))
                dtSingleDate = G_objService.DB_MyDate(tblTmp.Rows(0)("SingleDate"))
                dtClearanceDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ClearanceDate"))
                dtActDevDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ActDevDate"))
                dtActSendDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ActSendDate"))
                strDevPlace = G_objService.SB_MyTrim(tblTmp.Rows(0)("DevPlace"))
                strZipCode = G_objService.SB_MyTrim(tblTmp.Rows(0)("ZipCode"))
                strSendNote = G_objService.SB_MyTrim(tblTmp.Rows(0)("SendNote"))
                lTrkOpType = G_objService.SB_MyVal(tblTmp.Rows(0)("TrkOpType"))
                lCarBillID = G_objService.SB_MyVal(tblTmp.Rows(0)("CarBillID"))
                dtActDepDate = G_objService.DB_MyDate(tblTmp.Rows(0)("ActDepDate"))
                lBadQty = G_objService.SB_MyVal(tblTmp.Rows(0)("BadQty"))
                lUnloadingType = G_objService.SB_MyVal(tblTmp.Rows(0)("UnloadingType"))
                ' True is set only after the last read. A column name that is missing from the
                ' result makes its read throw, which lands in the Catch and gives False.
                LoadDataFromDB = True
            End If
        Catch ex As Exception
            ' The exception is logged, not rethrown, and ErrorMessage is not set. Callers only see
            ' False, and Delete reports its own message.
            G_objService.Sys_WriteDebug("SvcTruckBill.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try
    End Function
    ''' <summary>
    ''' Builds an UPDATE that writes every column from the in-memory fields, so any field not loaded
    ''' or set goes out with its current value. A new column has to be added here and in
    ''' LoadDataFromDB, GetInsertSQL and ClearData alike.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        ' The SET list holds 132 assignments, one per data field, in the same order as
        ' LoadDataFromDB, GetInsertSQL and ClearData. TruckBillID is never assigned; it appears
        ' only in the WHERE.
        strSQL = "Update SvcTruckBill Set "
        ' Integer and Decimal fields are concatenated unquoted.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        ' Every string passes through SB_FormatSQLString before being placed between single
        ' quotes. New string columns need the same treatment.
        strSQL = strSQL & "TruckBillCode ='" & G_objService.SB_FormatSQLString(strTruckBillCode) & "',"
        strSQL = strSQL & "TruckCompanyNo ='" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are written as quoted text in this fixed pattern. ClearData's "no date" value is
        ' stored as a real date, not as NULL: 1900-01-01 becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "ArrangePersonNo ='" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
        strSQL = strSQL & "ArrangeDate ='" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Integer flags and type codes are joined in unquoted, like the keys. A value of -1 goes
        ' out as the text -1.
        strSQL = strSQL & "StatusTruckFlag =" & lStatusTruckFlag & ","
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GetCompanyNo ='" & G_objService.SB_FormatSQLString(strGetCompanyNo) & "',"
        strSQL = strSQL & "GettingAddress ='" & G_objService.SB_FormatSQLString(strGettingAddress) & "',"
        strSQL = strSQL & "GetContactor ='" & G_objService.SB_FormatSQLString(strGetContactor) & "',"
        strSQL = strSQL & "GetTel ='" & G_objService.SB_FormatSQLString(strGetTel) & "',"
        strSQL = strSQL & "GetFax ='" & G_objService.SB_FormatSQLString(strGetFax) & "',"
        strSQL = strSQL & "LoadCompanyNo ='" & G_objService.SB_FormatSQLString(strLoadCompanyNo) & "',"
        strSQL = strSQL & "LoadingAddress ='" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "LoadContactor ='" & G_objService.SB_FormatSQLString(strLoadContactor) & "',"
        strSQL = strSQL & "LoadTel ='" & G_objService.SB_FormatSQLString(strLoadTel) & "',"
        strSQL = strSQL & "LoadFax ='" & G_objService.SB_FormatSQLString(strLoadFax) & "',"
        strSQL = strSQL & "SendCompanyNo ='" & G_objService.SB_FormatSQLString(strSendCompanyNo) & "',"
        strSQL = strSQL & "SendingAddress ='" & G_objService.SB_FormatSQLString(strSendingAddress) & "',"
        strSQL = strSQL & "SendContactor ='" & G_objService.SB_FormatSQLString(strSendContactor) & "',"
        strSQL = strSQL & "SendTel ='" & G_objService.SB_FormatSQLString(strSendTel) & "',"
        strSQL = strSQL & "SendFax ='" & G_objService.SB_FormatSQLString(strSendFax) & "',"
        strSQL = strSQL & "RetCompanyNo ='" & G_objService.SB_FormatSQLString(strRetCompanyNo) & "',"
        strSQL = strSQL & "ReturnAddress ='" & G_objService.SB_FormatSQLString(strReturnAddress) & "',"
        strSQL = strSQL & "RetContactor ='" & G_objService.SB_FormatSQLString(strRetContactor) & "',"
        strSQL = strSQL & "RetTel ='" & G_objService.SB_FormatSQLString(strRetTel) & "',"
        strSQL = strSQL & "RetFax ='" & G_objService.SB_FormatSQLString(strRetFax) & "',"
        strSQL = strSQL & "TruckNote ='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "ProcessFrmDate ='" & Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProcessToDate ='" & Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProcessNote ='" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "TruckFeeNote ='" & G_objService.SB_FormatSQLString(strTruckFeeNote) & "',"
        strSQL = strSQL & "TkContainerChar ='" & G_objService.SB_FormatSQLString(strTkContainerChar) & "',"
        strSQL = strSQL & "TkContainerCode ='" & G_objService.SB_FormatSQLString(strTkContainerCode) & "',"
        strSQL = strSQL & "TkSealCode ='" & G_objService.SB_FormatSQLString(strTkSealCode) & "',"
        strSQL = strSQL & "GetBegDate ='" & Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LoadBegDate ='" & Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendBegDate ='" & Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "RetBegDate ='" & Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TruckCode ='" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        strSQL = strSQL & "TruckCarType =" & lTruckCarType & ","
        ' VB's & operator turns each Decimal into text the same way as the Integers above, with no
        ' quotes around it.
        strSQL = strSQL & "DistantCount =" & cDistantCount & ","
        strSQL = strSQL & "OilCount =" & cOilCount & ","
        strSQL = strSQL & "TrkQtyCount =" & cTrkQtyCount & ","
        strSQL = strSQL & "CarQtyCount =" & cCarQtyCount & ","
        strSQL = strSQL & "BadQtyCount =" & cBadQtyCount & ","
        strSQL = strSQL & "TrkWeightCount =" & cTrkWeightCount & ","
        strSQL = strSQL & "TrkVolumnCount =" & cTrkVolumnCount & ","
        strSQL = strSQL & "FeeWeightCount =" & cFeeWeightCount & ","
        strSQL = strSQL & "TruckDriverName ='" & G_objService.SB_FormatSQLString(strTruckDriverName) & "',"
        strSQL = strSQL & "LoadingProvinceNo ='" & G_objService.SB_FormatSQLString(strLoadingProvinceNo) & "',"
        strSQL = strSQL & "LoadingCityNo ='" & G_objService.SB_FormatSQLString(strLoadingCityNo) & "',"
        strSQL = strSQL & "LoadingAreaNo ='" & G_objService.SB_FormatSQLString(strLoadingAreaNo) & "',"
        strSQL = strSQL & "LoadingDestination ='" & G_objService.SB_FormatSQLString(strLoadingDestination) & "',"
        strSQL = strSQL & "DeliveryProvinceNo ='" & G_objService.SB_FormatSQLString(strDeliveryProvinceNo) & "',"
        strSQL = strSQL & "DeliveryCityNo ='" & G_objService.SB_FormatSQLString(strDeliveryCityNo) & "',"
        strSQL = strSQL & "DeliveryAreaNo ='" & G_objService.SB_FormatSQLString(strDeliveryAreaNo) & "',"
        strSQL = strSQL & "DeliveryDestination ='" & G_objService.SB_FormatSQLString(strDeliveryDestination) & "',"
        ' Out IDs still at their blank value go out as -1 and overwrite whatever the row held.
        strSQL = strSQL & "Out1ID =" & lOut1ID & ","
        strSQL = strSQL & "Out2ID =" & lOut2ID & ","
        strSQL = strSQL & "Out3ID =" & lOut3ID & ","
        strSQL = strSQL & "Out4ID =" & lOut4ID & ","
        strSQL = strSQL & "Out5ID =" & lOut5ID & ","
        strSQL = strSQL & "TruckBillType =" & lTruckBillType & ","
        strSQL = strSQL & "TruckLoadNo ='" & G_objService.SB_FormatSQLString(strTruckLoadNo) & "',"
        strSQL = strSQL & "TruckDestNo ='" & G_objService.SB_FormatSQLString(strTruckDestNo) & "',"
        strSQL = strSQL & "TransferResult =" & lTransferResult & ","
        strSQL = strSQL & "TrkResultPerSon ='" & G_objService.SB_FormatSQLString(strTrkResultPerSon) & "',"
        strSQL = strSQL & "TrkResultDate ='" & Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrkResultNote ='" & G_objService.SB_FormatSQLString(strTrkResultNote) & "',"
        strSQL = strSQL & "TruckCompanyContactNo ='" & G_objService.SB_FormatSQLString(strTruckCompanyContactNo) & "',"
        strSQL = strSQL & "TruckCompanyTel ='" & G_objService.SB_FormatSQLString(strTruckCompanyTel) & "',"
        strSQL = strSQL & "TruckCompanyFax ='" & G_objService.SB_FormatSQLString(strTruckCompanyFax) & "',"
        strSQL = strSQL & "TruckCompanyEmail ='" & G_objService.SB_FormatSQLString(strTruckCompanyEmail) & "',"
        strSQL = strSQL & "TransportType =" & lTransportType & ","
        strSQL = strSQL & "TrkAirSeaType =" & lTrkAirSeaType & ","
        strSQL = strSQL & "TrkRoadType =" & lTrkRoadType & ","
        strSQL = strSQL & "TruckWholeType =" & lTruckWholeType & ","
        strSQL = strSQL & "PrcGetID =" & lPrcGetID & ","
        strSQL = strSQL & "PrcSendID =" & lPrcSendID & ","
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrkCustomerNo ='" & G_objService.SB_FormatSQLString(strTrkCustomerNo) & "',"
        strSQL = strSQL & "CusWearHouseNo ='" & G_objService.SB_FormatSQLString(strCusWearHouseNo) & "',"
        strSQL = strSQL & "CargoAddress ='" & G_objService.SB_FormatSQLString(strCargoAddress) & "',"
        strSQL = strSQL & "CusWHAddress ='" & G_objService.SB_FormatSQLString(strCusWHAddress) & "',"
        strSQL = strSQL & "DisPersonNo ='" & G_objService.SB_FormatSQLString(strDisPersonNo) & "',"
        strSQL = strSQL & "DisDate ='" & Format(dtDisDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "TrkLinkMan ='" & G_objService.SB_FormatSQLString(strTrkLinkMan) & "',"
        strSQL = strSQL & "TrkTel ='" & G_objService.SB_FormatSQLString(strTrkTel) & "',"
        strSQL = strSQL & "TrkOPNo ='" & G_objService.SB_FormatSQLString(strTrkOPNo) & "',"
        strSQL = strSQL & "TrkSendName ='" & G_objService.SB_FormatSQLString(strTrkSendName) & "',"
        strSQL = strSQL & "WMSNote ='" & G_objService.SB_FormatSQLString(strWMSNote) & "',"
        strSQL = strSQL & "TrkResultDoc ='" & G_objService.SB_FormatSQLString(strTrkResultDoc) & "',"
        strSQL = strSQL & "LinkManNo1 ='" & G_objService.SB_FormatSQLString(strLinkManNo1) & "',"
        strSQL = strSQL & "LinkTel1 ='" & G_objService.SB_FormatSQLString(strLinkTel1) & "',"
        strSQL = strSQL & "LinkFax1 ='" & G_objService.SB_FormatSQLString(strLinkFax1) & "',"
        strSQL = strSQL & "LinkMail1 ='" & G_objService.SB_FormatSQLString(strLinkMail1) & "',"
        strSQL = strSQL & "LinkManNo2 ='" & G_objService.SB_FormatSQLString(strLinkManNo2) & "',"
        strSQL = strSQL & "LinkTel2 ='" & G_objService.SB_FormatSQLString(strLinkTel2) & "',"
        strSQL = strSQL & "LinkFax2 ='" & G_objService.SB_FormatSQLString(strLinkFax2) & "',"
        strSQL = strSQL & "LinkMail2 ='" & G_objService.SB_FormatSQLString(strLinkMail2) & "',"
        strSQL = strSQL & "LinkManNo3 ='" & G_objService.SB_FormatSQLString(strLinkManNo3) & "',"
        strSQL = strSQL & "LinkTel3 ='" & G_objService.SB_FormatSQLString(strLinkTel3) & "',"
        strSQL = strSQL & "LinkFax3 ='" & G_objService.SB_FormatSQLString(strLinkFax3) & "',"
        strSQL = strSQL & "LinkMail3 ='" & G_objService.SB_FormatSQLString(strLinkMail3) & "',"
        strSQL = strSQL & "ReturnCompanyNo ='" & G_objService.SB_FormatSQLString(strReturnCompanyNo) & "',"
        strSQL = strSQL & "LinkManNo4 ='" & G_objService.SB_FormatSQLString(strLinkManNo4) & "',"
        strSQL = strSQL & "LinkTel4 ='" & G_objService.SB_FormatSQLString(strLinkTel4) & "',"
        strSQL = strSQL & "LinkFax4 ='" & G_objService.SB_FormatSQLString(strLinkFax4) & "',"
        strSQL = strSQL & "LinkMail4 ='" & G_objService.SB_FormatSQLString(strLinkMail4) & "',"
        strSQL = strSQL & "CarAgentNo ='" & G_objService.SB_FormatSQLString(strCarAgentNo) & "',"
        strSQL = strSQL & "TrkAgentNo ='" & G_objService.SB_FormatSQLString(strTrkAgentNo) & "',"
        strSQL = strSQL & "SingleDate ='" & Format(dtSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ClearanceDate ='" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ActDevDate ='" & Format(dtActDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ActSendDate ='" & Format(dtActSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DevPlace ='" & G_objService.SB_FormatSQLString(strDevPlace) & "',"
        strSQL = strSQL & "ZipCode ='" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSQL = strSQL & "SendNote ='" & G_objService.SB_FormatSQLString(strSendNote) & "',"
        strSQL = strSQL & "TrkOpType =" & lTrkOpType & ","
        strSQL = strSQL & "CarBillID =" & lCarBillID & ","
        strSQL = strSQL & "ActDepDate ='" & Format(dtActDepDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BadQty =" & lBadQty & ","
        ' This is the last SET item and has no trailing comma. A column added after it must add
        ' the comma here.
        strSQL = strSQL & "UnloadingType =" & lUnloadingType & ""
        ' The row is chosen by lTruckBillID alone. With the cleared value -1, the WHERE names key
        ' -1.
        strSQL = strSQL & " Where TruckBillID =" & lTruckBillID

        ' The function only builds text. SaveToDB is what sends it, and calling this on its own
        ' changes no state.
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the value list are two separate sequences that must match one for one in
    ''' order and count. A column added to one list and not the other shifts every later value into
    ''' the wrong column.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' TruckBillID is not listed; SaveToDB takes the new key from DB_GetInsertID.
        strSQL = "Insert Into SvcTruckBill ("
        ' Columns are listed in the same order as GetUpdateSQL's SET list, so the two builders can
        ' be compared entry by entry. The 132 columns here match the 132 values below.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "TruckBillCode,"
        strSQL = strSQL & "TruckCompanyNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "ArrangePersonNo,"
        strSQL = strSQL & "ArrangeDate,"
        strSQL = strSQL & "StatusTruckFlag,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "GetCompanyNo,"
        strSQL = strSQL & "GettingAddress,"
        strSQL = strSQL & "GetContactor,"
        strSQL = strSQL & "GetTel,"
        strSQL = strSQL & "GetFax,"
        strSQL = strSQL & "LoadCompanyNo,"
        strSQL = strSQL & "LoadingAddress,"
        strSQL = strSQL & "LoadContactor,"
        strSQL = strSQL & "LoadTel,"
        strSQL = strSQL & "LoadFax,"
        strSQL = strSQL & "SendCompanyNo,"
        strSQL = strSQL & "SendingAddress,"
        strSQL = strSQL & "SendContactor,"
        strSQL = strSQL & "SendTel,"
        strSQL = strSQL & "SendFax,"
        strSQL = strSQL & "RetCompanyNo,"
        strSQL = strSQL & "ReturnAddress,"
        strSQL = strSQL & "RetContactor,"
        strSQL = strSQL & "RetTel,"
        strSQL = strSQL & "RetFax,"
        strSQL = strSQL & "TruckNote,"
        strSQL = strSQL & "ProcessFrmDate,"
        strSQL = strSQL & "ProcessToDate,"
        strSQL = strSQL & "ProcessNote,"
        strSQL = strSQL & "TruckFeeNote,"
        strSQL = strSQL & "TkContainerChar,"
        strSQL = strSQL & "TkContainerCode,"
        strSQL = strSQL & "TkSealCode,"
        strSQL = strSQL & "GetBegDate,"
        strSQL = strSQL & "LoadBegDate,"
        strSQL = strSQL & "SendBegDate,"
        strSQL = strSQL & "RetBegDate,"
        strSQL = strSQL & "TruckCode,"
        strSQL = strSQL & "TruckCarType,"
        strSQL = strSQL & "DistantCount,"
        strSQL = strSQL & "OilCount,"
        strSQL = strSQL & "TrkQtyCount,"
        strSQL = strSQL & "CarQtyCount,"
        strSQL = strSQL & "BadQtyCount,"
        strSQL = strSQL & "TrkWeightCount,"
        strSQL = strSQL & "TrkVolumnCount,"
        strSQL = strSQL & "FeeWeightCount,"
        strSQL = strSQL & "TruckDriverName,"
        strSQL = strSQL & "LoadingProvinceNo,"
        strSQL = strSQL & "LoadingCityNo,"
        strSQL = strSQL & "LoadingAreaNo,"
        strSQL = strSQL & "LoadingDestination,"
        strSQL = strSQL & "DeliveryProvinceNo,"
        strSQL = strSQL & "DeliveryCityNo,"
        strSQL = strSQL & "DeliveryAreaNo,"
        strSQL = strSQL & "DeliveryDestination,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "Out4ID,"
        strSQL = strSQL & "Out5ID,"
        strSQL = strSQL & "TruckBillType,"
        strSQL = strSQL & "TruckLoadNo,"
        strSQL = strSQL & "TruckDestNo,"
        strSQL = strSQL & "TransferResult,"
        strSQL = strSQL & "TrkResultPerSon,"
        strSQL = strSQL & "TrkResultDate,"
        strSQL = strSQL & "TrkResultNote,"
        strSQL = strSQL & "TruckCompanyContactNo,"
        strSQL = strSQL & "TruckCompanyTel,"
        strSQL = strSQL & "TruckCompanyFax,"
        strSQL = strSQL & "TruckCompanyEmail,"
        strSQL = strSQL & "TransportType,"
        strSQL = strSQL & "TrkAirSeaType,"
        strSQL = strSQL & "TrkRoadType,"
        strSQL = strSQL & "TruckWholeType,"
        strSQL = strSQL & "PrcGetID,"
        strSQL = strSQL & "PrcSendID,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "TrkCustomerNo,"
        strSQL = strSQL & "CusWearHouseNo,"
        strSQL = strSQL & "CargoAddress,"
        strSQL = strSQL & "CusWHAddress,"
        strSQL = strSQL & "DisPersonNo,"
        strSQL = strSQL & "DisDate,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "TrkLinkMan,"
        strSQL = strSQL & "TrkTel,"
        strSQL = strSQL & "TrkOPNo,"
        strSQL = strSQL & "TrkSendName,"
        strSQL = strSQL & "WMSNote,"
        strSQL = strSQL & "TrkResultDoc,"
        strSQL = strSQL & "LinkManNo1,"
        strSQL = strSQL & "LinkTel1,"
        strSQL = strSQL & "LinkFax1,"
        strSQL = strSQL & "LinkMail1,"
        strSQL = strSQL & "LinkManNo2,"
        strSQL = strSQL & "LinkTel2,"
        strSQL = strSQL & "LinkFax2,"
        strSQL = strSQL & "LinkMail2,"
        strSQL = strSQL & "LinkManNo3,"
        strSQL = strSQL & "LinkTel3,"
        strSQL = strSQL & "LinkFax3,"
        strSQL = strSQL & "LinkMail3,"
        strSQL = strSQL & "ReturnCompanyNo,"
        strSQL = strSQL & "LinkManNo4,"
        strSQL = strSQL & "LinkTel4,"
        strSQL = strSQL & "LinkFax4,"
        strSQL = strSQL & "LinkMail4,"
        strSQL = strSQL & "CarAgentNo,"
        strSQL = strSQL & "TrkAgentNo,"
        strSQL = strSQL & "SingleDate,"
        strSQL = strSQL & "ClearanceDate,"
        strSQL = strSQL & "ActDevDate,"
        strSQL = strSQL & "ActSendDate,"
        strSQL = strSQL & "DevPlace,"
        strSQL = strSQL & "ZipCode,"
        strSQL = strSQL & "SendNote,"
        strSQL = strSQL & "TrkOpType,"
        strSQL = strSQL & "CarBillID,"
        strSQL = strSQL & "ActDepDate,"
        strSQL = strSQL & "BadQty,"
        ' This is the last column and has no comma. A column added after it must add one here and
        ' a matching value after the last value below.
        strSQL = strSQL & "UnloadingType"
        ' This line closes the column list and opens the value list. From here on nothing names a
        ' column, so only position links each value to its column.
        strSQL = strSQL & ") Values("
        ' Values follow the column order above: two Integers first, then the quoted strings and
        ' dates.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrangePersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtArrangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' StatusTruckFlag is the eleventh value. The two leading Integers come first, then eight
        ' quoted strings and dates, then this first unquoted number after them.
        strSQL = strSQL & lStatusTruckFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGettingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGetFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendingAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReturnAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRetFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strSQL = strSQL & "'" & Format(dtProcessFrmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtProcessToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProcessNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckFeeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkContainerChar) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTkSealCode) & "',"
        strSQL = strSQL & "'" & Format(dtGetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLoadBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtRetBegDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCode) & "',"
        ' TruckCarType is value 47, and the eight Decimals fill positions 48 to 55. Counting
        ' positions like this is how alignment is checked after an edit.
        strSQL = strSQL & lTruckCarType & ","
        strSQL = strSQL & cDistantCount & ","
        strSQL = strSQL & cOilCount & ","
        strSQL = strSQL & cTrkQtyCount & ","
        strSQL = strSQL & cCarQtyCount & ","
        strSQL = strSQL & cBadQtyCount & ","
        strSQL = strSQL & cTrkWeightCount & ","
        strSQL = strSQL & cTrkVolumnCount & ","
        strSQL = strSQL & cFeeWeightCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryDestination) & "',"
        ' Out1ID to Out5ID fill positions 65 to 69, matching their place in the column list.
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & ","
        strSQL = strSQL & lOut4ID & ","
        strSQL = strSQL & lOut5ID & ","
        strSQL = strSQL & lTruckBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckLoadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckDestNo) & "',"
        strSQL = strSQL & lTransferResult & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkResultPerSon) & "',"
        strSQL = strSQL & "'" & Format(dtTrkResultDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkResultNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyContactNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyEmail) & "',"
        strSQL = strSQL & lTransportType & ","
        strSQL = strSQL & lTrkAirSeaType & ","
        strSQL = strSQL & lTrkRoadType & ","
        strSQL = strSQL & lTruckWholeType & ","
        strSQL = strSQL & lPrcGetID & ","
        strSQL = strSQL & lPrcSendID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusWearHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusWHAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtDisDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkLinkMan) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkOPNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkSendName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkResultDoc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkManNo1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkTel1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkFax1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMail1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkManNo2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkTel2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkFax2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMail2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkManNo3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkTel3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkFax3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMail3) & "',"
        ' ReturnCompanyNo is value 114, between LinkMail3 and LinkManNo4, just as in the column
        ' list.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReturnCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkManNo4) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkTel4) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkFax4) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMail4) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkAgentNo) & "',"
        strSQL = strSQL & "'" & Format(dtSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtClearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtActDevDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtActSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDevPlace) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendNote) & "',"
        strSQL = strSQL & lTrkOpType & ","
        strSQL = strSQL & lCarBillID & ","
        strSQL = strSQL & "'" & Format(dtActDepDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' BadQty is value 131, and UnloadingType below is 132, which equals the column count.
        strSQL = strSQL & lBadQty & ","
        ' This is the last value and has no trailing comma; the empty strings around it add
        ' nothing.
        strSQL = strSQL & "" & lUnloadingType & ""
        strSQL = strSQL & ")"

        ' Like GetUpdateSQL it only returns text; SaveToDB passes it to DB_GetInsertID.
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its blank value and marks the object New. Fields are written directly,
    ''' so no setter or ChangeObjStatus logic runs.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置对象初始状态为NEW
        lObjStatus = SysObjStatusConstants.sys_ObjStatusNew
        ' -1 is the "no row" key that LoadFromDB, CopyFromDB and Delete treat as missing.
        lTruckBillID = -1
        ' Reference keys start at -1: this one, HBillID, Out1ID to Out5ID, PrcGetID, PrcSendID and
        ' CarBillID. Flags, type codes and quantities start at 0. An INSERT of a blank record
        ' writes these values as they are.
        lOrderBillID = -1
        lHBillID = -1
        ' Strings start as "" rather than Nothing, so the setters' comparisons and
        ' SB_FormatSQLString always receive a string.
        strTruckBillCode = ""
        strTruckCompanyNo = ""
        strMakingPersonNo = ""
        ' "No date" is the literal 1900-01-01 converted to a Date. GetInsertSQL and GetUpdateSQL
        ' write it back as that date.
        dtMakingDate = "1900-01-01"
        strDepartmentNo = ""
        strClassNo = ""
        strArrangePersonNo = ""
        dtArrangeDate = "1900-01-01"
        lStatusTruckFlag = 0
        strOverPersonNo = ""
        dtOverDate = "1900-01-01"
        strGetCompanyNo = ""
        strGettingAddress = ""
        strGetContactor = ""
        strGetTel = ""
        strGetFax = ""
        strLoadCompanyNo = ""
        strLoadingAddress = ""
        strLoadContactor = ""
        strLoadTel = ""
        strLoadFax = ""
        strSendCompanyNo = ""
        strSendingAddress = ""
        strSendContactor = ""
        strSendTel = ""
        strSendFax = ""
        strRetCompanyNo = ""
        strReturnAddress = ""
        strRetContactor = ""
        strRetTel = ""
        strRetFax = ""
        strTruckNote = ""
        ' Both ends of the process range are reset to the same blank, so a cleared object has
        ' equal start and end.
        dtProcessFrmDate = "1900-01-01"
        dtProcessToDate = "1900-01-01"
        strProcessNote = ""
        strTruckFeeNote = ""
        strTkContainerChar = ""
        strTkContainerCode = ""
        strTkSealCode = ""
        dtGetBegDate = "1900-01-01"
        dtLoadBegDate = "1900-01-01"
        dtSendBegDate = "1900-01-01"
        dtRetBegDate = "1900-01-01"
        strTruckCode = ""
        lTruckCarType = 0
        ' Both SQL builders write these Decimal zeros as 0, so a blank record's quantities are
        ' stored as zero rather than left empty.
        cDistantCount = 0
        cOilCount = 0
        cTrkQtyCount = 0
        cCarQtyCount = 0
        cBadQtyCount = 0
        cTrkWeightCount = 0
        cTrkVolumnCount = 0
        cFeeWeightCount = 0
        strTruckDriverName = ""
        strLoadingProvinceNo = ""
        strLoadingCityNo = ""
        strLoadingAreaNo = ""
        strLoadingDestination = ""
        strDeliveryProvinceNo = ""
        strDeliveryCityNo = ""
        strDeliveryAreaNo = ""
        strDeliveryDestination = ""
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lTruckBillType = 0
        strTruckLoadNo = ""
        strTruckDestNo = ""
        lTransferResult = 0
        strTrkResultPerSon = ""
        dtTrkResultDate = "1900-01-01"
        strTrkResultNote = ""
        strTruckCompanyContactNo = ""
        strTruckCompanyTel = ""
        strTruckCompanyFax = ""
        strTruckCompanyEmail = ""
        lTransportType = 0
        lTrkAirSeaType = 0
        lTrkRoadType = 0
        lTruckWholeType = 0
        lPrcGetID = -1
        lPrcSendID = -1
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        strTrkCustomerNo = ""
        strCusWearHouseNo = ""
        strCargoAddress = ""
        strCusWHAddress = ""
        strDisPersonNo = ""
        dtDisDate = "1900-01-01"
        lOverFlag = 0
        strTrkLinkMan = ""
        strTrkTel = ""
        strTrkOPNo = ""
        strTrkSendName = ""
        strWMSNote = ""
        strTrkResultDoc = ""
        strLinkManNo1 = ""
        strLinkTel1 = ""
        strLinkFax1 = ""
        strLinkMail1 = ""
        strLinkManNo2 = ""
        strLinkTel2 = ""
        strLinkFax2 = ""
        strLinkMail2 = ""
        strLinkManNo3 = ""
        strLinkTel3 = ""
        strLinkFax3 = ""
        strLinkMail3 = ""
        strReturnCompanyNo = ""
        strLinkManNo4 = ""
        strLinkTel4 = ""
        strLinkFax4 = ""
        strLinkMail4 = ""
        strCarAgentNo = ""
        strTrkAgentNo = ""
        dtSingleDate = "1900-01-01"
        dtClearanceDate = "1900-01-01"
        dtActDevDate = "1900-01-01"
        dtActSendDate = "1900-01-01"
        strDevPlace = ""
        strZipCode = ""
        strSendNote = ""
        lTrkOpType = 0
        lCarBillID = -1
        dtActDepDate = "1900-01-01"
        lBadQty = 0
        ' UnloadingType is the last field reset, matching its last place in every list. A new
        ' field needs a blank value here as well, or a cleared object keeps the previous record's
        ' value for it.
        lUnloadingType = 0
    End Sub

    ''' <summary>
    ''' The constructor's only step: a new object starts blank, with key -1 and status New.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' Because the constructor goes through ClearData, a new object and a cleared one are in
        ' the same state.
        ClearData()
    End Sub
    ''' <summary>
    ''' Tracks edits made through the setters. Only Unchanged moves to Changed. A New object stays
    ''' New so it will still be inserted, and a Deleted one stays Deleted.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Only the Unchanged case acts. The other three cases are empty, and a status outside the
        ' four named values matches no case and is left as it is.
        Select Case lObjStatus
            Case SysObjStatusConstants.sys_ObjStatusNew
                '无须操作,本身仍为新对象
            Case SysObjStatusConstants.sys_ObjStatusUnchanged
                ' This is the only place a setter changes the status. The first edit after a save
                ' switches it, and later edits find Changed and leave it.
                lObjStatus = SysObjStatusConstants.sys_ObjStatusChanged
            Case SysObjStatusConstants.sys_ObjStatusChanged
                '无须操作,本身仍为已改动对象
            Case SysObjStatusConstants.sys_ObjStatusDeleted
                '已删除对象按道理不应再被操作
        End Select
    End Sub

End Class
