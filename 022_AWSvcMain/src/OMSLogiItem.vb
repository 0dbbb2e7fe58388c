' Keeps one row of the OMSLogiItem table in memory and moves it to and from the database through
' the shared service object G_objService, using ADODB recordsets for reads and built SQL text for
' writes. The lObjStatus field ties the class together. Property setters move it from unchanged to
' changed. LoadFromDB marks the object unchanged, and ClearData, CopyFromDB and Delete mark it
' new. SaveToDB reads it to decide between an INSERT, an UPDATE or nothing. Callers must give the
' object a connected service with SetService before calling any method that touches the database.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst

''' <summary>
''' One logistics item row, tracked for insert or update by its object status. Every public data
''' property maps to exactly one column of the same name in OMSLogiItem, and LoadDataFromDB,
''' GetUpdateSQL, GetInsertSQL and ClearData each list those columns in the same order. A new column
''' has to be added in all five places.
''' </summary>
Public Class OMSLogiItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB reads this field to choose INSERT, UPDATE or no work. ChangeObjStatus moves it only
    ''' from unchanged to changed, so a new object stays new however many properties are set before
    ''' its first save.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '对象状态 0 - 新增对象,未保存到数据库 1 - 已存入数据库 2 - 已更改对象, 未保存到数据库 3 - 已加入到删除队列, 但未在数据库中删除
    ''' <summary>
    ''' Load, save and delete failures append to this text and do not replace it. Messages from
    ''' several failed calls therefore build up until the caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String '最后一次发生的错误讯息

    '********* 属性定义 ***********
    Private lLogiItemID As Integer
    ''' <summary>
    ''' ClearData resets this to -1, not 0. A freshly cleared item inserted without an order
    ''' therefore stores -1 in LogiOrderID.
    ''' </summary>
    Private lLogiOrderID As Integer
	Private lLogiItemType As Integer
	Private strLogiItemRow As String
	Private cLogiItemQty As Decimal
	Private cLogiItemPri As Decimal
	Private cLogiItemAmount As Decimal
	Private strLogiItemCargoNo As String
	Private strLogiItemCargoName As String
	Private strLogiItemStyleNo As String
	Private strLogiItemCodeNo As String
	Private strLogiItemCargoModel As String
    Private strLogiItemDesc As String
	Private strLogiItemNote As String
	Private lLogiItemStatus As Integer
	Private cLogiItemLen As Decimal
	Private cLogiItemWid As Decimal
	Private cLogiItemHei As Decimal
	Private cLogiItemPerVol As Decimal
	Private cLogiItemPerNetWT As Decimal
	Private cLogiItemPerWT As Decimal
	Private cLogiItemWT As Decimal
	Private cLogiItemVol As Decimal
	Private cLogiPkgQty As Decimal
	Private cLogiQtyPerPkg As Decimal
	Private strLogiItemColor As String
	Private strLogiItemCode As String
	Private strLogiItemHSCode As String
    Private strLocationNote As String
    ''' <summary>
    ''' The two dates are never empty. ClearData gives both the same fixed default, and GetInsertSQL
    ''' and GetUpdateSQL always write them as formatted text.
    ''' </summary>
    Private dtProductionDate As Date
    Private dtExpiryDate As Date
    Private strLogiItemPackage As String
    Private strLoadingAddrNo As String
    Private strDeliveryAddrNo As String
    ''' <summary>
    ''' This is an Integer, unlike the Decimal quantity fields above. Loading goes through SB_MyVal
    ''' into an Integer, so any fractional part stored in the column does not survive.
    ''' </summary>
    Private lLogiItemReadyQty As Integer
    Private strLogiItemMatch1No As String
    Private strLogiItemMatch2No As String
    Private strLogiItemMatch3No As String
    Private strLogiItemMatch4No As String
    Private strLogiItemMatch5No As String
    Private strLogiItemMatch6No As String
    Private strLogiItemMatch7No As String
    Private lLogiItemMatch1Type As Integer
    Private lLogiItemMatch2Type As Integer

    ''' <summary>
    ''' Starts every instance in the new, not-saved state with all fields at their ClearData
    ''' defaults. No database access happens here, so an object built this way has nothing to save
    ''' until the caller sets values.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. A disconnected service is
    ''' rejected and returns False, and whatever G_objService held before stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


	''' <summary>
	''' The setter writes the state directly and bypasses ChangeObjStatus. Callers can use it to
	''' force a state, for example marking a loaded object as changed so that SaveToDB issues an
	''' UPDATE.
	''' </summary>
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
            ObjStatus = lObjStatus
		End Get
		Set (ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The check only skips a redundant write. Assigning the current state is harmless
            ' either way.
            If (lObjStatus <> value) Then
                lObjStatus = value
            End If
		End Set
	End Property


	''' <summary>
	''' A plain accessor for the accumulated error text. Setting it to an empty string is the only
	''' way, short of a new object, to clear messages from earlier failures.
	''' </summary>
	Public Property ErrorMessage() As String
		Get
            ErrorMessage = strErrorMsg
		End Get
		Set (ByVal value As String)
            strErrorMsg = value
		End Set
	End Property

	'******* 属性 GET SET ********
	Public Property LogiItemID() As Integer
		Get
            LogiItemID = lLogiItemID
		End Get
		Set (ByVal Value As Integer)
			' Unlike every other data setter, this one does not call ChangeObjStatus. Changing the
			' key of an unchanged object does not make SaveToDB write anything. When an UPDATE
			' does run, its WHERE clause uses this new key.
			lLogiItemID = Value
		End Set
    End Property

    ''' <summary>
    ''' All the data setters below follow this same pattern: compare, assign, then promote the
    ''' status. For example, an item just loaded has unchanged status. Setting LogiOrderID from 12
    ''' to 12 leaves it unchanged and SaveToDB does nothing, while setting it to 13 makes it changed
    ''' and SaveToDB sends an UPDATE.
    ''' </summary>
    Public Property LogiOrderID() As Integer
        Get
            LogiOrderID = lLogiOrderID
        End Get
        Set(ByVal value As Integer)
            If (lLogiOrderID <> value) Then
                lLogiOrderID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemType() As Integer
        Get
            LogiItemType = lLogiItemType
        End Get
        Set(ByVal value As Integer)
            If (lLogiItemType <> value) Then
                lLogiItemType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemRow() As String
        Get
            LogiItemRow = strLogiItemRow
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal. Assigning Nothing to a field
            ' that holds "" therefore neither stores Nothing nor marks the object changed.
            If (strLogiItemRow <> value) Then
                strLogiItemRow = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison is exact. 5 and 5.00 are equal here, so re-entering the same quantity
    ''' with different scale does not mark the object changed.
    ''' </summary>
    Public Property LogiItemQty() As Decimal
        Get
            LogiItemQty = cLogiItemQty
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemQty <> value) Then
                cLogiItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemPri() As Decimal
        Get
            LogiItemPri = cLogiItemPri
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemPri <> value) Then
                cLogiItemPri = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The amount is stored as given. Nothing in this class derives it from LogiItemQty and
    ''' LogiItemPri, so callers must keep the three consistent themselves.
    ''' </summary>
    Public Property LogiItemAmount() As Decimal
        Get
            LogiItemAmount = cLogiItemAmount
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemAmount <> value) Then
                cLogiItemAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemCargoNo() As String
        Get
            LogiItemCargoNo = strLogiItemCargoNo
        End Get
        Set(ByVal value As String)
            If (strLogiItemCargoNo <> value) Then
                strLogiItemCargoNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemCargoName() As String
        Get
            LogiItemCargoName = strLogiItemCargoName
        End Get
        Set(ByVal value As String)
            If (strLogiItemCargoName <> value) Then
                strLogiItemCargoName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemStyleNo() As String
        Get
            LogiItemStyleNo = strLogiItemStyleNo
        End Get
        Set(ByVal value As String)
            If (strLogiItemStyleNo <> value) Then
                strLogiItemStyleNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemCodeNo() As String
        Get
            LogiItemCodeNo = strLogiItemCodeNo
        End Get
        Set(ByVal value As String)
            If (strLogiItemCodeNo <> value) Then
                strLogiItemCodeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemCargoModel() As String
        Get
            LogiItemCargoModel = strLogiItemCargoModel
        End Get
        Set(ByVal value As String)
            If (strLogiItemCargoModel <> value) Then
                strLogiItemCargoModel = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemDesc() As String
        Get
            LogiItemDesc = strLogiItemDesc
        End Get
        Set(ByVal value As String)
            If (strLogiItemDesc <> value) Then
                strLogiItemDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemNote() As String
        Get
            LogiItemNote = strLogiItemNote
        End Get
        Set(ByVal value As String)
            If (strLogiItemNote <> value) Then
                strLogiItemNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemStatus() As Integer
        Get
            LogiItemStatus = lLogiItemStatus
        End Get
        Set(ByVal value As Integer)
            If (lLogiItemStatus <> value) Then
                lLogiItemStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Length, width and height are kept independently of LogiItemPerVol and LogiItemVol. The class
    ''' computes no volume from them, and changing a dimension does not update either volume field.
    ''' </summary>
    Public Property LogiItemLen() As Decimal
        Get
            LogiItemLen = cLogiItemLen
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemLen <> value) Then
                cLogiItemLen = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemWid() As Decimal
        Get
            LogiItemWid = cLogiItemWid
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemWid <> value) Then
                cLogiItemWid = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemHei() As Decimal
        Get
            LogiItemHei = cLogiItemHei
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemHei <> value) Then
                cLogiItemHei = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemPerVol() As Decimal
        Get
            LogiItemPerVol = cLogiItemPerVol
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemPerVol <> value) Then
                cLogiItemPerVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The per-unit net weight and per-unit gross weight below are separate columns. Neither is
    ''' derived from LogiItemWT.
    ''' </summary>
    Public Property LogiItemPerNetWT() As Decimal
        Get
            LogiItemPerNetWT = cLogiItemPerNetWT
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemPerNetWT <> value) Then
                cLogiItemPerNetWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemPerWT() As Decimal
        Get
            LogiItemPerWT = cLogiItemPerWT
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemPerWT <> value) Then
                cLogiItemPerWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The total weight is stored as set. It is not recalculated from the per-unit weight times the
    ''' quantity.
    ''' </summary>
    Public Property LogiItemWT() As Decimal
        Get
            LogiItemWT = cLogiItemWT
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemWT <> value) Then
                cLogiItemWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemVol() As Decimal
        Get
            LogiItemVol = cLogiItemVol
        End Get
        Set(ByVal value As Decimal)
            If (cLogiItemVol <> value) Then
                cLogiItemVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The package count and quantity-per-package are both free values. No check ties their product
    ''' to LogiItemQty.
    ''' </summary>
    Public Property LogiPkgQty() As Decimal
        Get
            LogiPkgQty = cLogiPkgQty
        End Get
        Set(ByVal value As Decimal)
            If (cLogiPkgQty <> value) Then
                cLogiPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiQtyPerPkg() As Decimal
        Get
            LogiQtyPerPkg = cLogiQtyPerPkg
        End Get
        Set(ByVal value As Decimal)
            If (cLogiQtyPerPkg <> value) Then
                cLogiQtyPerPkg = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemColor() As String
        Get
            LogiItemColor = strLogiItemColor
        End Get
        Set(ByVal value As String)
            If (strLogiItemColor <> value) Then
                strLogiItemColor = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemCode() As String
        Get
            LogiItemCode = strLogiItemCode
        End Get
        Set(ByVal value As String)
            If (strLogiItemCode <> value) Then
                strLogiItemCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemHSCode() As String
        Get
            LogiItemHSCode = strLogiItemHSCode
        End Get
        Set(ByVal value As String)
            If (strLogiItemHSCode <> value) Then
                strLogiItemHSCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LocationNote() As String
        Get
            LocationNote = strLocationNote
        End Get
        Set(ByVal value As String)
            If (strLocationNote <> value) Then
                strLocationNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date comparison includes the time of day. A value that differs only in its time part still
    ''' counts as a change and is saved with its time through the yyyy-MM-dd HH:mm:ss format.
    ''' </summary>
    Public Property ProductionDate() As Date
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal value As Date)
            If (dtProductionDate <> value) Then
                dtProductionDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            ExpiryDate = dtExpiryDate
        End Get
        Set(ByVal value As Date)
            If (dtExpiryDate <> value) Then
                dtExpiryDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemPackage() As String
        Get
            LogiItemPackage = strLogiItemPackage
        End Get
        Set(ByVal value As String)
            If (strLogiItemPackage <> value) Then
                strLogiItemPackage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingAddrNo() As String
        Get
            LoadingAddrNo = strLoadingAddrNo
        End Get
        Set(ByVal value As String)
            If (strLoadingAddrNo <> value) Then
                strLoadingAddrNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryAddrNo() As String
        Get
            DeliveryAddrNo = strDeliveryAddrNo
        End Get
        Set(ByVal value As String)
            If (strDeliveryAddrNo <> value) Then
                strDeliveryAddrNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Uses the same compare-then-promote rule as the other setters. Because the field is an
    ''' Integer, the caller must convert any fractional ready quantity before assigning.
    ''' </summary>
    Public Property LogiItemReadyQty() As Integer
        Get
            LogiItemReadyQty = lLogiItemReadyQty
        End Get
        Set(ByVal value As Integer)
            If (lLogiItemReadyQty <> value) Then
                lLogiItemReadyQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The seven match numbers are independent string columns. Each setter promotes the status on
    ''' its own, and none of them affects the others.
    ''' </summary>
    Public Property LogiItemMatch1No() As String
        Get
            LogiItemMatch1No = strLogiItemMatch1No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch1No <> value) Then
                strLogiItemMatch1No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch2No() As String
        Get
            LogiItemMatch2No = strLogiItemMatch2No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch2No <> value) Then
                strLogiItemMatch2No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch3No() As String
        Get
            LogiItemMatch3No = strLogiItemMatch3No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch3No <> value) Then
                strLogiItemMatch3No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch4No() As String
        Get
            LogiItemMatch4No = strLogiItemMatch4No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch4No <> value) Then
                strLogiItemMatch4No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch5No() As String
        Get
            LogiItemMatch5No = strLogiItemMatch5No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch5No <> value) Then
                strLogiItemMatch5No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch6No() As String
        Get
            LogiItemMatch6No = strLogiItemMatch6No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch6No <> value) Then
                strLogiItemMatch6No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch7No() As String
        Get
            LogiItemMatch7No = strLogiItemMatch7No
        End Get
        Set(ByVal value As String)
            If (strLogiItemMatch7No <> value) Then
                strLogiItemMatch7No = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The two match types are numeric columns that sit apart from the seven match-number strings.
    ''' The class pairs nothing with them and enforces no range.
    ''' </summary>
    Public Property LogiItemMatch1Type() As Integer
        Get
            LogiItemMatch1Type = lLogiItemMatch1Type
        End Get
        Set(ByVal value As Integer)
            If (lLogiItemMatch1Type <> value) Then
                lLogiItemMatch1Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LogiItemMatch2Type() As Integer
        Get
            LogiItemMatch2Type = lLogiItemMatch2Type
        End Get
        Set(ByVal value As Integer)
            If (lLogiItemMatch2Type <> value) Then
                lLogiItemMatch2Type = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '********************************************************************
    '功能描述:	根据主键 LogiItemID 将数据加载到内存
    '参数列表:	lKey:	主键
    '返 回 值:	True - 加载成功	 False - 失败
    '********************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in this method, including one raised inside the service call, jumps to
        ' L1. L1 wipes the object and reports failure instead of throwing to the caller.
        On Error GoTo L1

        LoadFromDB = False

        ' A missing or negative key falls back to the object's own ID. A new object has ID -1, so
        ' it fails at the next check without touching the database.
        If lKey < 0 Then
            lKey = lLogiItemID
        End If
        If lKey < 0 Then Exit Function

        ' The connection is checked before the query. An offline service sets a message and takes
        ' the same failure path as a missing row.
        If G_objService.DB_IsConnect Then
            '加载数据
            If LoadDataFromDB(lKey) Then
                ' The key is recorded again after a successful load. A negative argument replaced
                ' by lLogiItemID therefore still ends with the object bound to the loaded row.
                lLogiItemID = lKey '=> 记录主键
                LoadFromDB = True '=> 成功
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The object is marked unchanged only on the success path. LoadDataFromDB assigns the
        ' fields directly and bypasses the setters, so the status would otherwise keep its earlier
        ' value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ 'OBJ:未修改状态

        Exit Function
L1:
        ' On any failure the whole object is reset to a new, empty item with ID -1. Unsaved edits
        ' made before the failed load are lost, and the caller cannot keep the old row in memory.
        ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    '********************************************************************
	'功能描述:	将另一个对象的数据复制到本对象
	'输    入:	lKey - 目标对象的主键
	'返 回 值:	True - 成功   False - 失败
    '********************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' As in LoadFromDB, a negative argument falls back to the object's own ID.
        If lKey < 0 Then
            lKey = lLogiItemID
        End If

        CopyFromDB = False

        ' There are three outcomes: a negative key fails, an unchanged object asking for its own
        ' key skips the database, and anything else reloads from the row. In the skip case too
        ' lLogiItemID becomes -1, and SaveToDB inserts and sets the new key.
        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lLogiItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ Then
            'OBJ:未修改状态
            lLogiItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ 'OBJ:新建状态
            CopyFromDB = True '=> 成功
        ElseIf LoadFromDB(lKey) Then
            lLogiItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ '新建对象状态
            CopyFromDB = True '=> 成功
        Else
            CopyFromDB = False
        End If
	End Function


    '********************************************************************
        '功能描述:	保存记录集到数据库中
        '参数列表:	无
        '返 回 值:	成功 - True;	失败 - False
        '********************************************************************
    Public Function SaveToDB() As Boolean
        ' Every failure, handled or runtime, ends at L1. There the message is extended and False
        ' is returned, and the object status is left as it was so the caller can retry.
        On Error GoTo L1

        SaveToDB = False

        Dim strSQL As String

        ' Without a connection nothing is sent. The status stays new or changed, so a later
        ' SaveToDB retries the same operation.
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ 'OBJ:新建状态
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the service. A result of zero or less is treated
                    ' as a failed insert, which is why the check below uses greater than zero
                    ' instead of checking only for -1.
                    lLogiItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only after a positive key does the object become unchanged. A second
                    ' SaveToDB then hits the unchanged case and does not insert a duplicate row.
                    If lLogiItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ 'OBJ:未修改状态
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' The UPDATE writes every column, not only the ones that changed. Its WHERE clause
                ' uses the current lLogiItemID, so that ID must match the row that was loaded.
                Case CalvoBex.SysConst.SysObjStatusConstants.SB_UNSAVEDCHANGEDOBJ 'OBJ:已修改状态
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ 'OBJ:未修改状态
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged object counts as saved without any database call. For example,
                ' loading a row and calling SaveToDB at once returns True and runs no SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ 'OBJ:未修改状态
                    SaveToDB = True
                ' This branch catches the to-be-deleted state and any other value. Deletion
                ' happens only through Delete, never through SaveToDB.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

L1:
        ' The runtime error text is added after any message set above. The caller sees both, for
        ' example the connection message followed by whatever ErrorToString returns.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '********************************************************
    '功能描述:	从数据库中删除一条记录
    '参数说明:	lkey - 记录的主键
    '返 回 值:	True 或 False
    '********************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Errors from the service during the delete jump to L1, and the object keeps its data. A
        ' successful delete instead ends with ClearData.
        On Error GoTo L1
        Dim strSQL As String

        ' Same key rule as LoadFromDB: a negative argument falls back to the object's own ID, and
        ' a still-negative key fails with a message before any database call.
        If lKey < 0 Then
            lKey = lLogiItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is concatenated straight into the statement without
            ' quoting. For example, key 57 gives "Delete From OMSLogiItem Where LogiItemID= 57".
            strSQL = "Delete From OMSLogiItem Where LogiItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The object is marked new because its row is gone. If it were saved again,
                ' SaveToDB would insert a fresh row and not update the deleted one.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ '新对象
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

        ' After a successful delete every field is reset and the ID becomes -1. This holds even
        ' when a different key was passed in, so the in-memory item is cleared either way.
        ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    '********************************************************************
	'功能描述:	从数据库中将数据加载到内存
	'参数列表:	lKey - 主键
	'********************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Any error while reading fields jumps to L0, which closes the recordset. A partly filled
        ' object can be left behind in that case, and LoadFromDB then clears it.
        On Error GoTo L0

        Dim RS As Recordset

        ' The key is inlined as a number. At most one row is expected, and only the first row of
        ' the recordset is read.
        RS = G_objService.DB_ExecSelectSQL("Select * From OMSLogiItem Where LogiItemID = " & lKey, False)

        ' An empty result means no such row exists. The method returns False without changing any
        ' field, and the caller, LoadFromDB, then takes its failure path.
        If RS.EOF Then
            LoadDataFromDB = False
            CloseRecordset(RS)
            Exit Function
        End If
        LoadDataFromDB = True
        ' Each field is read by column name, not by position, so the column order in the table
        ' does not matter. A renamed or missing column raises an error and goes to L0.
        lLogiItemID = G_objService.SB_MyVal(RS.Fields("LogiItemID").Value)
        lLogiOrderID = G_objService.SB_MyVal(RS.Fields("LogiOrderID").Value)
        lLogiItemType = G_objService.SB_MyVal(RS.Fields("LogiItemType").Value)
        strLogiItemRow = G_objService.SB_MyTrim(RS.Fields("LogiItemRow").Value)
        cLogiItemQty = G_objService.SB_MyVal(RS.Fields("LogiItemQty").Value)
        cLogiItemPri = G_objService.SB_MyVal(RS.Fields("LogiItemPri").Value)
        cLogiItemAmount = G_objService.SB_MyVal(RS.Fields("LogiItemAmount").Value)
        strLogiItemCargoNo = G_objService.SB_MyTrim(RS.Fields("LogiItemCargoNo").Value)
        strLogiItemCargoName = G_objService.SB_MyTrim(RS.Fields("LogiItemCargoName").Value)
        strLogiItemStyleNo = G_objService.SB_MyTrim(RS.Fields("LogiItemStyleNo").Value)
        strLogiItemCodeNo = G_objService.SB_MyTrim(RS.Fields("LogiItemCodeNo").Value)
        strLogiItemCargoModel = G_objService.SB_MyTrim(RS.Fields("LogiItemCargoModel").Value)
        strLogiItemDesc = G_objService.SB_MyTrim(RS.Fields("LogiItemDesc").Value)
        strLogiItemNote = G_objService.SB_MyTrim(RS.Fields("LogiItemNote").Value)
        lLogiItemStatus = G_objService.SB_MyVal(RS.Fields("LogiItemStatus").Value)
        cLogiItemLen = G_objService.SB_MyVal(RS.Fields("LogiItemLen").Value)
        cLogiItemWid = G_objService.SB_MyVal(RS.Fields("LogiItemWid").Value)
        cLogiItemHei = G_objService.SB_MyVal(RS.Fields("LogiItemHei").Value)
        cLogiItemPerVol = G_objService.SB_MyVal(RS.Fields("LogiItemPerVol").Value)
        cLogiItemPerNetWT = G_objService.SB_MyVal(RS.Fields("LogiItemPerNetWT").Value)
        cLogiItemPerWT = G_objService.SB_MyVal(RS.Fields("LogiItemPerWT").Value)
        cLogiItemWT = G_objService.SB_MyVal(RS.Fields("LogiItemWT").Value)
        cLogiItemVol = G_objService.SB_MyVal(RS.Fields("LogiItemVol").Value)
        cLogiPkgQty = G_objService.SB_MyVal(RS.Fields("LogiPkgQty").Value)
        cLogiQtyPerPkg = G_objService.SB_MyVal(RS.Fields("LogiQtyPerPkg").Value)
        strLogiItemColor = G_objService.SB_MyTrim(RS.Fields("LogiItemColor").Value)
        strLogiItemCode = G_objService.SB_MyTrim(RS.Fields("LogiItemCode").Value)
        strLogiItemHSCode = G_objService.SB_MyTrim(RS.Fields("LogiItemHSCode").Value)
        strLocationNote = G_objService.SB_MyTrim(RS.Fields("LocationNote").Value)
        ' The dates go through a separate service helper from the numeric and text fields, so null
        ' handling for them is decided by DB_MyDate rather than SB_MyVal.
        dtProductionDate = G_objService.DB_MyDate(RS.Fields("ProductionDate").Value)
        dtExpiryDate = G_objService.DB_MyDate(RS.Fields("ExpiryDate").Value)
        strLogiItemPackage = G_objService.SB_MyTrim(RS.Fields("LogiItemPackage").Value)
        strLoadingAddrNo = G_objService.SB_MyTrim(RS.Fields("LoadingAddrNo").Value)
        strDeliveryAddrNo = G_objService.SB_MyTrim(RS.Fields("DeliveryAddrNo").Value)
        lLogiItemReadyQty = G_objService.SB_MyVal(RS.Fields("LogiItemReadyQty").Value)
        strLogiItemMatch1No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch1No").Value)
        strLogiItemMatch2No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch2No").Value)
        strLogiItemMatch3No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch3No").Value)
        strLogiItemMatch4No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch4No").Value)
        strLogiItemMatch5No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch5No").Value)
        strLogiItemMatch6No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch6No").Value)
        strLogiItemMatch7No = G_objService.SB_MyTrim(RS.Fields("LogiItemMatch7No").Value)
        lLogiItemMatch1Type = G_objService.SB_MyVal(RS.Fields("LogiItemMatch1Type").Value)
        lLogiItemMatch2Type = G_objService.SB_MyVal(RS.Fields("LogiItemMatch2Type").Value)
        ' The recordset is closed on the success path too. Skipping it would leave an open cursor
        ' for every loaded item.
        CloseRecordset(RS)
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' CloseRecordset accepts Nothing, so this line is safe to reach even when the query call
        ' itself failed before RS was assigned.
        CloseRecordset(RS)
    End Function

    ''' <summary>
    ''' Closes the recordset only when it exists and is not already closed. This lets both the
    ''' normal path and the error path of LoadDataFromDB call it without checking first.
    ''' </summary>
    Private Sub CloseRecordset(ByVal RS As Recordset)
        If Not RS Is Nothing Then
            If RS.State <> ObjectStateEnum.adStateClosed Then RS.Close()
        End If
    End Sub


    '********************************************************************
	'功能描述:	获得更新记录的SQL定义
	'返 回 值:	SQL 定义
    '********************************************************************
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update OMSLogiItem Set "
        strSQL = strSQL & "LogiOrderID=" & lLogiOrderID & ","
        strSQL = strSQL & "LogiItemType=" & lLogiItemType & ","
        strSQL = strSQL & "LogiItemRow='" & G_objService.SB_FormatSQLString(strLogiItemRow) & "',"
        strSQL = strSQL & "LogiItemQty=" & cLogiItemQty & ","
        strSQL = strSQL & "LogiItemPri=" & cLogiItemPri & ","
        strSQL = strSQL & "LogiItemAmount=" & cLogiItemAmount & ","
        strSQL = strSQL & "LogiItemCargoNo='" & G_objService.SB_FormatSQLString(strLogiItemCargoNo) & "',"
        strSQL = strSQL & "LogiItemCargoName='" & G_objService.SB_FormatSQLString(strLogiItemCargoName) & "',"
        strSQL = strSQL & "LogiItemStyleNo='" & G_objService.SB_FormatSQLString(strLogiItemStyleNo) & "',"
        strSQL = strSQL & "LogiItemCodeNo='" & G_objService.SB_FormatSQLString(strLogiItemCodeNo) & "',"
        strSQL = strSQL & "LogiItemCargoModel='" & G_objService.SB_FormatSQLString(strLogiItemCargoModel) & "',"
        strSQL = strSQL & "LogiItemDesc='" & G_objService.SB_FormatSQLString(strLogiItemDesc) & "',"
        strSQL = strSQL & "LogiItemNote='" & G_objService.SB_FormatSQLString(strLogiItemNote) & "',"
        strSQL = strSQL & "LogiItemStatus=" & lLogiItemStatus & ","
        strSQL = strSQL & "LogiItemLen=" & cLogiItemLen & ","
        strSQL = strSQL & "LogiItemWid=" & cLogiItemWid & ","
        strSQL = strSQL & "LogiItemHei=" & cLogiItemHei & ","
        strSQL = strSQL & "LogiItemPerVol=" & cLogiItemPerVol & ","
        strSQL = strSQL & "LogiItemPerNetWT=" & cLogiItemPerNetWT & ","
        strSQL = strSQL & "LogiItemPerWT=" & cLogiItemPerWT & ","
        strSQL = strSQL & "LogiItemWT=" & cLogiItemWT & ","
        strSQL = strSQL & "LogiItemVol=" & cLogiItemVol & ","
        strSQL = strSQL & "LogiPkgQty=" & cLogiPkgQty & ","
        strSQL = strSQL & "LogiQtyPerPkg=" & cLogiQtyPerPkg & ","
        strSQL = strSQL & "LogiItemColor='" & G_objService.SB_FormatSQLString(strLogiItemColor) & "',"
        strSQL = strSQL & "LogiItemCode='" & G_objService.SB_FormatSQLString(strLogiItemCode) & "',"
        strSQL = strSQL & "LogiItemHSCode='" & G_objService.SB_FormatSQLString(strLogiItemHSCode) & "',"
        strSQL = strSQL & "LocationNote='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form, so the database must
        ' accept that literal format for these columns.
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LogiItemPackage='" & G_objService.SB_FormatSQLString(strLogiItemPackage) & "',"
        strSQL = strSQL & "LoadingAddrNo='" & G_objService.SB_FormatSQLString(strLoadingAddrNo) & "',"
        strSQL = strSQL & "DeliveryAddrNo='" & G_objService.SB_FormatSQLString(strDeliveryAddrNo) & "',"
        strSQL = strSQL & "LogiItemReadyQty=" & lLogiItemReadyQty & ","
        strSQL = strSQL & "LogiItemMatch1No='" & G_objService.SB_FormatSQLString(strLogiItemMatch1No) & "',"
        strSQL = strSQL & "LogiItemMatch2No='" & G_objService.SB_FormatSQLString(strLogiItemMatch2No) & "',"
        strSQL = strSQL & "LogiItemMatch3No='" & G_objService.SB_FormatSQLString(strLogiItemMatch3No) & "',"
        strSQL = strSQL & "LogiItemMatch4No='" & G_objService.SB_FormatSQLString(strLogiItemMatch4No) & "',"
        strSQL = strSQL & "LogiItemMatch5No='" & G_objService.SB_FormatSQLString(strLogiItemMatch5No) & "',"
        strSQL = strSQL & "LogiItemMatch6No='" & G_objService.SB_FormatSQLString(strLogiItemMatch6No) & "',"
        strSQL = strSQL & "LogiItemMatch7No='" & G_objService.SB_FormatSQLString(strLogiItemMatch7No) & "',"
        strSQL = strSQL & "LogiItemMatch1Type=" & lLogiItemMatch1Type & ","
        ' The last assignment carries no trailing comma because the WHERE clause follows directly.
        ' A new column added after it must move the comma.
        strSQL = strSQL & "LogiItemMatch2Type=" & lLogiItemMatch2Type & ""
        ' The key goes only into WHERE and is never in the SET list, so an UPDATE cannot change
        ' LogiItemID.
        strSQL = strSQL & " Where LogiItemID=" & lLogiItemID
        GetUpdateSQL = strSQL
    End Function


    '********************************************************************
	'功能描述:	获得新增记录的SQL定义
	'返 回 值:	SQL定义
    '********************************************************************
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into OMSLogiItem ("
        strSQL = strSQL & "LogiOrderID,"
        strSQL = strSQL & "LogiItemType,"
        strSQL = strSQL & "LogiItemRow,"
        strSQL = strSQL & "LogiItemQty,"
        strSQL = strSQL & "LogiItemPri,"
        strSQL = strSQL & "LogiItemAmount,"
        strSQL = strSQL & "LogiItemCargoNo,"
        strSQL = strSQL & "LogiItemCargoName,"
        strSQL = strSQL & "LogiItemStyleNo,"
        strSQL = strSQL & "LogiItemCodeNo,"
        strSQL = strSQL & "LogiItemCargoModel,"
        strSQL = strSQL & "LogiItemDesc,"
        strSQL = strSQL & "LogiItemNote,"
        strSQL = strSQL & "LogiItemStatus,"
        strSQL = strSQL & "LogiItemLen,"
        strSQL = strSQL & "LogiItemWid,"
        strSQL = strSQL & "LogiItemHei,"
        strSQL = strSQL & "LogiItemPerVol,"
        strSQL = strSQL & "LogiItemPerNetWT,"
        strSQL = strSQL & "LogiItemPerWT,"
        strSQL = strSQL & "LogiItemWT,"
        strSQL = strSQL & "LogiItemVol,"
        strSQL = strSQL & "LogiPkgQty,"
        strSQL = strSQL & "LogiQtyPerPkg,"
        strSQL = strSQL & "LogiItemColor,"
        strSQL = strSQL & "LogiItemCode,"
        strSQL = strSQL & "LogiItemHSCode,"
        strSQL = strSQL & "LocationNote,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "LogiItemPackage,"
        strSQL = strSQL & "LoadingAddrNo,"
        strSQL = strSQL & "DeliveryAddrNo,"
        strSQL = strSQL & "LogiItemReadyQty,"
        strSQL = strSQL & "LogiItemMatch1No,"
        strSQL = strSQL & "LogiItemMatch2No,"
        strSQL = strSQL & "LogiItemMatch3No,"
        strSQL = strSQL & "LogiItemMatch4No,"
        strSQL = strSQL & "LogiItemMatch5No,"
        strSQL = strSQL & "LogiItemMatch6No,"
        strSQL = strSQL & "LogiItemMatch7No,"
        strSQL = strSQL & "LogiItemMatch1Type,"
        strSQL = strSQL & "LogiItemMatch2Type"
        ' The column list closes here and the values follow in the same sequence. Strings and
        ' dates are quoted exactly as in GetUpdateSQL.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lLogiOrderID & ","
        strSQL = strSQL & lLogiItemType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemRow) & "',"
        strSQL = strSQL & cLogiItemQty & ","
        strSQL = strSQL & cLogiItemPri & ","
        strSQL = strSQL & cLogiItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemCargoModel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemDesc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemNote) & "',"
        strSQL = strSQL & lLogiItemStatus & ","
        strSQL = strSQL & cLogiItemLen & ","
        strSQL = strSQL & cLogiItemWid & ","
        strSQL = strSQL & cLogiItemHei & ","
        strSQL = strSQL & cLogiItemPerVol & ","
        strSQL = strSQL & cLogiItemPerNetWT & ","
        strSQL = strSQL & cLogiItemPerWT & ","
        strSQL = strSQL & cLogiItemWT & ","
        strSQL = strSQL & cLogiItemVol & ","
        strSQL = strSQL & cLogiPkgQty & ","
        strSQL = strSQL & cLogiQtyPerPkg & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemHSCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingAddrNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryAddrNo) & "',"
        strSQL = strSQL & lLogiItemReadyQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLogiItemMatch7No) & "',"
        strSQL = strSQL & lLogiItemMatch1Type & ","
        ' As in the column list, the final value has no trailing comma before the closing
        ' parenthesis.
        strSQL = strSQL & lLogiItemMatch2Type & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function


    '********************************************************************
	'功能描述:	清除 LogiItemID 数据
	'参数列表:   bCopy	是否复制操作
    '********************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Marking the object new means the next SaveToDB on a cleared object inserts a row and
        ' does not update one.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ '新对象
        ' A key of -1 makes LoadFromDB, CopyFromDB and Delete fail fast on this object until a key
        ' is set or a row is saved.
        lLogiItemID = -1
        lLogiOrderID = -1
        lLogiItemType = 0
        strLogiItemRow = ""
        cLogiItemQty = 0
        cLogiItemPri = 0
        cLogiItemAmount = 0
        strLogiItemCargoNo = ""
        strLogiItemCargoName = ""
        strLogiItemStyleNo = ""
        strLogiItemCodeNo = ""
        strLogiItemCargoModel = ""
        strLogiItemDesc = ""
        strLogiItemNote = ""
        lLogiItemStatus = 0
        cLogiItemLen = 0
        cLogiItemWid = 0
        cLogiItemHei = 0
        cLogiItemPerVol = 0
        cLogiItemPerNetWT = 0
        cLogiItemPerWT = 0
        cLogiItemWT = 0
        cLogiItemVol = 0
        cLogiPkgQty = 0
        cLogiQtyPerPkg = 0
        strLogiItemColor = ""
        strLogiItemCode = ""
        strLogiItemHSCode = ""
        strLocationNote = ""
        ' CDate parses this text under the current culture rules. Both dates get the same fixed
        ' default, which GetInsertSQL then writes back as formatted text.
        dtProductionDate = CDate("1900-01-01")
        dtExpiryDate = CDate("1900-01-01")
        strLogiItemPackage = ""
        strLoadingAddrNo = ""
        strDeliveryAddrNo = ""
        lLogiItemReadyQty = 0
        strLogiItemMatch1No = ""
        strLogiItemMatch2No = ""
        strLogiItemMatch3No = ""
        strLogiItemMatch4No = ""
        strLogiItemMatch5No = ""
        strLogiItemMatch6No = ""
        strLogiItemMatch7No = ""
        lLogiItemMatch1Type = 0
        lLogiItemMatch2Type = 0
    End Sub

    '********************************************************************
	'功能描述:	设定对象为新定义状态
    '********************************************************************
    Private Sub SetDefaultNew()

        '清除数据
        ClearData()

    End Sub

    '********************************************************************
    '功能描述:	设定对象状态
    '********************************************************************
    Private Sub ChangeObjStatus()

        ' Only the unchanged state is promoted, to changed. A new object must stay new so that its
        ' first save inserts, and an object queued for deletion keeps that state.
        Select Case lObjStatus
            ' The empty cases are deliberate no-ops. Without them, Select Case would still do
            ' nothing for these states, but listing them shows that each state was considered.
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_NOTSAVEDNEWOBJ
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_UNSAVEDCHANGEDOBJ
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_UNCHANGEDOBJ
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SB_UNSAVEDCHANGEDOBJ
            ' A setter call on an object in this state leaves the status alone. SaveToDB would
            ' then reject the object through its Case Else branch.
            Case CalvoBex.SysConst.SysObjStatusConstants.SB_TOBEDELETEDOBJ
        End Select

    End Sub
End Class
