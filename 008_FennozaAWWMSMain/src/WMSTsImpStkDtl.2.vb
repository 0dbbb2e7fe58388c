' Holds one row of the WMSTsImpStkDtl table in memory and moves it to and from the database
' through G_objService, using lObjStatus to track whether the row is new, loaded and unchanged, or
' edited. A new object starts cleared and EmptyData. LoadFromDB fills the fields from one row and
' marks them FullData, and any property setter that really changes a value turns FullData into
' ModiData. SaveToDB then picks its action from that status: an insert that takes back the new
' key, an update of every column by key, or nothing. CopyFromDB and Delete build on the same key
' and status, while MakeDefFromMaterial, CvtObject and MakeImpOrderBill look up MTMaterial,
' MTObject and WMSTsImpStk rows.
Imports ADODB
Imports CalvoBex.SysConst

''' <summary>
''' LoadFromDB, SaveToDB and Delete catch their own errors with On Error, append the reason to
''' strErrorMsg and return False instead of raising, so callers must test the Boolean result and
''' then read ErrorMessage.
''' </summary>
Public Class WMSTsImpStkDtl            '导入库存明细
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Starts as EmptyData, so a fresh object is inserted rather than updated by SaveToDB; it is
    ''' changed only by ChangeObjStatus, the ObjStatus setter, LoadFromDB, CopyFromDB, SaveToDB and
    ''' ClearData.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.EmptyData        '对象状态
    ''' <summary>
    ''' The failure paths below append to this text rather than replace it, and ClearData does not
    ''' empty it, so after several failures it holds all their messages run together.
    ''' </summary>
    Dim strErrorMsg As String = ""                        '错误信息

    ''' <summary>
    ''' A value of -1 means no stored row: ClearData sets it, CopyFromDB detaches with it, and
    ''' LoadFromDB, CopyFromDB and Delete treat a negative key argument as an instruction to use
    ''' this field instead.
    ''' </summary>
    Dim lImpStkDtlID As Integer                            '导入库存明细编号
    Dim lImpStkMainID As Integer                           '导入库存编号
    Dim lOrderBillID As Integer                            '订单编号
    Dim lInMainID As Integer                               '入库单编号
    Dim lInItemID As Integer                               '入库货物编号
    Dim lPalletDtlID As Integer                            '托盘细单编号
    Dim strDepartmentNo As String                          '组织机构编号
    Dim strCustomerNo As String                            '客户编号(公司编号)
    Dim strCustomerName As String                          '客户名称
    Dim strWareHouseNo As String                           '仓库编号
    Dim lInMainType As Integer                             '入库单类型
    ''' <summary>
    ''' Until the constructor runs ClearData this holds the Date default; after that every date
    ''' field starts at ClearData's fixed placeholder.
    ''' </summary>
    Dim dtInMainDate As Date                               '入库日期
    Dim strCustomerCode As String                          '客户编码
    Dim strDRCode As String                                'DR号
    Dim strVenderNo As String                              '供应商编号
    Dim strInFeeGrpNo As String                            '入库费用组编号(进口征费率)
    Dim strInCostGrpNo As String                           '出库费用组编号(征成本率)
    Dim strInItemCargoNo As String                         '货物编号
    Dim strInItemCargoName As String                       '货物名称
    Dim strInItemStyleNo As String                         '货物型号
    Dim strInItemCodeNo As String                          '货物条码
    Dim strInItemMatch1No As String                        'MH号
    Dim strInItemMatch2No As String                        'ME号
    Dim strInItemMatch3No As String                        '成份
    Dim strInItemMatch4No As String                        '规格
    Dim strInItemMatch5No As String                        '木材种类
    Dim strInItemMatch6No As String                        '其它1号
    Dim strInItemMatch7No As String                        '其它2号
    Dim strLocationNo As String                            '货位编号
    Dim strPalletBarCode As String                         '托盘条码
    ''' <summary>
    ''' Quantities and the price are Decimal and go into SQL unquoted, unlike the string fields.
    ''' </summary>
    Dim cInItemQty As Decimal                              '入库货物数量
    Dim cInItemPkgQty As Decimal                           '入库货物包数
    Dim strPackageName As String                           '包装名称
    Dim lInItemStatus As Integer                           '入库货物状态
    Dim lInItemFreeze As Integer                           '冷冻(1):冷藏(2):干货(3)
    Dim cInItemPri As Decimal                              '入库货物价格
    Dim strInItemCode As String                            '入库货物编码
    Dim strInItemHSCode As String                          '入库货物HS类码
    Dim strInItemDesc As String                            '入库货物描述
    Dim dtExpiryDate As Date                               '有限日期
    Dim dtProductionDate As Date                           '生产日期
    Dim dtFeeCutDate As Date                               'FEE截至日期
    Dim strInItemNote As String                            '入库货物备注

    ''' <summary>
    ''' Goes through SetDefaultNew, so every field holds ClearData's defaults, the key is -1 and the
    ''' status is EmptyData before any property is set.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Every database method below calls through G_objService, and this method assigns it only when
    ''' objSvc reports a live connection; a False result leaves whatever service was held before in
    ''' place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function
    ''' <summary>
    ''' Writing here bypasses ChangeObjStatus, so a caller can force the next SaveToDB path; for
    ''' example, setting EmptyData on a loaded object makes SaveToDB insert a new row instead of
    ''' updating the old one.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)

            If lObjStatus <> Value Then
                lObjStatus = Value
            End If

        End Set
    End Property
    ''' <summary>
    ''' A successful call does not clear this text, so it is only meaningful after a method has
    ''' returned False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike every other data property, this setter does not call ChangeObjStatus. Changing the
    ''' key of a FullData object leaves it FullData, so SaveToDB writes nothing; on a ModiData
    ''' object, the next update targets the row with the new key.
    ''' </summary>
    Public Property ImpStkDtlID() As Integer
        Get
            ImpStkDtlID = lImpStkDtlID
        End Get
        Set(ByVal Value As Integer)
            lImpStkDtlID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each data setter follows one pattern: assign and call ChangeObjStatus only when the value
    ''' differs. Reassigning the current value therefore leaves a loaded object FullData, and
    ''' SaveToDB skips the write.
    ''' </summary>
    Public Property ImpStkMainID() As Integer        '导入库存编号
        Get
            ImpStkMainID = lImpStkMainID
        End Get
        Set(ByVal value As Integer)
            If lImpStkMainID <> value Then
                lImpStkMainID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer        '订单编号
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainID() As Integer          '入库单编号
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal value As Integer)
            If lInMainID <> value Then
                lInMainID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemID() As Integer          '入库货物编号
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal value As Integer)
            If lInItemID <> value Then
                lInItemID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletDtlID() As Integer         '托盘细单编号
        Get
            PalletDtlID = lPalletDtlID
        End Get
        Set(ByVal value As Integer)
            If lPalletDtlID <> value Then
                lPalletDtlID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String         '组织机构编号
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal value As String)
            ' In Visual Basic, string <> treats Nothing and an empty string as equal, so assigning
            ' Nothing over "" counts as no change and leaves both the field and the status as they
            ' were.
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerNo() As String         '客户编号(公司编号)
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerName() As String         '客户名称
        Get
            CustomerName = strCustomerName
        End Get
        Set(ByVal value As String)
            If strCustomerName <> value Then
                strCustomerName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WareHouseNo() As String         '仓库编号
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal value As String)
            If strWareHouseNo <> value Then
                strWareHouseNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainType() As Integer         '入库单类型
        Get
            InMainType = lInMainType
        End Get
        Set(ByVal value As Integer)
            If lInMainType <> value Then
                lInMainType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The whole Date value is compared, time of day included, so a value that differs only in its
    ''' time still marks the object as edited.
    ''' </summary>
    Public Property InMainDate() As Date         '入库日期
        Get
            InMainDate = dtInMainDate
        End Get
        Set(ByVal value As Date)
            If dtInMainDate <> value Then
                dtInMainDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerCode() As String         '客户编码
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal value As String)
            If strCustomerCode <> value Then
                strCustomerCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DRCode() As String         'DR号
        Get
            DRCode = strDRCode
        End Get
        Set(ByVal value As String)
            If strDRCode <> value Then
                strDRCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderNo() As String         '供应商编号
        Get
            VenderNo = strVenderNo
        End Get
        Set(ByVal value As String)
            If strVenderNo <> value Then
                strVenderNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InFeeGrpNo() As String         '入库费用组编号(进口征费率)
        Get
            InFeeGrpNo = strInFeeGrpNo
        End Get
        Set(ByVal value As String)
            If strInFeeGrpNo <> value Then
                strInFeeGrpNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InCostGrpNo() As String         '出库费用组编号(征成本率)
        Get
            InCostGrpNo = strInCostGrpNo
        End Get
        Set(ByVal value As String)
            If strInCostGrpNo <> value Then
                strInCostGrpNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCargoNo() As String         '货物编号
        Get
            InItemCargoNo = strInItemCargoNo
        End Get
        Set(ByVal value As String)
            If strInItemCargoNo <> value Then
                strInItemCargoNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCargoName() As String         '货物名称
        Get
            InItemCargoName = strInItemCargoName
        End Get
        Set(ByVal value As String)
            If strInItemCargoName <> value Then
                strInItemCargoName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemStyleNo() As String         '货物型号
        Get
            InItemStyleNo = strInItemStyleNo
        End Get
        Set(ByVal value As String)
            If strInItemStyleNo <> value Then
                strInItemStyleNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCodeNo() As String         '货物条码
        Get
            InItemCodeNo = strInItemCodeNo
        End Get
        Set(ByVal value As String)
            If strInItemCodeNo <> value Then
                strInItemCodeNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch1No() As String         'MH号
        Get
            InItemMatch1No = strInItemMatch1No
        End Get
        Set(ByVal value As String)
            If strInItemMatch1No <> value Then
                strInItemMatch1No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch2No() As String         'ME号
        Get
            InItemMatch2No = strInItemMatch2No
        End Get
        Set(ByVal value As String)
            If strInItemMatch2No <> value Then
                strInItemMatch2No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch3No() As String         '成份
        Get
            InItemMatch3No = strInItemMatch3No
        End Get
        Set(ByVal value As String)
            If strInItemMatch3No <> value Then
                strInItemMatch3No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch4No() As String         '规格
        Get
            InItemMatch4No = strInItemMatch4No
        End Get
        Set(ByVal value As String)
            If strInItemMatch4No <> value Then
                strInItemMatch4No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch5No() As String         '木材种类
        Get
            InItemMatch5No = strInItemMatch5No
        End Get
        Set(ByVal value As String)
            If strInItemMatch5No <> value Then
                strInItemMatch5No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch6No() As String         '其它1号
        Get
            InItemMatch6No = strInItemMatch6No
        End Get
        Set(ByVal value As String)
            If strInItemMatch6No <> value Then
                strInItemMatch6No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemMatch7No() As String         '其它2号
        Get
            InItemMatch7No = strInItemMatch7No
        End Get
        Set(ByVal value As String)
            If strInItemMatch7No <> value Then
                strInItemMatch7No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNo() As String         '货位编号
        Get
            LocationNo = strLocationNo
        End Get
        Set(ByVal value As String)
            If strLocationNo <> value Then
                strLocationNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PalletBarCode() As String         '托盘条码
        Get
            PalletBarCode = strPalletBarCode
        End Get
        Set(ByVal value As String)
            If strPalletBarCode <> value Then
                strPalletBarCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal equality ignores scale, so assigning 5.00 over 5 is not a change and the status is
    ''' kept.
    ''' </summary>
    Public Property InItemQty() As Decimal         '入库货物数量
        Get
            InItemQty = cInItemQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemQty <> value Then
                cInItemQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPkgQty() As Decimal         '入库货物包数
        Get
            InItemPkgQty = cInItemPkgQty
        End Get
        Set(ByVal value As Decimal)
            If cInItemPkgQty <> value Then
                cInItemPkgQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageName() As String         '包装名称
        Get
            PackageName = strPackageName
        End Get
        Set(ByVal value As String)
            If strPackageName <> value Then
                strPackageName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemStatus() As Integer         '入库货物状态
        Get
            InItemStatus = lInItemStatus
        End Get
        Set(ByVal value As Integer)
            If lInItemStatus <> value Then
                lInItemStatus = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Any Integer is accepted here; the 1/2/3 meaning given in the field comment is not checked by
    ''' the setter.
    ''' </summary>
    Public Property InItemFreeze() As Integer         '冷冻(1):冷藏(2):干货(3)
        Get
            InItemFreeze = lInItemFreeze
        End Get
        Set(ByVal value As Integer)
            If lInItemFreeze <> value Then
                lInItemFreeze = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemPri() As Decimal         '入库货物价格
        Get
            InItemPri = cInItemPri
        End Get
        Set(ByVal value As Decimal)
            If cInItemPri <> value Then
                cInItemPri = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemCode() As String         '入库货物编码
        Get
            InItemCode = strInItemCode
        End Get
        Set(ByVal value As String)
            If strInItemCode <> value Then
                strInItemCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemHSCode() As String         '入库货物HS类码
        Get
            InItemHSCode = strInItemHSCode
        End Get
        Set(ByVal value As String)
            If strInItemHSCode <> value Then
                strInItemHSCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemDesc() As String         '入库货物描述
        Get
            InItemDesc = strInItemDesc
        End Get
        Set(ByVal value As String)
            If strInItemDesc <> value Then
                strInItemDesc = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpiryDate() As Date         '有限日期
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set(ByVal value As Date)
            If dtExpiryDate <> value Then
                dtExpiryDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProductionDate() As Date         '生产日期
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal value As Date)
            If dtProductionDate <> value Then
                dtProductionDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeCutDate() As Date         'FEE截至日期
        Get
            FeeCutDate = dtFeeCutDate
        End Get
        Set(ByVal value As Date)
            If dtFeeCutDate <> value Then
                dtFeeCutDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemNote() As String         '入库货物备注
        Get
            InItemNote = strInItemNote
        End Get
        Set(ByVal value As String)
            If strInItemNote <> value Then
                strInItemNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row into this object. With no argument, or a negative one, it reloads the row
    ''' named by lImpStkDtlID, so an object holding key 57 re-reads row 57. If that key is also
    ''' negative, as on a new or cleared object, it returns False at once without touching the
    ''' fields or strErrorMsg.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' The optional default of -1 lands here, so any negative argument counts as "not given".
        If lKey < 0 Then
            lKey = lImpStkDtlID
        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        ' The connection is checked before the read; both the not-connected case and a key with no
        ' row end at L1.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            End If
            ' LoadDataFromDB has already copied the ImpStkDtlID column; this assignment keeps the
            ' held key equal to the requested one.
            lImpStkDtlID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The object is marked FullData only here, after every field is filled, so later setters
        ' can detect edits against the stored values.
        lObjStatus = SysObjStatusConstants.FullData
        Exit Function

L1:
        ' Every failure, including a key with no matching row, wipes the object: earlier field
        ' values and unsaved edits are lost, the key becomes -1 and the status EmptyData, so a
        ' following SaveToDB would insert.
        Call ClearData(False)
        ' ErrorToString() adds the message of the current Visual Basic error after any text set
        ' above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function
    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row: the row's values are kept, but the
    ''' key becomes -1 and the status EmptyData, so the next SaveToDB inserts them as a new row. For
    ''' example, CopyFromDB(57) on an empty object loads row 57 and detaches it, and a SaveToDB
    ''' afterwards returns a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lImpStkDtlID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' If this object already holds that exact row unchanged, the database read is skipped and
        ' the object is only detached (key -1). A ModiData object is reloaded instead, which
        ' replaces its unsaved edits with the stored values.
        If lKey = lImpStkDtlID And lObjStatus = SysObjStatusConstants.FullData Then
            lImpStkDtlID = -1
            lObjStatus = SysObjStatusConstants.EmptyData
            CopyFromDB = True
            Exit Function
        End If
        ' The key passed here is zero or above, so a False from LoadFromDB means its L1 path ran
        ' and the object is already cleared.
        If LoadFromDB(lKey) Then
            lImpStkDtlID = -1
            lObjStatus = SysObjStatusConstants.EmptyData
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function
    ''' <summary>
    ''' Chooses insert, update or nothing from lObjStatus and marks the object FullData on success.
    ''' For example, a new object (EmptyData, key -1) is inserted and takes the key DB_GetInsertID
    ''' returns, say 58. Changing CustomerName then makes it ModiData, and a second call updates row
    ''' 58. A third call with no edits returns True without touching the database.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L2

        SaveToDB = False

        ' Without a connection no SQL is built, and both the status and the key stay unchanged.
        If G_objService.DB_IsConnect Then

            Dim strSQLCmd As String

            Select Case lObjStatus
                Case SysObjStatusConstants.EmptyData
                    strSQLCmd = GetInsertSQL()
                    ' The key is stored exactly as returned; only a value above zero counts as a
                    ' successful insert.
                    lImpStkDtlID = G_objService.DB_GetInsertID(strSQLCmd, False)
                    If lImpStkDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.FullData
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.ModiData
                    ' The update writes every column from the current fields, not only the changed
                    ' ones, and finds its row by the lImpStkDtlID held now.
                    strSQLCmd = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
                        lObjStatus = SysObjStatusConstants.FullData
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                Case SysObjStatusConstants.FullData
                    SaveToDB = True

                ' Any other status, such as DeleData, is refused with a message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function

' The status is left as it was, so a failed insert or update takes the same path again if SaveToDB
' is called once more.
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function
    ''' <summary>
    ''' Deletes the row with the given key, or with lImpStkDtlID when no key or a negative one is
    ''' passed. Delete(57) on an object holding row 12 removes row 57 and leaves this object
    ''' unchanged; Delete() on that object removes row 12 and then clears it.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        If lKey < 0 Then
            lKey = lImpStkDtlID
        End If

        ' With no usable key at all, the method returns False with a message instead of raising.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then

            Dim strSQLCmd As String

            ' The key is an Integer that has passed the negative check, so only digits are
            ' concatenated into the statement.
            strSQLCmd = "Delete From WMSTsImpStkDtl Where ImpStkDtlID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQLCmd, False) Then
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
        ' Reached only after a successful delete. Clearing resets the key to -1, so the deleted
        ' key cannot be used again by accident; only when lKey named the row held here.
        If lKey = lImpStkDtlID Then Call ClearData(False)
        Exit Function

' The object is not cleared on this path, so its fields and status survive a failed delete.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Copies one row, fetched by key with Select *, into the fields by column name, converting
    ''' numbers with SB_MyVal, text with SB_MyTrim and dates with DB_MyDate. It neither sets
    ''' lObjStatus nor clears fields; LoadFromDB does both around it.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0
        Dim RdWMSTsImpStkDtl As ADODB.Recordset
        ' LoadFromDB only passes keys of zero or above, concatenated here as plain digits.
        RdWMSTsImpStkDtl = G_objService.DB_ExecSelectSQL("Select * From WMSTsImpStkDtl Where ImpStkDtlID = " & lKey, False)

        ' A key with no row returns False with no message of its own; LoadFromDB then clears the
        ' object.
        If RdWMSTsImpStkDtl.EOF Then
            LoadDataFromDB = False
            RdWMSTsImpStkDtl.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Fields looks each column up by name, so a column missing from the result raises and
        ' jumps to L0, leaving the fields partly overwritten.
        lImpStkDtlID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("ImpStkDtlID").Value)
        lImpStkMainID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("ImpStkMainID").Value)
        lOrderBillID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("OrderBillID").Value)
        lInMainID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InMainID").Value)
        lInItemID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemID").Value)
        lPalletDtlID = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("PalletDtlID").Value)
        strDepartmentNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("DepartmentNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("CustomerNo").Value)
        strCustomerName = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("CustomerName").Value)
        strWareHouseNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("WareHouseNo").Value)
        lInMainType = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InMainType").Value)
        dtInMainDate = G_objService.DB_MyDate(RdWMSTsImpStkDtl.Fields("InMainDate").Value)
        strCustomerCode = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("CustomerCode").Value)
        strDRCode = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("DRCode").Value)
        strVenderNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("VenderNo").Value)
        strInFeeGrpNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InFeeGrpNo").Value)
        strInCostGrpNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InCostGrpNo").Value)
        strInItemCargoNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemCargoNo").Value)
        strInItemCargoName = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemCargoName").Value)
        strInItemStyleNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemStyleNo").Value)
        strInItemCodeNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemCodeNo").Value)
        strInItemMatch1No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch1No").Value)
        strInItemMatch2No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch2No").Value)
        strInItemMatch3No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch3No").Value)
        strInItemMatch4No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch4No").Value)
        strInItemMatch5No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch5No").Value)
        strInItemMatch6No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch6No").Value)
        strInItemMatch7No = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemMatch7No").Value)
        strLocationNo = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("LocationNo").Value)
        strPalletBarCode = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("PalletBarCode").Value)
        cInItemQty = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemQty").Value)
        cInItemPkgQty = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemPkgQty").Value)
        strPackageName = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("PackageName").Value)
        lInItemStatus = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemStatus").Value)
        lInItemFreeze = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemFreeze").Value)
        cInItemPri = G_objService.SB_MyVal(RdWMSTsImpStkDtl.Fields("InItemPri").Value)
        strInItemCode = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemCode").Value)
        strInItemHSCode = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemHSCode").Value)
        strInItemDesc = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemDesc").Value)
        dtExpiryDate = G_objService.DB_MyDate(RdWMSTsImpStkDtl.Fields("ExpiryDate").Value)
        dtProductionDate = G_objService.DB_MyDate(RdWMSTsImpStkDtl.Fields("ProductionDate").Value)
        dtFeeCutDate = G_objService.DB_MyDate(RdWMSTsImpStkDtl.Fields("FeeCutDate").Value)
        strInItemNote = G_objService.SB_MyTrim(RdWMSTsImpStkDtl.Fields("InItemNote").Value)
        ' The recordset is closed on every exit: here, in the EOF branch above, and at L0 when it
        ' is still open.
        RdWMSTsImpStkDtl.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The Nothing check covers a failure inside DB_ExecSelectSQL itself, before any recordset
        ' was assigned.
        If Not RdWMSTsImpStkDtl Is Nothing AndAlso RdWMSTsImpStkDtl.State = ADODB.ObjectStateEnum.adStateOpen Then RdWMSTsImpStkDtl.Close()
        LoadDataFromDB = False

    End Function
    ''' <summary>
    ''' Builds one UPDATE that sets all columns from the fields. Text goes through
    ''' SB_FormatSQLString inside single quotes, dates through Format with a fixed pattern, and
    ''' integers and decimals are concatenated unquoted; an lOrderBillID of 305, for example, gives
    ''' OrderBillID=305.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strResult As String
        strResult = "Update WMSTsImpStkDtl Set "
        strResult = strResult & "ImpStkMainID=" & lImpStkMainID & ","
        strResult = strResult & "OrderBillID=" & lOrderBillID & ","
        strResult = strResult & "InMainID=" & lInMainID & ","
        strResult = strResult & "InItemID=" & lInItemID & ","
        strResult = strResult & "PalletDtlID=" & lPalletDtlID & ","
        strResult = strResult & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strResult = strResult & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strResult = strResult & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strResult = strResult & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strResult = strResult & "InMainType=" & lInMainType & ","
        ' Dates always use the yyyy-MM-dd HH:mm:ss pattern, so an unset date is written as
        ' ClearData's placeholder value rather than as NULL.
        strResult = strResult & "InMainDate='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strResult = strResult & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strResult = strResult & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strResult = strResult & "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strResult = strResult & "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strResult = strResult & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strResult = strResult & "InItemCargoName='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strResult = strResult & "InItemStyleNo='" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strResult = strResult & "InItemCodeNo='" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strResult = strResult & "InItemMatch1No='" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strResult = strResult & "InItemMatch2No='" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strResult = strResult & "InItemMatch3No='" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strResult = strResult & "InItemMatch4No='" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strResult = strResult & "InItemMatch5No='" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strResult = strResult & "InItemMatch6No='" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strResult = strResult & "InItemMatch7No='" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strResult = strResult & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strResult = strResult & "PalletBarCode='" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strResult = strResult & "InItemQty=" & cInItemQty & ","
        strResult = strResult & "InItemPkgQty=" & cInItemPkgQty & ","
        strResult = strResult & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strResult = strResult & "InItemStatus=" & lInItemStatus & ","
        strResult = strResult & "InItemFreeze=" & lInItemFreeze & ","
        strResult = strResult & "InItemPri=" & cInItemPri & ","
        strResult = strResult & "InItemCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strResult = strResult & "InItemHSCode='" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strResult = strResult & "InItemDesc='" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strResult = strResult & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "FeeCutDate='" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last SET item carries no trailing comma; a column added after it needs the comma
        ' moved.
        strResult = strResult & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "'"
        ' The WHERE uses lImpStkDtlID as it stands now, so that key must name the stored row
        ' whenever the status is ModiData.
        strResult = strResult & " Where ImpStkDtlID=" & lImpStkDtlID
        GetUpdateSQL = strResult

    End Function
    ''' <summary>
    ''' Builds an INSERT that names 42 columns and then gives their 42 values in the same order. The
    ''' key column is left out, and SaveToDB takes the new key from DB_GetInsertID instead. Adding a
    ''' field means adding it at the same position in both lists here, and also in GetUpdateSQL,
    ''' LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strResult As String
        strResult = "Insert Into WMSTsImpStkDtl ("
        strResult = strResult & "ImpStkMainID,"
        strResult = strResult & "OrderBillID,"
        strResult = strResult & "InMainID,"
        strResult = strResult & "InItemID,"
        strResult = strResult & "PalletDtlID,"
        strResult = strResult & "DepartmentNo,"
        strResult = strResult & "CustomerNo,"
        strResult = strResult & "CustomerName,"
        strResult = strResult & "WareHouseNo,"
        strResult = strResult & "InMainType,"
        strResult = strResult & "InMainDate,"
        strResult = strResult & "CustomerCode,"
        strResult = strResult & "DRCode,"
        strResult = strResult & "VenderNo,"
        strResult = strResult & "InFeeGrpNo,"
        strResult = strResult & "InCostGrpNo,"
        strResult = strResult & "InItemCargoNo,"
        strResult = strResult & "InItemCargoName,"
        strResult = strResult & "InItemStyleNo,"
        strResult = strResult & "InItemCodeNo,"
        strResult = strResult & "InItemMatch1No,"
        strResult = strResult & "InItemMatch2No,"
        strResult = strResult & "InItemMatch3No,"
        strResult = strResult & "InItemMatch4No,"
        strResult = strResult & "InItemMatch5No,"
        strResult = strResult & "InItemMatch6No,"
        strResult = strResult & "InItemMatch7No,"
        strResult = strResult & "LocationNo,"
        strResult = strResult & "PalletBarCode,"
        strResult = strResult & "InItemQty,"
        strResult = strResult & "InItemPkgQty,"
        strResult = strResult & "PackageName,"
        strResult = strResult & "InItemStatus,"
        strResult = strResult & "InItemFreeze,"
        strResult = strResult & "InItemPri,"
        strResult = strResult & "InItemCode,"
        strResult = strResult & "InItemHSCode,"
        strResult = strResult & "InItemDesc,"
        strResult = strResult & "ExpiryDate,"
        strResult = strResult & "ProductionDate,"
        strResult = strResult & "FeeCutDate,"
        strResult = strResult & "InItemNote"
        ' The values start here and must line up one to one with the column names above; a shift
        ' would store every later value in the wrong column.
        strResult = strResult & ") Values("
        strResult = strResult & lImpStkMainID & ","
        strResult = strResult & lOrderBillID & ","
        strResult = strResult & lInMainID & ","
        strResult = strResult & lInItemID & ","
        strResult = strResult & lPalletDtlID & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strResult = strResult & lInMainType & ","
        strResult = strResult & "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemCargoName) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemStyleNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemCodeNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch1No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch2No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch3No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch4No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch5No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch6No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemMatch7No) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strPalletBarCode) & "',"
        strResult = strResult & cInItemQty & ","
        strResult = strResult & cInItemPkgQty & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strResult = strResult & lInItemStatus & ","
        strResult = strResult & lInItemFreeze & ","
        strResult = strResult & cInItemPri & ","
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemHSCode) & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemDesc) & "',"
        strResult = strResult & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & Format(dtFeeCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strResult = strResult & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "'"
        strResult = strResult & ")"
        GetInsertSQL = strResult

    End Function
    ''' <summary>
    ''' Resets every field to its empty value: IDs to -1, other integers and decimals to 0, strings
    ''' to "", dates to one fixed placeholder, and the status to EmptyData, so SaveToDB would
    ''' insert. strErrorMsg is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.EmptyData '对象状态
        lImpStkDtlID = -1                            '导入库存明细编号
        lImpStkMainID = -1                           '导入库存编号
        lOrderBillID = -1                            '订单编号
        lInMainID = -1                               '入库单编号
        lInItemID = -1                               '入库货物编号
        lPalletDtlID = -1                            '托盘细单编号
        strDepartmentNo = ""                         '组织机构编号
        strCustomerNo = ""                           '客户编号(公司编号)
        strCustomerName = ""                         '客户名称
        strWareHouseNo = ""                          '仓库编号
        lInMainType = 0                              '入库单类型
        ' This placeholder is also what GetInsertSQL and GetUpdateSQL write for any date left
        ' unset.
        dtInMainDate = CDate("1900-01-01")         '入库日期
        strCustomerCode = ""                         '客户编码
        strDRCode = ""                               'DR号
        strVenderNo = ""                             '供应商编号
        strInFeeGrpNo = ""                           '入库费用组编号(进口征费率)
        strInCostGrpNo = ""                          '出库费用组编号(征成本率)
        strInItemCargoNo = ""                        '货物编号
        strInItemCargoName = ""                      '货物名称
        strInItemStyleNo = ""                        '货物型号
        strInItemCodeNo = ""                         '货物条码
        strInItemMatch1No = ""                       'MH号
        strInItemMatch2No = ""                       'ME号
        strInItemMatch3No = ""                       '成份
        strInItemMatch4No = ""                       '规格
        strInItemMatch5No = ""                       '木材种类
        strInItemMatch6No = ""                       '其它1号
        strInItemMatch7No = ""                       '其它2号
        strLocationNo = ""                           '货位编号
        strPalletBarCode = ""                        '托盘条码
        cInItemQty = 0                               '入库货物数量
        cInItemPkgQty = 0                            '入库货物包数
        strPackageName = ""                          '包装名称
        lInItemStatus = 0                            '入库货物状态
        lInItemFreeze = 0                            '冷冻(1):冷藏(2):干货(3)
        cInItemPri = 0                               '入库货物价格
        strInItemCode = ""                           '入库货物编码
        strInItemHSCode = ""                         '入库货物HS类码
        strInItemDesc = ""                           '入库货物描述
        dtExpiryDate = CDate("1900-01-01")         '有限日期
        dtProductionDate = CDate("1900-01-01")     '生产日期
        dtFeeCutDate = CDate("1900-01-01")         'FEE截至日期
        strInItemNote = ""                           '入库货物备注

    End Sub
    Private Sub SetDefaultNew()

        Call ClearData(False)

    End Sub
    ''' <summary>
    ''' Called by the data setters after a real change. Only FullData moves, to ModiData. EmptyData
    ''' stays EmptyData so a new object is still inserted, ModiData already has a pending update,
    ''' and DeleData is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.EmptyData
                '已经是编辑状态
            Case SysObjStatusConstants.ModiData
                '已经是编辑状态
            Case SysObjStatusConstants.FullData
                '改状态为编辑状态
                lObjStatus = SysObjStatusConstants.ModiData
            Case SysObjStatusConstants.DeleData
                '已删除状态,只读状态
        End Select

    End Sub
    ''' <summary>
    ''' Walks the distinct CustomerNo values of WMSTsImpStk and passes each through CvtObject, which
    ''' matches it against MTObject names; each value that resolves to nothing adds one line to
    ''' strErrMsg.
    ''' </summary>
    Public Function MakeImpOrderBill(ByVal lOpType As Integer, ByVal strAttSQL As String) As Boolean

        Dim rdImpStk As ADODB.Recordset
        ' This local hides the field of the same name, so the loop never changes this object's
        ' CustomerNo or its status.
        Dim strCustomerNo As String
        Dim strErrMsg As String = ""
        rdImpStk = G_objService.DB_ExecSelectSQL("Select distinct CustomerNo From WMSTsImpStk", False)      '把生成多订单留在一起
        Do While Not rdImpStk.EOF
            ' The raw CustomerNo text is passed as a name; an empty result means no MTObject row
            ' had that text in either name column.
            strCustomerNo = CvtObject(G_objService.SB_MyTrim(rdImpStk.Fields("CustomerNo").Value))
            If strCustomerNo.Length = 0 Then
                strErrMsg = strErrMsg & "客户 " & G_objService.SB_MyTrim(rdImpStk.Fields("CustomerNo").Value) & " 在数据维护中没有找到!" & vbCrLf
            End If
            rdImpStk.MoveNext()
        Loop

    End Function
    Private Function SubMakeInMainShelve(ByVal lMyInMainID As Integer) As Boolean



    End Function
    ''' <summary>
    ''' Returns the trimmed ObjectNo of an MTObject row whose ObjectNameC equals the argument, or
    ''' failing that whose ObjectNameE does, and "" when neither query finds a row. When several
    ''' rows match, the first one returned is used. The parameter hides the field strCustomerName,
    ''' so the field is not read.
    ''' </summary>
    Private Function CvtObject(ByVal strCustomerName As String) As String

        Dim rdResult As ADODB.Recordset
        rdResult = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameC='" & G_objService.SB_FormatSQLString(strCustomerName) & "'", False)
        If Not rdResult.EOF Then
            CvtObject = G_objService.SB_MyTrim(rdResult.Fields("ObjectNo").Value)
        Else
            rdResult = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNameE='" & G_objService.SB_FormatSQLString(strCustomerName) & "'", False)
            If Not rdResult.EOF Then
                CvtObject = G_objService.SB_MyTrim(rdResult.Fields("ObjectNo").Value)
            Else
                CvtObject = ""
            End If
        End If

    End Function
    ''' <summary>
    ''' Fills in the cargo number from MTMaterial and then copies the material's name, style and
    ''' code number onto this row. The number is looked up first by InItemCode against
    ''' MaterialBarCode, then by InItemCargoName against MaterialNameC, with ValidFlag=1 in both
    ''' queries. Returns True whenever a cargo number is known at the end, even if the material load
    ''' fails and nothing is copied.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean

        ' An existing cargo number skips both lookups but still triggers the copy at the end,
        ' which overwrites the three fields.
        If strInItemCargoNo.Length = 0 Then
            If strInItemCode.Length > 0 Then
                Dim rdMT As ADODB.Recordset
                rdMT = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strInItemCode) & "'", False)
                If Not rdMT.EOF Then
                    ' This is written through the property, so a FullData object becomes ModiData.
                    InItemCargoNo = G_objService.SB_MyTrim(rdMT.Fields("MaterialNo").Value)
                End If
            End If
        End If
        ' This step runs only when the barcode was empty or had no valid match; a barcode hit
        ' skips the name lookup.
        If strInItemCargoNo.Length = 0 Then
            If strInItemCargoName.Length > 0 Then
                Dim rdMT As ADODB.Recordset
                rdMT = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strInItemCargoName) & "'", False)
                If Not rdMT.EOF Then
                    InItemCargoNo = G_objService.SB_MyTrim(rdMT.Fields("MaterialNo").Value)
                End If
            End If
        End If
        ' These writes go through the properties, so each real change turns a FullData object into
        ' ModiData; nothing is saved to the database here.
        If strInItemCargoNo.Length > 0 Then
            Dim lvMTMterail As New MTMaterial
            lvMTMterail.SetService(G_objService)
            If lvMTMterail.LoadFromDB(strInItemCargoNo) = True Then
                ' The stored name replaces whatever InItemCargoName held, including a name that
                ' was just used to find the material.
                Me.InItemCargoName = lvMTMterail.MaterialNameC
                Me.InItemStyleNo = lvMTMterail.CargoStyleNo
                Me.InItemCodeNo = lvMTMterail.CargoCodeNo
            End If
        End If
        Return strInItemCargoNo.Length > 0

    End Function

End Class
