' Holds one row of the B2CShopItemGift table, which refers to a shop item through ShopItemID, and
' reads, inserts, updates and deletes it through the connected service passed to SetService. It
' follows the same status cycle as B2CShopItemDtl: ClearData sets SysObjNew, loading sets
' SysObjLoadFromDb, a real change through a data setter turns a loaded object into SysObjChanged,
' and SaveToDB chooses INSERT or UPDATE from the status. It has only a load by key, and it carries
' a date column that is written into the SQL as formatted text.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class B2CShopItemGift
    Inherits SysBaseCargo


#Region "==对象内部变量定义(友元)=="
    ''' <summary>
    ''' SaveToDB reads this status to choose insert, update, no write, or error. ChangeObjStatus and
    ''' the public ObjStatus setter are the other places that change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Fixed messages are assigned here and the error handlers append runtime error text. ClearData
    ''' leaves it as it is, so it can still hold text from an earlier call.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 marks no row, and the lKey &lt; 0 checks in LoadFromDB, CopyFromDB and Delete
    ''' fall back to this field.
    ''' </summary>
    Private lShopItemGiftID As Int32                        '定单商品赠品ID
    Private lShopItemID As Int32                           '定单商品明细表ID
    Private strGiftCargoNo As String                       '赠品商品编号
    Private cGiftQty As Decimal                         '赠品商品数量
    ''' <summary>
    ''' Stored and written as a plain integer; nothing in this class interprets its value.
    ''' </summary>
    Private lValidFlag As Int32                       '是否有效订单
    ''' <summary>
    ''' Set to 1900-01-01 by ClearData. The SQL builders write it to the second, so any fraction of
    ''' a second is dropped.
    ''' </summary>
    Private dtValidToDate As Date                       '有效至日期
    Private strGiftNote As String                       '赠品备注

#End Region

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a connection; otherwise the earlier one stays in
    ''' place and the method returns False.
    ''' </summary>
    Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean              '设置数据库服务的联结
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#Region "==Property Region=="



    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is written directly without ChangeObjStatus, so a caller can force
            ' SaveToDB's choice, for example to SysObjChanged.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' This setter skips ChangeObjStatus, so changing the key does not mark the object changed. It
    ''' only redirects later updates, loads and deletes.
    ''' </summary>
    Public Property ShopItemGiftID() As Int32
        Get
            ShopItemGiftID = lShopItemGiftID
        End Get
        Set(ByVal Value As Int32)
            lShopItemGiftID = Value
        End Set
    End Property


    Public Property ShopItemID() As Int32
        Get
            ShopItemID = lShopItemID
        End Get
        Set(ByVal lNewValue As Int32)
            ' Equal values return early, so reassigning a value leaves a loaded object unchanged
            ' and SaveToDB writes nothing.
            If lShopItemID = lNewValue Then Exit Property
            lShopItemID = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property GiftCargoNo() As String
        Get
            GiftCargoNo = strGiftCargoNo
        End Get
        Set(ByVal strNewValue As String)
            If strGiftCargoNo = strNewValue Then Exit Property
            strGiftCargoNo = strNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property GiftQty() As Decimal
        Get
            GiftQty = CDec(cGiftQty)
        End Get
        Set(ByVal cNewValue As Decimal)
            If cGiftQty = cNewValue Then Exit Property
            cGiftQty = cNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal lNewValue As Int32)
            If lValidFlag = lNewValue Then Exit Property
            lValidFlag = lNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = CDate(dtValidToDate)
        End Get
        Set(ByVal dtNewValue As Date)
            ' The comparison uses the full date and time, so a value that differs only in its time
            ' still marks a loaded object changed.
            If dtValidToDate = dtNewValue Then Exit Property
            dtValidToDate = dtNewValue
            ChangeObjStatus()
        End Set
    End Property

    Public Property GiftNote() As String
        Get
            GiftNote = strGiftNote
        End Get
        Set(ByVal strNewValue As String)
            If strGiftNote = strNewValue Then Exit Property
            strGiftNote = strNewValue
            ChangeObjStatus()
        End Set
    End Property


#End Region


#Region "==类操作方法=="
    ''' <summary>
    ''' A negative lKey reloads the object's own row. If both keys are negative, the method returns
    ''' False without a message. A missing row or lost connection clears all fields through the
    ''' handler.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        'Comments : 载入一个数据节点
        'Parameter: lKey - 查询关键字值
        'Returns  : True - 成功, Flase - 失败
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lShopItemGiftID
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lShopItemGiftID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
        Exit Function
ErrorHandler:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' With row 12 loaded and unchanged, CopyFromDB() only sets the status to SysObjNew and keeps
    ''' the values. CopyFromDB(30) loads row 30, sets the key to -1 and the status to SysObjNew. The
    ''' next SaveToDB then inserts and takes a new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean      '复制数据对象
        'Comments : Create Date - 2009-05-07
        '增对同一个数据对象进行修改的情况, 避免连续更改两次以上的时候每次需要关闭以前的RecordSet
        'Parameter: lKey - 查询关键字值
        'Returns  : True - 成功, Flase - 失败

        Dim bRtn As Boolean

        '先如果是复制自己, 则将自己清除, 然后继续新增
        bRtn = (lKey < 0)
        If bRtn Then lKey = lShopItemGiftID

        bRtn = (lKey < 0)
        If bRtn Then
            Return False
        End If

        ' A changed object with its own key does not take this shortcut. It is reloaded, so its
        ' unsaved edits are replaced before copying.
        bRtn = (lKey = lShopItemGiftID And lObjStatus = SysObjStatusConstants.SysObjLoadFromDb)
        If bRtn Then
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        End If

        bRtn = Me.LoadFromDB(lKey)
        If bRtn Then
            lShopItemGiftID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Insert, update or no write depends on the status, and any other status is an error. The
    ''' insert succeeds only when DB_GetInsertID returns a key above 0. On failure the status is
    ''' left unchanged and the function returns False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        'Comments : 向数据库中存入数据
        'Parameter: None
        'Returns  : True - 成功, Flase - 失败
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjNew
                    strSQL = GetInsertSQL() '生成Insert语句SQL
                    lShopItemGiftID = G_objService.DB_GetInsertID(strSQL, False)
                    If lShopItemGiftID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysObjStatusConstants.SysObjChanged
                    strSQL = GetUpdateSQL()      '生成Update语句SQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjLoadFromDb
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjLoadFromDb        '未改变的对象
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select


        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function
ErrorHandler:   '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function


    ''' <summary>
    ''' On success ClearData runs even when lKey names another row. An object holding row 5 that
    ''' calls Delete(9) removes row 9 and also loses its own values.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        'Comments : 从数据库中删除一个节点的数据        20031030
        'Parameter: lKey - 需要删除的节点的关键字值
        'Returns  : True - 成功, Flase - 失败
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lShopItemGiftID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From B2CShopItemGift Where ShopItemGiftID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '删除节点数据
                lObjStatus = SysObjStatusConstants.SysObjNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ClearData()
        Exit Function

ErrorHandler:   '错误处理
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' ValidToDate is read through DB_MyDate and the other columns through SB_MyVal or SB_MyTrim.
    ''' The key and status are left for LoadFromDB to set after a True result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean   '从数据库中提取数据
        'Comments : 把数据表中的数据缓冲到节点的变量中
        'Parameter: lKey - 查询关键字
        'Returns  : True - 成功
        Dim ADOR As ADODB.Recordset
        On Error GoTo ErrorHandler

        ADOR = G_objService.DB_ExecSelectSQL("Select * From B2CShopItemGift Where ShopItemGiftID = " & CStr(lKey), False)
        If ADOR.EOF Then          '根据关键字没有对象存在, 属于逻辑错误
            ADOR.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        lShopItemID = G_objService.SB_MyVal(ADOR.Fields("ShopItemID").Value)
        strGiftCargoNo = G_objService.SB_MyTrim(ADOR.Fields("GiftCargoNo").Value)   '赠品商品编号
        cGiftQty = G_objService.SB_MyVal(ADOR.Fields("GiftQty").Value)
        lValidFlag = G_objService.SB_MyVal(ADOR.Fields("ValidFlag").Value)
        dtValidToDate = G_objService.DB_MyDate(ADOR.Fields("ValidToDate").Value)
        strGiftNote = G_objService.SB_MyTrim(ADOR.Fields("GiftNote").Value)
        ADOR.Close()
        Exit Function

ErrorHandler:   '错误处理
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Rewrites all six data columns for the current key. The date goes in as quoted text: the
    ''' value set by ClearData is written as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        'Comments : 生成更新数据表的语句SQL
        'Parameter: 无
        'Returns  : String 返回SQL语句

        Dim strSQL As String
        strSQL = "Update B2CShopItemGift Set "

        strSQL = strSQL & "ShopItemID=" & CStr(lShopItemID) & ","
        strSQL = strSQL & "GiftCargoNo='" & G_objService.SB_FormatSQLString(strGiftCargoNo) & "',"
        strSQL = strSQL & "GiftQty=" & CStr(cGiftQty) & ","
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GiftNote='" & G_objService.SB_FormatSQLString(strGiftNote) & "'"
        strSQL = strSQL & " Where ShopItemGiftID=" & CStr(lShopItemGiftID)


        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' ShopItemGiftID is not listed; SaveToDB gets it from DB_GetInsertID. The value list must keep
    ''' the column list's order.
    ''' </summary>
    Private Function GetInsertSQL() As String
        'Comments : 生成新增数据的语句SQL
        'Parameter: 无
        'Returns  : String 返回SQL语句

        Dim strSQL As String
        strSQL = "Insert Into B2CShopItemGift ("

        strSQL = strSQL & "ShopItemID,"
        strSQL = strSQL & "GiftCargoNo,"
        strSQL = strSQL & "GiftQty,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "GiftNote"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lShopItemID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGiftCargoNo) & "',"
        strSQL = strSQL & CStr(cGiftQty) & ","
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGiftNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets the status to SysObjNew and the key to -1, so the next SaveToDB inserts. ErrorMessage
    ''' is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        'Purpose  : 清除BO中的所有字段数据
        'Inputs   : None
        'Outputs  : None
        lObjStatus = SysObjStatusConstants.SysObjNew

        lShopItemGiftID = -1
        lShopItemID = -1 '定单商品明细表ID
        strGiftCargoNo = ""
        cGiftQty = 0
        lValidFlag = 0
        ' With Option Strict Off, this string is converted to a Date at run time. It is the date a
        ' new gift carries into an INSERT unless ValidToDate is set.
        dtValidToDate = "1900-01-01"
        strGiftNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()  '设置一个新节点
    End Sub

    ''' <summary>
    ''' Only a loaded object becomes SysObjChanged. New objects stay new so they are inserted, and
    ''' SysObjinvalid stays, so SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew
            Case SysObjStatusConstants.SysObjChanged
            Case SysObjStatusConstants.SysObjLoadFromDb
                lObjStatus = SysObjStatusConstants.SysObjChanged
            Case SysObjStatusConstants.SysObjinvalid
        End Select
    End Sub


#End Region


End Class
