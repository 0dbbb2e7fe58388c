' Keeps one row of table WMSTsImpStkDtl in memory, with one private field per column, and moves it
' to and from the database through G_objService. A status field decides what saving does. Property
' setters move a LOADED object to MODIFIED through ChangeObjStatus, LoadFromDB sets LOADED, and
' SaveToDB builds either GetInsertSQL or GetUpdateSQL from that status and then returns to LOADED.
' SetService must have stored a connected server before any load, save, delete or lookup runs.
' Helper routines check customer numbers against MTObject names and fill product fields from
' MTMaterial.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' Each instance holds at most one detail row. The key lImpStkDtlID stays at -1 from construction
''' or ClearData until a load or an insert gives it a real value.
''' </summary>
Public Class WMSTsImpStkDtl
    Inherits SysBaseCargo


    ''' <summary>
    ''' The 0 initializer does not last, because New calls SetDefaultNew, which calls ClearData, so
    ''' every instance starts as SB_OBJECT_NEW.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = 0
    ''' <summary>
    ''' Failure paths write or append text here, but successful calls never reset it, so the text is
    ''' only meaningful right after a call has returned False.
    ''' </summary>
    Private strErrorMsg As String = ""

    '订单明细费用(WMSTsImpStkDtl)
    Private lImpStkDtlID As Integer '编号(ImpStkDtlID)
    ''' <summary>
    ''' The five ID fields below are set to -1 by ClearData and are written into SQL as bare
    ''' numbers, so any that a caller leaves unset are stored as -1.
    ''' </summary>
    Private lImpStkMainID As Integer '被更新订单入库批次编码(ImpStkMainID)
    Private lOrderBillID As Integer '订单出库批次编码(OrderBillID)
    Private lInMainID As Integer '入库批次编码(InMainID)
    Private lInItemID As Integer '入库批次商品编码(InItemID)
    Private lPalletDtlID As Integer '入库托盘编码(PalletDtlID)
    ''' <summary>
    ''' Text fields are emptied by ClearData, trimmed through SB_MyTrim on load, and quoted through
    ''' SB_FormatSQLString when SQL is built.
    ''' </summary>
    Private strDepartmentNo As String '部门代码(DepartmentNo)
    Private strCustomerNo As String '货主代码(CustomerNo)
    Private strCustomerName As String '货主名称(CustomerName)
    Private strWareHouseNo As String '仓库代码(WareHouseNo)
    Private lInMainType As Integer '入库类型/1.采购入库(InMainType)
    ''' <summary>
    ''' ClearData sets each date field to 1900-01-01, and the SQL builders write dates as
    ''' 'yyyy-MM-dd HH:mm:ss'. An unset date therefore reaches the table as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtInMainDate As Date '入库日期(InMainDate)
    Private strCustomerCode As String '客户代码(CustomerCode)
    Private strDRCode As String '配送中心(DRCode)
    Private strVenderNo As String '供应商代码(VenderNo)
    Private strInFeeGrpNo As String '入库费用组(InFeeGrpNo)
    Private strInCostGrpNo As String '入库成本组(InCostGrpNo)
    Private strInItemCargoNo As String '入库商品货号(InItemCargoNo)
    Private strInItemCargoName As String '入库商品货名(InItemCargoName)
    Private strInItemStyleNo As String '入库商品款号(InItemStyleNo)
    Private strInItemCodeNo As String '入库商品色码(InItemCodeNo)
    Private strInItemMatch1No As String '入库商品规格1(InItemMatch1No)
    Private strInItemMatch2No As String '入库商品规格2(InItemMatch2No)
    Private strInItemMatch3No As String '入库商品规格3(InItemMatch3No)
    Private strInItemMatch4No As String '入库商品规格4(InItemMatch4No)
    Private strInItemMatch5No As String '入库商品规格5(InItemMatch5No)
    Private strInItemMatch6No As String '入库商品规格6(InItemMatch6No)
    Private strInItemMatch7No As String '入库商品规格7(InItemMatch7No)
    Private strLocationNo As String '入库库位代码(LocationNo)
    Private strPalletBarCode As String '托盘条码号(PalletBarCode)
    ''' <summary>
    ''' The quantity, package quantity and price are Decimal fields that the SQL builders
    ''' concatenate without quotes. ClearData resets them to 0.
    ''' </summary>
    Private cInItemQty As Decimal '入库数量(InItemQty)
    Private cInItemPkgQty As Decimal '包装数量(InItemPkgQty)
    Private strPackageName As String '包装名称(PackageName)
    Private lInItemStatus As Integer '入库品质状况(InItemStatus)
    Private lInItemFreeze As Integer '入库冻结状况(InItemFreeze)
    Private cInItemPri As Decimal '入库商品单价(InItemPri)
    Private strInItemCode As String '入库商品条码(InItemCode)
    Private strInItemHSCode As String '入库商品海关编码(InItemHSCode)
    Private strInItemDesc As String '入库商品描述(InItemDesc)
    ''' <summary>
    ''' These three dates follow the same reset and formatting rules as InMainDate, so each one is
    ''' written even when it was never set.
    ''' </summary>
    Private dtExpiryDate As Date '有效日期(ExpiryDate)
    Private dtProductionDate As Date '生产日期(ProductionDate)
    Private dtFeeCutDate As Date '计费起算日期(FeeCutDate)
    Private strInItemNote As String '入库商品备注(InItemNote)
    Private lInItemMatch1Type As Integer '入库商品规格1类型(InItemMatch1Type)
    Private lInItemMatch2Type As Integer '入库商品规格2类型(InItemMatch2Type)
    Private strPalletDtlNote As String '入库备注(PalletDtlNote)
    Private strInMainCode As String '入库批次(InMainCode)
    Private strInContractCode As String '入库单联系单号(InContractCode)
    Private strOBLCode As String '入库单提单号(OBLCode)
    Private strInMainPOCode As String '入库合同号(InMainPOCode)
    Private strTransportCode As String '入库报关单号(TransportCode)
    Private strInvoiceCode As String '入库商品发票号(InvoiceCode)

    ''' <summary>
    ''' Since ClearData leaves the object NEW, the first SaveToDB on a fresh instance issues an
    ''' INSERT even if no property was ever set.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The server is stored only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before, so a caller should check the result before loading or saving.
    ''' </summary>
    Public Overloads Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then

            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter stores any status directly, without going through ChangeObjStatus. A caller can
    ''' force MODIFIED so SaveToDB runs an UPDATE, or force LOADED so it does nothing.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the text that has built up in strErrorMsg since the object was created, including
    ''' messages from earlier failed calls.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the column setters, this setter never calls ChangeObjStatus. Changing the key leaves
    ''' the status unchanged, so on a MODIFIED object the next UPDATE goes to whichever row the new
    ''' key names.
    ''' </summary>
    Public Property ImpStkDtlID() As Integer
        Get
            ImpStkDtlID = lImpStkDtlID
        End Get
        Set(ByVal value As Integer)
            lImpStkDtlID = value
        End Set
    End Property

    ''' <summary>
    ''' Every column setter follows this pattern. It stores the value and calls ChangeObjStatus only
    ''' when the value differs, so assigning an identical value keeps a LOADED object LOADED and
    ''' SaveToDB then skips the database.
    ''' </summary>
    Public Property ImpStkMainID() As Integer
        Get
            ImpStkMainID = lImpStkMainID
        End Get
        Set
            If lImpStkMainID <> value Then
                lImpStkMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set
            If lInMainID <> value Then
                lInMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set
            If lInItemID <> value Then
                lInItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlID() As Integer
        Get
            PalletDtlID = lPalletDtlID
        End Get
        Set
            If lPalletDtlID <> value Then
                lPalletDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing over "" is not a change and does not mark the object.
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set
            If strCustomerNo <> value Then
                strCustomerNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            CustomerName = strCustomerName
        End Get
        Set
            If strCustomerName <> value Then
                strCustomerName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set
            If strWareHouseNo <> value Then
                strWareHouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainType() As Integer
        Get
            InMainType = lInMainType
        End Get
        Set
            If lInMainType <> value Then
                lInMainType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date inequality includes the time of day, so a value that differs only by its time still
    ''' counts as a change and moves a LOADED object to MODIFIED.
    ''' </summary>
    Public Property InMainDate() As Date
        Get
            InMainDate = dtInMainDate
        End Get
        Set
            If dtInMainDate <> value Then
                dtInMainDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set
            If strCustomerCode <> value Then
                strCustomerCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DRCode() As String
        Get
            DRCode = strDRCode
        End Get
        Set
            If strDRCode <> value Then
                strDRCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderNo() As String
        Get
            VenderNo = strVenderNo
        End Get
        Set
            If strVenderNo <> value Then
                strVenderNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InFeeGrpNo() As String
        Get
            InFeeGrpNo = strInFeeGrpNo
        End Get
        Set
            If strInFeeGrpNo <> value Then
                strInFeeGrpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InCostGrpNo() As String
        Get
            InCostGrpNo = strInCostGrpNo
        End Get
        Set
            If strInCostGrpNo <> value Then
                strInCostGrpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCargoNo() As String
        Get
            InItemCargoNo = strInItemCargoNo
        End Get
        Set
            If strInItemCargoNo <> value Then
                strInItemCargoNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCargoName() As String
        Get
            InItemCargoName = strInItemCargoName
        End Get
        Set
            If strInItemCargoName <> value Then
                strInItemCargoName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemStyleNo() As String
        Get
            InItemStyleNo = strInItemStyleNo
        End Get
        Set
            If strInItemStyleNo <> value Then
                strInItemStyleNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCodeNo() As String
        Get
            InItemCodeNo = strInItemCodeNo
        End Get
        Set
            If strInItemCodeNo <> value Then
                strInItemCodeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch1No() As String
        Get
            InItemMatch1No = strInItemMatch1No
        End Get
        Set
            If strInItemMatch1No <> value Then
                strInItemMatch1No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2No() As String
        Get
            InItemMatch2No = strInItemMatch2No
        End Get
        Set
            If strInItemMatch2No <> value Then
                strInItemMatch2No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch3No() As String
        Get
            InItemMatch3No = strInItemMatch3No
        End Get
        Set
            If strInItemMatch3No <> value Then
                strInItemMatch3No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch4No() As String
        Get
            InItemMatch4No = strInItemMatch4No
        End Get
        Set
            If strInItemMatch4No <> value Then
                strInItemMatch4No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch5No() As String
        Get
            InItemMatch5No = strInItemMatch5No
        End Get
        Set
            If strInItemMatch5No <> value Then
                strInItemMatch5No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch6No() As String
        Get
            InItemMatch6No = strInItemMatch6No
        End Get
        Set
            If strInItemMatch6No <> value Then
                strInItemMatch6No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch7No() As String
        Get
            InItemMatch7No = strInItemMatch7No
        End Get
        Set
            If strInItemMatch7No <> value Then
                strInItemMatch7No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNo() As String
        Get
            LocationNo = strLocationNo
        End Get
        Set
            If strLocationNo <> value Then
                strLocationNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletBarCode() As String
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set
            If strPalletBarCode <> value Then
                strPalletBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison ignores scale. Setting 1.00 when the field holds 1.0 is not a change, so
    ''' the status stays as it was.
    ''' </summary>
    Public Property InItemQty() As Decimal
        Get
            InItemQty = cInItemQty
        End Get
        Set
            If cInItemQty <> value Then
                cInItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPkgQty() As Decimal
        Get
            InItemPkgQty = cInItemPkgQty
        End Get
        Set
            If cInItemPkgQty <> value Then
                cInItemPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageName() As String
        Get
            PackageName = strPackageName
        End Get
        Set
            If strPackageName <> value Then
                strPackageName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemStatus() As Integer
        Get
            InItemStatus = lInItemStatus
        End Get
        Set
            If lInItemStatus <> value Then
                lInItemStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemFreeze() As Integer
        Get
            InItemFreeze = lInItemFreeze
        End Get
        Set
            If lInItemFreeze <> value Then
                lInItemFreeze = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemPri() As Decimal
        Get
            InItemPri = cInItemPri
        End Get
        Set
            If cInItemPri <> value Then
                cInItemPri = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemCode() As String
        Get
            InItemCode = strInItemCode
        End Get
        Set
            If strInItemCode <> value Then
                strInItemCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemHSCode() As String
        Get
            InItemHSCode = strInItemHSCode
        End Get
        Set
            If strInItemHSCode <> value Then
                strInItemHSCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemDesc() As String
        Get
            InItemDesc = strInItemDesc
        End Get
        Set
            If strInItemDesc <> value Then
                strInItemDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set
            If dtExpiryDate <> value Then
                dtExpiryDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProductionDate() As Date
        Get
            ProductionDate = dtProductionDate
        End Get
        Set
            If dtProductionDate <> value Then
                dtProductionDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeCutDate() As Date
        Get
            FeeCutDate = dtFeeCutDate
        End Get
        Set
            If dtFeeCutDate <> value Then
                dtFeeCutDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemNote() As String
        Get
            InItemNote = strInItemNote
        End Get
        Set
            If strInItemNote <> value Then
                strInItemNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch1Type() As Integer
        Get
            InItemMatch1Type = lInItemMatch1Type
        End Get
        Set
            If lInItemMatch1Type <> value Then
                lInItemMatch1Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InItemMatch2Type() As Integer
        Get
            InItemMatch2Type = lInItemMatch2Type
        End Get
        Set
            If lInItemMatch2Type <> value Then
                lInItemMatch2Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlNote() As String
        Get
            PalletDtlNote = strPalletDtlNote
        End Get
        Set
            If strPalletDtlNote <> value Then
                strPalletDtlNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainCode() As String
        Get
            InMainCode = strInMainCode
        End Get
        Set
            If strInMainCode <> value Then
                strInMainCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InContractCode() As String
        Get
            InContractCode = strInContractCode
        End Get
        Set
            If strInContractCode <> value Then
                strInContractCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OBLCode() As String
        Get
            OBLCode = strOBLCode
        End Get
        Set
            If strOBLCode <> value Then
                strOBLCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPOCode() As String
        Get
            InMainPOCode = strInMainPOCode
        End Get
        Set
            If strInMainPOCode <> value Then
                strInMainPOCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransportCode() As String
        Get
            TransportCode = strTransportCode
        End Get
        Set
            If strTransportCode <> value Then
                strTransportCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set
            If strInvoiceCode <> value Then
                strInvoiceCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When no key is passed, or a negative one, the row named by lImpStkDtlID is reloaded. If the
    ''' key is still negative after that, the function exits with its default False and changes
    ''' neither the fields nor the error text. For example, a fresh object with key -1 returns False
    ''' at once.
    ''' </summary>
    Public Overloads Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error below jumps to L1, which clears every field, so a failed load never
        ' leaves a half-filled object behind.
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lImpStkDtlID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False

        ' Without a connection the method records a message and still falls to L1, so the object
        ' is cleared in that case as well.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB has already read the key from the row. This assignment pins it to
                ' the key that was asked for.
                lImpStkDtlID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB writes the private fields directly and never calls ChangeObjStatus, so
        ' this line is the only place a successful load sets the status. Any later property change
        ' then turns it into MODIFIED.
        lObjStatus = SysObjStatusConstants.SB_OBJECT_LOADED
        Exit Function
L1:
        ' After this reset the object is NEW with key -1 and default values. A SaveToDB that
        ' followed would insert a row of defaults instead of updating anything.
        Call ClearData(False)
        strErrorMsg &= ErrorToString
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new one. After success the fields hold the source
    ''' values, the key is -1 and the status is NEW, so the next SaveToDB inserts a copy that gets
    ''' its own key.
    ''' </summary>
    Public Overloads Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lImpStkDtlID
        If lKey < 0 Then Return False

        ' A MODIFIED object with the same key skips this shortcut and is reloaded below, so its
        ' unsaved edits are lost. When the shortcut is taken, the fields stay as loaded and
        ' lImpStkDtlID drops to -1 until SaveToDB sets the new insert ID.
        If lKey = lImpStkDtlID And lObjStatus = SysObjStatusConstants.SB_OBJECT_LOADED Then

            lImpStkDtlID = -1
            lObjStatus = SysObjStatusConstants.SB_OBJECT_NEW
            Return True
        End If
        ' A failed LoadFromDB has already cleared the object, so on False the caller is left with
        ' a blank NEW object, not its earlier contents.
        If LoadFromDB(lKey) Then
            lImpStkDtlID = -1
            lObjStatus = SysObjStatusConstants.SB_OBJECT_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The statement is chosen by status. NEW inserts and stores the returned key, and MODIFIED
    ''' updates the row named by lImpStkDtlID. LOADED does nothing and reports success, while any
    ''' other status, including SB_OBJECT_LOADED_NEW, fails with a message.
    ''' </summary>
    Public Overloads Function SaveToDB() As Boolean
        On Error GoTo L1

        SaveToDB = False
        If G_objService.DB_IsConnect Then

            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SB_OBJECT_NEW
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT, and its result becomes the key. A result of
                    ' 0 or below counts as failure: the status stays NEW, so a retry inserts
                    ' again, but the key keeps that non-positive value.
                    lImpStkDtlID = G_objService.DB_GetInsertID((strSQL), False)
                    If lImpStkDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.SB_OBJECT_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SB_OBJECT_MODIFIED
                    strSQL = GetUpdateSQL()
                    ' On True the object returns to LOADED, so repeated saves do nothing until a
                    ' setter changes another value.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SB_OBJECT_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SB_OBJECT_LOADED
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' Runtime errors and the explicit failure branches both end here. Unlike in LoadFromDB, the fields
' are kept, so a caller can correct a value and call SaveToDB again with the status unchanged.
L1:
        strErrorMsg &= ErrorToString
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key, which defaults to the row this object holds. A negative key fails with a
    ''' message before the database is touched, and deleting some other key leaves this object's
    ''' data as it is.
    ''' </summary>
    Public Overloads Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lImpStkDtlID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        ' Without a connection the method fails through L1, and nothing is cleared.
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From WMSTsImpStkDtl Where ImpStkDtlID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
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
        ' ClearData resets every field and the key, only when lKey named the row held in this
        ' object.
        If lKey = lImpStkDtlID Then Call ClearData()
        Exit Function
L1:
        strErrorMsg &= ErrorToString
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with SELECT * and copies each listed column into its private field, bypassing
    ''' the setters so the status is untouched. When no row matches, it returns False before any
    ''' field is written. LoadFromDB then clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rstTemp As Recordset = G_objService.DB_ExecSelectSQL("Select * From WMSTsImpStkDtl Where ImpStkDtlID = " & lKey, False)

        If rstTemp.EOF Then

            LoadDataFromDB = False
            rstTemp.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        '装入数据
        lImpStkDtlID = G_objService.SB_MyVal(rstTemp.Fields("ImpStkDtlID").Value)
        ' Integer and Decimal columns pass through SB_MyVal, text through SB_MyTrim, and dates
        ' through DB_MyDate. A column name missing from the result raises an error that lands at
        ' L0 with some fields already overwritten, which LoadFromDB then clears.
        lImpStkMainID = G_objService.SB_MyVal(rstTemp.Fields("ImpStkMainID").Value)
        lOrderBillID = G_objService.SB_MyVal(rstTemp.Fields("OrderBillID").Value)
        lInMainID = G_objService.SB_MyVal(rstTemp.Fields("InMainID").Value)
        lInItemID = G_objService.SB_MyVal(rstTemp.Fields("InItemID").Value)
        lPalletDtlID = G_objService.SB_MyVal(rstTemp.Fields("PalletDtlID").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rstTemp.Fields("DepartmentNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(rstTemp.Fields("CustomerNo").Value)
        strCustomerName = G_objService.SB_MyTrim(rstTemp.Fields("CustomerName").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rstTemp.Fields("WareHouseNo").Value)
        lInMainType = G_objService.SB_MyVal(rstTemp.Fields("InMainType").Value)
        dtInMainDate = G_objService.DB_MyDate((rstTemp.Fields("InMainDate").Value))
        strCustomerCode = G_objService.SB_MyTrim(rstTemp.Fields("CustomerCode").Value)
        strDRCode = G_objService.SB_MyTrim(rstTemp.Fields("DRCode").Value)
        strVenderNo = G_objService.SB_MyTrim(rstTemp.Fields("VenderNo").Value)
        strInFeeGrpNo = G_objService.SB_MyTrim(rstTemp.Fields("InFeeGrpNo").Value)
        strInCostGrpNo = G_objService.SB_MyTrim(rstTemp.Fields("InCostGrpNo").Value)
        strInItemCargoNo = G_objService.SB_MyTrim(rstTemp.Fields("InItemCargoNo").Value)
        strInItemCargoName = G_objService.SB_MyTrim(rstTemp.Fields("InItemCargoName").Value)
        strInItemStyleNo = G_objService.SB_MyTrim(rstTemp.Fields("InItemStyleNo").Value)
        strInItemCodeNo = G_objService.SB_MyTrim(rstTemp.Fields("InItemCodeNo").Value)
        strInItemMatch1No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch1No").Value)
        strInItemMatch2No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch2No").Value)
        strInItemMatch3No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch3No").Value)
        strInItemMatch4No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch4No").Value)
        strInItemMatch5No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch5No").Value)
        strInItemMatch6No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch6No").Value)
        strInItemMatch7No = G_objService.SB_MyTrim(rstTemp.Fields("InItemMatch7No").Value)
        strLocationNo = G_objService.SB_MyTrim(rstTemp.Fields("LocationNo").Value)
        strPalletBarCode = G_objService.SB_MyTrim(rstTemp.Fields("PalletBarCode").Value)
        ' With Option Strict Off, whatever SB_MyVal returns is converted at run time to the
        ' Decimal field type on assignment.
        cInItemQty = G_objService.SB_MyVal(rstTemp.Fields("InItemQty").Value)
        cInItemPkgQty = G_objService.SB_MyVal(rstTemp.Fields("InItemPkgQty").Value)
        strPackageName = G_objService.SB_MyTrim(rstTemp.Fields("PackageName").Value)
        lInItemStatus = G_objService.SB_MyVal(rstTemp.Fields("InItemStatus").Value)
        lInItemFreeze = G_objService.SB_MyVal(rstTemp.Fields("InItemFreeze").Value)
        cInItemPri = G_objService.SB_MyVal(rstTemp.Fields("InItemPri").Value)
        strInItemCode = G_objService.SB_MyTrim(rstTemp.Fields("InItemCode").Value)
        strInItemHSCode = G_objService.SB_MyTrim(rstTemp.Fields("InItemHSCode").Value)
        strInItemDesc = G_objService.SB_MyTrim(rstTemp.Fields("InItemDesc").Value)
        dtExpiryDate = G_objService.DB_MyDate((rstTemp.Fields("ExpiryDate").Value))
        dtProductionDate = G_objService.DB_MyDate((rstTemp.Fields("ProductionDate").Value))
        dtFeeCutDate = G_objService.DB_MyDate((rstTemp.Fields("FeeCutDate").Value))
        strInItemNote = G_objService.SB_MyTrim(rstTemp.Fields("InItemNote").Value)
        lInItemMatch1Type = G_objService.SB_MyVal(rstTemp.Fields("InItemMatch1Type").Value)
        lInItemMatch2Type = G_objService.SB_MyVal(rstTemp.Fields("InItemMatch2Type").Value)
        strPalletDtlNote = G_objService.SB_MyTrim(rstTemp.Fields("PalletDtlNote").Value)
        strInMainCode = G_objService.SB_MyTrim(rstTemp.Fields("InMainCode").Value)
        strInContractCode = G_objService.SB_MyTrim(rstTemp.Fields("InContractCode").Value)
        strOBLCode = G_objService.SB_MyTrim(rstTemp.Fields("OBLCode").Value)
        strInMainPOCode = G_objService.SB_MyTrim(rstTemp.Fields("InMainPOCode").Value)
        strTransportCode = G_objService.SB_MyTrim(rstTemp.Fields("TransportCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rstTemp.Fields("InvoiceCode").Value)
        rstTemp.Close()

        Exit Function
L0:
        strErrorMsg &= ErrorToString
        ' rstTemp is still Nothing if DB_ExecSelectSQL itself raised the error. That is why it is
        ' checked before closing.
        If Not rstTemp Is Nothing AndAlso rstTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rstTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every column except the key from the current private fields.
    ''' Values stored without a setter are saved as well. The WHERE uses lImpStkDtlID, so the key
    ''' must name the target row before SaveToDB runs this.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update WMSTsImpStkDtl Set "
        GetUpdateSQL &= "ImpStkMainID=" & lImpStkMainID & ","
        GetUpdateSQL &= "OrderBillID=" & lOrderBillID & ","
        GetUpdateSQL &= "InMainID=" & lInMainID & ","
        GetUpdateSQL &= "InItemID=" & lInItemID & ","
        GetUpdateSQL &= "PalletDtlID=" & lPalletDtlID & ","
        GetUpdateSQL &= "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetUpdateSQL &= "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetUpdateSQL &= "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        GetUpdateSQL &= "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        GetUpdateSQL &= "InMainType=" & lInMainType & ","
        ' The HH pattern gives a 24-hour clock, so a time of 14:05 is written as 14:05:00. The
        ' cleared default becomes '1900-01-01 00:00:00'.
        GetUpdateSQL &= "InMainDate='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        GetUpdateSQL &= "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        GetUpdateSQL &= "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        GetUpdateSQL &= "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        GetUpdateSQL &= "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        GetUpdateSQL &= "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        GetUpdateSQL &= "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        GetUpdateSQL &= "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        GetUpdateSQL &= "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        GetUpdateSQL &= "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        GetUpdateSQL &= "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        GetUpdateSQL &= "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        GetUpdateSQL &= "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        GetUpdateSQL &= "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        GetUpdateSQL &= "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        GetUpdateSQL &= "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        GetUpdateSQL &= "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        GetUpdateSQL &= "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        ' Decimals and integers are concatenated without quotes, so the SQL holds their plain text
        ' form.
        GetUpdateSQL &= "InItemQty=" & cInItemQty & ","
        GetUpdateSQL &= "InItemPkgQty=" & cInItemPkgQty & ","
        GetUpdateSQL &= "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        GetUpdateSQL &= "InItemStatus=" & lInItemStatus & ","
        GetUpdateSQL &= "InItemFreeze=" & lInItemFreeze & ","
        GetUpdateSQL &= "InItemPri=" & cInItemPri & ","
        GetUpdateSQL &= "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        GetUpdateSQL &= "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        GetUpdateSQL &= "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        GetUpdateSQL &= "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL &= "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        GetUpdateSQL &= "InItemMatch1Type=" & lInItemMatch1Type & ","
        GetUpdateSQL &= "InItemMatch2Type=" & lInItemMatch2Type & ","
        GetUpdateSQL &= "PalletDtlNote='" & G_objService.SB_FormatSQLString(strPalletDtlNote) & "',"
        GetUpdateSQL &= "InMainCode='" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        GetUpdateSQL &= "InContractCode='" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        GetUpdateSQL &= "OBLCode='" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        GetUpdateSQL &= "InMainPOCode='" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        GetUpdateSQL &= "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        ' This last assignment has no trailing comma. A column added after it must also add the
        ' comma here, or the statement breaks.
        GetUpdateSQL &= "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "'"

        ' A key of -1, left over from ClearData or CopyFromDB, would produce a WHERE clause that
        ' targets -1.
        GetUpdateSQL &= " Where ImpStkDtlID=" & lImpStkDtlID

        Exit Function

    End Function

    ''' <summary>
    ''' Builds the INSERT as a column list followed by a Values list in the same order. ImpStkDtlID
    ''' is not listed, and SaveToDB takes the new key from DB_GetInsertID instead. A column added to
    ''' one list must go into the other at the same position, or values shift into the wrong
    ''' columns.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into WMSTsImpStkDtl ("
        GetInsertSQL &= "ImpStkMainID,"
        GetInsertSQL &= "OrderBillID,"
        GetInsertSQL &= "InMainID,"
        GetInsertSQL &= "InItemID,"
        GetInsertSQL &= "PalletDtlID,"
        GetInsertSQL &= "DepartmentNo,"
        GetInsertSQL &= "CustomerNo,"
        GetInsertSQL &= "CustomerName,"
        GetInsertSQL &= "WareHouseNo,"
        GetInsertSQL &= "InMainType,"
        GetInsertSQL &= "InMainDate,"
        GetInsertSQL &= "CustomerCode,"
        GetInsertSQL &= "DRCode,"
        GetInsertSQL &= "VenderNo,"
        GetInsertSQL &= "InFeeGrpNo,"
        GetInsertSQL &= "InCostGrpNo,"
        GetInsertSQL &= "InItemCargoNo,"
        GetInsertSQL &= "InItemCargoName,"
        GetInsertSQL &= "InItemStyleNo,"
        GetInsertSQL &= "InItemCodeNo,"
        GetInsertSQL &= "InItemMatch1No,"
        GetInsertSQL &= "InItemMatch2No,"
        GetInsertSQL &= "InItemMatch3No,"
        GetInsertSQL &= "InItemMatch4No,"
        GetInsertSQL &= "InItemMatch5No,"
        GetInsertSQL &= "InItemMatch6No,"
        GetInsertSQL &= "InItemMatch7No,"
        GetInsertSQL &= "LocationNo,"
        GetInsertSQL &= "PalletBarCode,"
        GetInsertSQL &= "InItemQty,"
        GetInsertSQL &= "InItemPkgQty,"
        GetInsertSQL &= "PackageName,"
        GetInsertSQL &= "InItemStatus,"
        GetInsertSQL &= "InItemFreeze,"
        GetInsertSQL &= "InItemPri,"
        GetInsertSQL &= "InItemCode,"
        GetInsertSQL &= "InItemHSCode,"
        GetInsertSQL &= "InItemDesc,"
        GetInsertSQL &= "ExpiryDate,"
        GetInsertSQL &= "ProductionDate,"
        GetInsertSQL &= "FeeCutDate,"
        GetInsertSQL &= "InItemNote,"
        GetInsertSQL &= "InItemMatch1Type,"
        GetInsertSQL &= "InItemMatch2Type,"
        GetInsertSQL &= "PalletDtlNote,"
        GetInsertSQL &= "InMainCode,"
        GetInsertSQL &= "InContractCode,"
        GetInsertSQL &= "OBLCode,"
        GetInsertSQL &= "InMainPOCode,"
        GetInsertSQL &= "TransportCode,"
        ' This is the last column name, so it has no comma. The matching value at the end of the
        ' Values list likewise has none.
        GetInsertSQL &= "InvoiceCode"
        GetInsertSQL &= ") Values("
        ' The leading "" & turns each number into text, the same way the quoted string entries
        ' below are built.
        GetInsertSQL &= "" & lImpStkMainID & ","
        GetInsertSQL &= "" & lOrderBillID & ","
        GetInsertSQL &= "" & lInMainID & ","
        GetInsertSQL &= "" & lInItemID & ","
        GetInsertSQL &= "" & lPalletDtlID & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        GetInsertSQL &= "" & lInMainType & ","
        GetInsertSQL &= "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        GetInsertSQL &= "" & cInItemQty & ","
        GetInsertSQL &= "" & cInItemPkgQty & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        GetInsertSQL &= "" & lInItemStatus & ","
        GetInsertSQL &= "" & lInItemFreeze & ","
        GetInsertSQL &= "" & cInItemPri & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        GetInsertSQL &= "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        GetInsertSQL &= "" & lInItemMatch1Type & ","
        GetInsertSQL &= "" & lInItemMatch2Type & ","
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strPalletDtlNote) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        ' This last value closes the list without a comma, matching InvoiceCode in the column
        ' list.
        GetInsertSQL &= "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "'"

        GetInsertSQL &= ")"

        Exit Function

    End Function

    ''' <summary>
    ''' Resets the object to an empty NEW record. ID fields become -1, other numbers 0, strings
    ''' empty and dates 1900-01-01. The fields are written directly, so ChangeObjStatus is never
    ''' involved and the status is exactly NEW afterwards.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)


        lObjStatus = SysObjStatusConstants.SB_OBJECT_NEW
        lImpStkDtlID = -1
        lImpStkMainID = -1
        lOrderBillID = -1
        lInMainID = -1
        lInItemID = -1
        lPalletDtlID = -1
        strDepartmentNo = ""
        strCustomerNo = ""
        strCustomerName = ""
        strWareHouseNo = ""
        lInMainType = 0
        ' With Option Strict Off, this string converts to a Date at run time. The same value is
        ' written as '1900-01-01 00:00:00' whenever the date is saved without being set.
        dtInMainDate = "1900-01-01"
        strCustomerCode = ""
        strDRCode = ""
        strVenderNo = ""
        strInFeeGrpNo = ""
        strInCostGrpNo = ""
        strInItemCargoNo = ""
        strInItemCargoName = ""
        strInItemStyleNo = ""
        strInItemCodeNo = ""
        strInItemMatch1No = ""
        strInItemMatch2No = ""
        strInItemMatch3No = ""
        strInItemMatch4No = ""
        strInItemMatch5No = ""
        strInItemMatch6No = ""
        strInItemMatch7No = ""
        strLocationNo = ""
        strPalletBarCode = ""
        cInItemQty = 0
        cInItemPkgQty = 0
        strPackageName = ""
        lInItemStatus = 0
        lInItemFreeze = 0
        cInItemPri = 0
        strInItemCode = ""
        strInItemHSCode = ""
        strInItemDesc = ""
        dtExpiryDate = "1900-01-01"
        dtProductionDate = "1900-01-01"
        dtFeeCutDate = "1900-01-01"
        strInItemNote = ""
        lInItemMatch1Type = 0
        lInItemMatch2Type = 0
        strPalletDtlNote = ""
        strInMainCode = ""
        strInContractCode = ""
        strOBLCode = ""
        strInMainPOCode = ""
        strTransportCode = ""
        strInvoiceCode = ""


    End Sub

    ''' <summary>
    ''' Called only from New, so construction and ClearData produce the same starting state.
    ''' </summary>
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only LOADED moves, to MODIFIED. NEW must stay NEW so that SaveToDB still inserts, MODIFIED
    ''' is already marked, and LOADED_NEW and any value outside these cases are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SB_OBJECT_NEW
                'Nothing To Do
            Case SysObjStatusConstants.SB_OBJECT_MODIFIED
                'Nothing To Do
            Case SysObjStatusConstants.SB_OBJECT_LOADED
                lObjStatus = SysObjStatusConstants.SB_OBJECT_MODIFIED
            Case SysObjStatusConstants.SB_OBJECT_LOADED_NEW
                'Nothing To Do

        End Select
    End Sub


    ''' <summary>
    ''' Walks each distinct CustomerNo in WMSTsImpStk and passes its text to CvtObject, which
    ''' matches it against MTObject names. Each value that matches no name adds one line, ending in
    ''' vbCrLf, to the local strErrMsg.
    ''' </summary>
    Public Function MakeImpOrderBill(lOpType As Integer, strAttSQL As String) As Boolean
        '校验客户信息
        '检查客户是否在系统中

        Dim strErrMsg As String = ""
        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select distinct CustomerNo From WMSTsImpStk", False)
        ' The recordset is read forward once with MoveNext. An empty table means the loop body
        ' never runs and strErrMsg stays empty.
        While Not rsTemp.EOF
            ' CvtObject returns "" when nothing matches, so a Length of 0 is the not-found signal
            ' tested below.
            Dim strObjNo As String = CvtObject(G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value))
            If strObjNo.Length = 0 Then
                strErrMsg = strErrMsg & "客户 " & G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value) & " 在数据维护中没有找到!" & vbCrLf
            End If
            rsTemp.MoveNext()
        End While


    End Function

    Private Function SubMakeInMainShelve(lMyInMainID As Integer) As Boolean

        Return False

    End Function

    ''' <summary>
    ''' Looks up MTObject by name, trying ObjectNameC first and ObjectNameE only if that finds
    ''' nothing. It returns the trimmed ObjectNo of the first row returned, or "" when neither query
    ''' matches. When several objects share a name, the first row the query returns is used.
    ''' </summary>
    Private Function CvtObject(strCustomerName As String) As String
        '将客户名称转换为客户编号
        Dim rstTemp As ADODB.Recordset
        rstTemp = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameC='" & G_objService.SB_FormatSQLString(strCustomerName) & "'", False)
        If Not rstTemp.EOF Then
            Return G_objService.SB_MyTrim(rstTemp.Fields("ObjectNo").Value)
        Else
            ' rstTemp is reused for the second query, so only the ObjectNameE result is read from
            ' here on.
            rstTemp = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameE='" & G_objService.SB_FormatSQLString(strCustomerName) & "'", False)
            If Not rstTemp.EOF Then
                Return G_objService.SB_MyTrim(rstTemp.Fields("ObjectNo").Value)
            Else
                Return ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Fills the product number when it is empty, first from a valid MTMaterial row whose
    ''' MaterialBarCode equals InItemCode, then from one whose MaterialNameC equals InItemCargoName.
    ''' If a number is known, name, style and code are copied from the loaded MTMaterial. The result
    ''' is True whenever a number is set at the end, even if that material load failed.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean
        If Me.strInItemCargoNo.Length = 0 Then
            '检查条码
            If strInItemCode.Length > 0 Then
                Dim rstTemp As ADODB.Recordset
                rstTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "'", False)
                If Not rstTemp.EOF Then
                    ' This is written through the property, so a LOADED object becomes MODIFIED.
                    InItemCargoNo = G_objService.SB_MyTrim(rstTemp.Fields("MaterialNo").Value)
                End If
            End If
        End If
        ' Runs only when the barcode step found nothing or was skipped. If the barcode lookup
        ' already found the number, the name lookup does not run.
        If Me.strInItemCargoNo.Length = 0 Then
            '检查商品名
            If strInItemCargoName.Length > 0 Then
                Dim rstTemp As ADODB.Recordset
                rstTemp = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "'", False)
                If Not rstTemp.EOF Then
                    InItemCargoNo = G_objService.SB_MyTrim(rstTemp.Fields("MaterialNo").Value)
                End If
            End If
        End If
        ' Runs whether the number was already present or was found above. A number supplied by the
        ' caller is still used to refresh the three descriptive fields.
        If strInItemCargoNo.Length > 0 Then
            Dim objTemp As MTMaterial
            objTemp = New MTMaterial
            objTemp.SetService(G_objService)
            ' The number is passed as the key to MTMaterial.LoadFromDB. When this returns False,
            ' the name, style and code fields keep their current values.
            If objTemp.LoadFromDB(strInItemCargoNo) Then
                ' These writes go through the properties. They overwrite the name used for the
                ' lookup above and mark a LOADED object MODIFIED only when a value actually
                ' differs.
                InItemCargoName = objTemp.MaterialNameC
                InItemStyleNo = objTemp.CargoStyleNo
                InItemCodeNo = objTemp.CargoCodeNo
            End If
        End If
        ' Depends only on whether a number is present, so True does not mean the descriptive
        ' fields were refreshed from MTMaterial.
        Return strInItemCargoNo.Length > 0

    End Function


End Class
