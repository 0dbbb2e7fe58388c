' Keeps one MMSInItem row in memory and moves it to and from the database through the shared
' service object G_objService, so a connected service must be set through SetService before
' loading, saving, deleting or recomputing totals. Property setters track edits through a status
' field: a NEW object stays NEW, and a SELECTED (loaded) object becomes CHANGED on its first real
' change. SaveToDB uses that status to choose an INSERT, an UPDATE or no write at all. After a
' successful insert, update or delete whose row has a positive InMainID, the parent MMSInMain is
' asked to run its CheckTotal for that main ID. CheckTotal in this class rebuilds a row's shipped,
' shipped-package and allocated totals from the outbound and pre-allocation tables and writes them
' back.
Imports ADODB
Public Class MMSInItem
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, CHANGED updates, SELECTED skips the write, and any other value
    ''' is rejected as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants                  '状态
    Private strErrorMsg As String                       '错误信息
    ''' <summary>
    ''' Primary key of the row; -1 means the object is not tied to a stored row, as set by ClearData
    ''' and CopyFromDB.
    ''' </summary>
    Private lInItemID As Integer
    Private lInMainID As Integer
    Private lInItemQty As Decimal
    Private cInItemPri As Decimal
    Private cInItemAmount As Decimal
    ''' <summary>
    ''' Shipped quantity; CheckTotal overwrites the stored column with the sum of outbound items,
    ''' and both DataCheckUpdate and DataCheckDelete test it.
    ''' </summary>
    Private lInItemOutQty As Decimal
    ''' <summary>
    ''' CheckTotal fills this from the summed pre-allocation detail quantities for the row.
    ''' </summary>
    Private cInItemAllocQty As Decimal                        '预留
    Private strInItemCargoNo As String
    Private strInItemNote As String
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private lInPackageQty As Decimal
    Private lInQtyPerPackage As Integer
    Private strInItemColor As String
    Private lOutPreItemID As Integer
    Private lInItemOutPkgQty As Decimal
    Private lFromInItemID As Integer

    Private strInItemPkgPackge As String
    Private strInItemPackge As String

    '初始化
    Public Sub New()
        ' Goes through SetDefaultNew to ClearData, so a new object starts as NEW with every ID
        ' field at -1.
        SetDefaultNew()
    End Sub
    '设置服务
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is accepted; on False the previous G_objService stays in place.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '属性定义，名称和以前兼容，类名加属性名就是属性值
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(lValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the data setters, this writes the status directly without ChangeObjStatus, so
            ' a caller can force a status, for example SELECTED so that SaveToDB skips the write.
            If lObjStatus = lValue Then Exit Property
            lObjStatus = lValue
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(lValue As Integer)
            ' The key setter does not call ChangeObjStatus, so changing only the ID leaves the
            ' status alone; the next UPDATE or LoadFromDB then uses the new ID.
            lInItemID = lValue
        End Set
    End Property

    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(lValue As Integer)
            ' Each data setter returns early on an equal value, so assigning the same value again
            ' does not turn a SELECTED object into CHANGED.
            If lInMainID = lValue Then Exit Property
            lInMainID = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemQty() As Decimal
        Get
            InItemQty = lInItemQty
        End Get
        Set(lValue As Decimal)
            If lInItemQty = lValue Then Exit Property
            lInItemQty = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemPri() As Decimal
        Get
            InItemPri = cInItemPri
        End Get
        Set(lValue As Decimal)
            If cInItemPri = lValue Then Exit Property
            cInItemPri = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemAmount() As Decimal
        Get
            InItemAmount = cInItemAmount
        End Get
        Set(lValue As Decimal)
            If cInItemAmount = lValue Then Exit Property
            cInItemAmount = lValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property InItemOutQty() As Decimal
        Get
            InItemOutQty = lInItemOutQty
        End Get
        Set(lValue As Decimal)
            If lInItemOutQty = lValue Then Exit Property
            lInItemOutQty = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemCargoNo() As String
        Get
            InItemCargoNo = strInItemCargoNo
        End Get
        Set(strValue As String)
            If strInItemCargoNo = strValue Then Exit Property
            strInItemCargoNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property InItemNote() As String
        Get
            InItemNote = strInItemNote
        End Get
        Set(strValue As String)
            If strInItemNote = strValue Then Exit Property
            strInItemNote = strValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(lValue As Integer)
            If lHBillID = lValue Then Exit Property
            lHBillID = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(lValue As Integer)
            If lOrderBillID = lValue Then Exit Property
            lOrderBillID = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InPackageQty() As Decimal
        Get
            InPackageQty = lInPackageQty
        End Get
        Set(lValue As Decimal)
            If lInPackageQty = lValue Then Exit Property
            lInPackageQty = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InQtyPerPackage() As Decimal
        Get
            InQtyPerPackage = lInQtyPerPackage
        End Get
        Set(lValue As Decimal)
            If lInQtyPerPackage = lValue Then Exit Property
            lInQtyPerPackage = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemColor() As String
        Get
            InItemColor = strInItemColor
        End Get
        Set(strValue As String)
            If strInItemColor = strValue Then Exit Property
            strInItemColor = strValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(lValue As Integer)
            If lOutPreItemID = lValue Then Exit Property
            lOutPreItemID = lValue
            ChangeObjStatus()
        End Set
    End Property
    Public Property InItemOutPkgQty() As Decimal
        Get
            InItemOutPkgQty = lInItemOutPkgQty
        End Get
        Set(lValue As Decimal)
            If lInItemOutPkgQty = lValue Then Exit Property
            lInItemOutPkgQty = lValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property FromInItemID() As Integer
        Get
            FromInItemID = lFromInItemID
        End Get
        Set(lValue As Integer)
            If lFromInItemID = lValue Then Exit Property
            lFromInItemID = lValue
            ChangeObjStatus()
        End Set
    End Property


    Public Property InItemPkgPackge() As String
        Get
            InItemPkgPackge = strInItemPkgPackge
        End Get
        Set(strValue As String)
            If strInItemPkgPackge = strValue Then Exit Property
            strInItemPkgPackge = strValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemPackge() As String
        Get
            InItemPackge = strInItemPackge
        End Get
        Set(strValue As String)
            If strInItemPackge = strValue Then Exit Property
            strInItemPackge = strValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property InItemAllocQty() As Decimal
        Get
            InItemAllocQty = cInItemAllocQty
        End Get
        Set(lValue As Decimal)
            If cInItemAllocQty = lValue Then Exit Property
            cInItemAllocQty = lValue
            ChangeObjStatus()
        End Set
    End Property


    '装载一条数据
    '入口：lKey=对象ID，按此ID装载
    '返回值：True装载成功，False装载错误
    'Function Load Begin <-----
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Tracks success so the status and return value are set only after the row was read.
        Dim bOK As Boolean

        On Error GoTo Load_Err

        '从对象自己的属性获得主键值
        If lKey < 0 Then lKey = lInItemID
        ' A blank object has ID -1 after ClearData, so calling without a key on a fresh object
        ' returns False and leaves strErrorMsg unchanged.
        If lKey < 0 Then Return False

        bOK = False
        '装载数据
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = True Then
                ' LoadDataFromDB does not set the key itself, so it is stored here only after the
                ' read succeeds.
                lInItemID = lKey
                bOK = True
            Else
                GoTo Load_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Load_Err
        End If

        ' Marks the fields as matching the database, so later setters switch the object to
        ' CHANGED.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED

        '成功装载
        LoadFromDB = bOK
        Exit Function

' Any failure, including a missing row, appends error text and resets every field through
' ClearData, so a failed load leaves a blank NEW object, not partly loaded data.
Load_Err:
        LoadFromDB = False
        strErrorMsg &= ErrorToString()
        ClearData(False)
        Exit Function
    End Function
    'Function Load End <-----

    '拷贝指定主键的对象到内存，不会触动对象的当前主键，需要调用SaveToDB另存
    '如果当前ObjStatus状态值是SELECTED，当前key=lKey，则只是把ObjStatus改为NEW。
    'Function CopyFromDB Begin <-----
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative key falls back to the current ID, the same as in LoadFromDB.
        If lKey < 0 Then lKey = lInItemID

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' If this object already holds the requested row as loaded, the database is not read
        ' again; for example, an object holding row 15 and called with 15 just drops its ID to -1
        ' and becomes NEW, so the next SaveToDB inserts a duplicate row with a new ID.
        If lKey = lInItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED Then
            lInItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
            CopyFromDB = True
            Exit Function
        End If

        ' Otherwise the other row is loaded and then detached in the same way; when the load
        ' fails, LoadFromDB has already cleared this object.
        If LoadFromDB(lKey) Then
            lInItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
        Exit Function
    End Function
    'Function CopyFromDB End <-----

    '保存数据
    '如果主键=-1或者0，则新增，然后用新增的ID替换，自动改变状态
    '返回值：True更新成功，False更新失败
    'Function SaveToDB Begin <-----
    Public Function SaveToDB() As Boolean
        Dim bOK As Boolean
        Dim strSQL As String

        ' Runtime errors land in Save_Err, which keeps the fields and status as they were, so a
        ' caller can correct the data and call again.
        On Error GoTo Save_Err

        '如果Service已经打开
        If G_objService.DB_IsConnect Then
            '根据状态分类处理
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
                    ' A failed check returns False directly without passing through Save_Err, so
                    ' only the check's own message is in strErrorMsg.
                    If DataCheckInsert() = False Then Return False
                    strSQL = GetInsertSQL()
                    ' The service runs the INSERT and returns the new key; a value of 0 or less is
                    ' treated as a failed insert.
                    lInItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED
                        bOK = True

                        ' The parent totals are refreshed only when a parent is set; the default
                        ' -1 from ClearData skips this step.
                        If lInMainID > 0 Then
                            Dim objPInMain As New MMSInMain
                            objPInMain.SetService(G_objService)
                            objPInMain.CheckTotal(lInMainID)
                        End If
                    Else
                        ' Service错误,无法保存数据
                        strErrorMsg = "新增数据错误!"
                        GoTo Save_Err
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_CHANGED
                    ' Rejects rows whose quantity is below the shipped quantity, with the message
                    ' set in DataCheckUpdate.
                    If DataCheckUpdate() = False Then Return False
                    strSQL = GetUpdateSQL()
                    ' The UPDATE writes every column and targets lInItemID; on success the object
                    ' matches the database again and is marked SELECTED.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED

                        bOK = True
                        If lInMainID > 0 Then
                            Dim objPInMain As New MMSInMain
                            objPInMain.SetService(G_objService)
                            objPInMain.CheckTotal(lInMainID)
                        End If
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Save_Err
                    End If

                ' Nothing has changed since the last load or save, so True is returned without
                ' touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED
                    '已经保存，不存
                    bOK = True

                ' Reached for any other status, such as DELETE.
                Case Else
                    '其它，非法状态
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Save_Err
            End Select
        Else
            '没有数据库联结，返回False
            strErrorMsg = "没有数据库联结!"
            GoTo Save_Err
        End If
        SaveToDB = bOK
        Exit Function

Save_Err:
        strErrorMsg &= ErrorToString()
        SaveToDB = False
        Exit Function
    End Function
    'Function SaveToDB End <-----

    '删除对象，如果主键=-1或者0，则UPDATE错误，删除指定主键的对象
    '返回值：True删除成功，False删除失败
    'Function Delete Begin <-----
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bOK As Boolean
        Dim strSQL As String

        On Error GoTo Delete_Err

        ' A negative key falls back to the current ID; a blank object therefore fails with the
        ' message set below.
        If lKey < 0 Then lKey = lInItemID

        '主键不能小于0
        If lKey < 0 Then
            '主键错误
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bOK = False
        If G_objService.DB_IsConnect Then
            ' DataCheckDelete may reload the row into this object, replacing in-memory edits, and
            ' it rejects rows that have already shipped or that other rows point to.
            If DataCheckDelete(lKey) = False Then Return False
            Dim oMI As MMSInItem
            ' A separate instance reads the row before it is removed so its InMainID is still
            ' known for the parent refresh after the DELETE.
            oMI = New MMSInItem
            oMI.SetService(G_objService)
            oMI.LoadFromDB(lKey)

            strSQL = "Delete From MMSInItem Where InItemID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
                bOK = True

                ' Uses the InMainID read by the second instance, not this object's field, because
                ' this object could hold a different row than the key being deleted.
                If oMI.InMainID > 0 Then
                    Dim objPInMain As New MMSInMain
                    objPInMain.SetService(G_objService)
                    objPInMain.CheckTotal(oMI.InMainID)
                End If

            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If

            bOK = True
        Else
            '没有数据库联结，返回False
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If

        ' After a successful delete this object is reset to a blank NEW state, whichever key was
        ' passed.
        ClearData()
        Delete = bOK
        Exit Function

Delete_Err:
        strErrorMsg &= ErrorToString()
        Delete = False
        Exit Function
    End Function
    'Function Delete End <-----

    '私有方法开始 ================================================================================
    '
    '从数据库装载一条数据，不检查数据库联结
    '返回值：True装载成功，False装载错误
    '说明：对非常规领域的初始化改在次函数中，避免和SetDefaultNew函数重叠
    'Private Function LoadDataFromDB Begin <-----
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        ' Reads the row by key without checking the connection; LoadFromDB does that check.
        Dim rsTemp As ADODB.Recordset
        Dim bOK As Boolean

        On Error GoTo Load_Err

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From MMSInItem Where InItemID = " & CStr(lKey), False)

        ' No matching row is not an error here; it returns False and closes the recordset so that
        ' LoadFromDB reports the failure.
        If rsTemp.EOF Then
            bOK = False
            LoadDataFromDB = bOK
            rsTemp.Close()
            Exit Function
        Else
            bOK = True
        End If
        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim before they are
        ' stored in the fields.
        lInMainID = G_objService.SB_MyVal(rsTemp.Fields("InMainID").Value)
        lInItemQty = G_objService.SB_MyVal(rsTemp.Fields("InItemQty").Value)
        cInItemPri = G_objService.SB_MyVal(rsTemp.Fields("InItemPri").Value)
        cInItemAmount = G_objService.SB_MyVal(rsTemp.Fields("InItemAmount").Value)
        lInItemOutQty = G_objService.SB_MyVal(rsTemp.Fields("InItemOutQty").Value)
        strInItemCargoNo = G_objService.SB_MyTrim(rsTemp.Fields("InItemCargoNo").Value)
        strInItemNote = G_objService.SB_MyTrim(rsTemp.Fields("InItemNote").Value)
        lHBillID = G_objService.SB_MyVal(rsTemp.Fields("HBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        lInPackageQty = G_objService.SB_MyVal(rsTemp.Fields("InPackageQty").Value)
        lInQtyPerPackage = G_objService.SB_MyVal(rsTemp.Fields("InQtyPerPackage").Value)
        strInItemColor = G_objService.SB_MyTrim(rsTemp.Fields("InItemColor").Value)
        lOutPreItemID = G_objService.SB_MyVal(rsTemp.Fields("OutPreItemID").Value)
        lInItemOutPkgQty = G_objService.SB_MyVal(rsTemp.Fields("InItemOutPkgQty").Value)
        lFromInItemID = G_objService.SB_MyVal(rsTemp.Fields("FromInItemID").Value)
        strInItemPkgPackge = G_objService.SB_MyTrim(rsTemp.Fields("InItemPkgPackge").Value)
        strInItemPackge = G_objService.SB_MyTrim(rsTemp.Fields("InItemPackge").Value)
        cInItemAllocQty = G_objService.SB_MyVal(rsTemp.Fields("InItemAllocQty").Value)
        rsTemp.Close()
        Return bOK

Load_Err:
        LoadDataFromDB = False
        strErrorMsg &= ErrorToString()
        ' Closes the recordset only if it was created and is still open, so a failure before or
        ' after the query does not raise a second error.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Exit Function
    End Function
    'Function LoadDataFromDB End <-----

    '生成Update SQL
    '返回值：SQL语句
    'Function GetUpdateSQL Begin <-----
    Friend Function GetUpdateSQL() As String
        ' Builds an UPDATE that writes every column from the in-memory fields, not just the edited
        ' ones; text values go through SB_FormatSQLString inside single quotes, and numbers are
        ' added as they are, for example "Update MMSInItem Set InMainID=7,InItemQty=10,...".
        Dim strSQL As String
        strSQL = "Update MMSInItem Set "
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "InItemQty=" & lInItemQty & ","
        strSQL = strSQL & "InItemPri=" & cInItemPri & ","
        strSQL = strSQL & "InItemAmount=" & cInItemAmount & ","
        strSQL = strSQL & "InItemOutQty=" & lInItemOutQty & ","
        strSQL = strSQL & "InItemAllocQty=" & cInItemAllocQty & ","
        strSQL = strSQL & "InItemCargoNo='" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "InItemNote='" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InPackageQty=" & lInPackageQty & ","
        strSQL = strSQL & "InQtyPerPackage=" & lInQtyPerPackage & ","
        strSQL = strSQL & "InItemColor='" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "InItemOutPkgQty=" & lInItemOutPkgQty & ","
        strSQL = strSQL & "FromInItemID=" & lFromInItemID & ","
        strSQL = strSQL & "InItemPkgPackge='" & G_objService.SB_FormatSQLString(strInItemPkgPackge) & "',"
        strSQL = strSQL & "InItemPackge='" & G_objService.SB_FormatSQLString(strInItemPackge) & "'"

        ' The WHERE clause uses the current key, so the key must be the row's ID when this runs.
        strSQL = strSQL & " Where InItemID=" & lInItemID
        GetUpdateSQL = strSQL
    End Function
    'Function GetUpdateSQL End <-----

    '生成Insert SQL
    '返回值：SQL语句
    'Function GetInsertSQL Begin <-----
    Friend Function GetInsertSQL() As String
        ' InItemID is left out of the column list, so the key comes from the database and
        ' DB_GetInsertID returns it.
        Dim strSQL As String
        strSQL = "Insert Into MMSInItem ("
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "InItemQty,"
        strSQL = strSQL & "InItemPri,"
        strSQL = strSQL & "InItemAmount,"
        strSQL = strSQL & "InItemAllocQty,"
        strSQL = strSQL & "InItemOutQty,"
        strSQL = strSQL & "InItemCargoNo,"
        strSQL = strSQL & "InItemNote,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InPackageQty,"
        strSQL = strSQL & "InQtyPerPackage,"
        strSQL = strSQL & "InItemColor,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "InItemOutPkgQty,"
        strSQL = strSQL & "FromInItemID,"
        strSQL = strSQL & "InItemPkgPackge,"
        strSQL = strSQL & "InItemPackge"

        ' Values must keep the same order as the column list above; here InItemAllocQty comes
        ' before InItemOutQty, unlike the UPDATE, so a new column must go in at matching positions
        ' in both lists.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lInItemQty & ","
        strSQL = strSQL & cInItemPri & ","
        strSQL = strSQL & cInItemAmount & ","
        strSQL = strSQL & cInItemAllocQty & ","
        strSQL = strSQL & lInItemOutQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemNote) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lInPackageQty & ","
        strSQL = strSQL & lInQtyPerPackage & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemColor) & "',"
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & lInItemOutPkgQty & ","
        strSQL = strSQL & lFromInItemID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemPkgPackge) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInItemPackge) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    'Function GetInsertSQL End <-----

    '清除数据，缺省值在此处初始化，否则将会丢失！
    'Sub ClearData Begin <-----
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Defines the blank state that the constructor, a failed LoadFromDB and Delete all rely
        ' on: ID-style fields are -1 (none), quantities and amounts 0, and text fields empty.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
        lInItemID = -1
        lInMainID = -1
        lInItemQty = 0
        cInItemPri = 0
        cInItemAmount = 0
        cInItemAllocQty = 0
        lInItemOutQty = 0
        strInItemCargoNo = ""
        strInItemNote = ""
        lHBillID = -1
        lOrderBillID = -1
        lInPackageQty = 0
        lInQtyPerPackage = 0
        strInItemColor = ""
        lOutPreItemID = -1

        lInItemOutPkgQty = 0
        lFromInItemID = -1

        strInItemPkgPackge = ""
        strInItemPackge = ""
    End Sub
    'Sub ClearData End <-----

    '设置新对象的初始值
    'Sub SetDefaultNew Begin <-----
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    'Sub SetDefaultNew End <-----

    '改变对象的状态
    '如果是新建的对象，状态不改变
    '第一次修改时候应该处于SELECTED状态，改为CHANGED
    '其它情况不改变
    'Sub ChangeObjStatus Begin <-----
    Private Sub ChangeObjStatus()
        ' Transitions: only SELECTED moves to CHANGED; NEW stays NEW so the next save still
        ' inserts, and CHANGED and DELETE stay as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_NEW
                '不改变状态
            Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_CHANGED
                '不改变状态
            Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_DELETE
                '不改变状态
        End Select
    End Sub
    'Sub ChangeObjStatus End <-----

    '数据合法性检查，Insert之前用
    'Function DataCheckInsert Begin <-----
    Private Function DataCheckInsert() As Boolean
        Return (True)
    End Function
    'Function DataCheckInsert End <-----

    '数据合法性检查，Update之前用
    'Function DataCheckUpdate Begin <-----
    Private Function DataCheckUpdate() As Boolean
        '入库的件数不能小于已经出库的
        If lInItemQty - lInItemOutQty < 0 Then
            strErrorMsg = "进库的件数(" & lInItemQty.ToString() & ")不能小于已出库的件数(" & lInItemOutQty.ToString() & ")!"
            Return (False)
        End If
        Return (True)
    End Function

    '数据合法性检查，Delete之前用
    'Function DataCheckDelete Begin <-----
    Private Function DataCheckDelete(lKey As Integer) As Boolean
        Dim rsStatus As ADODB.Recordset

        ' Key 0 is rejected here as well, although Delete itself only stops negative keys.
        If lKey <= 0 Then
            strErrorMsg = "InItemID错误!"
            Return (False)
        End If

        ' Reloads unless this object already holds the same row as loaded, which replaces this
        ' object's fields with the stored values.
        If Not (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysobjstatusconstants_SELECTED And lKey = lInItemID) Then
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lInItemID装载数据错误!"
                Return (False)
            End If
        End If

        '不能大于0
        If lInItemOutQty > 0 Then
            strErrorMsg = "此入库信息已有" & lInItemOutQty.ToString() & "出库,不能删除!"
            Return (False)
        End If

        ' Rows whose FromInItemID points to this key also block the delete; any one match is
        ' enough.
        rsStatus = G_objService.DB_ExecSelectSQL("Select InItemID from MMSInItem Where FromInItemID=" & lKey.ToString(), False)
        If Not rsStatus.EOF Then
            strErrorMsg = "此入库信息已有部分货物对应出库配货出库,不能删除!"
            rsStatus.Close()
            Return (False)
        End If

        rsStatus.Close()
        Return (True)
    End Function

    ''' <summary>
    ''' Rebuilds the shipped and allocated totals of the row given by lKeyID; if that row cannot be
    ''' loaded, nothing is queried or written.
    ''' </summary>
    Public Sub CheckTotal(lKeyID As Integer)
        Dim oMInItem As MMSInItem
        oMInItem = New MMSInItem
        oMInItem.SetService(G_objService)
        If oMInItem.LoadFromDB(lKeyID) Then

            Dim lRealOut As Decimal = 0
            Dim lPkgQty As Decimal = 0
            Dim rsTemp As ADODB.Recordset
            Dim strSQL As String
            ' Outbound quantities are summed per OutQtyPerPackage group so that each group is
            ' converted to packages with its own pack size.
            strSQL = "Select SUM(OutItemQty) AS RealOutQty,MMSOutItem.OutQtyPerPackage From MMSOutItem,MMSOutMain " _
                     & "Where MMSOutItem.OutMainID=MMSOutMain.OutMainID And MMSOutItem.InItemID= " & lKeyID & " group by OutQtyPerPackage"
            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do While Not rsTemp.EOF
                Dim lGrpOut As Decimal = G_objService.SB_MyVal(rsTemp.Fields("RealOutQty").Value)
                lRealOut = lRealOut + lGrpOut
                ' The loop uses this instance's lInQtyPerPackage field to hold each group's pack
                ' size, so after the call that field holds the last group's value.
                lInQtyPerPackage = G_objService.SB_MyVal(rsTemp.Fields("OutQtyPerPackage").Value)
                ' A pack size of 0 is replaced by 1 before the conversion call.
                If lInQtyPerPackage = 0 Then lInQtyPerPackage = 1
                ' For example, groups of 30 pieces at 10 per pack and 12 pieces at 6 per pack give
                ' lRealOut 42, and lPkgQty is the sum of the two SubCvtPcsToPkg results.
                lPkgQty = lPkgQty + SubCvtPcsToPkg(G_objService, lGrpOut, lInQtyPerPackage, lKeyID)
                rsTemp.MoveNext()
            Loop

            Dim lRealAlloc As Decimal = 0
            strSQL = "Select SUM(PreItemDtlQty) AS AllocateQty From MMSOutPreItemDtl,MMSOutPreItem,MMSOutPreMain " _
                  & "Where MMSOutPreItemDtl.OutPreItemID=MMSOutPreItem.OutPreItemID And MMSOutPreItem.OutPreMainID=MMSOutPreMain.OutPreMainID And (MMSOutPreItemDtl.InItemID=" & lKeyID & ")"

            rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' If no row comes back, the allocated total stays 0.
            If Not rsTemp.EOF Then
                lRealAlloc = G_objService.SB_MyVal(rsTemp.Fields("AllocateQty").Value)
            End If

            ' This sets the field on this instance, not on oMInItem, which is only used to confirm
            ' the row and to read its quantity.
            Me.lInItemOutQty = lRealOut
            ' One UPDATE overwrites all three stored totals, so values written earlier by SaveToDB
            ' are replaced by these recomputed sums.
            strSQL = "Update MMSInItem Set InItemOutQty=" & lRealOut & ",InItemOutPkgQty=" & lPkgQty & ",InItemAllocQty=" & lRealAlloc & " Where InItemID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Compares the quantity read before the update with the new shipped total; when
            ' shipped exceeds it, only a debug entry is written and the update above is kept.
            If oMInItem.InItemQty < lRealOut Then G_objService.Sys_WriteDebug("严重错误", "MMSInItem.CheckTotal方法 InItemID=" & lKeyID & " 数量出现负数！")

        End If
    End Sub

End Class
