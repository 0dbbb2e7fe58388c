' Keeps one row of the MMSInPreItem table in memory: it loads the row by key, writes it back with
' built INSERT or UPDATE SQL, or deletes it. Every database method works through G_objService,
' which SetService sets only when it is given a connected server. The property setters mark the
' object dirty through ChangeObjStatus, and SaveToDB uses that status to choose between insert,
' update or nothing, so lObjStatus is the state all the methods share. Each method returns a
' Boolean on failure and appends text to ErrorMessage, and saves and deletes also call
' ExecProcedure with operation codes 0, 1 or 2.
Imports CalvoBex
Imports ADODB
Imports AWSvcMain.modDBProcedure

Public Class MMSInPreItem
    Inherits SysBaseCargo

    '----------------------------------------------------------------------------
    Dim lObjStatus As SysConst.SysObjStatusConstants '对象状态

    '定义对象属性变量
    Dim strErrorMsg As String '错误信息

    ''' <summary>
    ''' Key of the row. ClearData sets it to -1, which LoadFromDB, CopyFromDB and Delete treat as
    ''' having no key when no lKey is passed.
    ''' </summary>
    Dim lInPreItemID As Int32
    Dim lInPreMainID As Int32 'lInPreMainID
    Dim lInPreItemQty As Int32 '入库数量
    Dim cInPreItemPri As Decimal '计划价格
    ''' <summary>
    ''' Stored as given. Nothing in this class works it out from the quantity and price.
    ''' </summary>
    Dim cInPreItemAmount As Decimal '计划金额
    Dim strInPreItemCargoNo As String '标识
    Dim strInPreItemNote As String '备注
    Dim lHBillID As Int32
    Dim lOrderBillID As Int32
    Dim lInPrePackageQty As Int32
    Dim lInItemID As Int32
    Dim lInPreQtyPerPackage As Int32 '每件数量
    Dim strInPreItemColor As String
    Dim strInPreItemPkgPackge As String
    Dim strInPreItemPackge As String

    '构造一个对象,设置缺省值
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置该类使用的数据处理服务,返回值为成功或失败
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is kept only when it is already connected. On False the earlier G_objService
        ' is left unchanged.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    'DB对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writes the status directly and skips ChangeObjStatus, so callers can force any
            ' state, for example CurrencyChanged to make the next save an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    'Err输出协议
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Holds all failures since the object was made. LoadFromDB, SaveToDB, Delete and
            ' LoadDataFromDB append to it and never reset it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    'lInPreItemID
    Public Property InPreItemID() As Int32
        Get
            InPreItemID = lInPreItemID
        End Get
        Set(ByVal Value As Int32)
            ' Unlike the other setters, changing the key does not mark the object dirty. A later
            ' update uses the new key in its WHERE clause.
            lInPreItemID = Value
        End Set
    End Property

    'lInPreMainID
    Public Property InPreMainID() As Int32
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Value As Int32)
            ' Each setter below calls ChangeObjStatus only when the value really differs.
            ' Assigning the same value keeps an unchanged object unchanged.
            If lInPreMainID <> Value Then
                lInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库数量
    Public Property InPreItemQty() As Int32
        Get
            InPreItemQty = lInPreItemQty
        End Get
        Set(ByVal Value As Int32)
            If lInPreItemQty <> Value Then
                lInPreItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计划价格
    Public Property InPreItemPri() As Decimal
        Get
            InPreItemPri = cInPreItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemPri <> Value Then
                cInPreItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '计划金额
    Public Property InPreItemAmount() As Decimal
        Get
            InPreItemAmount = cInPreItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemAmount <> Value Then
                cInPreItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '标识
    Public Property InPreItemCargoNo() As String
        Get
            InPreItemCargoNo = strInPreItemCargoNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemCargoNo <> Value Then
                strInPreItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '备注
    Public Property InPreItemNote() As String
        Get
            InPreItemNote = strInPreItemNote
        End Get
        Set(ByVal Value As String)
            If strInPreItemNote <> Value Then
                strInPreItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'HBillID
    Public Property HBillID() As Int32
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderBillID
    Public Property OrderBillID() As Int32
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'lInPrePackageQty
    Public Property InPrePackageQty() As Int32
        Get
            InPrePackageQty = lInPrePackageQty
        End Get
        Set(ByVal Value As Int32)
            If lInPrePackageQty <> Value Then
                lInPrePackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'lInItemID
    Public Property InItemID() As Int32
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Value As Int32)
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '每件数量
    Public Property InPreQtyPerPackage() As Int32
        Get
            InPreQtyPerPackage = lInPreQtyPerPackage
        End Get
        Set(ByVal Value As Int32)
            If lInPreQtyPerPackage <> Value Then
                lInPreQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'strInPreItemColor
    Public Property InPreItemColor() As String
        Get
            InPreItemColor = strInPreItemColor
        End Get
        Set(ByVal Value As String)
            If strInPreItemColor <> Value Then
                strInPreItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'strInPreItemPkgPackge
    Public Property InPreItemPkgPackge() As String
        Get
            InPreItemPkgPackge = strInPreItemPkgPackge
        End Get
        Set(ByVal Value As String)
            If strInPreItemPkgPackge <> Value Then
                strInPreItemPkgPackge = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'strInPreItemPackge
    Public Property InPreItemPackge() As String
        Get
            InPreItemPackge = strInPreItemPackge
        End Get
        Set(ByVal Value As String)
            If strInPreItemPackge <> Value Then
                strInPreItemPackge = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '从数据库中,按照主键取出一个对象
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo ErrorHandle
        ' A missing key falls back to the current ID. After ClearData that ID is -1, so the call
        ' returns False without touching the database. A key of 0 is still queried.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then Return False

        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every column field but not the ID, so the ID is set here only
            ' after the read succeeds.
            If LoadDataFromDB(lKey) Then
                lInPreItemID = lKey
                bReturn = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' A freshly loaded object counts as clean, so SaveToDB does nothing until a setter changes
        ' a value.
        lObjStatus = SysConst.SysObjStatusConstants.CurrencyUnchanged
        LoadFromDB = bReturn
        Exit Function
ErrorHandle:
        ' On any failure all fields go back to defaults and the status becomes NewUnchanged, so
        ' values from an earlier row are never left half replaced.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '--------------------------------------------------------------------
    '功能:按照传入的主键载入数据，数据不重名，所以新号善主键
    '--------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then Return False

        '如果是当前对象则不载入一遍数据，加快运行速度
        If lKey = lInPreItemID And lObjStatus = SysConst.SysObjStatusConstants.CurrencyUnchanged Then
            lInPreItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.NewUnchanged
            Return True
        End If
        If LoadFromDB(lKey) = False Then Return False
        ' Dropping the key and setting NewUnchanged turns the loaded values into a new record, so
        ' the next SaveToDB inserts a second row with a new ID.
        lInPreItemID = -1
        lObjStatus = SysConst.SysObjStatusConstants.NewUnchanged

        Return True
    End Function

    '存数据库，更新数据库，主要服务哪些控制类，WEB类的保存过程中用到
    '当前对象的一些属性被修改后，要求保存到数据库中
    '保存时，要判断是新加入，还是更新旧数据，要求很高，必须根据需要配置属性
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle
        If G_objService.DB_IsConnect = False Then
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Dim strSQL As String
        ' The save path depends only on the status. A CurrencyDisabled object, or any status not
        ' listed, goes to the error branch.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NewUnchanged
                strSQL = GetInsertSQL()
                ' The insert leaves out InPreItemID, and the ID the service returns becomes the
                ' key. Any value of 0 or less counts as failure.
                lInPreItemID = G_objService.DB_GetInsertID(strSQL, False)
                If lInPreItemID > 0 Then
                    lObjStatus = SysConst.SysObjStatusConstants.CurrencyUnchanged
                    SaveToDB = True
                    ' Called only after the insert succeeds, with the new ID and operation code 0.
                    ' Updates pass 1 and Delete passes 2.
                    Call ExecProcedure(G_objService, 270, 0, lInPreItemID, 0, "", "")
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo ErrorHandle
                End If
            Case SysConst.SysObjStatusConstants.CurrencyChanged
                ' The UPDATE targets lInPreItemID, so the key must already point at an existing
                ' row. Otherwise no row may match.
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysConst.SysObjStatusConstants.CurrencyUnchanged
                    SaveToDB = True
                    Call ExecProcedure(G_objService, 270, 1, lInPreItemID, 0, "", "")
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo ErrorHandle
                End If
            ' Returns True without going to the database.
            Case SysConst.SysObjStatusConstants.CurrencyUnchanged '状态未改变无需保存
                SaveToDB = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrorHandle
        End Select
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除数据库对象
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo ErrorHandle
        ' As in LoadFromDB, a missing key falls back to the current ID, and -1 gives the "请输入编号!"
        ' message instead of a query.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The procedure runs with code 2 before the DELETE. It is not undone if the DELETE
            ' then fails.
            Call ExecProcedure(G_objService, 270, 2, lKey, 0, "", "")
            Dim strSQL As String = "Delete From MMSInPreItem Where InPreItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.NewUnchanged
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' This object's fields are cleared after a delete, even when lKey named a row other than
        ' the one it holds.
        ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '该函数按照主键载入数据库的一条记录
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo ErrorHandle
        Dim objM As ADODB.Recordset = Nothing
        ' The key is joined into the SQL as a number, so only the integer text reaches the query.
        objM = G_objService.DB_ExecSelectSQL("Select * From MMSInPreItem Where InPreItemID = " & CStr(lKey), False)
        ' No matching row returns False after closing the recordset. LoadFromDB then counts it as
        ' a failure and clears the object.
        If objM.EOF Then LoadDataFromDB = False : objM.Close() : Exit Function
        ' Set to True before the fields are read. An error while reading a column goes to the
        ' handler, which sets it back to False.
        LoadDataFromDB = True
        ' Numeric columns pass through SB_MyVal before CInt or CDec. A value that does not fit
        ' Int32 or Decimal raises an error and ends in the handler.
        lInPreMainID = CInt(G_objService.SB_MyVal(objM.Fields("InPreMainID").Value))
        lInPreItemQty = CInt(G_objService.SB_MyVal(objM.Fields("InPreItemQty").Value))
        cInPreItemPri = CDec(G_objService.SB_MyVal(objM.Fields("InPreItemPri").Value))
        cInPreItemAmount = CDec(G_objService.SB_MyVal(objM.Fields("InPreItemAmount").Value))
        ' Text columns are read through SB_MyTrim instead of being assigned directly.
        strInPreItemCargoNo = G_objService.SB_MyTrim(objM.Fields("InPreItemCargoNo").Value)
        strInPreItemNote = G_objService.SB_MyTrim(objM.Fields("InPreItemNote").Value)
        lHBillID = CInt(G_objService.SB_MyVal(objM.Fields("HBillID").Value))
        lOrderBillID = CInt(G_objService.SB_MyVal(objM.Fields("OrderBillID").Value))
        lInPrePackageQty = CInt(G_objService.SB_MyVal(objM.Fields("InPrePackageQty").Value))
        lInItemID = CInt(G_objService.SB_MyVal(objM.Fields("InItemID").Value))
        lInPreQtyPerPackage = CInt(G_objService.SB_MyVal(objM.Fields("InPreQtyPerPackage").Value))
        strInPreItemColor = G_objService.SB_MyTrim(objM.Fields("InPreItemColor").Value)
        strInPreItemPkgPackge = G_objService.SB_MyTrim(objM.Fields("InPreItemPkgPackge").Value)
        strInPreItemPackge = G_objService.SB_MyTrim(objM.Fields("InPreItemPackge").Value)

        objM.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset may be Nothing if the select itself failed, so it is closed only when it
        ' exists and is still open.
        If Not objM Is Nothing AndAlso objM.State <> ADODB.ObjectStateEnum.adStateClosed Then objM.Close()
    End Function

    '----------------------------------------------------------------------
    '返回更新的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MMSInPreItem Set "
        ' Numbers are added as bare text and strings inside single quotes after
        ' SB_FormatSQLString. Columns are named one by one, so their order here does not matter.
        strSQL = strSQL & "InPreMainID=" & lInPreMainID & ","
        strSQL = strSQL & "InPreItemQty=" & lInPreItemQty & ","
        strSQL = strSQL & "InPreItemPri=" & cInPreItemPri & ","
        strSQL = strSQL & "InPreItemAmount=" & cInPreItemAmount & ","
        strSQL = strSQL & "InPreItemCargoNo='" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "InPreItemNote='" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InPrePackageQty=" & lInPrePackageQty & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "InPreQtyPerPackage=" & lInPreQtyPerPackage & ","
        strSQL = strSQL & "InPreItemColor='" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "InPreItemPkgPackge='" & G_objService.SB_FormatSQLString(strInPreItemPkgPackge) & "',"
        strSQL = strSQL & "InPreItemPackge='" & G_objService.SB_FormatSQLString(strInPreItemPackge) & "'"
        ' The WHERE clause uses the current key, which LoadFromDB or a successful insert must have
        ' set.
        strSQL = strSQL & " Where InPreItemID=" & lInPreItemID
        GetUpdateSQL = strSQL
    End Function

    '返回当前业务对象属性值的插入SQL语句
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into MMSInPreItem ("
        ' The column list and the VALUES list below must stay in the same order: 14 columns, then
        ' 14 values.
        strSQL = strSQL & "InPreMainID,"
        strSQL = strSQL & "InPreItemQty,"
        strSQL = strSQL & "InPreItemPri,"
        strSQL = strSQL & "InPreItemAmount,"
        strSQL = strSQL & "InPreItemCargoNo,"
        strSQL = strSQL & "InPreItemNote,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InPrePackageQty,"
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "InPreQtyPerPackage,"
        strSQL = strSQL & "InPreItemColor,"
        strSQL = strSQL & "InPreItemPkgPackge,"
        strSQL = strSQL & "InPreItemPackge"
        strSQL = strSQL & ") Values("
        ' Values follow the column order. For example, InPreMainID 3, quantity 10 and price 2.5
        ' give "Values(3,10,2.5,...".
        strSQL = strSQL & lInPreMainID & ","
        strSQL = strSQL & lInPreItemQty & ","
        strSQL = strSQL & cInPreItemPri & ","
        strSQL = strSQL & cInPreItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lInPrePackageQty & ","
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lInPreQtyPerPackage & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPkgPackge) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemPackge) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '对每一个成员变量根据值域标准赋一稳定的值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' After a reset the object is a new record. A SaveToDB right away would insert a row with
        ' these defaults.
        lObjStatus = SysConst.SysObjStatusConstants.NewUnchanged
        ' ID fields get -1 and quantities and money get 0, so a cleared object is never mistaken
        ' for a stored row and holds no amounts.
        lInPreItemID = -1
        lInPreMainID = -1
        lInPreItemQty = 0
        cInPreItemPri = 0
        cInPreItemAmount = 0
        strInPreItemCargoNo = ""
        strInPreItemNote = ""
        lHBillID = -1
        lOrderBillID = -1
        lInPrePackageQty = 0
        lInItemID = -1
        lInPreQtyPerPackage = 0
        strInPreItemColor = ""
        strInPreItemPkgPackge = ""
        strInPreItemPackge = ""
    End Sub

    '为每个属性设置缺省初始值
    Private Sub SetDefaultNew()
        '缺省为新增状态
        ClearData(False)
    End Sub

    '状态变化
    Private Sub ChangeObjStatus()

        ' Only CurrencyUnchanged moves to CurrencyChanged. NewUnchanged stays new so it is still
        ' inserted, CurrencyChanged is already dirty, and CurrencyDisabled stays as it is, so
        ' SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NewUnchanged
            Case SysConst.SysObjStatusConstants.CurrencyChanged
            Case SysConst.SysObjStatusConstants.CurrencyUnchanged
                lObjStatus = SysConst.SysObjStatusConstants.CurrencyChanged
            Case SysConst.SysObjStatusConstants.CurrencyDisabled
        End Select
    End Sub
End Class
