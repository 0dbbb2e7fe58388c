' Holds one outbound plan header from table WMSOutPreMain in private fields behind properties, and
' runs the plan's workflow against the database through G_objService, which SetService must set
' first. Setters call ChangeObjStatus, so a record read by LoadFromDB turns to UpdateStatus on its
' first real change. LoadDataFromDB, ClearData, GetUpdateSQL and GetInsertSQL must all cover the
' same columns. Each workflow method reloads the plan by key, checks OutMainID and the picking and
' confirm flags, then writes straight to the database. MakeToOutMain checks readiness, creates a
' WMSOutMain, copies allocation details into WMSOutItem rows, then releases pallets and recomputes
' totals and fees.
Option Explicit On
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysHelp
Imports CalvoBex.SysConst
Imports CalvoBex.SysFile

Imports Fennoza.AWSysScript
Imports Fennoza.AWSysPrevlige
Imports Fennoza.RenveTor
Imports Fennoza.SysPrtTemplet

''' <summary>
''' Business object for one outbound plan row in WMSOutPreMain. It tracks whether it is new, loaded
''' or changed through ObjStatus, and it converts a fully allocated plan into a WMSOutMain record
''' with its lines.
''' </summary>
Public Class WMSOutPreMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' LoadFromDB moves this from NoneStatus to DataFromDB, and ChangeObjStatus moves DataFromDB to
    ''' UpdateStatus. CopyFromDB, Delete and ClearData put it back to NoneStatus. The workflow
    ''' methods that read through LoadDataFromDB leave it as it was.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = SysObjStatusConstants.NoneStatus
    ''' <summary>
    ''' Failure text for the caller. LoadFromDB, LoadDataFromDB, Delete and MakeAllocateAuto append
    ''' to it with &amp;=, while most workflow checks overwrite it with =. After a chain of calls it
    ''' can therefore hold text from more than one step.
    ''' </summary>
    Private strErrorMsg As String = ""

    '成员变量申明
    Private lOutPreMainID As Integer
    ''' <summary>
    ''' Holds -1 when blank. Values above zero tie the plan to an order bill: MakeToOutMain and
    ''' CheckTotal then call WMSFunMain, and every WMSOutItem made from the plan carries this ID.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOutPreMainType As Integer
    Private strOutPreMainCode As String
    Private dtOutPreMainDate As Date
    Private strOutPreMainTime As String
    Private cOutPreMainQuantity As Decimal
    Private lOutPreMainStatus As Integer
    Private strOutPreMainNote As String
    Private strOutPrePersonNo As String
    Private strDepartmentNo As String
    Private lPreCommitFlag As Integer
    Private dtPreCommitDate As Date
    Private strPreCommitPersonNo As String
    Private lPreConfirmFlag As Integer
    Private dtPreConfirmDate As Date
    Private strPreConfirmPersonNo As String
    Private strWareHouseNo As String
    Private strPreBuyerNo As String
    Private strPreOutCustomerNo As String
    ''' <summary>
    ''' Holds -1 until MakeToOutMain stores the ID of the outbound record it created. Any value
    ''' above zero blocks delete, automatic and pallet allocation, allocation cancel, merging,
    ''' picking and shipping confirmation.
    ''' </summary>
    Private lOutMainID As Integer
    Private strOutPreMainFlowNo As String
    Private cOutPreMainPkgQty As Decimal
    Private cOutPreMainWT As Decimal
    Private cOutPreMainVol As Decimal
    Private dtOrderOutDate As Date
    Private strPreSendAddr As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strOutPreContractCode As String
    Private strPreVenderNo As String
    Private strVenderContactor As String
    Private strVenderTel As String
    Private strVenderFax As String
    Private strVenderEmail As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private strBuyAgentNo As String
    Private strBuyAgentContactor As String
    Private strBuyAgentTel As String
    Private strBuyAgentFax As String
    Private strBuyAgentEmail As String
    Private strPreBuyerName As String
    Private strVenderContactorName As String
    Private strBuyAgentName As String
    Private strBuyAgentContactorName As String
    Private strTruckCompanyName As String
    Private strCustomerCode As String
    Private strTransportCode As String
    Private strOutPreMainOrder As String
    Private strOutPreBarCode As String
    Private strInvoiceCode As String
    Private lPickingFlag As Integer
    Private dtPickingDate As Date
    Private strPickingPerson As String
    Private lWMSInnerType As Integer
    Private cOutPreMainFeeWT As Decimal
    Private lOutPreMainPalletCount As Integer
    Private strOutFeeGrpNo As String
    ''' <summary>
    ''' Raised only by the setters of code, date, quantity, warehouse, customer, buyer, flow number,
    ''' buy agent, customer code and transport code. SubMakeLogUpdate logs only when it is True.
    ''' </summary>
    Private bContentChange As Boolean = False
    Private lBillCount As Integer
    Private lMaxBillCount As Integer
    Private lSelectBillStatus As Integer
    Private lOutFeePayType As Integer
    Private lOutPreMainCarType As Integer
    Private strOutPreMainCarNum As String
    Private strOutPreMainDriverName As String
    Private strOutPreMainDriverTel As String

    ''' <summary>
    ''' New objects start blank: IDs -1, dates 1900-01-01 and status NoneStatus.
    ''' </summary>
    Public Sub New()
        ' Routing through SetDefaultNew keeps construction and ClearData on one list of defaults,
        ' so a column added to ClearData is covered for new objects too.
        SetDefaultNew()
    End Sub
    '所有属性Get/Let方法集
    '设定服务器
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' The service is stored only when it reports a live connection. Otherwise the previous
        ' G_objService stays in place and False is returned.
        If objSvc.DB_IsConnect = True Then
            ' Every load, delete and workflow call below reads G_objService, so SetService has to
            ' return True before any of them runs on this object.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '对象状态
    Public Property ObjStatus As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning ObjStatus skips ChangeObjStatus and takes any value as given, so a caller
            ' can move the object into or out of DataFromDB directly.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '错误信息
    Public ReadOnly Property ErrorMessage As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '单据标识
    Public Property OutPreMainID As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one neither compares nor calls ChangeObjStatus.
            ' Changing the ID keeps the current status, while GetUpdateSQL, and LoadFromDB,
            ' CopyFromDB and Delete called without a key, all follow the new value.
            lOutPreMainID = Value
        End Set
    End Property
    ''' <summary>
    ''' Like OutPreMainID, this setter writes without a comparison and never calls ChangeObjStatus,
    ''' so a loaded object stays in DataFromDB after OrderBillID is assigned.
    ''' </summary>
    Public Property OrderBillID As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOrderBillID = Value
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged into every WMSOutItem line that SubMakeOutPreItemToOutItem creates for this
    ''' plan.
    ''' </summary>
    Public Property HBillID As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' Setters act only on a real change, so assigning the same value keeps a loaded object
            ' in DataFromDB.
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Becomes OutMainType on the outbound header. In MakeAllocatePalletDtlCon, type 8 makes the
    ''' pallet's goods match an existing line of the same order bill before a new line is added.
    ''' </summary>
    Public Property OutPreMainType As Integer
        Get
            OutPreMainType = lOutPreMainType
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainType <> Value Then
                lOutPreMainType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Becomes OutMainCode on the outbound header, is written to the delete log and is one of the
    ''' fields SubMakeLogUpdate compares.
    ''' </summary>
    Public Property OutPreMainCode As String
        Get
            OutPreMainCode = strOutPreMainCode
        End Get
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and an empty string as equal, so assigning Nothing to
            ' an empty code counts as no change and neither the status nor bContentChange moves.
            If strOutPreMainCode <> Value Then
                strOutPreMainCode = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied to the outbound header; MakeToOutMain takes OutMainDate from OrderOutDate
    ''' instead. SubMakeLogUpdate does compare it.
    ''' </summary>
    Public Property OutPreMainDate As Date
        Get
            OutPreMainDate = dtOutPreMainDate
        End Get
        Set(ByVal Value As Date)
            ' Date equality includes the time of day, so the same day at a different time still
            ' counts as a change and marks the object.
            If dtOutPreMainDate <> Value Then
                dtOutPreMainDate = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept as a string, apart from the date field, and copied as OutMainTime.
    ''' </summary>
    Public Property OutPreMainTime As String
        Get
            OutPreMainTime = strOutPreMainTime
        End Get
        Set(ByVal Value As String)
            If strOutPreMainTime <> Value Then
                strOutPreMainTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal overwrites this column with the sum of OutPreItemQty over the plan's lines, so a
    ''' value set here lasts only until the next total run. The delete log writes it as PCS.
    ''' </summary>
    Public Property OutPreMainQuantity As Decimal
        Get
            OutPreMainQuantity = cOutPreMainQuantity
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so 10 and 10.00 are equal and reassigning the same
            ' amount leaves the status alone.
            If cOutPreMainQuantity <> Value Then
                cOutPreMainQuantity = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Apart from ClearData's 0, the only value this class writes here is 10, set in the database
    ''' by MakeToOutMain after the lines are copied; the field in memory is not refreshed by that
    ''' step.
    ''' </summary>
    Public Property OutPreMainStatus As Integer
        Get
            OutPreMainStatus = lOutPreMainStatus
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainStatus <> Value Then
                lOutPreMainStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutMainNote on the outbound header.
    ''' </summary>
    Public Property OutPreMainNote As String
        Get
            OutPreMainNote = strOutPreMainNote
        End Get
        Set(ByVal Value As String)
            If strOutPreMainNote <> Value Then
                strOutPreMainNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied; the outbound header's OutPersonNo comes from the LG_GetParaStr(101) value.
    ''' </summary>
    Public Property OutPrePersonNo As String
        Get
            OutPrePersonNo = strOutPrePersonNo
        End Get
        Set(ByVal Value As String)
            If strOutPrePersonNo <> Value Then
                strOutPrePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property DepartmentNo As String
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
    ''' Loaded and saved with the row, but no workflow method in this class tests it.
    ''' </summary>
    Public Property PreCommitFlag As Integer
        Get
            PreCommitFlag = lPreCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreCommitFlag <> Value Then
                lPreCommitFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreCommitDate As Date
        Get
            PreCommitDate = dtPreCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtPreCommitDate <> Value Then
                dtPreCommitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreCommitPersonNo As String
        Get
            PreCommitPersonNo = strPreCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreCommitPersonNo <> Value Then
                strPreCommitPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeOutConfirm writes 1 through SQL and MakeOutConfirmCancel writes 0. With system value
    ''' 21061 above zero, a value of 1 also blocks picking and its cancel. Only 1 counts as
    ''' confirmed.
    ''' </summary>
    Public Property PreConfirmFlag As Integer
        Get
            PreConfirmFlag = lPreConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreConfirmFlag <> Value Then
                lPreConfirmFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set to GETDATE() on confirmation and to 1900-01-01 on its cancel, both only in the database.
    ''' </summary>
    Public Property PreConfirmDate As Date
        Get
            PreConfirmDate = dtPreConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtPreConfirmDate <> Value Then
                dtPreConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled with the LG_GetParaStr(101) value on confirmation and emptied on its cancel.
    ''' </summary>
    Public Property PreConfirmPersonNo As String
        Get
            PreConfirmPersonNo = strPreConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreConfirmPersonNo <> Value Then
                strPreConfirmPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Required by MakeToOutMain, MakeAllocateAuto and MakeOutPicking. In MakeAllocatePalletDtlCon
    ''' it must equal the warehouse on the pallet's inbound header.
    ''' </summary>
    Public Property WareHouseNo As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as BuyerNo. It raises bContentChange, yet SubMakeLogUpdate does not compare it: a
    ''' change only here logs a line holding just the ID.
    ''' </summary>
    Public Property PreBuyerNo As String
        Get
            PreBuyerNo = strPreBuyerNo
        End Get
        Set(ByVal Value As String)
            If strPreBuyerNo <> Value Then
                strPreBuyerNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Required like WareHouseNo, and compared with the inbound header's InCustomerNo before a
    ''' pallet allocation.
    ''' </summary>
    Public Property PreOutCustomerNo As String
        Get
            PreOutCustomerNo = strPreOutCustomerNo
        End Get
        Set(ByVal Value As String)
            If strPreOutCustomerNo <> Value Then
                strPreOutCustomerNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigned in memory and in the database by MakeToOutMain once the outbound header is saved,
    ''' before any line is copied.
    ''' </summary>
    Public Property OutMainID As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Named in the B2C log texts written on delete and on outbound. It raises bContentChange but
    ''' is not one of the compared fields; SubSetFlowNo fills it only when empty.
    ''' </summary>
    Public Property OutPreMainFlowNo As String
        Get
            OutPreMainFlowNo = strOutPreMainFlowNo
        End Get
        Set(ByVal Value As String)
            If strOutPreMainFlowNo <> Value Then
                strOutPreMainFlowNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal recomputes this column from the lines' OutPrePackageQty.
    ''' </summary>
    Public Property OutPreMainPkgQty As Decimal
        Get
            OutPreMainPkgQty = cOutPreMainPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreMainPkgQty <> Value Then
                cOutPreMainPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal recomputes this column from the lines' OutPreItemTolWT.
    ''' </summary>
    Public Property OutPreMainWT As Decimal
        Get
            OutPreMainWT = cOutPreMainWT
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreMainWT <> Value Then
                cOutPreMainWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal recomputes this column from the lines' OutPreItemTolVol.
    ''' </summary>
    Public Property OutPreMainVol As Decimal
        Get
            OutPreMainVol = cOutPreMainVol
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreMainVol <> Value Then
                cOutPreMainVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Becomes the outbound date in MakeToOutMain, where any value before 1910 is replaced by the
    ''' current time.
    ''' </summary>
    Public Property OrderOutDate As Date
        Get
            OrderOutDate = dtOrderOutDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderOutDate <> Value Then
                dtOrderOutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as SendAddr on the outbound header.
    ''' </summary>
    Public Property PreSendAddr As String
        Get
            PreSendAddr = strPreSendAddr
        End Get
        Set(ByVal Value As String)
            If strPreSendAddr <> Value Then
                strPreSendAddr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written to the delete log. The outbound header gets the current time as its own making date,
    ''' not this value.
    ''' </summary>
    Public Property MakingDate As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied; the outbound making person is the LG_GetParaStr(101) value. The delete log
    ''' writes it next to MakingDate.
    ''' </summary>
    Public Property MakingPersonNo As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutContractCode on the outbound header.
    ''' </summary>
    Public Property OutPreContractCode As String
        Get
            OutPreContractCode = strOutPreContractCode
        End Get
        Set(ByVal Value As String)
            If strOutPreContractCode <> Value Then
                strOutPreContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied to the outbound header by MakeToOutMain.
    ''' </summary>
    Public Property PreVenderNo As String
        Get
            PreVenderNo = strPreVenderNo
        End Get
        Set(ByVal Value As String)
            If strPreVenderNo <> Value Then
                strPreVenderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied either; of the vendor contact names only VenderContactorName reaches the outbound
    ''' header.
    ''' </summary>
    Public Property VenderContactor As String
        Get
            VenderContactor = strVenderContactor
        End Get
        Set(ByVal Value As String)
            If strVenderContactor <> Value Then
                strVenderContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' VenderTel, VenderFax and VenderEmail are copied unchanged to the outbound header.
    ''' </summary>
    Public Property VenderTel As String
        Get
            VenderTel = strVenderTel
        End Get
        Set(ByVal Value As String)
            If strVenderTel <> Value Then
                strVenderTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderFax As String
        Get
            VenderFax = strVenderFax
        End Get
        Set(ByVal Value As String)
            If strVenderFax <> Value Then
                strVenderFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderEmail As String
        Get
            VenderEmail = strVenderEmail
        End Get
        Set(ByVal Value As String)
            If strVenderEmail <> Value Then
                strVenderEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The four customer contact fields, contactor, tel, fax and email, are copied unchanged to the
    ''' outbound header.
    ''' </summary>
    Public Property CustomerContactor As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal Value As String)
            If strCustomerContactor <> Value Then
                strCustomerContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerTel As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal Value As String)
            If strCustomerTel <> Value Then
                strCustomerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerFax As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal Value As String)
            If strCustomerFax <> Value Then
                strCustomerFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerEmail As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal Value As String)
            If strCustomerEmail <> Value Then
                strCustomerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as BuyAgentNo. It raises bContentChange, but SubMakeLogUpdate compares BuyAgentName
    ''' rather than this number.
    ''' </summary>
    Public Property BuyAgentNo As String
        Get
            BuyAgentNo = strBuyAgentNo
        End Get
        Set(ByVal Value As String)
            If strBuyAgentNo <> Value Then
                strBuyAgentNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The buy agent contactor, tel, fax and email are all copied unchanged to the outbound header.
    ''' </summary>
    Public Property BuyAgentContactor As String
        Get
            BuyAgentContactor = strBuyAgentContactor
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactor <> Value Then
                strBuyAgentContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentTel As String
        Get
            BuyAgentTel = strBuyAgentTel
        End Get
        Set(ByVal Value As String)
            If strBuyAgentTel <> Value Then
                strBuyAgentTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentFax As String
        Get
            BuyAgentFax = strBuyAgentFax
        End Get
        Set(ByVal Value As String)
            If strBuyAgentFax <> Value Then
                strBuyAgentFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentEmail As String
        Get
            BuyAgentEmail = strBuyAgentEmail
        End Get
        Set(ByVal Value As String)
            If strBuyAgentEmail <> Value Then
                strBuyAgentEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as BuyerName. Like PreBuyerNo it raises bContentChange without being one of the
    ''' compared fields.
    ''' </summary>
    Public Property PreBuyerName As String
        Get
            PreBuyerName = strPreBuyerName
        End Get
        Set(ByVal Value As String)
            If strPreBuyerName <> Value Then
                strPreBuyerName = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property VenderContactorName As String
        Get
            VenderContactorName = strVenderContactorName
        End Get
        Set(ByVal Value As String)
            If strVenderContactorName <> Value Then
                strVenderContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Compared by SubMakeLogUpdate, but this setter does not raise bContentChange, so a change to
    ''' this field alone writes no update log.
    ''' </summary>
    Public Property BuyAgentName As String
        Get
            BuyAgentName = strBuyAgentName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentName <> Value Then
                strBuyAgentName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property BuyAgentContactorName As String
        Get
            BuyAgentContactorName = strBuyAgentContactorName
        End Get
        Set(ByVal Value As String)
            If strBuyAgentContactorName <> Value Then
                strBuyAgentContactorName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Like BuyAgentName, it is compared in the update log and written to the delete log, but its
    ''' setter does not raise bContentChange on its own.
    ''' </summary>
    Public Property TruckCompanyName As String
        Get
            TruckCompanyName = strTruckCompanyName
        End Get
        Set(ByVal Value As String)
            If strTruckCompanyName <> Value Then
                strTruckCompanyName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied to the outbound header, compared by SubMakeLogUpdate and written to the delete log.
    ''' </summary>
    Public Property CustomerCode As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied to the outbound header, compared by SubMakeLogUpdate and written to the delete log
    ''' with CustomerCode.
    ''' </summary>
    Public Property TransportCode As String
        Get
            TransportCode = strTransportCode
        End Get
        Set(ByVal Value As String)
            If strTransportCode <> Value Then
                strTransportCode = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutMainOrder; SubSetFlowNo fills it only when empty.
    ''' </summary>
    Public Property OutPreMainOrder As String
        Get
            OutPreMainOrder = strOutPreMainOrder
        End Get
        Set(ByVal Value As String)
            If strOutPreMainOrder <> Value Then
                strOutPreMainOrder = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutBarCode; SubSetFlowNo fills it only when empty.
    ''' </summary>
    Public Property OutPreBarCode As String
        Get
            OutPreBarCode = strOutPreBarCode
        End Get
        Set(ByVal Value As String)
            If strOutPreBarCode <> Value Then
                strOutPreBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property InvoiceCode As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only 1 counts as picked in MakeOutPicking, and only 0 blocks MakeOutPickingCancel. A flag of
    ''' 2 would pass both checks: picking sees it is not 1, the cancel sees it is not 0.
    ''' </summary>
    Public Property PickingFlag As Integer
        Get
            PickingFlag = lPickingFlag
        End Get
        Set(ByVal Value As Integer)
            If lPickingFlag <> Value Then
                lPickingFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set to GETDATE() on picking and back to 1900-01-01 on its cancel, only in the database.
    ''' </summary>
    Public Property PickingDate As Date
        Get
            PickingDate = dtPickingDate
        End Get
        Set(ByVal Value As Date)
            If dtPickingDate <> Value Then
                dtPickingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled with the LG_GetParaStr(101) value on picking and emptied on its cancel.
    ''' </summary>
    Public Property PickingPerson As String
        Get
            PickingPerson = strPickingPerson
        End Get
        Set(ByVal Value As String)
            If strPickingPerson <> Value Then
                strPickingPerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not copied: MakeToOutMain sets WMSInnerType 10 on the outbound header whatever this holds.
    ''' </summary>
    Public Property WMSInnerType As Integer
        Get
            WMSInnerType = lWMSInnerType
        End Get
        Set(ByVal Value As Integer)
            If lWMSInnerType <> Value Then
                lWMSInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Not passed to the outbound header by MakeToOutMain.
    ''' </summary>
    Public Property OutPreMainFeeWT As Decimal
        Get
            OutPreMainFeeWT = cOutPreMainFeeWT
        End Get
        Set(ByVal Value As Decimal)
            If cOutPreMainFeeWT <> Value Then
                cOutPreMainFeeWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutMainPalletCount on the outbound header.
    ''' </summary>
    Public Property OutPreMainPalletCount As Integer
        Get
            OutPreMainPalletCount = lOutPreMainPalletCount
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainPalletCount <> Value Then
                lOutPreMainPalletCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property OutFeeGrpNo As String
        Get
            OutFeeGrpNo = strOutFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strOutFeeGrpNo <> Value Then
                strOutFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckTotal overwrites this column with the count of B2CExpress rows that point at the plan.
    ''' </summary>
    Public Property BillCount As Integer
        Get
            BillCount = lBillCount
        End Get
        Set(ByVal Value As Integer)
            If lBillCount <> Value Then
                lBillCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only loaded and saved in this class; no method here reads it for a decision.
    ''' </summary>
    Public Property MaxBillCount As Integer
        Get
            MaxBillCount = lMaxBillCount
        End Get
        Set(ByVal Value As Integer)
            If lMaxBillCount <> Value Then
                lMaxBillCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Above zero, MakeToOutMain passes True as MakeFee's last argument.
    ''' </summary>
    Public Property SelectBillStatus As Integer
        Get
            SelectBillStatus = lSelectBillStatus
        End Get
        Set(ByVal Value As Integer)
            If lSelectBillStatus <> Value Then
                lSelectBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied unchanged to the outbound header.
    ''' </summary>
    Public Property OutFeePayType As Integer
        Get
            OutFeePayType = lOutFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lOutFeePayType <> Value Then
                lOutFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutMainCarType on the outbound header.
    ''' </summary>
    Public Property OutPreMainCarType As Integer
        Get
            OutPreMainCarType = lOutPreMainCarType
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainCarType <> Value Then
                lOutPreMainCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied as OutMainCarNum on the outbound header.
    ''' </summary>
    Public Property OutPreMainCarNum As String
        Get
            OutPreMainCarNum = strOutPreMainCarNum
        End Get
        Set(ByVal Value As String)
            If strOutPreMainCarNum <> Value Then
                strOutPreMainCarNum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied into the outbound header's OutMainDriveName.
    ''' </summary>
    Public Property OutPreMainDriverName As String
        Get
            OutPreMainDriverName = strOutPreMainDriverName
        End Get
        Set(ByVal Value As String)
            If strOutPreMainDriverName <> Value Then
                strOutPreMainDriverName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied into the outbound header's OutMainDriveTel.
    ''' </summary>
    Public Property OutPreMainDriverTel As String
        Get
            OutPreMainDriverTel = strOutPreMainDriverTel
        End Get
        Set(ByVal Value As String)
            If strOutPreMainDriverTel <> Value Then
                strOutPreMainDriverTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 从数据库中装载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error jumps to L1, which clears all fields (ID included) and appends the
        ' error text to ErrorMessage.
        On Error GoTo L1

        ' A negative key means "reload the current ID". If that is also negative, the method
        ' returns False and leaves the object untouched.
        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        If lKey < 0 Then Return False

        LoadFromDB = False

        ' The connection is checked on each load. Without one the message is set here and L1 then
        ' clears the fields.
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB writes straight into the fields. If it stops on a missing row or an
            ' error, L1 clears whatever it had filled, so the object never keeps a mix of two
            ' records.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            ' The key becomes the object's ID only after its columns have loaded, because
            ' LoadDataFromDB does not read OutPreMainID.
            lOutPreMainID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' DataFromDB is set only after a successful load. Setters compare against it to decide
        ' whether to move to UpdateStatus.
        lObjStatus = SysObjStatusConstants.DataFromDB
        Return LoadFromDB

L1:
        ClearData(False)
        ' The Err text is appended, so a message set earlier, such as the missing-connection text,
        ' stays in front of it.
        strErrorMsg &= ErrorToString()
        Return False
    End Function
    ' 从现有单据中复制生成
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' The key defaults as in LoadFromDB: a negative value means the current ID.
        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        If lKey < 0 Then
            Return False
        ElseIf lKey = lOutPreMainID And lObjStatus = SysObjStatusConstants.DataFromDB Then
            lOutPreMainID = -1
            lObjStatus = SysObjStatusConstants.NoneStatus
            Return True
        Else
            ' An object with unsaved edits in UpdateStatus copying its own ID takes this branch,
            ' so the copy holds the stored values and the in-memory edits are replaced.
            If LoadFromDB(lKey) Then
                ' ID -1 marks the copy as unsaved. Every other field, including OutMainID, the
                ' confirm and picking flags and the flow numbers, stays as loaded.
                lOutPreMainID = -1
                lObjStatus = SysObjStatusConstants.NoneStatus
                Return True
            Else
                ' On this path LoadFromDB has already cleared the object and appended its error
                ' text.
                Return False
            End If
        End If

    End Function
    '删除单据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' Errors after this jump to L1, which only appends the error text; unlike LoadFromDB's
        ' handler it leaves the fields as they are.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Delete = False

        If G_objService.DB_IsConnect = True Then

            ' Zero passes the earlier < 0 test, so it is refused separately here.
            If lKey <= 0 Then
                strErrorMsg = "lOutPreMainID错误!"
                Return False
            End If

            ' The record is loaded first so SubCheckDelete, the B2C log and the delete log all see
            ' its stored values.
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lOutPreMainID装载数据错误!"
                Return False
            End If

            ' SubCheckDelete reads the lOutMainID that LoadFromDB just filled, then looks for fee
            ' rows by the key.
            If SubCheckDelete(lKey) = False Then Return False

            Dim lstrSQL As String
            ' One WMSOutPreItem instance handles every line and receives the shared service before
            ' the loop.
            Dim objOutPreItem As New WMSOutPreItem
            objOutPreItem.SetService(G_objService)
            Dim objRecord As Recordset
            ' Only line IDs are selected; each ID is handed to WMSOutPreItem.Delete in turn.
            objRecord = G_objService.DB_ExecSelectSQL("Select OutPreItemID from WMSOutPreItem Where (WMSOutPreItem.OutPreMainID=" & lKey & ")", False)
            ' Lines are deleted one at a time through WMSOutPreItem.Delete, so each line's own
            ' delete handling runs, and they go before the header row.
            While objRecord.EOF = False
                ' A failed line delete ends the loop. Lines deleted before it stay deleted and the
                ' header row is not reached.
                If objOutPreItem.Delete(objRecord.Fields("OutPreItemID").Value) = False Then
                    objRecord.Close()
                    strErrorMsg = "删除明细数据错误!"
                    GoTo L1
                End If
                objRecord.MoveNext()
            End While
            objRecord.Close()

            lstrSQL = "Delete From WMSOutPreMain Where OutPreMainID= " & lKey
            ' Only the header delete decides the outcome; the update, B2C handling and log that
            ' follow do not change the return value.
            If (G_objService.DB_ExecUpdateSQL(lstrSQL, False) = True) Then

                ' Sales operation rows are kept and detached by setting OutPreMainID to -1.
                lstrSQL = "Update WMSOpOutSale Set OutPreMainID=-1 Where OutPreMainID=" & lKey
                G_objService.DB_ExecUpdateSQL(lstrSQL, False)

                ' SubMakeB2CDelete logs with strOutPreMainFlowNo, loaded by LoadFromDB above, and
                ' then detaches the express orders.
                SubMakeB2CDelete(lKey)

                ' The delete log and the B2C log above read fields loaded by LoadFromDB. Both must
                ' run before ClearData below resets them.
                SubMakeLogDelete()

                lObjStatus = SysObjStatusConstants.NoneStatus

                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' On success the object is left blank, as after construction.
        ClearData(False)
        Exit Function

L1:
        ' On this path the fields loaded for the delete stay in memory, and the status stays as
        ' LoadFromDB left it.
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    '从数据库中装载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Errors jump to L0, which appends the text, closes the recordset if still open and
        ' returns False. Fields read before the error keep their new values: LoadFromDB clears
        ' them, but the workflow callers only stop.
        On Error GoTo L0

        LoadDataFromDB = False

        Dim objRecord As Recordset
        ' The key is concatenated into the SQL as a number.
        objRecord = G_objService.DB_ExecSelectSQL("Select * From WMSOutPreMain Where OutPreMainID = " & lKey, False)
        ' A missing row returns False without an error message. LoadFromDB then clears the object.
        If objRecord.EOF = True Then
            LoadDataFromDB = False
            objRecord.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' The columns read here must stay in step with GetUpdateSQL, GetInsertSQL and ClearData. A
        ' field missing from any of them is lost on the next save or load.
        lOrderBillID = G_objService.SB_MyVal(objRecord.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objRecord.Fields("HBillID").Value)
        lOutPreMainType = G_objService.SB_MyVal(objRecord.Fields("OutPreMainType").Value)
        strOutPreMainCode = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainCode").Value)
        ' Dates go through DB_MyDate, numbers through SB_MyVal and strings through SB_MyTrim, each
        ' reading one column by name. A column name ADO cannot find raises an error that ends in
        ' L0.
        dtOutPreMainDate = G_objService.DB_MyDate(objRecord.Fields("OutPreMainDate").Value)
        strOutPreMainTime = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainTime").Value)
        cOutPreMainQuantity = G_objService.SB_MyVal(objRecord.Fields("OutPreMainQuantity").Value)
        lOutPreMainStatus = G_objService.SB_MyVal(objRecord.Fields("OutPreMainStatus").Value)
        strOutPreMainNote = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainNote").Value)
        strOutPrePersonNo = G_objService.SB_MyTrim(objRecord.Fields("OutPrePersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRecord.Fields("DepartmentNo").Value)
        lPreCommitFlag = G_objService.SB_MyVal(objRecord.Fields("PreCommitFlag").Value)
        dtPreCommitDate = G_objService.DB_MyDate(objRecord.Fields("PreCommitDate").Value)
        strPreCommitPersonNo = G_objService.SB_MyTrim(objRecord.Fields("PreCommitPersonNo").Value)
        lPreConfirmFlag = G_objService.SB_MyVal(objRecord.Fields("PreConfirmFlag").Value)
        dtPreConfirmDate = G_objService.DB_MyDate(objRecord.Fields("PreConfirmDate").Value)
        strPreConfirmPersonNo = G_objService.SB_MyTrim(objRecord.Fields("PreConfirmPersonNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(objRecord.Fields("WareHouseNo").Value)
        strPreBuyerNo = G_objService.SB_MyTrim(objRecord.Fields("PreBuyerNo").Value)
        strPreOutCustomerNo = G_objService.SB_MyTrim(objRecord.Fields("PreOutCustomerNo").Value)
        ' Read like any other column; the workflow methods test it right after this load to refuse
        ' shipped plans.
        lOutMainID = G_objService.SB_MyVal(objRecord.Fields("OutMainID").Value)
        strOutPreMainFlowNo = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainFlowNo").Value)
        cOutPreMainPkgQty = G_objService.SB_MyVal(objRecord.Fields("OutPreMainPkgQty").Value)
        cOutPreMainWT = G_objService.SB_MyVal(objRecord.Fields("OutPreMainWT").Value)
        cOutPreMainVol = G_objService.SB_MyVal(objRecord.Fields("OutPreMainVol").Value)
        dtOrderOutDate = G_objService.DB_MyDate(objRecord.Fields("OrderOutDate").Value)
        strPreSendAddr = G_objService.SB_MyTrim(objRecord.Fields("PreSendAddr").Value)
        dtMakingDate = G_objService.DB_MyDate(objRecord.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MakingPersonNo").Value)
        strOutPreContractCode = G_objService.SB_MyTrim(objRecord.Fields("OutPreContractCode").Value)
        strPreVenderNo = G_objService.SB_MyTrim(objRecord.Fields("PreVenderNo").Value)
        strVenderContactor = G_objService.SB_MyTrim(objRecord.Fields("VenderContactor").Value)
        strVenderTel = G_objService.SB_MyTrim(objRecord.Fields("VenderTel").Value)
        strVenderFax = G_objService.SB_MyTrim(objRecord.Fields("VenderFax").Value)
        strVenderEmail = G_objService.SB_MyTrim(objRecord.Fields("VenderEmail").Value)
        strCustomerContactor = G_objService.SB_MyTrim(objRecord.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(objRecord.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(objRecord.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(objRecord.Fields("CustomerEmail").Value)
        strBuyAgentNo = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentNo").Value)
        strBuyAgentContactor = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentContactor").Value)
        strBuyAgentTel = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentTel").Value)
        strBuyAgentFax = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentFax").Value)
        strBuyAgentEmail = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentEmail").Value)
        strPreBuyerName = G_objService.SB_MyTrim(objRecord.Fields("PreBuyerName").Value)
        strVenderContactorName = G_objService.SB_MyTrim(objRecord.Fields("VenderContactorName").Value)
        strBuyAgentName = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentName").Value)
        strBuyAgentContactorName = G_objService.SB_MyTrim(objRecord.Fields("BuyAgentContactorName").Value)
        strTruckCompanyName = G_objService.SB_MyTrim(objRecord.Fields("TruckCompanyName").Value)
        strCustomerCode = G_objService.SB_MyTrim(objRecord.Fields("CustomerCode").Value)
        strTransportCode = G_objService.SB_MyTrim(objRecord.Fields("TransportCode").Value)
        strOutPreMainOrder = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainOrder").Value)
        strOutPreBarCode = G_objService.SB_MyTrim(objRecord.Fields("OutPreBarCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objRecord.Fields("InvoiceCode").Value)
        lPickingFlag = G_objService.SB_MyVal(objRecord.Fields("PickingFlag").Value)
        dtPickingDate = G_objService.DB_MyDate(objRecord.Fields("PickingDate").Value)
        strPickingPerson = G_objService.SB_MyTrim(objRecord.Fields("PickingPerson").Value)
        lWMSInnerType = G_objService.SB_MyVal(objRecord.Fields("WMSInnerType").Value)
        cOutPreMainFeeWT = G_objService.SB_MyVal(objRecord.Fields("OutPreMainFeeWT").Value)
        lOutPreMainPalletCount = G_objService.SB_MyVal(objRecord.Fields("OutPreMainPalletCount").Value)
        strOutFeeGrpNo = G_objService.SB_MyTrim(objRecord.Fields("OutFeeGrpNo").Value)

        lBillCount = G_objService.SB_MyVal(objRecord.Fields("BillCount").Value)
        lMaxBillCount = G_objService.SB_MyVal(objRecord.Fields("MaxBillCount").Value)
        lSelectBillStatus = G_objService.SB_MyVal(objRecord.Fields("SelectBillStatus").Value)

        lOutFeePayType = G_objService.SB_MyVal(objRecord.Fields("OutFeePayType").Value)

        lOutPreMainCarType = G_objService.SB_MyVal(objRecord.Fields("OutPreMainCarType").Value)
        strOutPreMainCarNum = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainCarNum").Value)
        strOutPreMainDriverName = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainDriverName").Value)
        strOutPreMainDriverTel = G_objService.SB_MyTrim(objRecord.Fields("OutPreMainDriverTel").Value)
        ' The recordset is closed here on success and in L0 on error.
        objRecord.Close()

        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        If Not objRecord Is Nothing AndAlso objRecord.State = ADODB.ObjectStateEnum.adStateOpen Then objRecord.Close()
        Return False
    End Function
    ' 生成Update的SQL语句
    Private Function GetUpdateSQL() As String

        ' Every column is written, not only the changed ones. Dates are sent as yyyy-MM-dd
        ' HH:mm:ss and strings go through SB_FormatSQLString.
        Dim strSQL As String
        ' Builds one UPDATE for the row in lOutPreMainID; OutPreMainID itself is never in the SET
        ' list.
        strSQL = "Update WMSOutPreMain Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OutPreMainType=" & lOutPreMainType & ","
        strSQL = strSQL & "OutPreMainCode='" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        ' The format keeps the time, so the 1900-01-01 blank goes out as 1900-01-01 00:00:00.
        strSQL = strSQL & "OutPreMainDate='" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OutPreMainTime='" & G_objService.SB_FormatSQLString(strOutPreMainTime) & "',"
        ' Numeric fields are appended with & and left unquoted.
        strSQL = strSQL & "OutPreMainQuantity=" & cOutPreMainQuantity & ","
        strSQL = strSQL & "OutPreMainStatus=" & lOutPreMainStatus & ","
        strSQL = strSQL & "OutPreMainNote='" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strSQL = strSQL & "OutPrePersonNo='" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "PreCommitFlag=" & lPreCommitFlag & ","
        strSQL = strSQL & "PreCommitDate='" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreCommitPersonNo='" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "PreConfirmFlag=" & lPreConfirmFlag & ","
        strSQL = strSQL & "PreConfirmDate='" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "PreBuyerNo='" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strSQL = strSQL & "PreOutCustomerNo='" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "OutPreMainFlowNo='" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strSQL = strSQL & "OutPreMainPkgQty=" & cOutPreMainPkgQty & ","
        strSQL = strSQL & "OutPreMainWT=" & cOutPreMainWT & ","
        strSQL = strSQL & "OutPreMainVol=" & cOutPreMainVol & ","
        strSQL = strSQL & "OrderOutDate='" & Format(dtOrderOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreSendAddr='" & G_objService.SB_FormatSQLString(strPreSendAddr) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutPreContractCode='" & G_objService.SB_FormatSQLString(strOutPreContractCode) & "',"
        strSQL = strSQL & "PreVenderNo='" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "PreBuyerName='" & G_objService.SB_FormatSQLString(strPreBuyerName) & "',"
        strSQL = strSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "OutPreMainOrder='" & G_objService.SB_FormatSQLString(strOutPreMainOrder) & "',"
        strSQL = strSQL & "OutPreBarCode='" & G_objService.SB_FormatSQLString(strOutPreBarCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "PickingFlag=" & lPickingFlag & ","
        strSQL = strSQL & "PickingDate='" & Format(dtPickingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PickingPerson='" & G_objService.SB_FormatSQLString(strPickingPerson) & "',"
        strSQL = strSQL & "WMSInnerType=" & lWMSInnerType & ","
        strSQL = strSQL & "OutPreMainFeeWT=" & cOutPreMainFeeWT & ","
        strSQL = strSQL & "OutPreMainPalletCount=" & lOutPreMainPalletCount & ","
        strSQL = strSQL & "OutFeeGrpNo='" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"
        strSQL = strSQL & "BillCount=" & lBillCount & ","
        strSQL = strSQL & "MaxBillCount=" & lMaxBillCount & ","
        strSQL = strSQL & "SelectBillStatus=" & lSelectBillStatus & ","
        strSQL = strSQL & "OutFeePayType=" & lOutFeePayType & ","
        strSQL = strSQL & "OutPreMainCarType=" & lOutPreMainCarType & ","
        strSQL = strSQL & "OutPreMainCarNum='" & G_objService.SB_FormatSQLString(strOutPreMainCarNum) & "',"
        strSQL = strSQL & "OutPreMainDriverName='" & G_objService.SB_FormatSQLString(strOutPreMainDriverName) & "',"
        ' The last column ends without a comma; a column added after it must put the comma back on
        ' this line.
        strSQL = strSQL & "OutPreMainDriverTel='" & G_objService.SB_FormatSQLString(strOutPreMainDriverTel) & "'"

        ' The row is chosen by lOutPreMainID, so this statement only fits a record that has been
        ' loaded or saved.
        strSQL = strSQL & " Where OutPreMainID=" & lOutPreMainID

        GetUpdateSQL = strSQL
    End Function
    ' 生成Insert的SQL语句
    Private Function GetInsertSQL() As String

        Dim strSQL As String
        ' OutPreMainID is not in the column list, so the database assigns it. Columns and values
        ' must be added at the same position in both lists.
        strSQL = "Insert Into WMSOutPreMain ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutPreMainType,"
        strSQL = strSQL & "OutPreMainCode,"
        strSQL = strSQL & "OutPreMainDate,"
        strSQL = strSQL & "OutPreMainTime,"
        strSQL = strSQL & "OutPreMainQuantity,"
        strSQL = strSQL & "OutPreMainStatus,"
        strSQL = strSQL & "OutPreMainNote,"
        strSQL = strSQL & "OutPrePersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "PreCommitFlag,"
        strSQL = strSQL & "PreCommitDate,"
        strSQL = strSQL & "PreCommitPersonNo,"
        strSQL = strSQL & "PreConfirmFlag,"
        strSQL = strSQL & "PreConfirmDate,"
        strSQL = strSQL & "PreConfirmPersonNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "PreBuyerNo,"
        strSQL = strSQL & "PreOutCustomerNo,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreMainFlowNo,"
        strSQL = strSQL & "OutPreMainPkgQty,"
        strSQL = strSQL & "OutPreMainWT,"
        strSQL = strSQL & "OutPreMainVol,"
        strSQL = strSQL & "OrderOutDate,"
        strSQL = strSQL & "PreSendAddr,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutPreContractCode,"
        strSQL = strSQL & "PreVenderNo,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "PreBuyerName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "OutPreMainOrder,"
        strSQL = strSQL & "OutPreBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "PickingFlag,"
        strSQL = strSQL & "PickingDate,"
        strSQL = strSQL & "PickingPerson,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "OutPreMainFeeWT,"
        strSQL = strSQL & "OutPreMainPalletCount,"
        strSQL = strSQL & "OutFeeGrpNo,"
        strSQL = strSQL & "BillCount,"
        strSQL = strSQL & "MaxBillCount,"
        strSQL = strSQL & "SelectBillStatus,"
        strSQL = strSQL & "OutFeePayType,"
        strSQL = strSQL & "OutPreMainCarType,"
        strSQL = strSQL & "OutPreMainCarNum,"
        strSQL = strSQL & "OutPreMainDriverName,"
        ' Last column, without a trailing comma. New columns go before it in this list and at the
        ' same place in the values list.
        strSQL = strSQL & "OutPreMainDriverTel"

        strSQL = strSQL & ") Values("
        ' The values follow the columns one to one, from OrderBillID down to OutPreMainDriverTel;
        ' a shift by one writes every later value into the wrong column.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOutPreMainType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtOutPreMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainTime) & "',"
        ' The leading empty string only starts the concatenation; the number itself stays
        ' unquoted.
        strSQL = strSQL & "" & cOutPreMainQuantity & ","
        strSQL = strSQL & "" & lOutPreMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPrePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "" & lPreCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtPreCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreCommitPersonNo) & "',"
        strSQL = strSQL & "" & lPreConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtPreConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBuyerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreOutCustomerNo) & "',"
        strSQL = strSQL & "" & lOutMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainFlowNo) & "',"
        strSQL = strSQL & "" & cOutPreMainPkgQty & ","
        strSQL = strSQL & "" & cOutPreMainWT & ","
        strSQL = strSQL & "" & cOutPreMainVol & ","
        strSQL = strSQL & "'" & Format(dtOrderOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreSendAddr) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreBuyerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "" & lPickingFlag & ","
        strSQL = strSQL & "'" & Format(dtPickingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPickingPerson) & "',"
        strSQL = strSQL & "" & lWMSInnerType & ","
        strSQL = strSQL & "" & cOutPreMainFeeWT & ","
        strSQL = strSQL & "" & lOutPreMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutFeeGrpNo) & "',"
        strSQL = strSQL & "" & lBillCount & ","
        strSQL = strSQL & "" & lMaxBillCount & ","
        strSQL = strSQL & "" & lSelectBillStatus & ","
        strSQL = strSQL & "" & lOutFeePayType & ","
        strSQL = strSQL & "" & lOutPreMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainCarNum) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPreMainDriverTel) & "'"

        ' The function only builds the statement text; it runs no SQL.
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ' 清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is reset first and the fields are then assigned directly, not through the
        ' setters, so ChangeObjStatus never runs during a clear.
        lObjStatus = SysObjStatusConstants.NoneStatus
        ' -1 marks IDs with no linked record. Checks such as OutMainID > 0 rely on it.
        lOrderBillID = -1
        lHBillID = -1
        ' With the ID at -1, later calls to LoadFromDB or CopyFromDB without a key return False,
        ' and Delete without a key asks for a number.
        lOutPreMainID = -1
        lOutPreMainType = 0
        strOutPreMainCode = ""
        ' 1900-01-01 stands for "no date". MakeToOutMain treats any date before 1910 as unset, and
        ' the cancel methods write the same value back.
        dtOutPreMainDate = "1900-01-01"
        strOutPreMainTime = ""
        cOutPreMainQuantity = 0
        lOutPreMainStatus = 0
        strOutPreMainNote = ""
        strOutPrePersonNo = ""
        strDepartmentNo = ""
        lPreCommitFlag = 0
        ' Assigning the string converts it to a Date at midnight on 1900-01-01.
        dtPreCommitDate = "1900-01-01"
        strPreCommitPersonNo = ""
        lPreConfirmFlag = 0
        dtPreConfirmDate = "1900-01-01"
        strPreConfirmPersonNo = ""
        strWareHouseNo = ""
        strPreBuyerNo = ""
        strPreOutCustomerNo = ""
        lOutMainID = -1
        strOutPreMainFlowNo = ""
        cOutPreMainPkgQty = 0
        cOutPreMainWT = 0
        cOutPreMainVol = 0
        dtOrderOutDate = "1900-01-01"
        strPreSendAddr = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strOutPreContractCode = ""
        strPreVenderNo = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strPreBuyerName = ""
        strVenderContactorName = ""
        strBuyAgentName = ""
        strBuyAgentContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        strOutPreMainOrder = ""
        strOutPreBarCode = ""
        strInvoiceCode = ""
        lPickingFlag = 0
        dtPickingDate = "1900-01-01"
        strPickingPerson = ""
        lWMSInnerType = 0
        cOutPreMainFeeWT = 0
        lOutPreMainPalletCount = 0
        strOutFeeGrpNo = ""
        lBillCount = 0
        lMaxBillCount = 0
        lSelectBillStatus = 0
        lOutFeePayType = 0
        lOutPreMainCarType = 0
        strOutPreMainCarNum = ""
        strOutPreMainDriverName = ""
        strOutPreMainDriverTel = ""
    End Sub
    Private Sub SetDefaultNew()

        ClearData(False) '类缺省为新建状态

    End Sub
    ''' <summary>
    ''' Only a freshly loaded record moves to UpdateStatus on change. New or copied objects keep
    ''' NoneStatus, and an object already in UpdateStatus stays there.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.NoneStatus
                'Nothing 
            Case SysObjStatusConstants.UpdateStatus
                'Nothing
            Case SysObjStatusConstants.DataFromDB
                ' After this, setting a field back to its loaded value does not return the object
                ' to DataFromDB.
                lObjStatus = SysObjStatusConstants.UpdateStatus
            Case SysObjStatusConstants.NewButNoSave
                'Nothing
        End Select

    End Sub
    ''' <summary>
    ''' Works only in memory: it fills the three numbers on this object and writes nothing to the
    ''' database.
    ''' </summary>
    Private Sub SubSetFlowNo()

        ' A number is generated only when the field is empty, so calling this again keeps existing
        ' numbers. Each field draws from its own FL_GenerateFlowNo sequence.
        If strOutPreMainFlowNo.Length = 0 Then
            ' FL_GenerateFlowNo is called once per empty field, so an object with all three
            ' already filled makes no call.
            strOutPreMainFlowNo = G_objService.FL_GenerateFlowNo(1003, "")
        End If
        If strOutPreBarCode.Length = 0 Then
            strOutPreBarCode = G_objService.FL_GenerateFlowNo(1013, "")
        End If
        If strOutPreMainOrder.Length = 0 Then
            strOutPreMainOrder = G_objService.FL_GenerateFlowNo(1007, "")
        End If

    End Sub
    '配货完成，生成实际出库单
    Public Function MakeToOutMain(ByVal lMyOutPreMainID As Integer) As Boolean

        ' Becomes False only when the line copy fails; a failed header save leads to False on its
        ' own path.
        Dim blnSuccess As Boolean = True
        Dim strSQL As String = ""

        ' Readiness is checked from the item tables before the header is loaded. A plan with
        ' unallocated or out-of-stock lines is refused before anything is written.
        If SubCheckReadyOutMain(lMyOutPreMainID) = False Then
            Return False
        End If

        ' The full LoadFromDB is used, so this object ends in DataFromDB holding the plan's
        ' fields, which the rest of the method copies.
        If LoadFromDB(lMyOutPreMainID) = False Then
            Return False
        End If

        ' An outbound record needs both customer and warehouse.
        If strPreOutCustomerNo.Length = 0 Or strWareHouseNo.Length = 0 Then
            strErrorMsg = "委托客户和所属仓库不能为空!"
            Return False
        End If

        ' An OutMainID above zero means this plan has already produced an outbound record.
        If lOutMainID > 0 Then
            strErrorMsg = "此定单已出库，不可进行出库处理!"
            Return False
        End If

        ' A fresh WMSOutMain gets the shared service and is filled field by field from the loaded
        ' plan.
        Dim objOutMain As New WMSOutMain
        objOutMain.SetService(G_objService)
        objOutMain.OrderBillID = lOrderBillID
        objOutMain.OutMainType = lOutPreMainType
        ' The outbound date comes from OrderOutDate, not from OutPreMainDate.
        objOutMain.OutMainDate = dtOrderOutDate
        ' An OrderOutDate still at the 1900-01-01 default, or anything before 1910, is replaced by
        ' the current time.
        If objOutMain.OutMainDate < #1/1/1910# Then objOutMain.OutMainDate = Now()
        objOutMain.OutMainCode = strOutPreMainCode
        ' The same LG_GetParaStr(101) value is recorded as the person in picking and confirm too.
        objOutMain.OutPersonNo = G_objService.LG_GetParaStr(101)
        ' The new outbound header starts with status 1.
        objOutMain.OutMainStatus = 1
        objOutMain.DepartmentNo = strDepartmentNo
        objOutMain.BuyerNo = strPreBuyerNo
        objOutMain.OutCustomerNo = strPreOutCustomerNo
        objOutMain.WareHouseNo = strWareHouseNo
        ' The outbound making date is the time of this call, not the plan's MakingDate.
        objOutMain.MakingDate = Now()
        objOutMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOutMain.BuyAgentContactor = strBuyAgentContactor
        objOutMain.BuyAgentEmail = strBuyAgentEmail
        objOutMain.BuyAgentFax = strBuyAgentFax
        objOutMain.BuyAgentNo = strBuyAgentNo
        objOutMain.BuyAgentTel = strBuyAgentTel
        ' Several names change on the way: PreBuyerName becomes BuyerName, PreOutCustomerNo
        ' becomes OutCustomerNo, and the driver fields become OutMainDriveName and
        ' OutMainDriveTel.
        objOutMain.BuyerName = strPreBuyerName
        objOutMain.VenderContactorName = strVenderContactorName
        objOutMain.BuyAgentName = strBuyAgentName
        objOutMain.BuyAgentContactorName = strBuyAgentContactorName
        objOutMain.TruckCompanyName = strTruckCompanyName
        objOutMain.CustomerCode = strCustomerCode
        objOutMain.TransportCode = strTransportCode
        objOutMain.OutMainOrder = strOutPreMainOrder
        objOutMain.OutBarCode = strOutPreBarCode
        objOutMain.InvoiceCode = strInvoiceCode
        objOutMain.OutMainTime = strOutPreMainTime
        objOutMain.OutMainNote = strOutPreMainNote
        objOutMain.SendAddr = strPreSendAddr
        objOutMain.OutContractCode = strOutPreContractCode
        objOutMain.VenderTel = strVenderTel
        objOutMain.VenderFax = strVenderFax
        objOutMain.VenderEmail = strVenderEmail
        objOutMain.CustomerContactor = strCustomerContactor
        objOutMain.CustomerTel = strCustomerTel
        objOutMain.CustomerFax = strCustomerFax
        objOutMain.CustomerEmail = strCustomerEmail
        ' The outbound inner type is set to 10 whatever the plan's own WMSInnerType holds.
        objOutMain.WMSInnerType = 10
        objOutMain.OutFeeGrpNo = strOutFeeGrpNo
        objOutMain.OutFeePayType = lOutFeePayType
        objOutMain.OutMainCarNum = strOutPreMainCarNum
        objOutMain.OutMainCarType = lOutPreMainCarType
        objOutMain.OutMainDriveName = strOutPreMainDriverName
        objOutMain.OutMainDriveTel = strOutPreMainDriverTel
        objOutMain.OutMainPalletCount = lOutPreMainPalletCount
        ' If the outbound header cannot be saved, nothing else is written and the method returns
        ' False.
        If objOutMain.SaveToDB = True Then

            ' The new OutMainID is stored on the plan, in memory and in the database, before any
            ' item is copied. From here on a second call is refused by the OutMainID check above,
            ' even if a later step in this method does not complete.
            lOutMainID = objOutMain.OutMainID
            ' The method goes on to copy items whatever this update returns.
            strSQL = "Update WMSOutPreMain Set OutMainID=" & objOutMain.OutMainID.ToString & " Where OutPreMainID=" & lMyOutPreMainID
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' Items are built from the allocation details, not from the plan lines, so one plan
            ' line allocated from two pallet details gives two outbound lines.
            blnSuccess = SubMakeOutPreItemToOutItem(lMyOutPreMainID, objOutMain.OutMainID)
            If blnSuccess = False Then
                strErrorMsg = "生成出库明细错误!"
                ' On this path the outbound header and the plan's OutMainID already exist; the
                ' batch, pallet release, totals and fees below are skipped.
                Return False
            End If

            ' These four statements are joined with vbCrLf and sent as one DB_ExecUpdateSQL batch.
            ' Plan lines and order fees get the OutMainID, the plan status becomes 10, and pallets
            ' are touched.
            strSQL = "Update WMSOutPreItem Set OutMainID=" & objOutMain.OutMainID.ToString & " Where OutPreMainID=" & lMyOutPreMainID & vbCrLf
            strSQL &= "Update SvcOrderFee Set OutMainID=" & objOutMain.OutMainID.ToString & " Where OutPreMainID=" & lMyOutPreMainID & vbCrLf
            strSQL &= " Update WMSOutPreMain Set OutPreMainStatus=10  Where OutPreMainID=" & lMyOutPreMainID & vbCrLf

            ' Only pallets behind allocation details with PrePalletDtlID > 0 get a new ChangeDate.
            ' Details not allocated from a pallet are left out of the subquery.
            strSQL &= "Update WMSPallet Set ChangeDate=GetDate() Where PalletID In (Select PalletID From WMSOutPreItemDtl,WMSPalletDtl,WMSOutPreItem Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PrePalletDtlID>0 And WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ")"
            ' The batch result is not read; the method goes on to the pallet release either way.
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' This has to run after SubMakeOutPreItemToOutItem. It finds its pallet details by
            ' selecting WMSOutItem rows for this OutMainID, so before the items exist it would
            ' find nothing to release.
            Call SubMakePalletDtlRelease(objOutMain.OutMainID)

            '执行系统自动执行程序
            Call SubExecScript(G_objService, 98110, lMyOutPreMainID, objOutMain.OutMainID, -1)

            ' Outbound totals are recomputed only after all lines are copied and the pallets
            ' released.
            objOutMain.CheckTotal(lOutMainID)

            ' Order-bill checks run only when the plan belongs to an order bill.
            If objOutMain.OrderBillID > 0 Then
                Dim objFun As New WMSFunMain
                objFun.SetService(G_objService)
                ' MakeCheckOBLOut gets 0 and the order bill ID copied from the plan.
                objFun.MakeCheckOBLOut(0, objOutMain.OrderBillID)
            End If

            ' Fees are made only when system value 21062 is above zero. System value 21065 and
            ' SelectBillStatus above zero switch on the two MakeFee flags.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21062)) > 0 Then

                Dim blnJudgeFeeWt As Boolean = False
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21065)) > 0 Then
                    blnJudgeFeeWt = True
                End If
                Dim blnSelectBillStatus As Boolean = False
                If lSelectBillStatus > 0 Then
                    blnSelectBillStatus = True
                End If

                ' MakeFee gets the outbound ID, the plan ID and the two flags worked out above.
                objOutMain.MakeFee(objOutMain.OutMainID, lMyOutPreMainID, blnJudgeFeeWt, blnSelectBillStatus)
            End If

            '自动计算平均价格
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21041)) > 0 Then
                ' SubCacuAvgPri recalculates the average price once per distinct cargo number on
                ' the plan.
                Call SubCacuAvgPri(lMyOutPreMainID)
            End If

            ' The B2C log text uses the flow number loaded at the start of this method.
            Call SubMakeB2COutLog(lMyOutPreMainID)

            ' Once the header and lines are saved, the method returns True whatever the release,
            ' script, totals, fee, average-price and log steps did.
            Return True
        End If

        ' Reached only when the outbound header fails to save; ErrorMessage is not filled from
        ' objOutMain on this path.
        Return False

    End Function
    '配货完成，取消生成实际出库单
    Public Function MakeToOutMainCancel(ByVal lMyOutPreMainID As Integer) As Boolean

    End Function

    ' CODE 适用于WMSOutPreMain 日志记录开始
    Private Sub SubMakeLogDelete()

        Dim strLog As String

        ' Trim turns the integer ID into text. Each group in the log ends with a | separator.
        strLog = "(Delete WMSOutPreMain) -- IDs:" & Trim(lOutPreMainID) & "|"

        ' The label InMainCode heads three different groups: customer and transport codes, then
        ' plan code and buy agent, then buyer and truck company.
        strLog = strLog & " InMainCode=" & Trim(strCustomerCode) & "," & Trim(strTransportCode) & "|"

        strLog = strLog & " InMainCode=" & Trim(strOutPreMainCode) & "," & Trim(strBuyAgentNo) & "," & Trim(strBuyAgentName) & "|"
        strLog = strLog & " InMainCode=" & Trim(strPreBuyerNo) & "," & Trim(strPreBuyerName) & "," & Trim(strTruckCompanyName) & "|"
        ' dtMakingDate is turned into text by VB's default Date conversion, not by the yyyy-MM-dd
        ' format of the SQL builders.
        strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLog = strLog & " Object=" & Trim(strWareHouseNo) & "," & Trim(strPreOutCustomerNo) & "|"
        strLog = strLog & " PCS=" & cOutPreMainQuantity & "|"

        ' The order bill, plan and outbound IDs go into their own arguments of G_MakeLogWMS, with
        ' -1 and empty strings in the other slots.
        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, strLog, lOrderBillID, -1, -1, lOutPreMainID, lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub
    ''' <summary>
    ''' Writes a change log comparing the stored record with the values in memory. It must be called
    ''' before the record is saved: after saving, the freshly loaded copy equals memory and nothing
    ''' is logged.
    ''' </summary>
    Private Sub SubMakeLogUpdate()
        Dim strLog As String
        Dim strExplain As String

        ' Logging only happens for a stored record (ID > 0) and only once a setter that raises
        ' bContentChange has changed a value.
        If lOutPreMainID > 0 And bContentChange = True Then

            ' A second instance holds the stored values, so this object's own fields and status
            ' are not disturbed by the comparison load.
            Dim objOutPreMain As New WMSOutPreMain

            objOutPreMain.SetService(G_objService)
            ' The load result is not read. If it fails, that instance is cleared and every
            ' compared field shows a change from blank.
            objOutPreMain.LoadFromDB(lOutPreMainID)
            ' The ID starts the text, so a run where none of the nine fields differ still logs the
            ' ID alone.
            strLog = " ID=" & lOutPreMainID.ToString
            ' Only these nine fields are compared. Other changes pass without a log line.
            If objOutPreMain.OutPreMainCode <> strOutPreMainCode Then
                strLog = strLog & "订单编号:" & objOutPreMain.OutPreMainCode & "—>" & strOutPreMainCode
            End If
            If objOutPreMain.OutPreMainDate <> dtOutPreMainDate Then
                ' Both dates are turned into text by VB's default conversion in this message.
                strLog = strLog & " 订单日期:" & objOutPreMain.OutPreMainDate & "—>" & dtOutPreMainDate
            End If
            If objOutPreMain.OutPreMainQuantity <> cOutPreMainQuantity Then
                strLog = strLog & " 合计PCS:" & objOutPreMain.OutPreMainQuantity & "—>" & cOutPreMainQuantity
            End If
            If objOutPreMain.WareHouseNo <> strWareHouseNo Then
                strLog = strLog & " 操作仓库:" & objOutPreMain.WareHouseNo & "—>" & strWareHouseNo
            End If
            If objOutPreMain.PreOutCustomerNo <> strPreOutCustomerNo Then
                strLog = strLog & " 委托客户:" & objOutPreMain.PreOutCustomerNo & "—>" & strPreOutCustomerNo
            End If
            If objOutPreMain.BuyAgentName <> strBuyAgentName Then
                strLog = strLog & " 送货单位:" & objOutPreMain.BuyAgentName & "—>" & strBuyAgentName
            End If
            If objOutPreMain.TruckCompanyName <> strTruckCompanyName Then
                strLog = strLog & " 运输公司:" & objOutPreMain.TruckCompanyName & "—>" & strTruckCompanyName
            End If
            If objOutPreMain.TransportCode <> strTransportCode Then
                strLog = strLog & " 运单号:" & objOutPreMain.TransportCode & "—>" & strTransportCode
            End If
            If objOutPreMain.CustomerCode <> strCustomerCode Then
                strLog = strLog & " 客户订单号:" & objOutPreMain.CustomerCode & "—>" & strCustomerCode
            End If
            ' Each difference was added as old—>new, so a warehouse change on plan 42 logs the
            ' prefix followed by ID=42 操作仓库:W1—>W2.
            strExplain = "出库计划修改记录:" & strLog
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, strExplain, lOrderBillID, -1, -1, lOutPreMainID, lOutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
        End If
    End Sub
    ' CODE 结束

    '先进先出自动配货
    Public Function MakeAllocateAuto(ByVal lType As Integer, ByVal lKeyID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean
        Dim objRecord As Recordset, strSQL As String
        Dim objOutItem As WMSOutPreItem
        Dim blnSuccess As Boolean
        ' LoadDataFromDB fills this object's fields without touching ObjStatus. The ID is set by
        ' hand on the next lines.
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        ' strAttSQL and strOrderBy go unchanged to every line's MakeItemAllocateAuto call, so the
        ' sort order is chosen once per plan.
        If strOrderBy.Length = 0 Then
            ' An empty sort order falls back to system value 20908.
            strOrderBy = G_objService.DB_GetSystemValue(20908)
        End If
        ' Set by hand because LoadDataFromDB does not read OutPreMainID; the queries below build
        ' on it.
        lOutPreMainID = lKeyID '事先装载好
        '仓库、客户不能为空
        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划仓库和委托客户不能为空，请检查！"
            Return False
        End If
        blnSuccess = True
        ' The message is cleared here so that, after this point, it holds only this run's line
        ' errors.
        strErrorMsg = ""
        ' This check comes after the message was cleared, so its text stands alone.
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可自动配货！"
            Return False
        End If
        ' 对该主单下的所有货物做自动配货
        strSQL = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        ' This first query only proves the plan has lines; its recordset is replaced by the
        ' open-lines query below.
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' A plan whose lines are all fully allocated passes this check, then hands nothing to the
        ' allocator and returns True.
        If objRecord.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可自动配货！"
            Return False
        End If

        objOutItem = New WMSOutPreItem
        objOutItem.SetService(G_objService)

        ' Only lines with OutPreItemQty - ReadyItemQty > 0 are handed to the allocator. A rerun
        ' touches only what is still open, and fully allocated lines are skipped.
        objRecord = G_objService.DB_ExecSelectSQL("Select OutPreItemID From WMSOutPreItem Where (WMSOutPreItem.OutPreMainID=" & lKeyID & ") And (OutPreItemQty-ReadyItemQty)>0", False)
        While objRecord.EOF = False
            objOutItem.ClearData(False)
            ' One item object is reused for every line, so ClearData runs first to drop the
            ' previous line's values.
            If objOutItem.MakeItemAllocateAuto(lType, objRecord.Fields("OutPreItemID").Value, strAttSQL, strOrderBy) = False Then
                ' A failing line does not stop the loop. Each message is appended with a <BR>
                ' separator, and the method returns False if any line failed.
                strErrorMsg &= objOutItem.ErrorMessage & "<BR>"
                blnSuccess = False
            End If
            objRecord.MoveNext()
        End While

        ' True when every open line allocated, or when no line was open.
        Return blnSuccess
    End Function
    '取消配货
    Public Function MakeAllocateCancel(ByVal lKeyID As Integer) As Boolean
        ' Cancels allocation on every line of a plan that has not shipped, including lines with
        ' nothing allocated.
        Dim objOutItem As WMSOutPreItem
        Dim objRecord As Recordset
        Dim strSQL As String
        ' Read through LoadDataFromDB like the other workflow methods, so ObjStatus stays as it
        ' was.
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID '事先装载好
        ' Only the shipped check applies: a picked or confirmed plan can still have its allocation
        ' cancelled here.
        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可取消配货！"
            Return False
        End If
        objOutItem = New WMSOutPreItem
        objOutItem.SetService(G_objService)

        strSQL = "SELECT OutPreItemID FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRecord.EOF = False
            objOutItem.ClearData(False)
            ' Each line's return value is not read, so True here means only that the plan was
            ' loaded and not shipped.
            objOutItem.MakeItemAllocateCancel(objRecord.Fields("OutPreItemID").Value)
            objRecord.MoveNext()
        End While
        Return True
    End Function
    '根据指定的PalletDtl配货
    Public Function MakeAllocatePalletDtlCon(ByVal lMyOutPreMainID As Integer, ByVal lPalletDtlID As Integer, ByVal lQty As Decimal, Optional ByVal lFromPlanePltDtlID As Integer = -1) As Boolean
        '先根据出库主单及数量配出库计划细单，再配货
        Dim objOutItem As WMSOutPreItem
        ' Plan header, pallet detail and inbound line must agree before a new plan line is created
        ' and allocated to the given pallet detail.
        Dim objInItem As WMSInItem
        Dim objOutMain As New WMSOutPreMain
        Dim blnSuccess As Boolean
        Dim strSQL As String
        Dim objRecord As Recordset

        objOutMain.SetService(G_objService)

        ' The plan is read into a separate object, so this instance's own fields are not changed
        ' by this method.
        If objOutMain.LoadFromDB(lMyOutPreMainID) Then
            ' These checks read the separately loaded plan, not this object's fields.
            If objOutMain.PreOutCustomerNo.Length = 0 Or objOutMain.WareHouseNo.Length = 0 Then
                strErrorMsg = "出库计划的客户和仓库不能为空!"
                Return False
            End If
            If objOutMain.OutMainID > 0 Then
                strErrorMsg = "出库计划已经出库，不可配货!"
                Return False
            End If

            ' One row joins the pallet detail to its inbound line and inbound header, giving the
            ' owner customer and warehouse, the usable quantity and every WMSInItem column.
            strSQL = "Select WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,(WMSPalletDtl.PalletInCount-WMSPalletDtl.AllocateQty) AS PltUsableQty,WMSInItem.* From WMSPalletDtl,WMSInItem,WMSInMain Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
            objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)

            If objRecord.EOF Then
                strErrorMsg = "未找到PalletDtlID=" & lPalletDtlID & "，不可配货!"
                Return False
            End If

            ' The pallet's inbound customer and warehouse must equal the plan's customer and
            ' warehouse.
            If (G_objService.SB_MyTrim(objRecord.Fields("InCustomerNo").Value) <> objOutMain.PreOutCustomerNo) Or (G_objService.SB_MyTrim(objRecord.Fields("WareHouseNo").Value) <> objOutMain.WareHouseNo) Then
                strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                Return False
            End If

            ' A quantity of zero or less means "take everything usable". Usable is PalletInCount -
            ' AllocateQty: with 100 in and 30 already allocated, 0 becomes 70, and 80 is refused.
            If lQty <= 0 Then
                ' If nothing on the pallet detail is usable, the quantity stays 0 here.
                lQty = G_objService.SB_MyVal(objRecord.Fields("PltUsableQty").Value)
            ElseIf lQty > G_objService.SB_MyVal(objRecord.Fields("PltUsableQty").Value) Then
                strErrorMsg = "配货数量不能大于可配数量(" & lQty & ":" & G_objService.SB_MyVal(objRecord.Fields("PltUsableQty").Value) & ")!"
                Return False
            End If

            objInItem = New WMSInItem
            objInItem.SetService(G_objService)
            ' The InItemID comes from the row just read, which was joined on it.
            objInItem.LoadFromDB(objRecord.Fields("InItemID").Value)

            ' For plan type 8 the pallet's goods must already appear as a line of the same
            ' OrderBillID with enough open quantity. The match is on cargo, style and code
            ' numbers, match numbers 1-7 and match types 1-2.
            If objOutMain.OutPreMainType = 8 Then
                strSQL = "Select OutPreItemQty,ReadyItemQty From WMSOutPreItem Where "
                strSQL &= " WMSOutPreItem.OutPreItemCargoNo='" & G_objService.SB_FormatSQLString(objInItem.InItemCargoNo) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemStyleNo='" & G_objService.SB_FormatSQLString(objInItem.InItemStyleNo) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemCodeNo='" & G_objService.SB_FormatSQLString(objInItem.InItemCodeNo) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch1No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch1No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch2No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch2No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch3No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch3No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch4No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch4No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch5No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch5No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch6No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch6No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch7No='" & G_objService.SB_FormatSQLString(objInItem.InItemMatch7No) & "'"
                strSQL &= " And WMSOutPreItem.OutPreItemMatch1Type=" & objInItem.InItemMatch1Type
                strSQL &= " And WMSOutPreItem.OutPreItemMatch2Type=" & objInItem.InItemMatch2Type
                ' The match is limited to lines of the plan's own order bill ID, so a plan with
                ' OrderBillID -1 is compared against lines holding -1.
                strSQL &= " And WMSOutPreItem.OrderBillID = " & objOutMain.OrderBillID

                objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)

                ' If several lines match, only the first row returned is checked against the
                ' quantity.
                If objRecord.EOF Then
                    strErrorMsg = "未在托单中发现对应的货物,不可配货!"
                    Return False
                End If

                ' Open quantity is OutPreItemQty minus ReadyItemQty: with 100 planned and 60
                ' ready, 40 is open, so a request of 50 is refused.
                If lQty > (G_objService.SB_MyVal(objRecord.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(objRecord.Fields("ReadyItemQty").Value)) Then
                    strErrorMsg = "配货数量大于托单货物数量,不可配货!"
                    Return False
                End If
            End If

            ' Every call adds a new plan line for the pallet quantity. It never adds to an
            ' existing line.
            objOutItem = New WMSOutPreItem
            objOutItem.SetService(G_objService)

            ' The new line belongs to the given plan ID, not to this object's own ID.
            objOutItem.OutPreMainID = lMyOutPreMainID
            objOutItem.OutPreItemCargoNo = objInItem.InItemCargoNo
            ' MakeDefFromMaterial runs once the cargo number is set and before the copied fields.
            ' The assignments that follow therefore override whatever defaults it fills in.
            objOutItem.MakeDefFromMaterial()
            ' The planned quantity equals the lQty that is passed to the allocation below.
            objOutItem.OutPreItemQty = lQty
            objOutItem.OutPreItemColor = objInItem.InItemColor
            objOutItem.OutPreItemCode = objInItem.InItemCode
            objOutItem.OutPreItemHSCode = objInItem.InItemHSCode
            objOutItem.OutPreItemStyleNo = objInItem.InItemStyleNo
            objOutItem.OutPreItemCodeNo = objInItem.InItemCodeNo
            objOutItem.OutPreItemMatch1No = objInItem.InItemMatch1No
            objOutItem.OutPreItemMatch2No = objInItem.InItemMatch2No
            objOutItem.OutPreItemMatch3No = objInItem.InItemMatch3No
            objOutItem.OutPreItemMatch4No = objInItem.InItemMatch4No
            objOutItem.OutPreItemMatch5No = objInItem.InItemMatch5No
            objOutItem.OutPreItemMatch6No = objInItem.InItemMatch6No
            objOutItem.OutPreItemMatch7No = objInItem.InItemMatch7No
            objOutItem.OutPreItemCargoName = objInItem.InItemCargoName
            objOutItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage
            objOutItem.OutPreItemLength = objInItem.InItemLength
            objOutItem.OutPreItemHeight = objInItem.InItemHeight
            objOutItem.OutPreItemWidth = objInItem.InItemWidth
            objOutItem.OutPreItemVolumn = objInItem.InItemVolumn
            objOutItem.OutPreItemWeight = objInItem.InItemWeight
            objOutItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage
            ' Price and unit sizes come from the inbound line that holds the goods.
            objOutItem.OutPreItemPri = objInItem.InItemPri
            ' Amount, volume and weight totals are unit value times quantity. Example: price 2.5
            ' and quantity 40 give an amount of 100.
            objOutItem.OutPreItemAmount = objOutItem.OutPreItemPri * objOutItem.OutPreItemQty
            ' Example: unit volume 0.02 and quantity 40 give a total volume of 0.8.
            objOutItem.OutPreItemTolVol = objOutItem.OutPreItemVolumn * objOutItem.OutPreItemQty
            objOutItem.OutPreItemTolWt = objOutItem.OutPreItemWeight * objOutItem.OutPreItemQty

            If objOutItem.SaveToDB Then
                ' Allocation needs the OutPreItemID that SaveToDB has just assigned, so it can
                ' only come after a successful save.
                blnSuccess = objOutItem.MakeItemAllocatePalletDtl(objOutItem.OutPreItemID, lPalletDtlID, lQty, lFromPlanePltDtlID, -1, True)
                If blnSuccess = True Then
                    Return True
                Else
                    ' On either failure path the item's message replaces this object's error text.
                    strErrorMsg = objOutItem.ErrorMessage
                    Return False
                End If
            Else
                strErrorMsg = objOutItem.ErrorMessage
                Return False
            End If

        Else
            strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
            Return False
        End If

    End Function
    ''' <summary>
    ''' Relies on the lOutMainID that Delete loaded just before; the key is used only for the fee
    ''' query.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean

        ' A plan linked to an actual outbound cannot be deleted.
        If lOutMainID > 0 Then
            strErrorMsg = "已经生成实际出库，不可删除!"
            Return False
        End If

        Dim objRecord As Recordset
        Dim strSQL As String

        ' Any order fee row pointing at the plan also blocks deletion.
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where (SvcOrderFee.OutPreMainID=" & lKey & ")"
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' One fee row is enough; the recordset is closed before returning.
        If objRecord.EOF = False Then
            objRecord.Close()
            strErrorMsg = "此出库计划信息有费用记录,不能删除!"
            Return False
        End If

        objRecord.Close()
        Return True

    End Function
    '汇总
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim objOutPreMain As New WMSOutPreMain
        Dim strSQL As String

        ' If the plan cannot be loaded the Sub does nothing and reports nothing.
        objOutPreMain.SetService(G_objService)

        ' The plan is loaded into a separate object only to confirm it exists and to read its
        ' OrderBillID.
        If objOutPreMain.LoadFromDB(lKeyID) Then

            ' Totals are recomputed in the database from the lines, not from memory, so this
            ' object's own total fields are not refreshed. ISNULL turns a plan with no lines into
            ' zeros.
            strSQL = "Update WMSOutPreMain Set OutPreMainQuantity=(Select ISNULL(SUM(OutPreItemQty), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strSQL &= "OutPreMainPkgQty=(Select ISNULL(SUM(OutPrePackageQty), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strSQL &= "OutPreMainWT=(Select ISNULL(SUM(OutPreItemTolWT), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            strSQL &= "OutPreMainVol=(Select ISNULL(SUM(OutPreItemTolVol), 0) From WMSOutPreItem Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID),"
            ' BillCount counts the B2C express orders linked to the plan.
            strSQL &= "BillCount=(Select ISNULL(Count(*), 0) From B2CExpress Where B2CExpress.OutPreMainID=" & lKeyID & ")"
            strSQL &= " Where WMSOutPreMain.OutPreMainID=" & lKeyID
            ' The update result is not read; the order-bill step below runs either way.
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' Order-bill quantities are refreshed only when the plan belongs to an order bill.
            If objOutPreMain.OrderBillID > 0 Then
                Dim objWMSFun As New WMSFunMain
                objWMSFun.SetService(G_objService)
                ' MakeOBLTotalQty gets False and the order bill ID read from the loaded copy.
                objWMSFun.MakeOBLTotalQty(False, objOutPreMain.OrderBillID) '弹性单证清单
            End If

        End If

    End Sub
    '合并货物
    Public Function MakeCombineItem(ByVal lMyOutPreMainID As Integer) As Boolean
        ' Folds lines with equal cargo, style and code numbers into one line per combination. Only
        ' allowed while the plan is neither shipped nor allocated.
        Dim objSQLOutPreItem As New WMSOutPreItem
        Dim strSQL As String
        Dim objSQLOutPreMain As New WMSOutPreMain
        Dim objOutPreItem As WMSOutPreItem
        Dim objOutPreMain As WMSOutPreMain
        Dim objRecord As Recordset
        objOutPreMain = objSQLOutPreMain
        objOutPreItem = objSQLOutPreItem

        objOutPreItem.SetService(G_objService)
        objOutPreMain.SetService(G_objService)

        If objOutPreMain.LoadFromDB(lMyOutPreMainID) Then
            '出库主单不能已出库，否则不能返回
            If objOutPreMain.OutMainID > 0 Then
                strErrorMsg = "该订单已实际出库，不可操作！"
                Return False
            End If

            ' Sorting by cargo, style and code numbers puts duplicate lines next to each other.
            ' The loop below only compares each row with the line kept just before it.
            strSQL = "Select * From WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID & " Order By OutPreItemCargoNo,OutPreItemStyleNo,OutPreItemCodeNo"
            objRecord = New Recordset
            ' DB_GetRecordSet fills the new recordset with a static, read-only cursor.
            G_objService.DB_GetRecordSet(objRecord, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            ' A plan with no lines counts as merged and returns True.
            If objRecord.EOF Then Return True

            ' Merging is refused as soon as any line has an allocation. Merged quantities would no
            ' longer match the allocation details hanging off the deleted rows.
            While objRecord.EOF = False
                ' ReadyItemQty is read as trimmed text and compared with 0 through VB's implicit
                ' conversion.
                If G_objService.SB_MyTrim(objRecord.Fields("ReadyItemQty").Value) > 0 Then
                    strErrorMsg = "此订单货物已配货，不可操作！"
                    Return False
                End If
                objRecord.MoveNext()
            End While

            ' MoveFirst needs the static cursor opened above. The readiness pass has already
            ' walked to EOF.
            objRecord.MoveFirst()
            While objRecord.EOF = False

                ' A row matching the last kept line on cargo, style and code number is folded into
                ' it and its own row is deleted. Any other row is loaded and becomes the new kept
                ' line. Example: A(10), A(5), B(3) ends as A(15) and B(3).
                If G_objService.SB_MyTrim(objRecord.Fields("OutPreItemCargoNo").Value) = objOutPreItem.OutPreItemCargoNo And G_objService.SB_MyTrim(objRecord.Fields("OutPreItemStyleNo").Value) = objOutPreItem.OutPreItemStyleNo And G_objService.SB_MyTrim(objRecord.Fields("OutPreItemCodeNo").Value) = objOutPreItem.OutPreItemCodeNo Then
                    ' Only piece quantity, package quantity and amount are added. Other fields of
                    ' the kept line stay as they were, including per-line totals such as weight
                    ' and volume.
                    objOutPreItem.OutPreItemQty = objOutPreItem.OutPreItemQty + CDbl(G_objService.SB_MyTrim(objRecord.Fields("OutPreItemQty").Value))
                    ' Each trimmed text value is converted with CDbl before it is added.
                    objOutPreItem.OutPrePackageQty = objOutPreItem.OutPrePackageQty + CDbl(G_objService.SB_MyTrim(objRecord.Fields("OutPrePackageQty").Value))
                    objOutPreItem.OutPreItemAmount = objOutPreItem.OutPreItemAmount + CDbl(G_objService.SB_MyTrim(objRecord.Fields("OutPreItemAmount").Value))
                    ' The kept line is saved after every merged row, before that row is deleted,
                    ' so each step first leaves the summed line in the database.
                    objOutPreItem.SaveToDB()
                    strSQL = "Delete From WMSOutPreItem Where OutPreItemID=" & G_objService.SB_MyTrim(objRecord.Fields("OutPreItemID").Value) & vbCrLf
                    ' The merged row is removed by a direct DELETE, not through
                    ' WMSOutPreItem.Delete as in this class's Delete method.
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                    ' The log names the kept line's cargo, style and code numbers and the quantity
                    ' of the row just merged.
                    Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "(WMSOutPreMain)出库计划货物信息(OutPreItem)合并！品名：" & objOutPreItem.OutPreItemCargoNo + " 型号：" + objOutPreItem.OutPreItemStyleNo + " 批号：" + objOutPreItem.OutPreItemCodeNo + " 数量：" & G_objService.SB_MyTrim(objRecord.Fields("OutPreItemQty").Value), -1, -1, -1, lMyOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
                Else
                    ' Loading a new kept line replaces the object's values; each earlier merge was
                    ' already saved, so nothing of the previous kept line is lost.
                    objOutPreItem.LoadFromDB(objRecord.Fields("OutPreItemID").Value)
                End If

                objRecord.MoveNext()
            End While

            ' The last kept line is saved again if its status shows changes. Lines that merged
            ' nothing were only loaded and are left as they are.
            If objOutPreItem.ObjStatus <> SysObjStatusConstants.NoneStatus Then
                objOutPreItem.SaveToDB()
            End If

            Return True
        Else
            strErrorMsg = "数据装载错误！"
            Return False
        End If
    End Function
    '出库拣货
    Public Function MakeOutPicking(ByVal lKeyID As Integer) As Boolean
        Dim objRecord As Recordset, objRecord2 As Recordset
        Dim strSQL As String
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID '事先装了数据
        '仓库和客户不能为空
        If strWareHouseNo.Length = 0 Or strPreOutCustomerNo.Length = 0 Then
            strErrorMsg = "出库计划信息不完整，请检查！"
            Return False
        End If
        ' Only 1 blocks a repeat; any other flag value is treated as not picked.
        If lPickingFlag = 1 Then
            strErrorMsg = "该订单为已拣货，不可重复操作！"
            Return False
        End If
        ' With system value 21061 above zero, a shipping-confirmed plan can neither be picked nor
        ' have its picking cancelled.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21061)) > 0 Then
            If lPreConfirmFlag = 1 Then
                strErrorMsg = "该订单已发货确认，不可拣货！"
                Return False
            End If
        End If

        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可拣货！"
            Return False
        End If
        '所有主单下的货物必须是已配完的才可以出库
        strSQL = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        ' All columns are selected because the loop reads quantities, the cargo number and the
        ' line ID.
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRecord.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可拣货！"
            Return False
        End If
        While objRecord.EOF = False
            Dim readyPkgQty As Decimal
            Dim outPrePkgQty As Decimal
            Dim outPreItemQty As Decimal
            Dim readyItemQty As Decimal
            ' The trimmed text is converted to Decimal by VB on assignment.
            outPrePkgQty = G_objService.SB_MyTrim(objRecord.Fields("OutPrePackageQty").Value)
            outPreItemQty = G_objService.SB_MyTrim(objRecord.Fields("OutPreItemQty").Value)
            readyPkgQty = G_objService.SB_MyTrim(objRecord.Fields("ReadyPkgQty").Value)
            readyItemQty = G_objService.SB_MyTrim(objRecord.Fields("ReadyItemQty").Value)
            ' Picking needs every line allocated exactly. More or less than the planned pieces is
            ' refused.
            If outPreItemQty > readyItemQty Then
                strErrorMsg = "此订单还没有完全配完货，不能确认拣货！"
                Return False
            End If
            If outPreItemQty < readyItemQty Then
                strErrorMsg = "配货数大于订单数，请修改后确认拣货！"
                Return False
            End If

            ' A single line with an empty cargo number blocks the whole plan.
            If G_objService.SB_MyTrim(objRecord.Fields("OutPreItemCargoNo").Value).Length = 0 Then
                strErrorMsg = "货物名为空不能出库！"
                Return False
            End If
            '判断已拣选的序列号数与配货数是否一致
            strSQL = "Select count(*)  from WMSInItemDtl Where  WMSInItemDtl.OutPreItemID=" & G_objService.SB_MyTrim(objRecord.Fields("OutPreItemID").Value)
            ' count(*) returns one row even when nothing matches, so the check below runs for
            ' every line.
            objRecord2 = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRecord2.EOF = False Then
                ' A serial count of zero is accepted, meaning no serials were scanned. Otherwise
                ' the count must equal the planned quantity: with quantity 5, counts 0 and 5 pass
                ' and 3 is refused.
                If objRecord2.Fields(0).Value <> outPreItemQty And objRecord2.Fields(0).Value <> 0 Then
                    strErrorMsg = "货物明细数量与条形码个数不一致,请新增或者删除条形码"
                    Return False
                End If
            End If
            objRecord.MoveNext()
        End While

        ' Only the database row is updated. This object's PickingFlag keeps the value it was
        ' loaded with.
        strSQL = "Update WMSOutPreMain Set PickingFlag=1,PickingDate=GETDATE(),PickingPerson='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where OutPreMainID=" & lOutPreMainID
        ' If the update fails, no log is written and the function ends without a Return, which
        ' gives VB's default False.
        If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "(WMSOutPreMain)确认拣货 N->Y", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If
    End Function
    '出库取消拣货
    Public Function MakeOutPickingCancel(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID '事先装了数据
        ' Only 0 counts as not picked, so any other value can be cancelled. This cancel does not
        ' test OutMainID.
        If lPickingFlag = 0 Then
            strErrorMsg = "此出库计划当前状态为未确认拣货！"
            Return False
        End If

        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21061)) > 0 Then
            If lPreConfirmFlag = 1 Then
                strErrorMsg = "此出库计划已发货确认，不可取消确认拣货！"
                Return False
            End If
        End If

        ' Cancelling writes back the blank values ClearData uses: flag 0, date 1900-01-01 and an
        ' empty person.
        strSQL = "Update WMSOutPreMain Set PickingFlag=0,PickingDate='1900-01-01',PickingPerson='' Where OutPreMainID=" & lOutPreMainID
        ' As with picking, a failed update writes no log and returns the default False.
        If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "(WMSOutPreMain)取消确认拣货 Y->N", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If

    End Function
    '发货确认
    Public Function MakeOutConfirm(ByVal lKeyID As Integer) As Boolean

        Dim objRecord As Recordset, objRecord2 As Recordset
        Dim strSQL As String

        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID '事先装了数据
        ' With system value 21060 above zero, a plan must be picked before its shipping can be
        ' confirmed.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21060)) > 0 Then
            If lPickingFlag = 0 Then
                strErrorMsg = "该订单未拣货确认，不可生成实际出库！"
                Return False
            End If
        End If

        ' Only 1 counts as already confirmed.
        If lPreConfirmFlag = 1 Then
            strErrorMsg = "该订单已发货确认，不可重复操作！"
            Return False
        End If

        If lOutMainID > 0 Then
            strErrorMsg = "该订单已实际出库，不可拣货！"
            Return False
        End If
        '所有主单下的货物必须是已配完的才可以出库
        strSQL = "SELECT * FROM WMSOutPreItem WHERE OutPreMainID=" & lOutPreMainID
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRecord.EOF Then
            strErrorMsg = "该出库计划下没有货物，不可拣货！"
            Return False
        End If
        ' These line checks are the same as for picking, so shipping confirmation enforces exact
        ' allocation, a cargo number and matching serial counts again.
        While objRecord.EOF = False
            Dim readyPkgQty As Decimal
            Dim outPrePkgQty As Decimal
            Dim outPreItemQty As Decimal
            Dim readyItemQty As Decimal
            outPrePkgQty = G_objService.SB_MyTrim(objRecord.Fields("OutPrePackageQty").Value)
            outPreItemQty = G_objService.SB_MyTrim(objRecord.Fields("OutPreItemQty").Value)
            readyPkgQty = G_objService.SB_MyTrim(objRecord.Fields("ReadyPkgQty").Value)
            readyItemQty = G_objService.SB_MyTrim(objRecord.Fields("ReadyItemQty").Value)
            If outPreItemQty > readyItemQty Then
                strErrorMsg = "此订单还没有完全配完货，不能确认拣货！"
                Return False
            End If
            If outPreItemQty < readyItemQty Then
                strErrorMsg = "配货数大于订单数，请修改后确认拣货！"
                Return False
            End If
            If G_objService.SB_MyTrim(objRecord.Fields("OutPreItemCargoNo").Value).Length = 0 Then
                strErrorMsg = "货物名为空不能出库！"
                Return False
            End If
            '判断已拣选的序列号数与配货数是否一致
            strSQL = "Select count(*)  from WMSInItemDtl Where  WMSInItemDtl.OutPreItemID=" & G_objService.SB_MyTrim(objRecord.Fields("OutPreItemID").Value)
            objRecord2 = G_objService.DB_ExecSelectSQL(strSQL, False)
            If objRecord2.EOF = False Then
                If objRecord2.Fields(0).Value <> outPreItemQty And objRecord2.Fields(0).Value <> 0 Then
                    strErrorMsg = "货物明细数量与条形码个数不一致,请新增或者删除条形码"
                    Return False
                End If
            End If
            objRecord.MoveNext()
        End While

        ' As with picking, only the database row is updated, not this object's flag.
        strSQL = "Update WMSOutPreMain Set PreConfirmFlag=1,PreConfirmDate=GETDATE(),PreConfirmPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where OutPreMainID=" & lOutPreMainID
        ' A failed update writes no log and the function returns the default False.
        If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "(WMSOutPreMain)发货确认 N->Y", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If

    End Function
    '出库发货确认取消
    Public Function MakeOutConfirmCancel(ByVal lKeyID As Integer) As Boolean
        Dim strSQL As String

        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        lOutPreMainID = lKeyID '事先装了数据

        ' Unlike MakeOutPickingCancel, this cancel does not test system value 21061 or the picking
        ' flag.
        If lPreConfirmFlag = 0 Then
            strErrorMsg = "此出库计划当前状态为未发货确认！"
            Return False
        End If

        If lOutMainID > 0 Then
            strErrorMsg = "此出库计划已实际出库，不可取消发货确认！"
            Return False
        End If

        ' The blank values match ClearData's: flag 0, date 1900-01-01 and an empty person. lKeyID
        ' equals the lOutPreMainID set above.
        strSQL = "Update WMSOutPreMain Set PreConfirmFlag=0,PreConfirmDate='1900-01-01',PreConfirmPersonNo='' Where OutPreMainID=" & lKeyID

        If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, "(WMSOutPreMain)取消发货确认 Y->N", -1, -1, -1, lOutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If

    End Function
    '全部货物完成批发出库后，释放库区空间和明细层数量
    Private Function SubMakePalletDtlRelease(ByVal lMyOutMainID As Integer) As Boolean
        Dim objLocation As New MTLocation
        Dim objSave As New WMSPalletDtl
        Dim lPalletDtlID As Integer
        Dim objRecord As Recordset
        Dim strSQL As String

        ' Both helpers get the shared service and are reused for every pallet detail.
        objLocation.SetService(G_objService)
        objSave.SetService(G_objService)
        ' Grouping by PalletDtlID releases each pallet detail once, even when several outbound
        ' lines came from it.
        strSQL = "Select PalletDtlID From WMSOutItem Where (WMSOutItem.OutMainID=" & lMyOutMainID & ")  Group By PalletDtlID"
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRecord.EOF = False
            lPalletDtlID = G_objService.SB_MyVal(objRecord.Fields("PalletDtlID").Value)
            ' Outbound lines not taken from a pallet (ID 0 or -1) are skipped.
            If lPalletDtlID > 0 Then
                ' MakeLocationRelease gets the pallet detail ID and 0.
                objLocation.MakeLocationRelease(lPalletDtlID, 0)
                ' Pallet detail totals are recomputed after the location release, so they include
                ' the new outbound pieces.
                objSave.CheckTotal(lPalletDtlID)
            End If
            objRecord.MoveNext()
        End While

        ' Always returns True; the results of the release and total calls are not read.
        Return True
    End Function
    Private Function SubMakePalletDtlReleaseCancel(ByVal lMyOutMainID As Integer) As Boolean

    End Function
    '验证OutPreMain下所有配货完成的OutPreItem是否满足实际出库条件
    Private Function SubCheckReadyOutMain(ByVal lMyOutPreMainID As Integer) As Boolean
        ' Confirms every line of the plan may ship: fully allocated, stock still present and
        ' barcodes matching.
        Dim objSQLOutPreItem As New WMSOutPreItem
        Dim objRecord As Recordset
        Dim objRecord1 As Recordset
        Dim lOutPreItemID As Integer
        Dim strSQL As String
        Dim objOutPreItem As WMSOutPreItem
        objOutPreItem = objSQLOutPreItem
        objOutPreItem.SetService(G_objService)

        '该主单下未配货的平面库货位不能为零，否则不能出库
        strSQL = "Select SUM(PreItemDtlQty) AS UnScanPlaneQty from WMSOutPreItemDtl,WMSOutPreItem where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItemDtl.PreItemType=1 and WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID
        ' Only details of PreItemType 1 are summed, and any non-zero total blocks outbound.
        ' Example: one such detail of 5 pieces gives 5 and the plan is refused.
        objRecord1 = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRecord1.EOF = False Then
            If G_objService.SB_MyVal(objRecord1.Fields("UnScanPlaneQty").Value) <> 0 Then
                strErrorMsg = "平面库配货未完成，不可出库!"
                Return False
            End If
        End If

        ' This uses a static cursor through DB_GetRecordSet, not DB_ExecSelectSQL, because the
        ' list is walked twice. The MoveFirst below rewinds it for the stock pass.
        objRecord = New Recordset
        strSQL = "Select OutPreItemID from WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID
        G_objService.DB_GetRecordSet(objRecord, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        ' Pass one checks every line's quantities after refreshing its totals. Pass two checks
        ' stock per line only once all lines have passed. Any failure returns False at once, with
        ' the reason in ErrorMessage.
        If objRecord.EOF = False Then
            While objRecord.EOF = False
                lOutPreItemID = G_objService.SB_MyVal(objRecord.Fields("OutPreItemID").Value)
                ' Line totals are recomputed before loading, so the ReadyItemQty compared below
                ' reflects the allocation details as they are now.
                Call objOutPreItem.CheckTotal(lOutPreItemID)
                If objOutPreItem.LoadFromDB(lOutPreItemID) Then
                    ' A zero quantity is refused even when its allocation is also zero, which the
                    ' equality test below would let through.
                    If objOutPreItem.OutPreItemQty <= 0 Then
                        strErrorMsg = "出库件数不能为零，不可出库!"
                        Return False
                    End If
                    ' The allocation must match the plan exactly. Planned 50 with 49 or 51
                    ' allocated is refused alike.
                    If objOutPreItem.OutPreItemQty <> objOutPreItem.ReadyItemQty Then
                        strErrorMsg = "配货未完成，不可出库!"
                        Return False
                    End If
                Else
                    strErrorMsg = "OutPreItemID=" & lOutPreItemID & "装载错误!"
                    Return False
                End If
                objRecord.MoveNext()
            End While
            objRecord.MoveFirst()
            While objRecord.EOF = False
                lOutPreItemID = G_objService.SB_MyVal(objRecord.Fields("OutPreItemID").Value)
                ' SubCheckReadyOutItem sets its own ErrorMessage when it fails.
                If SubCheckReadyOutItem(lOutPreItemID) = False Then Return False
                objRecord.MoveNext()
            End While
        Else
            strErrorMsg = "没有货物明细，不能出库!"
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Checks one plan line's allocations against current pallet and inbound stock, then its
    ''' barcode counts.
    ''' </summary>
    Private Function SubCheckReadyOutItem(ByVal lOutPreItemID As Integer) As Boolean
        Dim objStkDtl As WMSPalletDtl
        Dim strSQL As String
        Dim objRecord As Recordset
        Dim lInItemID As Integer
        Dim lChkQty As Integer
        Dim dblPreQty As Decimal
        Dim lPalletDtlID As Integer
        Dim objInItem As WMSInItem

        ' Details are grouped by InItemID and PrePalletDtlID, so several allocations from the same
        ' pallet detail are summed before the stock test. Example: two details of 30 and 20 from
        ' one pallet detail are tested as 50.
        strSQL = "Select InItemID,PrePalletDtlID,Sum(PreItemDtlQty) As MyPreItemDtlQty From WMSOutPreItemDtl Where (WMSOutPreItemDtl.OutPreItemID=" & lOutPreItemID & ") Group By InItemID,PrePalletDtlID"
        ' Each group is one pair of inbound line and pallet detail with its summed allocation.
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)

        objStkDtl = New WMSPalletDtl
        objStkDtl.SetService(G_objService)
        objInItem = New WMSInItem
        objInItem.SetService(G_objService)

        While objRecord.EOF = False
            lInItemID = G_objService.SB_MyVal(objRecord.Fields("InItemID").Value)
            lPalletDtlID = G_objService.SB_MyVal(objRecord.Fields("PrePalletDtlID").Value)
            dblPreQty = G_objService.SB_MyVal(objRecord.Fields("MyPreItemDtlQty").Value)
            lChkQty = 0
            ' Details with no pallet detail, ID 0 or less, skip this test and are checked only
            ' against the inbound line.
            If lPalletDtlID > 0 Then
                ' The totals are refreshed just before the load so the comparison uses current out
                ' quantities.
                Call objStkDtl.CheckTotal(lPalletDtlID)
                ' If the pallet detail cannot be loaded, its test is skipped and the inbound test
                ' still runs.
                If objStkDtl.LoadFromDB(lPalletDtlID) Then
                    ' Available stock on a pallet detail is PalletInCount minus OutPcsQty (pieces
                    ' already shipped). Example: 100 in, 60 out leaves 40, so an allocation of 50
                    ' is refused.
                    If (objStkDtl.PalletInCount - objStkDtl.OutPcsQty) < dblPreQty Then
                        strErrorMsg = "PalletDtl库存件数错误，PalletDtlID=" & lPalletDtlID & " PreQty=" & dblPreQty & " StkQty=" & (objStkDtl.PalletInCount - objStkDtl.OutPcsQty)
                        Return False
                    End If
                End If
            End If

            If lInItemID > 0 Then
                ' The inbound totals are refreshed before loading, as for the pallet detail.
                Call objInItem.CheckTotal(lInItemID)
                If objInItem.LoadFromDB(lInItemID) Then
                    ' Stock on the inbound line is InItemQty minus InItemOutQty. It is tested with
                    ' the same summed quantity as the pallet detail above.
                    If (objInItem.InItemQty - objInItem.InItemOutQty) < dblPreQty Then
                        strErrorMsg = "InItem库存件数错误，InItemID=" & lInItemID & " PreQty=" & dblPreQty & " StkQty=" & (objInItem.InItemQty - objInItem.InItemOutQty)
                        Return False
                    End If
                End If
            End If
            objRecord.MoveNext()
        End While

        '判断序列号再检查一次
        strSQL = "Select PreItemDtlQty,dbo.Fun_WMSQtyBCOutPreItemDtl(WMSOutPreItemDtl.OutPreItemDtlID) As AllocBarCodeQty,InItemBarCodeQty from WMSOutPreItemDtl,WMSInItem Where WMSOutPreItemDtl.InItemID=WMSInItem.InItemID And WMSOutPreItemDtl.PreItemType=0 And (WMSOutPreItemDtl.OutPreItemID=" & lOutPreItemID & ")"
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRecord.EOF = False
            ' Inbound lines without barcodes are not checked. Example: an inbound line with
            ' barcodes and a detail of 4 pieces with 3 barcodes allocated is refused.
            If G_objService.SB_MyVal(objRecord.Fields("InItemBarCodeQty").Value) > 0 Then
                If (G_objService.SB_MyVal(objRecord.Fields("PreItemDtlQty").Value) <> G_objService.SB_MyVal(objRecord.Fields("AllocBarCodeQty").Value)) Then
                    strErrorMsg = "出库数量和序列号条码数量不一致!(配货Qty=" & G_objService.SB_MyVal(objRecord.Fields("PreItemDtlQty").Value) & " 条码Qty=" & G_objService.SB_MyVal(objRecord.Fields("AllocBarCodeQty").Value) & " OutPreItemID=" & lOutPreItemID & ")"
                    Return False
                End If
            End If

            objRecord.MoveNext()
        End While
        Return True

    End Function
    ' 生成实际出库的OutItem下所有的OutPreItem的OutPreItemDtl
    ' 注意：OutPreItemDtl一定要配货才可以出库，未配货的不能出库
    Private Function SubMakeOutPreItemToOutItem(ByVal lMyOutPreMainID As Integer, ByVal lMyOutMainID As Integer) As Boolean

        ' Copies each allocation detail of the plan into a WMSOutItem under the given outbound ID.
        ' Inbound line values take precedence for goods data.
        Dim objSQLOutPreItem As New WMSOutPreItem
        Dim objOutPreItem As WMSOutPreItem
        Dim objOutItem As WMSOutItem
        Dim objInItem As WMSInItem
        Dim strSQL As String
        Dim objRecord As Recordset
        Dim blnSuccess As Boolean = True
        Dim lInItemID As Integer, lOutPreItemID As Integer

        objOutPreItem = objSQLOutPreItem
        objOutItem = New WMSOutItem
        objInItem = New WMSInItem

        objOutPreItem.SetService(G_objService)
        objOutItem.SetService(G_objService)
        objInItem.SetService(G_objService)
        '08-09-02 增加WMSOutPreItemDtl.PreItemDtlQty>0
        strSQL = "Select * From WMSOutPreItemDtl,WMSOutPreItem Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItemDtl.PreItemDtlQty>0 and (WMSOutPreItem.OutPreMainID=" & lMyOutPreMainID & ") Order By WMSOutPreItemDtl.InItemID"
        objRecord = New Recordset
        ' A static, read-only cursor is opened through DB_GetRecordSet.
        G_objService.DB_GetRecordSet(objRecord, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        objRecord.MoveFirst()
        While objRecord.EOF = False

            lInItemID = G_objService.SB_MyVal(objRecord.Fields("InItemID").Value)
            lOutPreItemID = G_objService.SB_MyVal(objRecord.Fields("OutPreItemID").Value)
            ' Rows are ordered by InItemID, so the inbound line is reloaded only when the ID
            ' changes or the cached object is not freshly loaded.
            If objInItem.ObjStatus <> SysObjStatusConstants.DataFromDB Or objInItem.InItemID <> lInItemID Then
                ' A failed load is written with Sys_WriteDebug, marks the result False and skips
                ' this row; later rows still run.
                If objInItem.LoadFromDB(lInItemID) = False Then
                    G_objService.Sys_WriteDebug("严重错误", "MakeToOutItem方法 OutPreItemID=" & lOutPreItemID & " 装载InItem错误！" & objInItem.ErrorMessage)
                    blnSuccess = False
                    objRecord.MoveNext()
                    Continue While
                End If
            End If
            ' The plan line is loaded for each detail row, including consecutive rows of the same
            ' line.
            If objOutPreItem.LoadFromDB(lOutPreItemID) = False Then
                G_objService.Sys_WriteDebug("严重错误", "MakeToOutItem方法 OutPreItemID=" & lOutPreItemID & " 装载OutPreItem错误！" & objOutPreItem.ErrorMessage)
                blnSuccess = False
                objRecord.MoveNext()
                Continue While
            End If
            ' The same WMSOutItem object is reused for every row, so ClearData is called on it
            ' before it is filled.
            objOutItem.ClearData(False)
            objOutItem.OutMainID = lMyOutMainID
            objOutItem.OutPreItemID = G_objService.SB_MyVal(objRecord.Fields("OutPreItemID").Value)
            objOutItem.OutPreItemDtlID = G_objService.SB_MyVal(objRecord.Fields("OutPreItemDtlID").Value)
            ' PalletDtlID comes from the detail's PrePalletDtlID; SubMakePalletDtlRelease later
            ' selects on this column.
            objOutItem.PalletDtlID = G_objService.SB_MyVal(objRecord.Fields("PrePalletDtlID").Value)
            objOutItem.InItemID = objInItem.InItemID
            objOutItem.InMainID = objInItem.InMainID
            ' OrderBillID and HBillID are this plan's fields as loaded by MakeToOutMain.
            objOutItem.OrderBillID = lOrderBillID
            objOutItem.HBillID = lHBillID
            objOutItem.OutItemType = objOutPreItem.OutPreItemTye
            objOutItem.OutItemQty = G_objService.SB_MyVal(objRecord.Fields("PreItemDtlQty").Value)
            ' Package quantity is converted from pieces with the inbound line's pieces-per-package
            ' by SubCvtPcsToPkg.
            objOutItem.OutPackageQty = SubCvtPcsToPkg(G_objService, objOutItem.OutItemQty, objInItem.InQtyPerPackage, lInItemID)
            objOutItem.OutQtyPerPackage = objInItem.InQtyPerPackage
            objOutItem.OutItemPri = objOutPreItem.OutPreItemPri
            ' Amount is quantity times the plan line's price: 12 pieces at 3 give 36.
            objOutItem.OutItemAmount = objOutItem.OutItemQty * objOutItem.OutItemPri
            objOutItem.OutItemCargoNo = objInItem.InItemCargoNo
            objOutItem.OutItemStyleNo = objInItem.InItemStyleNo
            objOutItem.OutItemCodeNo = objInItem.InItemCodeNo
            objOutItem.OutItemMatch1No = objInItem.InItemMatch1No
            objOutItem.OutItemMatch2No = objInItem.InItemMatch2No
            objOutItem.OutItemMatch3No = objInItem.InItemMatch3No
            objOutItem.OutItemMatch4No = objInItem.InItemMatch4No
            objOutItem.OutItemMatch5No = objInItem.InItemMatch5No
            objOutItem.OutItemMatch6No = objInItem.InItemMatch6No
            objOutItem.OutItemMatch7No = objInItem.InItemMatch7No
            objOutItem.OutItemMatch1Type = objInItem.InItemMatch1Type
            objOutItem.OutItemMatch2Type = objInItem.InItemMatch2Type
            objOutItem.OutItemColor = objInItem.InItemColor
            objOutItem.OutItemCode = objInItem.InItemCode
            objOutItem.OutItemHSCode = objInItem.InItemHSCode
            objOutItem.OutItemDesc = objOutPreItem.OutPreItemDesc
            objOutItem.PackageName = objOutPreItem.PackageName
            objOutItem.OutItemLength = objInItem.InItemLength
            objOutItem.OutItemWidth = objInItem.InItemWidth
            objOutItem.OutItemHeight = objInItem.InItemHeight
            objOutItem.OutItemWeight = objInItem.InItemWeight
            objOutItem.OutItemVolumn = objInItem.InItemVolumn
            objOutItem.OutItemNetWt = objInItem.InItemNetWt
            ' Line totals are quantity times the inbound unit values. Example: 12 pieces at unit
            ' weight 1.5 give a total weight of 18.
            objOutItem.OutItemTolWt = objOutItem.OutItemQty * objInItem.InItemWeight
            objOutItem.OutItemTolVol = objOutItem.OutItemQty * objInItem.InItemVolumn
            objOutItem.OutItemTolNetWt = objOutItem.OutItemQty * objInItem.InItemNetWt
            objOutItem.OutItemNote = objOutPreItem.OutPreItemNote
            If objOutItem.SaveToDB Then
                ' Serial-number rows allocated to this detail are linked to the new outbound line.
                strSQL = "Update WMSInItemDtl Set OutItemID=" & objOutItem.OutItemID & " Where OutPreItemDtlID=" & G_objService.SB_MyVal(objRecord.Fields("OutPreItemDtlID").Value)
                G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                ' A failed save is written to the debug log and the loop continues. The method
                ' then returns False once all rows are done.
                G_objService.Sys_WriteDebug("严重错误", "MakeToOutItem方法 OutPreItemID=" & lOutPreItemID & " OutItem保存错误！" & objOutItem.ErrorMessage)
                blnSuccess = False
            End If

            objRecord.MoveNext()

        End While
        objRecord.Close()

        Return blnSuccess

    End Function
    ''' <summary>
    ''' Returns the plan's B2C express orders to the configured status and logs each one.
    ''' </summary>
    Private Sub SubMakeB2CDelete(ByVal lMyOutPreMainID As Integer)
        Dim strSQL As String
        Dim lSetStatus As Integer
        Dim objRecord As Recordset

        ' The status B2C orders fall back to comes from system value 21205. Zero, meaning unset,
        ' becomes 10.
        lSetStatus = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21205))
        ' Any non-zero value is used as given; only 0 falls back to 10.
        If lSetStatus = 0 Then lSetStatus = 10


        strSQL = "Select ExpressID From B2CExpress Where OutPreMainID=" & lMyOutPreMainID
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Logging happens before the update below. After it, the orders no longer carry this
        ' OutPreMainID and could not be found.
        While objRecord.EOF = False
            ' The log text names this object's strOutPreMainFlowNo, so the plan must be loaded
            ' before this runs.
            Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "因拣货单删除(" & strOutPreMainFlowNo & ")，回到未拣货状态！", objRecord.Fields("ExpressID").Value, -1, -1)
            objRecord.MoveNext()
        End While

        ' Express orders are detached by setting OutPreMainID to -1, not deleted.
        strSQL = "Update B2CExpress Set B2CStatus=" & lSetStatus & ",OutPreMainID=-1 Where OutPreMainID=" & lMyOutPreMainID
        ' The update runs even when the select found no express orders; it then touches no rows.
        G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub
    ''' <summary>
    ''' Writes one B2C log entry per express order still linked to the plan; it only reads and
    ''' changes no row.
    ''' </summary>
    Private Sub SubMakeB2COutLog(ByVal lMyOutPreMainID As Integer)
        Dim strSQL As String
        Dim objRecord As Recordset
        strSQL = "Select ExpressID From B2CExpress Where OutPreMainID=" & lMyOutPreMainID
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRecord.EOF = False
            ' Each express order merged into this plan gets a log entry naming the plan's flow
            ' number.
            Call G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "合并拣货单出库(" & strOutPreMainFlowNo & ")！", objRecord.Fields("ExpressID").Value, -1, -1)
            objRecord.MoveNext()
        End While
    End Sub
    Private Sub SubCacuAvgPri(ByVal lMyOutPreMainID As Integer)
        Dim strSQL As String
        Dim objRecord As Recordset
        Dim objMaterial As New MTMaterial

        objMaterial.SetService(G_objService)

        ' Distinct cargo numbers mean each material's average price is recalculated once, however
        ' many lines share it.
        strSQL = "Select Distinct OutPreItemCargoNo from WMSOutPreItem Where OutPreMainID=" & lMyOutPreMainID
        objRecord = G_objService.DB_ExecSelectSQL(strSQL, False)
        While objRecord.EOF = False
            ' MakeCacuAvtPri gets 0 and the trimmed cargo number.
            objMaterial.MakeCacuAvtPri(0, G_objService.SB_MyTrim(objRecord.Fields("OutPreItemCargoNo").Value))
            objRecord.MoveNext()
        End While
    End Sub
End Class
