''' <summary>
''' Keeps one row of the WMSOutItem table in memory and reads, inserts, updates and deletes it
''' through G_objService, the service object every database step here uses. Each property setter
''' that really changes a value calls ChangeObjStatus, so a row read by LoadFromDB (status Save)
''' becomes Update and SaveToDB then issues an UPDATE, while a new or cleared object stays New and
''' is INSERTed. After an insert, update or delete, each linked pallet detail, pre-out item, in item
''' and out main record whose id is above 0 recalculates its totals through its own CheckTotal.
''' LoadFromDB, SaveToDB and Delete report failure by returning False rather than raising, usually
''' with text in ErrorMessage.
''' </summary>
Friend Class WMSOutItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB: New means the next save inserts, Update means it
    ''' rewrites the row by key, Save means nothing is written. ChangeObjStatus and the load, save
    ''' and delete methods move the object between these states.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
    ''' <summary>
    ''' Failure text for the database methods. Several paths assign a message and then append the
    ''' runtime error text, and LoadDataFromDB only appends, so text from earlier failed calls can
    ''' build up here until a path assigns a fresh message.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Holds -1 after ClearData, which means the row is not yet stored. It is filled by the insert
    ''' in SaveToDB or by LoadFromDB, and it is the only key used in the WHERE clause of
    ''' GetUpdateSQL and in Delete.
    ''' </summary>
    Private lOutItemID As Integer   '出库对象的编号
    ''' <summary>
    ''' When above 0, every save and delete of this row makes WMSOutMain recalculate the totals of
    ''' the record with this id.
    ''' </summary>
    Private lOutMainID As Integer
    ' 出入货物形成的其他出库明细
    Private lOutPreItemID As Integer
    ' 引用已有入库明细形成出库单
    Private lInItemID As Integer
    ' 入库明细编号
    Private lInMainID As Integer
    ' 入库单编号
    Private lPalletDtlID As Integer
    ''' <summary>
    ''' Stored and loaded like the other columns. No total recalculation in this class uses it.
    ''' </summary>
    Private lPalletID As Integer        '子表编号
    Private lOutItemType As Integer
    ' 外借，出租，客户领用，销毁出库
    Private cOutItemQty As Decimal
    ' 出库件数
    Private cOutItemPri As Decimal
    ' 出库单价
    Private cOutItemAmount As Decimal
    ' 出库金额
    Private lOrderBillID As Integer         '派车单编号 
    ''' <summary>
    ''' On insert, this id and lOrderBillID are set to -1 when below 1, so a 0 from the caller is
    ''' stored as -1. Updates write both as they are.
    ''' </summary>
    Private lHBillID As Integer         '报关单编号
    Private strOutItemCargoNo As String
    ' 货物编号
    Private lOutPackageID As Integer
    Private cOutPackageQty As Decimal
    ''' <summary>
    ''' Three extra link ids stored and loaded as plain integer columns. Each is -1 after ClearData,
    ''' and nothing here checks them.
    ''' </summary>
    Private lOutExt1ID As Integer
    Private lOutExt2ID As Integer
    Private lOutExt3ID As Integer
    Private cOutPrePackageQty As Decimal
    Private lOutItemStatus As Integer       ' 出库明细状态
    ''' <summary>
    ''' Raised to 1 on insert when it is 0 or negative, so a newly inserted row never stores 0 per
    ''' package. An update writes whatever value it holds.
    ''' </summary>
    Private cOutQtyPerPackage As Decimal    ' 每包装的数量
    Private strOutItemColor As String           ' 颜色
    Private strOutItemCode As String            '商品编码
    Private strOutItemHSCode As String          ' 出口管制编码
    Private strOutItemStyleNo As String         ' 货物型号
    ''' <summary>
    ''' Written into the delete log next to the style number, together with the cargo number and
    ''' quantity.
    ''' </summary>
    Private strOutItemCodeNo As String
    ''' <summary>
    ''' Seven free text fields. Each is escaped with SB_FormatSQLString and quoted in both SQL
    ''' statements. The two Match type fields further down are plain integers.
    ''' </summary>
    Private strOutItemMatch1No As String
    Private strOutItemMatch2No As String
    Private strOutItemMatch3No As String
    Private strOutItemMatch4No As String
    Private strOutItemMatch5No As String
    Private strOutItemMatch6No As String
    Private strOutItemMatch7No As String
    Private lOutItemMatch1Type As Integer
    Private lOutItemMatch2Type As Integer
    ''' <summary>
    ''' Stored, loaded and written to the delete log. Unlike lOutPreItemID, it triggers no total
    ''' recalculation.
    ''' </summary>
    Private lOutPreItemDtlID As Integer
    Private strPackageName As String           ' 包装方式
    Private strOutItemDesc As String
    ''' <summary>
    ''' Dimensions, volumes and weights are stored exactly as set. Nothing in this class computes
    ''' volume or totals from length, width, height or quantity.
    ''' </summary>
    Private cOutItemLength As Decimal
    ' 货物长度
    Private cOutItemWidth As Decimal
    ' 货物宽度
    Private cOutItemHeight As Decimal
    ' 货物高度
    Private cOutItemVolumn As Decimal
    ' 货物体积
    Private cOutItemNetWt As Decimal
    ' 货物净重
    Private cOutItemWeight As Decimal
    ' 货物毛重
    Private cOutItemTolWt As Decimal
    ' 总毛重
    Private cOutItemTolVol As Decimal
    ' 总体积
    Private cOutItemTolNetWt As Decimal
    ' 总净重
    Private strOutItemNote As String
    ' 备注

    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service replaces G_objService. Otherwise the previous service stays in
        ' place and the caller gets False. Each helper object created inside this class is given
        ' the same service before use.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A new object starts with every link at -1, quantities at 0 and status New, so SaveToDB on it
    ''' performs an insert.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Writing this property skips ChangeObjStatus. A caller can therefore force a status directly,
    ''' for example Update on an object whose OutItemID was set by hand, so that SaveToDB issues an
    ''' UPDATE instead of an INSERT.
    ''' </summary>
    Public Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one leaves the status untouched, so changing the key of a
    ''' loaded object does not by itself mark it for saving. The next UPDATE or Delete still uses
    ''' whatever key is held here.
    ''' </summary>
    Public Property OutItemID As Integer
        Get
            Return lOutItemID
        End Get
        Set(value As Integer)
            lOutItemID = value
        End Set
    End Property

    Public Property OutMainID As Integer
        Get
            Return lOutMainID
        End Get
        Set(value As Integer)
            ' Every setter from here on follows one pattern: assign only when the value differs,
            ' then call ChangeObjStatus. Writing back the same value therefore keeps a Save object
            ' from being rewritten.
            If lOutMainID <> value Then
                lOutMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 出入货物形成的其他出库明细
    Public Property OutPreItemID As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(value As Integer)
            If lOutPreItemID <> value Then
                lOutPreItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 入库明细编号
    Public Property InItemID As Integer
        Get
            Return lInItemID
        End Get
        Set(value As Integer)
            If lInItemID <> value Then
                lInItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 入库单编号
    Public Property InMainID As Integer
        Get
            Return lInMainID
        End Get
        Set(value As Integer)
            If lInMainID <> value Then
                lInMainID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletDtlID As Integer
        Get
            Return lPalletDtlID
        End Get
        Set(value As Integer)
            If lPalletDtlID <> value Then
                lPalletDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PalletID As Integer
        Get
            Return lPalletID
        End Get
        Set(value As Integer)
            If lPalletID <> value Then
                lPalletID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '外借，出租，客户领用，销毁出库
    Public Property OutItemType As Integer
        Get
            Return lOutItemType
        End Get
        Set(value As Integer)
            If lOutItemType <> value Then
                lOutItemType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison ignores trailing zeros, so setting 2.00 over a stored 2.0 counts as no
    ''' change and leaves the status alone.
    ''' </summary>
    Public Property OutItemQty As Decimal
        Get
            Return cOutItemQty
        End Get
        Set(value As Decimal)
            If cOutItemQty <> value Then
                cOutItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemPri As Decimal
        Get
            Return cOutItemPri
        End Get
        Set(value As Decimal)
            If cOutItemPri <> value Then
                cOutItemPri = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Not derived from OutItemQty and OutItemPri anywhere in this class. Callers keep the amount
    ''' consistent with quantity and unit price themselves.
    ''' </summary>
    Public Property OutItemAmount As Decimal
        Get
            Return cOutItemAmount
        End Get
        Set(value As Decimal)
            If cOutItemAmount <> value Then
                cOutItemAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
        End Get
        Set(value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID As Integer
        Get
            Return lHBillID
        End Get
        Set(value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物编号
    Public Property OutItemCargoNo As String
        Get
            Return strOutItemCargoNo
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning "" over a Nothing
            ' value does not mark the object changed.
            If strOutItemCargoNo <> value Then
                strOutItemCargoNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPackageID As Integer
        Get
            Return lOutPackageID
        End Get
        Set(value As Integer)
            If lOutPackageID <> value Then
                lOutPackageID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPackageQty As Decimal
        Get
            Return cOutPackageQty
        End Get
        Set(value As Decimal)
            If cOutPackageQty <> value Then
                cOutPackageQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutExt1ID As Integer
        Get
            Return lOutExt1ID
        End Get
        Set(value As Integer)
            If lOutExt1ID <> value Then
                lOutExt1ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutExt2ID As Integer
        Get
            Return lOutExt2ID
        End Get
        Set(value As Integer)
            If lOutExt2ID <> value Then
                lOutExt2ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutExt3ID As Integer
        Get
            Return lOutExt3ID
        End Get
        Set(value As Integer)
            If lOutExt3ID <> value Then
                lOutExt3ID = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPrePackageQty As Decimal
        Get
            Return cOutPrePackageQty
        End Get
        Set(value As Decimal)
            If cOutPrePackageQty <> value Then
                cOutPrePackageQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 出库明细状态
    Public Property OutItemStatus As Integer
        Get
            Return lOutItemStatus
        End Get
        Set(value As Integer)
            If lOutItemStatus <> value Then
                lOutItemStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value of 0 or less set here is replaced by 1 only when the object is inserted. An update
    ''' writes it unchanged.
    ''' </summary>
    Public Property OutQtyPerPackage As Decimal
        Get
            Return cOutQtyPerPackage
        End Get
        Set(value As Decimal)
            If cOutQtyPerPackage <> value Then
                cOutQtyPerPackage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '颜色
    Public Property OutItemColor As String
        Get
            Return strOutItemColor
        End Get
        Set(value As String)
            If strOutItemColor <> value Then
                strOutItemColor = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemCode As String
        Get
            Return strOutItemCode
        End Get
        Set(value As String)
            If strOutItemCode <> value Then
                strOutItemCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemHSCode As String
        Get
            Return strOutItemHSCode
        End Get
        Set(value As String)
            If strOutItemHSCode <> value Then
                strOutItemHSCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 货物型号
    Public Property OutItemStyleNo As String
        Get
            Return strOutItemStyleNo
        End Get
        Set(value As String)
            If strOutItemStyleNo <> value Then
                strOutItemStyleNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemCodeNo As String
        Get
            Return strOutItemCodeNo
        End Get
        Set(value As String)
            If strOutItemCodeNo <> value Then
                strOutItemCodeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemDtlID As Integer
        Get
            Return lOutPreItemDtlID
        End Get
        Set(value As Integer)
            If lOutPreItemDtlID <> value Then
                lOutPreItemDtlID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 包装方式
    Public Property PackageName As String
        Get
            Return strPackageName
        End Get
        Set(value As String)
            If strPackageName <> value Then
                strPackageName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutItemDesc As String
        Get
            Return strOutItemDesc
        End Get
        Set(value As String)
            If strOutItemDesc <> value Then
                strOutItemDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物长度
    Public Property OutItemLength As Decimal
        Get
            Return cOutItemLength
        End Get
        Set(value As Decimal)
            If cOutItemLength <> value Then
                cOutItemLength = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物宽度
    Public Property OutItemWidth As Decimal
        Get
            Return cOutItemWidth
        End Get
        Set(value As Decimal)
            If cOutItemWidth <> value Then
                cOutItemWidth = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物高度
    Public Property OutItemHeight As Decimal
        Get
            Return cOutItemHeight
        End Get
        Set(value As Decimal)
            If cOutItemHeight <> value Then
                cOutItemHeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物体积
    Public Property OutItemVolumn As Decimal
        Get
            Return cOutItemVolumn
        End Get
        Set(value As Decimal)
            If cOutItemVolumn <> value Then
                cOutItemVolumn = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物净重
    Public Property OutItemNetWt As Decimal
        Get
            Return cOutItemNetWt
        End Get
        Set(value As Decimal)
            If cOutItemNetWt <> value Then
                cOutItemNetWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 货物毛重
    Public Property OutItemWeight As Decimal
        Get
            Return cOutItemWeight
        End Get
        Set(value As Decimal)
            If cOutItemWeight <> value Then
                cOutItemWeight = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总毛重
    Public Property OutItemTolWt As Decimal
        Get
            Return cOutItemTolWt
        End Get
        Set(value As Decimal)
            If cOutItemTolWt <> value Then
                cOutItemTolWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总体积
    Public Property OutItemTolVol As Decimal
        Get
            Return cOutItemTolVol
        End Get
        Set(value As Decimal)
            If cOutItemTolVol <> value Then
                cOutItemTolVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 总净重
    Public Property OutItemTolNetWt As Decimal
        Get
            Return cOutItemTolNetWt
        End Get
        Set(value As Decimal)
            If cOutItemTolNetWt <> value Then
                cOutItemTolNetWt = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 备注
    Public Property OutItemNote As String
        Get
            Return strOutItemNote
        End Get
        Set(value As String)
            If strOutItemNote <> value Then
                strOutItemNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Match text fields all follow the same compare, assign and mark-changed pattern, and
    ''' SB_FormatSQLString escapes them only when the SQL is built.
    ''' </summary>
    Public Property OutItemMatch1No As String
        Get
            Return strOutItemMatch1No
        End Get
        Set(value As String)
            If strOutItemMatch1No <> value Then
                strOutItemMatch1No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch2No As String
        Get
            Return strOutItemMatch2No
        End Get
        Set(value As String)
            If strOutItemMatch2No <> value Then
                strOutItemMatch2No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch3No As String
        Get
            Return strOutItemMatch3No
        End Get
        Set(value As String)
            If strOutItemMatch3No <> value Then
                strOutItemMatch3No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch4No As String
        Get
            Return strOutItemMatch4No
        End Get
        Set(value As String)
            If strOutItemMatch4No <> value Then
                strOutItemMatch4No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch5No As String
        Get
            Return strOutItemMatch5No
        End Get
        Set(value As String)
            If strOutItemMatch5No <> value Then
                strOutItemMatch5No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch6No As String
        Get
            Return strOutItemMatch6No
        End Get
        Set(value As String)
            If strOutItemMatch6No <> value Then
                strOutItemMatch6No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch7No As String
        Get
            Return strOutItemMatch7No
        End Get
        Set(value As String)
            If strOutItemMatch7No <> value Then
                strOutItemMatch7No = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Plain integer tags with 0 as their blank value after ClearData, not -1 like the link ids.
    ''' </summary>
    Public Property OutItemMatch1Type As Integer
        Get
            Return lOutItemMatch1Type
        End Get
        Set(value As Integer)
            If lOutItemMatch1Type <> value Then
                lOutItemMatch1Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemMatch2Type As Integer
        Get
            Return lOutItemMatch2Type
        End Get
        Set(value As Integer)
            If lOutItemMatch2Type <> value Then
                lOutItemMatch2Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ' 根据ID读取数据
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        ' Any runtime error below jumps to L1, which wipes the object and returns False, so a
        ' failed load never leaves old and partly read values mixed.
        On Error GoTo L1
        Dim bLoad As Boolean

        ' The default -1 means "use the current key". If that is also negative (for example -1
        ' after ClearData), nothing is read. A key of 0 is not rejected here and is passed on to
        ' the query.
        If lKey < 0 Then lKey = lOutItemID
        If lKey < 0 Then
            Return False
        End If

        bLoad = False

        ' Without a live connection, the message is set and the failure path clears the object.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB fills every column except the key, so the key is stored only
                ' after a successful read.
                lOutItemID = lKey
                bLoad = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marks the freshly read values as matching the database, so only later setter changes
        ' turn the status into Update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Save
        Return bLoad
L1:
        ' Reached on a missing row, a lost connection or any runtime error. The object becomes a
        ' blank New one, with OutItemID at -1.
        ClearData(False)
        ' The runtime error text from ErrorToString is appended after any message already set
        ' above.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function SaveToDB() As Boolean
        ' Errors in the SQL calls and in the follow-up total recalculation all land in L1 and
        ' produce False.
        On Error GoTo L1
        Dim strSQL As String
        Dim bReturn As Boolean

        ' Only the Else branch acts: without a connection, the message is set and False is
        ' returned before any SQL runs.
        If G_objService.DB_IsConnect Then
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status decides the SQL. New inserts, Update rewrites every column by key, Save
        ' writes nothing and succeeds, and any other status, such as Delete, is refused with a
        ' message.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New

                ' Unset bill links are normalised before the insert. For example, HBillID 0 or -3
                ' becomes -1, while 5 stays 5. OrderBillID gets the same treatment.
                If lHBillID < 1 Then lHBillID = -1
                If lOrderBillID < 1 Then lOrderBillID = -1

                ' Example: a new row with OutQtyPerPackage 0 is stored with 1, and 2.5 stays 2.5.
                ' Updates skip this step.
                If cOutQtyPerPackage <= 0 Then cOutQtyPerPackage = 1

                strSQL = GetInsertSQL()
                ' DB_GetInsertID runs the INSERT and returns the new key. A result of 0 or less
                ' counts as failure, and lOutItemID keeps that result.
                lOutItemID = G_objService.DB_GetInsertID(strSQL, False)
                If lOutItemID > 0 Then
                    ' CheckTotal reads the new row back by key before recalculating the linked
                    ' records, so the totals use the stored values, including the normalised bill
                    ' ids.
                    CheckTotal(lOutItemID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Save
                    bReturn = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Update
                strSQL = GetUpdateSQL()
                ' The UPDATE rewrites every column from the current fields, keyed by lOutItemID,
                ' so the whole row is replaced and not only the changed columns.
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    CheckTotal(lOutItemID)
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Save
                    bReturn = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            ' Nothing changed since the last load or save, so this counts as success without
            ' touching the database.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Save
                bReturn = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        Return bReturn

L1:
        ' Any message set above is kept, and the runtime error text is appended.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bReturn As Boolean

        ' Same key fallback as LoadFromDB. Here, a negative key also sets a message before
        ' returning.
        If lKey < 0 Then lKey = lOutItemID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bReturn = False

        If G_objService.DB_IsConnect Then
            ' A separate instance reads the row first, so its links (pallet detail, in item,
            ' pre-out item, out main) are still known after the row is gone and can be
            ' recalculated and logged.
            Dim ooutItem = New WMSOutItem
            ooutItem.SetService(G_objService)

            ' If the row cannot be read, nothing is deleted: execution skips to ClearData and
            ' returns False. The read failure text then sits on the temporary object, not on this
            ' one.
            If ooutItem.LoadFromDB(lKey) Then
                ' SubCheckDelete rejects keys of 0 or less, so a key of 0 passes the negative
                ' check above but stops here.
                If Not SubCheckDelete(lKey) Then
                    Return False
                End If
                ' Removes only the row with this key. The linked records are updated afterwards
                ' from the values captured in ooutItem, not from this object's fields.
                strSQL = "Delete From WMSOutItem Where OutItemID= " & lKey

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' Pallet detail and in item totals are recalculated right after the delete.
                    ' SubCheckTotal below covers those two again, together with the pre-out item
                    ' and the out main.
                    If ooutItem.PalletDtlID > 0 Then
                        Dim opalletDtl As WMSPalletDtl
                        opalletDtl = New WMSPalletDtl
                        opalletDtl.SetService(G_objService)
                        opalletDtl.CheckTotal(ooutItem.PalletDtlID)
                    End If
                    If ooutItem.InItemID > 0 Then
                        Dim oinItem As WMSInItem

                        oinItem = New WMSInItem
                        oinItem.SetService(G_objService)
                        oinItem.CheckTotal(ooutItem.InItemID)
                    End If

                    ' This object goes back to New. ClearData below also resets its fields,
                    ' whichever key was deleted.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                    bReturn = True
                    ' Uses the captured copy for totals and the delete log, because this object's
                    ' own fields may belong to a different row when a key was passed in.
                    SubCheckTotal(ooutItem)

                    '写操作LOG
                    SubMakeLogDelete(ooutItem)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                bReturn = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached both on success and when the row could not be read. In both cases this object is
        ' reset, so callers reload it before reusing it.
        ClearData(False)
        Return bReturn
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsData As ADODB.Recordset

        ' The key is placed directly into the SELECT. Columns are then read by name, so a missing
        ' or renamed column raises an error that lands in L0.
        rsData = G_objService.DB_ExecSelectSQL("Select * From WMSOutItem Where OutItemID = " & lKey, False)

        ' No matching row: the recordset is closed and False is returned without touching any
        ' field.
        If rsData.EOF Then rsData.Close() : Return False
        ' Setting the function result here makes the Exit Function below return True once all
        ' fields are read.
        LoadDataFromDB = True

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim. OutItemID itself
        ' is not read here; LoadFromDB sets it after success.
        lOutMainID = G_objService.SB_MyVal(rsData.Fields("OutMainID").Value)
        lOutPreItemID = G_objService.SB_MyVal(rsData.Fields("OutPreItemID").Value)
        lInItemID = G_objService.SB_MyVal(rsData.Fields("InItemID").Value)
        lInMainID = G_objService.SB_MyVal(rsData.Fields("InMainID").Value)
        lPalletDtlID = G_objService.SB_MyVal(rsData.Fields("PalletDtlID").Value)
        lPalletID = G_objService.SB_MyVal(rsData.Fields("PalletID").Value)
        lOutItemType = G_objService.SB_MyVal(rsData.Fields("OutItemType").Value)
        cOutItemQty = G_objService.SB_MyVal(rsData.Fields("OutItemQty").Value)
        cOutItemPri = G_objService.SB_MyVal(rsData.Fields("OutItemPri").Value)
        cOutItemAmount = G_objService.SB_MyVal(rsData.Fields("OutItemAmount").Value)
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        strOutItemCargoNo = G_objService.SB_MyTrim(rsData.Fields("OutItemCargoNo").Value)
        lOutPackageID = G_objService.SB_MyVal(rsData.Fields("OutPackageID").Value)
        cOutPackageQty = G_objService.SB_MyVal(rsData.Fields("OutPackageQty").Value)
        lOutExt1ID = G_objService.SB_MyVal(rsData.Fields("OutExt1ID").Value)
        lOutExt2ID = G_objService.SB_MyVal(rsData.Fields("OutExt2ID").Value)
        lOutExt3ID = G_objService.SB_MyVal(rsData.Fields("OutExt3ID").Value)
        cOutPrePackageQty = G_objService.SB_MyVal(rsData.Fields("OutPrePackageQty").Value)
        lOutItemStatus = G_objService.SB_MyVal(rsData.Fields("OutItemStatus").Value)
        cOutQtyPerPackage = G_objService.SB_MyVal(rsData.Fields("OutQtyPerPackage").Value)
        strOutItemColor = G_objService.SB_MyTrim(rsData.Fields("OutItemColor").Value)
        strOutItemCode = G_objService.SB_MyTrim(rsData.Fields("OutItemCode").Value)
        strOutItemHSCode = G_objService.SB_MyTrim(rsData.Fields("OutItemHSCode").Value)
        strOutItemStyleNo = G_objService.SB_MyTrim(rsData.Fields("OutItemStyleNo").Value)
        strOutItemCodeNo = G_objService.SB_MyTrim(rsData.Fields("OutItemCodeNo").Value)
        strOutItemMatch1No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch1No").Value)
        strOutItemMatch2No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch2No").Value)
        strOutItemMatch3No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch3No").Value)
        strOutItemMatch4No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch4No").Value)
        strOutItemMatch5No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch5No").Value)
        strOutItemMatch6No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch6No").Value)
        strOutItemMatch7No = G_objService.SB_MyTrim(rsData.Fields("OutItemMatch7No").Value)
        lOutItemMatch1Type = G_objService.SB_MyVal(rsData.Fields("OutItemMatch1Type").Value)
        lOutItemMatch2Type = G_objService.SB_MyVal(rsData.Fields("OutItemMatch2Type").Value)
        lOutPreItemDtlID = G_objService.SB_MyVal(rsData.Fields("OutPreItemDtlID").Value)
        strPackageName = G_objService.SB_MyTrim(rsData.Fields("PackageName").Value)
        strOutItemDesc = G_objService.SB_MyTrim(rsData.Fields("OutItemDesc").Value)
        cOutItemLength = G_objService.SB_MyVal(rsData.Fields("OutItemLength").Value)
        cOutItemWidth = G_objService.SB_MyVal(rsData.Fields("OutItemWidth").Value)
        cOutItemHeight = G_objService.SB_MyVal(rsData.Fields("OutItemHeight").Value)
        cOutItemVolumn = G_objService.SB_MyVal(rsData.Fields("OutItemVolumn").Value)
        cOutItemNetWt = G_objService.SB_MyVal(rsData.Fields("OutItemNetWt").Value)
        cOutItemWeight = G_objService.SB_MyVal(rsData.Fields("OutItemWeight").Value)
        cOutItemTolWt = G_objService.SB_MyVal(rsData.Fields("OutItemTolWt").Value)
        cOutItemTolVol = G_objService.SB_MyVal(rsData.Fields("OutItemTolVol").Value)
        cOutItemTolNetWt = G_objService.SB_MyVal(rsData.Fields("OutItemTolNetWt").Value)
        strOutItemNote = G_objService.SB_MyTrim(rsData.Fields("OutItemNote").Value)
        rsData.Close()
        Exit Function
L0:
        ' The recordset is closed only if it exists and is still open, because the error may come
        ' before it was opened or after it was closed.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Sets every column except OutItemID from the current fields. OutItemID serves only as the
        ' WHERE key, so an update never changes the key column itself.
        strSQL = "Update WMSOutItem Set "
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "PalletDtlID=" & lPalletDtlID & ","
        strSQL = strSQL & "PalletID=" & lPalletID & ","
        strSQL = strSQL & "OutItemType=" & lOutItemType & ","
        strSQL = strSQL & "OutItemQty=" & cOutItemQty & ","
        strSQL = strSQL & "OutItemPri=" & cOutItemPri & ","
        strSQL = strSQL & "OutItemAmount=" & cOutItemAmount & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        ' Text values are escaped by SB_FormatSQLString and wrapped in single quotes. Numbers
        ' above and below are concatenated unquoted.
        strSQL = strSQL & "OutItemCargoNo='" & G_objService.SB_FormatSQLString(strOutItemCargoNo) & "',"
        strSQL = strSQL & "OutPackageID=" & lOutPackageID & ","
        strSQL = strSQL & "OutPackageQty=" & cOutPackageQty & ","
        strSQL = strSQL & "OutExt1ID=" & lOutExt1ID & ","
        strSQL = strSQL & "OutExt2ID=" & lOutExt2ID & ","
        strSQL = strSQL & "OutExt3ID=" & lOutExt3ID & ","
        strSQL = strSQL & "OutPrePackageQty=" & cOutPrePackageQty & ","
        strSQL = strSQL & "OutItemStatus=" & lOutItemStatus & ","
        strSQL = strSQL & "OutQtyPerPackage=" & cOutQtyPerPackage & ","
        strSQL = strSQL & "OutItemColor='" & G_objService.SB_FormatSQLString(strOutItemColor) & "',"
        strSQL = strSQL & "OutItemCode='" & G_objService.SB_FormatSQLString(strOutItemCode) & "',"
        strSQL = strSQL & "OutItemHSCode='" & G_objService.SB_FormatSQLString(strOutItemHSCode) & "',"
        strSQL = strSQL & "OutItemStyleNo='" & G_objService.SB_FormatSQLString(strOutItemStyleNo) & "',"
        strSQL = strSQL & "OutItemCodeNo='" & G_objService.SB_FormatSQLString(strOutItemCodeNo) & "',"
        strSQL = strSQL & "OutItemMatch1No='" & G_objService.SB_FormatSQLString(strOutItemMatch1No) & "',"
        strSQL = strSQL & "OutItemMatch2No='" & G_objService.SB_FormatSQLString(strOutItemMatch2No) & "',"
        strSQL = strSQL & "OutItemMatch3No='" & G_objService.SB_FormatSQLString(strOutItemMatch3No) & "',"
        strSQL = strSQL & "OutItemMatch4No='" & G_objService.SB_FormatSQLString(strOutItemMatch4No) & "',"
        strSQL = strSQL & "OutItemMatch5No='" & G_objService.SB_FormatSQLString(strOutItemMatch5No) & "',"
        strSQL = strSQL & "OutItemMatch6No='" & G_objService.SB_FormatSQLString(strOutItemMatch6No) & "',"
        strSQL = strSQL & "OutItemMatch7No='" & G_objService.SB_FormatSQLString(strOutItemMatch7No) & "',"
        strSQL = strSQL & "OutItemMatch1Type=" & lOutItemMatch1Type & ","
        strSQL = strSQL & "OutItemMatch2Type=" & lOutItemMatch2Type & ","
        strSQL = strSQL & "OutPreItemDtlID=" & lOutPreItemDtlID & ","
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "OutItemDesc='" & G_objService.SB_FormatSQLString(strOutItemDesc) & "',"
        strSQL = strSQL & "OutItemLength=" & cOutItemLength & ","
        strSQL = strSQL & "OutItemWidth=" & cOutItemWidth & ","
        strSQL = strSQL & "OutItemHeight=" & cOutItemHeight & ","
        strSQL = strSQL & "OutItemVolumn=" & cOutItemVolumn & ","
        strSQL = strSQL & "OutItemNetWt=" & cOutItemNetWt & ","
        strSQL = strSQL & "OutItemWeight=" & cOutItemWeight & ","
        strSQL = strSQL & "OutItemTolWt=" & cOutItemTolWt & ","
        strSQL = strSQL & "OutItemTolVol=" & cOutItemTolVol & ","
        strSQL = strSQL & "OutItemTolNetWt=" & cOutItemTolNetWt & ","
        ' The last SET item has no trailing comma before the WHERE clause. A new column must be
        ' added before it, or be given its own comma.
        strSQL = strSQL & "OutItemNote='" & G_objService.SB_FormatSQLString(strOutItemNote) & "'"

        ' Keyed on lOutItemID, which holds the stored key once LoadFromDB or the insert in
        ' SaveToDB has run.
        strSQL = strSQL & " Where OutItemID=" & lOutItemID
        Return strSQL
    End Function

    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order and count, 48 each.
        ' OutItemID is left out so the database assigns it and DB_GetInsertID can return it.
        strSQL = "Insert Into WMSOutItem ("
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "PalletDtlID,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "OutItemType,"
        strSQL = strSQL & "OutItemQty,"
        strSQL = strSQL & "OutItemPri,"
        strSQL = strSQL & "OutItemAmount,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutItemCargoNo,"
        strSQL = strSQL & "OutPackageID,"
        strSQL = strSQL & "OutPackageQty,"
        strSQL = strSQL & "OutExt1ID,"
        strSQL = strSQL & "OutExt2ID,"
        strSQL = strSQL & "OutExt3ID,"
        strSQL = strSQL & "OutPrePackageQty,"
        strSQL = strSQL & "OutItemStatus,"
        strSQL = strSQL & "OutQtyPerPackage,"
        strSQL = strSQL & "OutItemColor,"
        strSQL = strSQL & "OutItemCode,"
        strSQL = strSQL & "OutItemHSCode,"
        strSQL = strSQL & "OutItemStyleNo,"
        strSQL = strSQL & "OutItemCodeNo,"
        strSQL = strSQL & "OutItemMatch1No,"
        strSQL = strSQL & "OutItemMatch2No,"
        strSQL = strSQL & "OutItemMatch3No,"
        strSQL = strSQL & "OutItemMatch4No,"
        strSQL = strSQL & "OutItemMatch5No,"
        strSQL = strSQL & "OutItemMatch6No,"
        strSQL = strSQL & "OutItemMatch7No,"
        strSQL = strSQL & "OutItemMatch1Type,"
        strSQL = strSQL & "OutItemMatch2Type,"
        strSQL = strSQL & "OutPreItemDtlID,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "OutItemDesc,"
        strSQL = strSQL & "OutItemLength,"
        strSQL = strSQL & "OutItemWidth,"
        strSQL = strSQL & "OutItemHeight,"
        strSQL = strSQL & "OutItemVolumn,"
        strSQL = strSQL & "OutItemNetWt,"
        strSQL = strSQL & "OutItemWeight,"
        strSQL = strSQL & "OutItemTolWt,"
        strSQL = strSQL & "OutItemTolVol,"
        strSQL = strSQL & "OutItemTolNetWt,"
        strSQL = strSQL & "OutItemNote"
        ' From here on, the values follow the column order above one by one. Text is quoted and
        ' escaped, and numbers are placed as they are.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lPalletDtlID & ","
        strSQL = strSQL & lPalletID & ","
        strSQL = strSQL & lOutItemType & ","
        strSQL = strSQL & cOutItemQty & ","
        strSQL = strSQL & cOutItemPri & ","
        strSQL = strSQL & cOutItemAmount & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCargoNo) & "',"
        strSQL = strSQL & lOutPackageID & ","
        strSQL = strSQL & cOutPackageQty & ","
        strSQL = strSQL & lOutExt1ID & ","
        strSQL = strSQL & lOutExt2ID & ","
        strSQL = strSQL & lOutExt3ID & ","
        strSQL = strSQL & cOutPrePackageQty & ","
        strSQL = strSQL & lOutItemStatus & ","
        strSQL = strSQL & cOutQtyPerPackage & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemMatch7No) & "',"
        strSQL = strSQL & lOutItemMatch1Type & ","
        strSQL = strSQL & lOutItemMatch2Type & ","
        strSQL = strSQL & lOutPreItemDtlID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemDesc) & "',"
        strSQL = strSQL & cOutItemLength & ","
        strSQL = strSQL & cOutItemWidth & ","
        strSQL = strSQL & cOutItemHeight & ","
        strSQL = strSQL & cOutItemVolumn & ","
        strSQL = strSQL & cOutItemNetWt & ","
        strSQL = strSQL & cOutItemWeight & ","
        strSQL = strSQL & cOutItemTolWt & ","
        strSQL = strSQL & cOutItemTolVol & ","
        strSQL = strSQL & cOutItemTolNetWt & ","
        ' The last value has no trailing comma. A new column needs a matching entry at the same
        ' position in both lists.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutItemNote) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a blank New state: link ids to -1, counts, amounts and measurements to
    ''' 0, and text to empty. The -1 marker matters because the insert defaults and the total
    ''' recalculation test ids with &lt; 1 or &gt; 0, so -1 links are skipped.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
        lOutItemID = -1
        lOutMainID = -1
        lOutPreItemID = -1
        lInItemID = -1
        lInMainID = -1
        lPalletDtlID = -1
        lPalletID = -1
        ' Type and status use 0, not -1, as their blank value.
        lOutItemType = 0
        cOutItemQty = 0
        cOutItemPri = 0
        cOutItemAmount = 0
        lOrderBillID = -1
        lHBillID = -1
        strOutItemCargoNo = ""
        lOutPackageID = -1
        cOutPackageQty = 0
        lOutExt1ID = -1
        lOutExt2ID = -1
        lOutExt3ID = -1
        cOutPrePackageQty = 0
        lOutItemStatus = 0
        ' If a cleared object is inserted with this 0 still in place, SaveToDB turns it into 1.
        cOutQtyPerPackage = 0
        strOutItemColor = ""
        strOutItemCode = ""
        strOutItemHSCode = ""
        strOutItemStyleNo = ""
        strOutItemCodeNo = ""
        strOutItemMatch1No = ""
        strOutItemMatch2No = ""
        strOutItemMatch3No = ""
        strOutItemMatch4No = ""
        strOutItemMatch5No = ""
        strOutItemMatch6No = ""
        strOutItemMatch7No = ""
        lOutItemMatch1Type = 0
        lOutItemMatch2Type = 0
        lOutPreItemDtlID = -1
        strPackageName = ""
        strOutItemDesc = ""
        cOutItemLength = 0
        cOutItemWidth = 0
        cOutItemHeight = 0
        cOutItemVolumn = 0
        cOutItemNetWt = 0
        cOutItemWeight = 0
        cOutItemTolWt = 0
        cOutItemTolVol = 0
        cOutItemTolNetWt = 0
        strOutItemNote = ""
    End Sub

    ''' <summary>
    ''' Called only by the constructor, so a new object is the same as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Save moves, and it moves to Update. New stays New so an unsaved object is still
    ''' inserted, and Update and Delete stay as they are. Example: LoadFromDB gives Save, setting
    ''' OutItemQty from 5 to 6 gives Update, and SaveToDB then writes the row and returns the status
    ''' to Save.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Update
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Save
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Update
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Delete
        End Select
    End Sub

    Private Function SubCheckDelete(lKey As Integer) As Boolean
        ' Keys of 0 or less are refused and the message is replaced, not appended, unlike the
        ' other error paths.
        If lKey <= 0 Then
            strErrorMsg = "OutItemID错误!"
            Return False
        End If


        Return True
    End Function

    Private Sub CheckTotal(lKeyID As Integer)
        ' Reads the row back by key into a fresh object and passes it to SubCheckTotal. If the
        ' read fails, no totals are recalculated and no message reaches this object.
        Dim ooutItem = New WMSOutItem
        ooutItem.SetService(G_objService)
        If ooutItem.LoadFromDB(lKeyID) Then
            SubCheckTotal(ooutItem)
        End If

    End Sub

    Private Sub SubMakeLogDelete(oOutItem As WMSOutItem)
        Dim strLogDesc As String

        ' Builds one log line from the deleted row's key, links, cargo number, quantity, style
        ' number and code number, with | markers between groups.
        strLogDesc = "(Delete WMSOutItem) -- " & " OutItemID=" & Trim(oOutItem.OutItemID) & "| InItemID=" & oOutItem.InItemID & "| OutMainID=" & oOutItem.OutMainID & "| OutPreItemID=" & oOutItem.OutPreItemID & "| OutPreItemDtlID=" & oOutItem.OutPreItemDtlID & "| PalletDtlID=" & oOutItem.PalletDtlID
        strLogDesc = strLogDesc & " 货物名称=" & oOutItem.OutItemCargoNo & "|"
        strLogDesc = strLogDesc & " 出库PCS=" & oOutItem.OutItemQty & ",货物型号=" & oOutItem.OutItemStyleNo & ",货物批号=" & oOutItem.OutItemCodeNo & "|"

        ' The order bill id and out main id go into their argument slots. Every other id slot gets
        ' -1 and each text slot gets an empty string.
        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutMain, strLogDesc, oOutItem.OrderBillID, -1, -1, -1, oOutItem.OutMainID, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    Private Sub SubCheckTotal(oOutItem As WMSOutItem)
        ' Each linked record whose id is above 0 recalculates its own totals through its
        ' CheckTotal. Links at -1 or 0 are skipped. The order is pallet detail, then pre-out item,
        ' then in item.
        If oOutItem.PalletDtlID > 0 Then
            Dim oPalletDtl As New WMSPalletDtl
            oPalletDtl.SetService(G_objService)
            oPalletDtl.CheckTotal(oOutItem.PalletDtlID)
        End If
        If oOutItem.OutPreItemID > 0 Then
            Dim oItem As New WMSOutPreItem
            oItem.SetService(G_objService)
            oItem.CheckTotal(oOutItem.OutPreItemID)
        End If

        If oOutItem.InItemID > 0 Then
            Dim oInItem As New WMSInItem
            oInItem.SetService(G_objService)
            oInItem.CheckTotal(oOutItem.InItemID)
        End If

        ' The out main record is handled last, after the detail-level records above.
        If oOutItem.OutMainID > 0 Then
            Dim oOutMain As New WMSOutMain
            oOutMain.SetService(G_objService)
            oOutMain.CheckTotal(oOutItem.OutMainID)
        End If

    End Sub

End Class
