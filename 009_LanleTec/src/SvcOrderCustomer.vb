' Keeps one row of the SvcOrderCustomer table in memory as 53 private data fields behind public
' properties, and moves it to and from the database through the service passed to SetService. A
' status field drives saving. A new object is New with ID -1, a successful load or save makes it
' Create, and any setter that really changes a value turns Create into Modify. SaveToDB then
' inserts for New, updates for Modify and writes nothing for Create. LoadDataFromDB, GetUpdateSQL,
' GetInsertSQL and ClearData each walk the same field list, so a column added to one must be added
' to all of them.
Option Strict Off

Imports ADODB
Imports CalvoBex
Imports CalvoBex.G_MyDef
Imports CalvoBex.SysConst

''' <summary>
''' 负责单证生成客户资料的维护
''' </summary>
Public Class SvcOrderCustomer
Inherits SysBaseCargo   '继承通用基类


    ''' <summary>
    ''' Save state read by SaveToDB. It is written only by ClearData, the load, copy, save and
    ''' delete methods, ChangeObjStatus and the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the last failure text from SaveToDB or Delete. No method clears it on success, so it
    ''' is only meaningful right after one of those calls returns False. A failed load does not set
    ''' it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Database key; -1 marks an object with no stored row. It is the Where value in GetUpdateSQL
    ''' and the default key for LoadFromDB, CopyFromDB and Delete. Loads, a successful insert and
    ''' the OrderCustomerID setter change it.
    ''' </summary>
    Private lOrderCustomerID As Integer
    Private strCustomerNo As String
    Private strSubCustomerNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strAddress As String
    Private strCustomerCode As String
    Private strFixAgentNo As String
    Private strFixConsigneeNo As String
    Private lFixFlag As Integer
    Private lClassType As Integer
    Private strInvoHead As String
    ''' <summary>
    ''' The only Decimal field. Like the Integer fields, it is appended unquoted to the SQL text.
    ''' </summary>
    Private cDebitCount As Decimal
    Private strFixVessleName As String
    Private strFixVoyage As String
    ''' <summary>
    ''' Each Date field starts as 1900-01-01 from ClearData and is written to SQL as quoted
    ''' yyyy-MM-dd HH:mm:ss text, so fractions of a second are not stored.
    ''' </summary>
    Private dtFixShippingDate As Date
    Private dtFixArriveDate As Date
    Private strFixCarrierNo As String
    Private strFixOrderNote As String
    Private lFixDocType As Integer
    Private lFixDocIndex As Integer
    Private strInvoHeadNo As String
    Private strTradeModeNo As String
    Private strPayWayNo As String
    Private lTranshipFlag As Integer
    Private strContactorNo As String
    Private strConsigneeNo As String
    Private strShipperNo As String
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    Private lAsignType As Integer
    Private strCargoName As String
    Private strCargoNameC As String
    Private strMark As String
    Private dtOrderShippingDate As Date
    Private strMail As String
    Private strContactor1No As String
    Private strContactor1 As String
    Private strTel1 As String
    Private strFax1 As String
    Private strMail1 As String
    Private strContactor2No As String
    Private strContactor2 As String
    Private strTel2 As String
    Private strFax2 As String
    Private strMail2 As String
    Private strContactor3No As String
    Private strContactor3 As String
    Private strTel3 As String
    Private strFax3 As String
    Private strMail3 As String
    Private dtDeliveryDate As Date


    ''' <summary>
    ''' 类构造函数,用于类初始化
    ''' </summary>
    Sub New()

        ' Starting from ClearData leaves a fresh object in New status with ID -1 and empty values,
        ' so SaveToDB on it inserts. No service is attached yet, so SetService must run before any
        ' load, save or delete.
        Call SetDefaultNew()

    End Sub

#Region "属性定义"


    ''' <summary>
    ''' Attaches the connection used by every later query. A service that reports it is not
    ''' connected is refused with False, and any service attached earlier stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean  '设置服务
        '首先检查该Service是否是已经连接的
        If objSvc.DB_IsConnect = False Then
            SetService = False
            Exit Function
        End If

        G_objService = objSvc

        SetService = True
    End Function

    ''' <summary>
    ''' Setting this skips ChangeObjStatus, so any status can be forced. Create makes SaveToDB write
    ''' nothing, Modify forces an update of the row named by OrderCustomerID, and New forces an
    ''' insert.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants '对象状态
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data setters, this one does not call ChangeObjStatus, so changing the key alone
    ''' never causes a save. Setting it and then calling LoadFromDB with no argument loads that row.
    ''' Setting it on a Modify object sends the next update to that row instead.
    ''' </summary>
    Public Property OrderCustomerID() As Integer
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal Value As Integer)
            lOrderCustomerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every data setter below follows this pattern: the field and the status change only when the
    ''' value differs, so assigning the value already held keeps a Create object unmodified. In VB
    ''' string comparison Nothing equals an empty string, so assigning Nothing over "" counts as no
    ''' change.
    ''' </summary>
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubCustomerNo() As String
        Get
            SubCustomerNo = strSubCustomerNo
        End Get
        Set(ByVal Value As String)
            If strSubCustomerNo <> Value Then
                strSubCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor() As String
        Get
            Contactor = strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = strFax
        End Get
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixAgentNo() As String
        Get
            FixAgentNo = strFixAgentNo
        End Get
        Set(ByVal Value As String)
            If strFixAgentNo <> Value Then
                strFixAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixConsigneeNo() As String
        Get
            FixConsigneeNo = strFixConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strFixConsigneeNo <> Value Then
                strFixConsigneeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The Integer fields accept any value. Nothing here limits a flag or type to a range before it
    ''' is written into SQL.
    ''' </summary>
    Public Property FixFlag() As Integer
        Get
            FixFlag = lFixFlag
        End Get
        Set(ByVal Value As Integer)
            If lFixFlag <> Value Then
                lFixFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassType() As Integer
        Get
            ClassType = lClassType
        End Get
        Set(ByVal Value As Integer)
            If lClassType <> Value Then
                lClassType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoHead() As String
        Get
            InvoHead = strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison is by value, so setting 1.00 over 1.0 counts as no change and keeps the
    ''' status.
    ''' </summary>
    Public Property DebitCount() As Decimal
        Get
            DebitCount = cDebitCount
        End Get
        Set(ByVal Value As Decimal)
            If cDebitCount <> Value Then
                cDebitCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixVessleName() As String
        Get
            FixVessleName = strFixVessleName
        End Get
        Set(ByVal Value As String)
            If strFixVessleName <> Value Then
                strFixVessleName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixVoyage() As String
        Get
            FixVoyage = strFixVoyage
        End Get
        Set(ByVal Value As String)
            If strFixVoyage <> Value Then
                strFixVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date comparison includes the time of day, so the same day with a different time marks the
    ''' object modified.
    ''' </summary>
    Public Property FixShippingDate() As Date
        Get
            FixShippingDate = dtFixShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtFixShippingDate <> Value Then
                dtFixShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixArriveDate() As Date
        Get
            FixArriveDate = dtFixArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtFixArriveDate <> Value Then
                dtFixArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixCarrierNo() As String
        Get
            FixCarrierNo = strFixCarrierNo
        End Get
        Set(ByVal Value As String)
            If strFixCarrierNo <> Value Then
                strFixCarrierNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixOrderNote() As String
        Get
            FixOrderNote = strFixOrderNote
        End Get
        Set(ByVal Value As String)
            If strFixOrderNote <> Value Then
                strFixOrderNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixDocType() As Integer
        Get
            FixDocType = lFixDocType
        End Get
        Set(ByVal Value As Integer)
            If lFixDocType <> Value Then
                lFixDocType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixDocIndex() As Integer
        Get
            FixDocIndex = lFixDocIndex
        End Get
        Set(ByVal Value As Integer)
            If lFixDocIndex <> Value Then
                lFixDocIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoHeadNo() As String
        Get
            InvoHeadNo = strInvoHeadNo
        End Get
        Set(ByVal Value As String)
            If strInvoHeadNo <> Value Then
                strInvoHeadNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeModeNo() As String
        Get
            TradeModeNo = strTradeModeNo
        End Get
        Set(ByVal Value As String)
            If strTradeModeNo <> Value Then
                strTradeModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayWayNo() As String
        Get
            PayWayNo = strPayWayNo
        End Get
        Set(ByVal Value As String)
            If strPayWayNo <> Value Then
                strPayWayNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored as a plain Integer and written as a bare number. The code here does not
    ''' restrict it to 0 or 1.
    ''' </summary>
    Public Property TranshipFlag() As Integer
        Get
            TranshipFlag = lTranshipFlag
        End Get
        Set(ByVal Value As Integer)
            If lTranshipFlag <> Value Then
                lTranshipFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactorNo() As String
        Get
            ContactorNo = strContactorNo
        End Get
        Set(ByVal Value As String)
            If strContactorNo <> Value Then
                strContactorNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            ShipperNo = strShipperNo
        End Get
        Set(ByVal Value As String)
            If strShipperNo <> Value Then
                strShipperNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Shipper = strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Consignee = strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Notifier = strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AsignType() As Integer
        Get
            AsignType = lAsignType
        End Get
        Set(ByVal Value As Integer)
            If lAsignType <> Value Then
                lAsignType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Mark = strMark
        End Get
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderShippingDate() As Date
        Get
            OrderShippingDate = dtOrderShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtOrderShippingDate <> Value Then
                dtOrderShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail() As String
        Get
            Mail = strMail
        End Get
        Set(ByVal Value As String)
            If strMail <> Value Then
                strMail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Contact groups 1 to 3 each carry a number, name, phone, fax and mail. Each maps one-to-one
    ''' to the column of the same name, exactly like the unnumbered Contactor fields.
    ''' </summary>
    Public Property Contactor1No() As String
        Get
            Contactor1No = strContactor1No
        End Get
        Set(ByVal Value As String)
            If strContactor1No <> Value Then
                strContactor1No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor1() As String
        Get
            Contactor1 = strContactor1
        End Get
        Set(ByVal Value As String)
            If strContactor1 <> Value Then
                strContactor1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel1() As String
        Get
            Tel1 = strTel1
        End Get
        Set(ByVal Value As String)
            If strTel1 <> Value Then
                strTel1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax1() As String
        Get
            Fax1 = strFax1
        End Get
        Set(ByVal Value As String)
            If strFax1 <> Value Then
                strFax1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail1() As String
        Get
            Mail1 = strMail1
        End Get
        Set(ByVal Value As String)
            If strMail1 <> Value Then
                strMail1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor2No() As String
        Get
            Contactor2No = strContactor2No
        End Get
        Set(ByVal Value As String)
            If strContactor2No <> Value Then
                strContactor2No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor2() As String
        Get
            Contactor2 = strContactor2
        End Get
        Set(ByVal Value As String)
            If strContactor2 <> Value Then
                strContactor2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel2() As String
        Get
            Tel2 = strTel2
        End Get
        Set(ByVal Value As String)
            If strTel2 <> Value Then
                strTel2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax2() As String
        Get
            Fax2 = strFax2
        End Get
        Set(ByVal Value As String)
            If strFax2 <> Value Then
                strFax2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail2() As String
        Get
            Mail2 = strMail2
        End Get
        Set(ByVal Value As String)
            If strMail2 <> Value Then
                strMail2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor3No() As String
        Get
            Contactor3No = strContactor3No
        End Get
        Set(ByVal Value As String)
            If strContactor3No <> Value Then
                strContactor3No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor3() As String
        Get
            Contactor3 = strContactor3
        End Get
        Set(ByVal Value As String)
            If strContactor3 <> Value Then
                strContactor3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel3() As String
        Get
            Tel3 = strTel3
        End Get
        Set(ByVal Value As String)
            If strTel3 <> Value Then
                strTel3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax3() As String
        Get
            Fax3 = strFax3
        End Get
        Set(ByVal Value As String)
            If strFax3 <> Value Then
                strFax3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mail3() As String
        Get
            Mail3 = strMail3
        End Get
        Set(ByVal Value As String)
            If strMail3 <> Value Then
                strMail3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' DeliveryDate is the last field in every column list, so it is also the one written without a
    ''' trailing comma in the SQL builders.
    ''' </summary>
    Public Property DeliveryDate() As Date
        Get
            DeliveryDate = dtDeliveryDate
        End Get
        Set(ByVal Value As Date)
            If dtDeliveryDate <> Value Then
                dtDeliveryDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


#End Region

#Region "自定义方法"

    ''' <summary>
    ''' 按主键lKey载入数据到对象中
    ''' </summary>
    ''' <param name="lKey">主键查询字段</param>
    ''' <returns><c>True</c> if [LoadFromDB] [the specified l key]; otherwise, <c>False</c>.</returns>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key, including the default -1, means this object's own row. If the object has
        ' no ID either, nothing is read and the fields are left unchanged.
        If lKey < 0 Then lKey = lOrderCustomerID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        ' LoadDataFromDB fills only the data fields, so the key is recorded here, and only once
        ' the row has been found.
        If LoadDataFromDB(lKey) = True Then
            lOrderCustomerID = lKey
            ' The status becomes Create, so a SaveToDB right after loading runs no update unless
            ' a property was changed.
            lObjStatus = SysObjStatusConstants.SysObjStatusCreate
            LoadFromDB = True
        Else
            ' A read error part way through can leave some fields already overwritten, so
            ' ClearData resets everything, including status New and ID -1. A failed load therefore
            ' also discards whatever the object held before the call.
            Call ClearData()
            LoadFromDB = False
        End If
    End Function

    ''' <summary>
    ''' 复制加载方式,与正常的加载方式的区别在于该方式不更新主键的信息
    ''' </summary>
    ''' <param name="lKey">主键查询字段</param>
    ''' <returns><c>True</c> if [LoadFromDB] [the specified l key]; otherwise, <c>False</c>.</returns>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key defaulting as LoadFromDB: a negative key means this object's own ID, and with
        ' no ID the copy fails without touching anything.
        If lKey < 0 Then lKey = lOrderCustomerID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Create is reached only through a successful LoadFromDB or SaveToDB or the ObjStatus
        ' setter, so the fields already match the stored row and no reload is done; the status
        ' flips to New and the ID is reset, so the copy no longer points at the source row.
        If lKey = lOrderCustomerID And lObjStatus = SysObjStatusConstants.SysObjStatusCreate Then
            lOrderCustomerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' LoadFromDB sets the real key and Create; both are overwritten just below to turn the
        ' loaded row into a new record.
        If LoadFromDB(lKey) = True Then
            lOrderCustomerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew

            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' 保存数据到DB
    ''' </summary>
    ''' <returns><c>True</c> if saved; otherwise, <c>False</c>.</returns>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' Only the status picks the action; the key and field values are not checked. An
            ' exception is caught and reported through ErrorMessage, and the status is left as it
            ' was, so a retry repeats the same action.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew '新生成对象
                    strSQL = Me.GetInsertSQL()
                    ' The insert statement carries no key, so the new ID is whatever
                    ' DB_GetInsertID returns. It is stored before the check below, so after a
                    ' failed insert the field holds that returned value while the status stays
                    ' New.
                    lOrderCustomerID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as success; a return of 0 is reported as a failed
                    ' insert.
                    If lOrderCustomerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusCreate
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusModify '被修改过
                    ' The update rewrites every column from the in-memory fields, not only the
                    ' changed ones, and targets the row through lOrderCustomerID.
                    strSQL = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' Back to Create, so a second SaveToDB without further edits writes
                        ' nothing.
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusCreate
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatusCreate '不需要任何更新
                    SaveToDB = True
                ' Reached for SysObjStatusDelete, which in this class only the ObjStatus property
                ' can set, and for any other value forced that way.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function

    ''' <summary>
    ''' 删除指定的主键对象
    ''' </summary>
    ''' <param name="lKey">主键查询字段</param>
    ''' <returns><c>True</c> if [delete] [the specified l key]; otherwise, <c>False</c>.</returns>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' A negative key, including the default, means this object's own row. Without an ID there
        ' is no row to delete, so the call stops with a message.
        If lKey < 0 Then lKey = lOrderCustomerID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Exit Function
        End If

        ' For this object's own ID, loading first overwrites every in-memory field with that row;
        ' for another key the row is read into a separate object, only to check it exists. The ID
        ' and the status are not touched here. A missing row ends the delete without sending the
        ' statement.
        Dim objCheck As SvcOrderCustomer = Me
        If lKey <> lOrderCustomerID Then
            ' A fresh instance has no service, so the check object is handed this object's service
            ' before it queries.
            objCheck = New SvcOrderCustomer
            objCheck.SetService(G_objService)
        End If
        ' LoadDataFromDB is private but can be called on objCheck because both are the same class.
        ' The message does not distinguish a missing row from a read error, since both return
        ' False.
        If objCheck.LoadDataFromDB(lKey) = False Then    '更新所有属性
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If

        ' The key is concatenated as a number, e.g. key 42 gives Delete From SvcOrderCustomer
        ' Where OrderCustomerID= 42. A key of 0 passes the negative check above and is used as it
        ' is.
        strSQL = "Delete From SvcOrderCustomer Where OrderCustomerID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' ClearData also sets New and ID -1, so after deleting its own row the object is an
                ' empty new record. Filling and saving it again inserts a new row.
                If lKey = lOrderCustomerID Then
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                    Call ClearData()
                End If
                ' When lKey named a different row, this object's own fields, ID and status are
                ' left exactly as they were.
                Delete = True
            Else
                ' On this path the fields keep their current values, while the ID and status
                ' stay as they were before the call.
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch ex As Exception
            ' Only exceptions from the delete statement land here. The existence check above
            ' catches its own exceptions inside LoadDataFromDB and reports them as a False result.
            strErrorMsg = ex.Message
            Delete = False
        End Try
    End Function

    ''' <summary>
    ''' 仅按主键中的lKey载入数据到对象属性中
    ''' </summary>
    ''' <param name="lKey">主键查询字段</param>
    ''' <returns><c>True</c> if [LoadDataFromDB] [the specified l key]; otherwise, <c>False</c>.</returns>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Copies the first returned row into the 53 data fields, running each column through the
        ' service helper that matches the field's type. The key and status are left to the
        ' callers. On an exception it writes a debug entry and returns False, and any fields
        ' assigned before the failure stay changed.
        Try
            ' Example: key 42 gives Select * From SvcOrderCustomer Where OrderCustomerID= 42. The
            ' key is a number, so it needs no quotes.
            Dim dtTemp As DataTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderCustomer Where OrderCustomerID= " & lKey, False)

            ' A Nothing table and an empty table both mean no row. Both return before any field is
            ' written, so the object keeps its values when the key is missing.
            If dtTemp Is Nothing = True Then
                LoadDataFromDB = False
                Exit Function
            End If

            If dtTemp.Rows.Count = 0 Then
                LoadDataFromDB = False
                Exit Function
            End If

            ' Columns are read by name, so their order in the table does not matter. Each name
            ' must exist, though, or the indexer throws and the load stops part way.
            strCustomerNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("CustomerNo"))
            strSubCustomerNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("SubCustomerNo"))
            strContactor = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor"))
            strTel = G_objService.SB_MyTrim(dtTemp.Rows(0)("Tel"))
            strFax = G_objService.SB_MyTrim(dtTemp.Rows(0)("Fax"))
            strAddress = G_objService.SB_MyTrim(dtTemp.Rows(0)("Address"))
            strCustomerCode = G_objService.SB_MyTrim(dtTemp.Rows(0)("CustomerCode"))
            strFixAgentNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixAgentNo"))
            strFixConsigneeNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixConsigneeNo"))
            ' Integer and Decimal fields come through SB_MyVal and dates through DB_MyDate. The
            ' results are assigned without explicit conversion, which Option Strict Off allows.
            lFixFlag = G_objService.SB_MyVal(dtTemp.Rows(0)("FixFlag"))
            lClassType = G_objService.SB_MyVal(dtTemp.Rows(0)("ClassType"))
            strInvoHead = G_objService.SB_MyTrim(dtTemp.Rows(0)("InvoHead"))
            cDebitCount = G_objService.SB_MyVal(dtTemp.Rows(0)("DebitCount"))
            strFixVessleName = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixVessleName"))
            strFixVoyage = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixVoyage"))
            dtFixShippingDate = G_objService.DB_MyDate(dtTemp.Rows(0)("FixShippingDate"))
            dtFixArriveDate = G_objService.DB_MyDate(dtTemp.Rows(0)("FixArriveDate"))
            strFixCarrierNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixCarrierNo"))
            strFixOrderNote = G_objService.SB_MyTrim(dtTemp.Rows(0)("FixOrderNote"))
            lFixDocType = G_objService.SB_MyVal(dtTemp.Rows(0)("FixDocType"))
            lFixDocIndex = G_objService.SB_MyVal(dtTemp.Rows(0)("FixDocIndex"))
            strInvoHeadNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("InvoHeadNo"))
            strTradeModeNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("TradeModeNo"))
            strPayWayNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("PayWayNo"))
            lTranshipFlag = G_objService.SB_MyVal(dtTemp.Rows(0)("TranshipFlag"))
            strContactorNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("ContactorNo"))
            strConsigneeNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("ConsigneeNo"))
            strShipperNo = G_objService.SB_MyTrim(dtTemp.Rows(0)("ShipperNo"))
            strShipper = G_objService.SB_MyTrim(dtTemp.Rows(0)("Shipper"))
            strConsignee = G_objService.SB_MyTrim(dtTemp.Rows(0)("Consignee"))
            strNotifier = G_objService.SB_MyTrim(dtTemp.Rows(0)("Notifier"))
            lAsignType = G_objService.SB_MyVal(dtTemp.Rows(0)("AsignType"))
            strCargoName = G_objService.SB_MyTrim(dtTemp.Rows(0)("CargoName"))
            strCargoNameC = G_objService.SB_MyTrim(dtTemp.Rows(0)("CargoNameC"))
            strMark = G_objService.SB_MyTrim(dtTemp.Rows(0)("Mark"))
            dtOrderShippingDate = G_objService.DB_MyDate(dtTemp.Rows(0)("OrderShippingDate"))
            strMail = G_objService.SB_MyTrim(dtTemp.Rows(0)("Mail"))
            strContactor1No = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor1No"))
            strContactor1 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor1"))
            strTel1 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Tel1"))
            strFax1 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Fax1"))
            strMail1 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Mail1"))
            strContactor2No = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor2No"))
            strContactor2 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor2"))
            strTel2 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Tel2"))
            strFax2 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Fax2"))
            strMail2 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Mail2"))
            strContactor3No = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor3No"))
            strContactor3 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Contactor3"))
            strTel3 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Tel3"))
            strFax3 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Fax3"))
            strMail3 = G_objService.SB_MyTrim(dtTemp.Rows(0)("Mail3"))
            ' The key column also comes back from Select *, but it is not copied into
            ' lOrderCustomerID here. LoadFromDB sets the key itself.
            dtDeliveryDate = G_objService.DB_MyDate(dtTemp.Rows(0)("DeliveryDate"))

            LoadDataFromDB = True

        Catch ex As Exception
            ' The failure goes to the service's debug output with the method name. Callers see
            ' only False, and ErrorMessage is not set.
            G_objService.Sys_WriteDebug("SvcOrderCustomer.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try
    End Function

    ''' <summary>
    ''' Builds one Update statement that sets all 53 data columns from the current fields, with the
    ''' key only in the Where clause. Text goes through SB_FormatSQLString inside single quotes,
    ''' Integer and Decimal fields are appended bare, and dates become quoted yyyy-MM-dd HH:mm:ss
    ''' text. It uses G_objService, so a service must be attached before it is called.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderCustomer Set "
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "SubCustomerNo ='" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        strSQL = strSQL & "Contactor ='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel ='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax ='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Address ='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "CustomerCode ='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "FixAgentNo ='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "FixConsigneeNo ='" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        ' Numbers are appended without quotes, e.g. lFixFlag = 1 adds FixFlag =1, to the list.
        strSQL = strSQL & "FixFlag =" & lFixFlag & ","
        strSQL = strSQL & "ClassType =" & lClassType & ","
        strSQL = strSQL & "InvoHead ='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        ' The Decimal is appended as its string conversion, e.g. 12.5 gives DebitCount =12.5 where
        ' the decimal separator is a point.
        strSQL = strSQL & "DebitCount =" & cDebitCount & ","
        strSQL = strSQL & "FixVessleName ='" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        strSQL = strSQL & "FixVoyage ='" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        ' With the default date this writes FixShippingDate ='1900-01-01 00:00:00', so an unset
        ' date is stored as that value rather than as NULL.
        strSQL = strSQL & "FixShippingDate ='" & Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FixArriveDate ='" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FixCarrierNo ='" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        strSQL = strSQL & "FixOrderNote ='" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        strSQL = strSQL & "FixDocType =" & lFixDocType & ","
        strSQL = strSQL & "FixDocIndex =" & lFixDocIndex & ","
        strSQL = strSQL & "InvoHeadNo ='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL = strSQL & "TradeModeNo ='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "PayWayNo ='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & "TranshipFlag =" & lTranshipFlag & ","
        strSQL = strSQL & "ContactorNo ='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "ShipperNo ='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "Shipper ='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee ='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier ='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "AsignType =" & lAsignType & ","
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "OrderShippingDate ='" & Format(dtOrderShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Mail ='" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL = strSQL & "Contactor1No ='" & G_objService.SB_FormatSQLString(strContactor1No) & "',"
        strSQL = strSQL & "Contactor1 ='" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSQL = strSQL & "Tel1 ='" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL = strSQL & "Fax1 ='" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL = strSQL & "Mail1 ='" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSQL = strSQL & "Contactor2No ='" & G_objService.SB_FormatSQLString(strContactor2No) & "',"
        strSQL = strSQL & "Contactor2 ='" & G_objService.SB_FormatSQLString(strContactor2) & "',"
        strSQL = strSQL & "Tel2 ='" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSQL = strSQL & "Fax2 ='" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSQL = strSQL & "Mail2 ='" & G_objService.SB_FormatSQLString(strMail2) & "',"
        strSQL = strSQL & "Contactor3No ='" & G_objService.SB_FormatSQLString(strContactor3No) & "',"
        strSQL = strSQL & "Contactor3 ='" & G_objService.SB_FormatSQLString(strContactor3) & "',"
        strSQL = strSQL & "Tel3 ='" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSQL = strSQL & "Fax3 ='" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSQL = strSQL & "Mail3 ='" & G_objService.SB_FormatSQLString(strMail3) & "',"
        ' The last assignment has no trailing comma, and the Where text below supplies its own
        ' leading space.
        strSQL = strSQL & "DeliveryDate ='" & Format(dtDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The key is appended as a number, e.g. Where OrderCustomerID =42.
        strSQL = strSQL & " Where OrderCustomerID =" & lOrderCustomerID

        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' Builds the Insert statement in two passes over the same field order: first the column names,
    ''' then the values, formatted as in GetUpdateSQL. OrderCustomerID appears in neither list.
    ''' SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        Dim strSubSQL As String
        '先生成字段列表
        strSQL = "Insert Into SvcOrderCustomer ("

        ' Names and values are matched only by position. Each of the 53 entries must stay at the
        ' same index in both lists, or values land in the wrong columns.
        strSubSQL = ""
        strSubSQL = strSubSQL & "CustomerNo,"
        strSubSQL = strSubSQL & "SubCustomerNo,"
        strSubSQL = strSubSQL & "Contactor,"
        strSubSQL = strSubSQL & "Tel,"
        strSubSQL = strSubSQL & "Fax,"
        strSubSQL = strSubSQL & "Address,"
        strSubSQL = strSubSQL & "CustomerCode,"
        strSubSQL = strSubSQL & "FixAgentNo,"
        strSubSQL = strSubSQL & "FixConsigneeNo,"
        strSubSQL = strSubSQL & "FixFlag,"
        strSubSQL = strSubSQL & "ClassType,"
        strSubSQL = strSubSQL & "InvoHead,"
        strSubSQL = strSubSQL & "DebitCount,"
        strSubSQL = strSubSQL & "FixVessleName,"
        strSubSQL = strSubSQL & "FixVoyage,"
        strSubSQL = strSubSQL & "FixShippingDate,"
        strSubSQL = strSubSQL & "FixArriveDate,"
        strSubSQL = strSubSQL & "FixCarrierNo,"
        strSubSQL = strSubSQL & "FixOrderNote,"
        strSubSQL = strSubSQL & "FixDocType,"
        strSubSQL = strSubSQL & "FixDocIndex,"
        strSubSQL = strSubSQL & "InvoHeadNo,"
        strSubSQL = strSubSQL & "TradeModeNo,"
        strSubSQL = strSubSQL & "PayWayNo,"
        strSubSQL = strSubSQL & "TranshipFlag,"
        strSubSQL = strSubSQL & "ContactorNo,"
        strSubSQL = strSubSQL & "ConsigneeNo,"
        strSubSQL = strSubSQL & "ShipperNo,"
        strSubSQL = strSubSQL & "Shipper,"
        strSubSQL = strSubSQL & "Consignee,"
        strSubSQL = strSubSQL & "Notifier,"
        strSubSQL = strSubSQL & "AsignType,"
        strSubSQL = strSubSQL & "CargoName,"
        strSubSQL = strSubSQL & "CargoNameC,"
        strSubSQL = strSubSQL & "Mark,"
        strSubSQL = strSubSQL & "OrderShippingDate,"
        strSubSQL = strSubSQL & "Mail,"
        strSubSQL = strSubSQL & "Contactor1No,"
        strSubSQL = strSubSQL & "Contactor1,"
        strSubSQL = strSubSQL & "Tel1,"
        strSubSQL = strSubSQL & "Fax1,"
        strSubSQL = strSubSQL & "Mail1,"
        strSubSQL = strSubSQL & "Contactor2No,"
        strSubSQL = strSubSQL & "Contactor2,"
        strSubSQL = strSubSQL & "Tel2,"
        strSubSQL = strSubSQL & "Fax2,"
        strSubSQL = strSubSQL & "Mail2,"
        strSubSQL = strSubSQL & "Contactor3No,"
        strSubSQL = strSubSQL & "Contactor3,"
        strSubSQL = strSubSQL & "Tel3,"
        strSubSQL = strSubSQL & "Fax3,"
        strSubSQL = strSubSQL & "Mail3,"
        strSubSQL = strSubSQL & "DeliveryDate"

        ' The name list is closed here, and the same variable is emptied so it can collect the
        ' values.
        strSQL = strSQL & strSubSQL & ") Values("
        strSubSQL = ""
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        ' The empty-string prefix leaves numeric values unquoted, matching the bare numbers in
        ' GetUpdateSQL.
        strSubSQL = strSubSQL & "" & lFixFlag & ","
        strSubSQL = strSubSQL & "" & lClassType & ","
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSubSQL = strSubSQL & "" & cDebitCount & ","
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        ' Dates use the same quoted yyyy-MM-dd HH:mm:ss text as the update, so 1900-01-01 is
        ' inserted as 1900-01-01 00:00:00.
        strSubSQL = strSubSQL & "'" & Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSubSQL = strSubSQL & "'" & Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        strSubSQL = strSubSQL & "" & lFixDocType & ","
        strSubSQL = strSubSQL & "" & lFixDocIndex & ","
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSubSQL = strSubSQL & "" & lTranshipFlag & ","
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSubSQL = strSubSQL & "" & lAsignType & ","
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSubSQL = strSubSQL & "'" & Format(dtOrderShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor1No) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor2No) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor2) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strMail2) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor3No) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strContactor3) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSubSQL = strSubSQL & "'" & G_objService.SB_FormatSQLString(strMail3) & "',"
        ' The last value has no trailing comma. The closing parenthesis is added below.
        strSubSQL = strSubSQL & "'" & Format(dtDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "'"

        strSQL = strSQL & strSubSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to an empty New record with ID -1: strings become empty, numbers 0 and
    ''' dates 1900-01-01. It is public, so calling it on a loaded object detaches it from its row,
    ''' and a later SaveToDB inserts rather than updates.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        lOrderCustomerID = -1
        strCustomerNo = ""
        strSubCustomerNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCustomerCode = ""
        strFixAgentNo = ""
        strFixConsigneeNo = ""
        lFixFlag = 0
        lClassType = 0
        strInvoHead = ""
        cDebitCount = 0
        strFixVessleName = ""
        strFixVoyage = ""
        ' CDate parses the ISO text, giving midnight on 1900-01-01.
        dtFixShippingDate = CDate("1900-01-01")
        dtFixArriveDate = CDate("1900-01-01")
        strFixCarrierNo = ""
        strFixOrderNote = ""
        lFixDocType = 0
        lFixDocIndex = 0
        strInvoHeadNo = ""
        strTradeModeNo = ""
        strPayWayNo = ""
        lTranshipFlag = 0
        strContactorNo = ""
        strConsigneeNo = ""
        strShipperNo = ""
        strShipper = ""
        strConsignee = ""
        strNotifier = ""
        lAsignType = 0
        strCargoName = ""
        strCargoNameC = ""
        strMark = ""
        dtOrderShippingDate = CDate("1900-01-01")
        strMail = ""
        strContactor1No = ""
        strContactor1 = ""
        strTel1 = ""
        strFax1 = ""
        strMail1 = ""
        strContactor2No = ""
        strContactor2 = ""
        strTel2 = ""
        strFax2 = ""
        strMail2 = ""
        strContactor3No = ""
        strContactor3 = ""
        strTel3 = ""
        strFax3 = ""
        strMail3 = ""
        dtDeliveryDate = CDate("1900-01-01")
    End Sub


    ''' <summary>
    ''' 对象初始化设置,赋予所有属性缺省值
    ''' </summary>
    Private Sub SetDefaultNew()

        ' Called only from the constructor, so a new object starts in the same state ClearData
        ' leaves.
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change. Only Create moves, to Modify. New stays New
    ''' so an unsaved object still inserts, Modify stays Modify, and Delete is left alone so
    ''' SaveToDB keeps rejecting it. Example: LoadFromDB gives Create, setting Tel to a new number
    ''' gives Modify, and SaveToDB runs the update and returns to Create.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusCreate
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModify
            Case SysConst.SysObjStatusConstants.SysObjStatusModify
            Case SysConst.SysObjStatusConstants.SysObjStatusDelete
        End Select
    End Sub

#End Region

End Class
