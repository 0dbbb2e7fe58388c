' Maps one row of the SysMenuItem table onto an object and loads, inserts, updates, copies and
' deletes it through the database service held in G_objService. SetService stores that service
' only when it reports a connection. Every editable property setter that gets a different value
' calls ChangeObjStatus, which moves a ReadOnly object to Update, and SaveToDB chooses INSERT or
' UPDATE from that status. LoadFromDB fills the fields through LoadDataFromDB and marks the object
' ReadOnly, while CopyFromDB loads a row and then drops its key so the next save creates a new
' row. Most failures return False and append text to ErrorMessage instead of raising.
Imports CalvoBex.SysConst
Imports ADODB

''' <summary>
''' A typical cycle: LoadFromDB(5) leaves the status ReadOnly, setting OrderIndex from 1 to 2 makes
''' it Update, and SaveToDB then runs an UPDATE for MenuItemIdx 5 and sets the status back to
''' ReadOnly.
''' </summary>
Public Class SysMenuItem : Inherits SysBaseCargo

#Region "Property Defination"

    '对象状态定义
    Private lObjStatus As SysObjStatusConstants         '对象状态	

    ''' <summary>
    ''' The load, save and delete paths append to this text and never reset it, and ClearData leaves
    ''' it alone, so it can still hold messages from earlier failures.
    ''' </summary>
    Private strErrorMsg As String                       '记录错误信息

    '变量定义

    Private lMenuItemIdx As Integer                '主索引	
    Private lMenuItemType As Integer                '菜单节点类型	
    Private strDescription As String                '描述	
    Private strAttachSQL As String                  '附加的SQL语句	
    Private lValidFlag As Integer                   '有效标志	
    Private lItemCapIndex As Integer                '节点说明资源索引	
    Private lOrderIndex As Integer                  '优先顺序	
    Private strItemURL As String                    '节点URL	
    Private strItemIMG As String                    '节点图片	
    Private lPvValIndex As Integer                  '权限代码	
    Private lPvBitIndex As Integer                  '权限BIT值	
    Private strItemTarget As String                 '节点打开窗口名	
    Private lFrameIndex As Integer                  '框架页ID	
    Private lMenuTreeType As Integer                '菜单树显示方式	
    Private strExtItemIMG As String                 '扩展节点图片	
    Private lPrvShowFlag As Integer                 '权限是否显示	
    Private lMenuTreeExpand As Integer              '菜单树是否扩展	


#End Region


#Region "Object Operators"

    Public Sub New()
        '初始化对象的缺省值
        MyBase.New()
        ' SetDefaultNew runs ClearData, so a fresh instance starts with status New and index 0,
        ' and its first SaveToDB inserts a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is replaced only when it reports a connection, so on False any service
        ' stored earlier stays in use.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function


#End Region

#Region "Properties Gets"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = Me.lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status here skips ChangeObjStatus, which lets a caller force any
            ' state, including one that SaveToDB rejects.
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = Me.strErrorMsg
        End Get
    End Property

    Public Property MenuItemIdx() As Integer
        Get
            MenuItemIdx = Me.lMenuItemIdx
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so changing the
            ' key of a ReadOnly object keeps it ReadOnly and SaveToDB writes nothing.
            Me.lMenuItemIdx = Value
        End Set
    End Property

    Public Property MenuItemType() As Integer
        Get
            MenuItemType = Me.lMenuItemType
        End Get
        Set(ByVal Value As Integer)
            ' The status changes only when the value really differs, so assigning the value
            ' already held keeps a ReadOnly object ReadOnly. The setters below follow the same
            ' pattern.
            If Me.lMenuItemType <> Value Then
                Me.lMenuItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Description() As String
        Get
            Description = Me.strDescription
        End Get
        Set(ByVal Value As String)
            If Me.strDescription <> Value Then
                Me.strDescription = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AttachSQL() As String
        Get
            AttachSQL = Me.strAttachSQL
        End Get
        Set(ByVal Value As String)
            If Me.strAttachSQL <> Value Then
                Me.strAttachSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag <> Value Then
                Me.lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemCapIndex() As Integer
        Get
            ItemCapIndex = Me.lItemCapIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lItemCapIndex <> Value Then
                Me.lItemCapIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIndex() As Integer
        Get
            OrderIndex = Me.lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lOrderIndex <> Value Then
                Me.lOrderIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemURL() As String
        Get
            ItemURL = Me.strItemURL
        End Get
        Set(ByVal Value As String)
            If Me.strItemURL <> Value Then
                Me.strItemURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemIMG() As String
        Get
            ItemIMG = Me.strItemIMG
        End Get
        Set(ByVal Value As String)
            If Me.strItemIMG <> Value Then
                Me.strItemIMG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvValIndex() As Integer
        Get
            PvValIndex = Me.lPvValIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lPvValIndex <> Value Then
                Me.lPvValIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PvBitIndex() As Integer
        Get
            PvBitIndex = Me.lPvBitIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lPvBitIndex <> Value Then
                Me.lPvBitIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemTarget() As String
        Get
            ItemTarget = Me.strItemTarget
        End Get
        Set(ByVal Value As String)
            If Me.strItemTarget <> Value Then
                Me.strItemTarget = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrameIndex() As Integer
        Get
            FrameIndex = Me.lFrameIndex
        End Get
        Set(ByVal Value As Integer)
            If Me.lFrameIndex <> Value Then
                Me.lFrameIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MenuTreeType() As Integer
        Get
            MenuTreeType = Me.lMenuTreeType
        End Get
        Set(ByVal Value As Integer)
            If Me.lMenuTreeType <> Value Then
                Me.lMenuTreeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExtItemIMG() As String
        Get
            ExtItemIMG = Me.strExtItemIMG
        End Get
        Set(ByVal Value As String)
            If Me.strExtItemIMG <> Value Then
                Me.strExtItemIMG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvShowFlag() As Integer
        Get
            PrvShowFlag = Me.lPrvShowFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lPrvShowFlag <> Value Then
                Me.lPrvShowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MenuTreeExpand() As Integer
        Get
            MenuTreeExpand = Me.lMenuTreeExpand
        End Get
        Set(ByVal Value As Integer)
            If Me.lMenuTreeExpand <> Value Then
                Me.lMenuTreeExpand = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "Load & Save"

    '正常情况下，各个表的键(Key)值应该是作为参数传入函数，
    '如果没有传入该参数，则通过查询属性值找出;
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        ' A negative or omitted key falls back to this instance's own index.
        If lKey < 0 Then
            lKey = Me.lMenuItemIdx
        End If

        ' The index is still negative here, for example -1 after CopyFromDB. The function then
        ' returns its default False with no message and leaves the fields untouched.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        ' The key is read before this point, so a missing key is reported before the connection is
        ' checked.
        If G_objService.DB_IsConnect() = True Then
            '从数据库取一条记录,并装载到当前这一个实例中
            '建议先建一个readonly事务
            '为了加快速度，可以考虑使用一个只读事务
            If LoadDataFromDB(lKey) = False Then
                GoTo ErrorHandler
            End If
            ' The loaded index is set again from the requested key once LoadDataFromDB has
            ' succeeded.
            Me.lMenuItemIdx = lKey
            LoadFromDB = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' The status becomes ReadOnly only on this success path, so the setters can later detect
        ' edits against the loaded values.
        Me.lObjStatus = SysObjStatusConstants.SysObjStatusReadOnly
        Exit Function

ErrorHandler:
        '尽量把数据清空
        ClearData(False)
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '危险的函数
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' There is no error handler here. Database errors are caught inside LoadFromDB, which
        ' returns False.
        If lKey < 0 Then
            lKey = Me.lMenuItemIdx
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' Same key while ReadOnly skips the reload. As on the reload path, MenuItemIdx is
        ' dropped and the status flips to New, so the next SaveToDB inserts a new row.
        If lKey = Me.lMenuItemIdx And Me.lObjStatus = SysObjStatusConstants.SysObjStatusReadOnly Then
            '允许空循环，在某些应用中可以简化程序，如采用了CopyTo属性方式等。
            '比如一个CopyFrom连到点A，另一个CopyFrom指向点A，则第2个CopyTo的连接不需要测试Key是否相等。
            Me.lMenuItemIdx = -1
            Me.lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
            Exit Function
        End If

        '以下要小心，从数据库把一个新的对象写入，如果原有的对象数据未提交，会丢失；
        If Me.LoadFromDB(lKey) = True Then
            ' With index -1, SaveToDB inserts a new row and takes its new key. Until then,
            ' parameterless LoadFromDB, CopyFromDB or Delete calls on this copy find no usable key
            ' and return False.
            Me.lMenuItemIdx = -1        '设置为新实例
            Me.lObjStatus = SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler

        If G_objService.DB_IsConnect() = True Then
            ' The status decides the action: New inserts, Update updates, ReadOnly needs no write,
            ' and anything else, such as Deleted, is an error.
            Select Case Me.lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, and only a positive
                    ' key counts as success. On failure the status stays New, so a later SaveToDB
                    ' tries the insert again.
                    Me.lMenuItemIdx = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lMenuItemIdx > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.SysObjStatusReadOnly
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjStatusUpdate
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets the row whose MenuItemIdx equals the current index, as
                    ' built by GetUpdateSQL.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        Me.lObjStatus = SysObjStatusConstants.SysObjStatusReadOnly
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.SysObjStatusReadOnly
                    ' An unchanged loaded object saves as a success without touching the database.
                    SaveToDB = True
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        Exit Function

ErrorHandler:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandler
        ' The key may name a row other than the one this instance holds. For example, Delete(7) on
        ' an instance loaded from row 3 deletes row 7 and still clears this instance.
        If lKey < 0 Then
            lKey = Me.lMenuItemIdx
        End If

        ' This check comes before the connection test, so a missing key is reported as an input
        ' error.
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then
            strSQL = "Delete From SysMenuItem Where MenuItemIdx= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                Me.lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' After a successful delete the object is reset to status New with index 0, so a later
        ' SaveToDB inserts its cleared values as a new row.
        ClearData(False)
        Exit Function

ErrorHandler:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim RecTmp As Recordset

        On Error GoTo ErrorHandler

        ' The key is an Integer, so it goes into the query text as a bare number.
        RecTmp = G_objService.DB_ExecSelectSQL("Select * From SysMenuItem Where MenuItemIdx = " & lKey, False)

        ' No matching row returns False without setting a message, so LoadFromDB then adds only
        ' the ErrorToString text.
        If RecTmp.EOF = True Then
            LoadDataFromDB = False
            RecTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Each column is read by name and converted through the service helpers, numbers with
        ' SB_MyVal and CInt and text with SB_MyTrim, so the column names must match the table.
        Me.lMenuItemIdx = CInt(G_objService.SB_MyVal(RecTmp.Fields("MenuItemIdx").Value))
        Me.lMenuItemType = CInt(G_objService.SB_MyVal(RecTmp.Fields("MenuItemType").Value))
        Me.strDescription = G_objService.SB_MyTrim(RecTmp.Fields("Description").Value)
        Me.strAttachSQL = G_objService.SB_MyTrim(RecTmp.Fields("AttachSQL").Value)
        Me.lValidFlag = CInt(G_objService.SB_MyVal(RecTmp.Fields("ValidFlag").Value))
        Me.lItemCapIndex = CInt(G_objService.SB_MyVal(RecTmp.Fields("ItemCapIndex").Value))
        Me.lOrderIndex = CInt(G_objService.SB_MyVal(RecTmp.Fields("OrderIndex").Value))
        Me.strItemURL = G_objService.SB_MyTrim(RecTmp.Fields("ItemURL").Value)
        Me.strItemIMG = G_objService.SB_MyTrim(RecTmp.Fields("ItemIMG").Value)
        Me.lPvValIndex = CInt(G_objService.SB_MyVal(RecTmp.Fields("PvValIndex").Value))
        Me.lPvBitIndex = CInt(G_objService.SB_MyVal(RecTmp.Fields("PvBitIndex").Value))
        Me.strItemTarget = G_objService.SB_MyTrim(RecTmp.Fields("ItemTarget").Value)
        Me.lFrameIndex = CInt(G_objService.SB_MyVal(RecTmp.Fields("FrameIndex").Value))
        Me.lMenuTreeType = CInt(G_objService.SB_MyVal(RecTmp.Fields("MenuTreeType").Value))
        Me.strExtItemIMG = G_objService.SB_MyTrim(RecTmp.Fields("ExtItemIMG").Value)
        Me.lPrvShowFlag = CInt(G_objService.SB_MyVal(RecTmp.Fields("PrvShowFlag").Value))
        Me.lMenuTreeExpand = CInt(G_objService.SB_MyVal(RecTmp.Fields("MenuTreeExpand").Value))
        RecTmp.Close()
        Exit Function

ErrorHandler:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it was assigned and is still open, since the error may
        ' have occurred before the select returned or after Close.
        If Not RecTmp Is Nothing AndAlso RecTmp.State = ObjectStateEnum.adStateOpen Then RecTmp.Close()
    End Function

#End Region

#Region "Initializing object's properties"
    '获取更新的SQL
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Each column is written from its field. The last assignment has no trailing comma because
        ' the WHERE clause follows directly.
        strSQL = "Update SysMenuItem Set "
        strSQL = strSQL & "MenuItemType=" & Me.lMenuItemType & ","
        ' Text values are passed through SB_FormatSQLString and wrapped in single quotes, while
        ' integer values are concatenated unquoted.
        strSQL = strSQL & "Description='" & G_objService.SB_FormatSQLString(Me.strDescription) & "',"
        strSQL = strSQL & "AttachSQL='" & G_objService.SB_FormatSQLString(Me.strAttachSQL) & "',"
        strSQL = strSQL & "ValidFlag=" & Me.lValidFlag & ","
        strSQL = strSQL & "ItemCapIndex=" & Me.lItemCapIndex & ","
        strSQL = strSQL & "OrderIndex=" & Me.lOrderIndex & ","
        strSQL = strSQL & "ItemURL='" & G_objService.SB_FormatSQLString(Me.strItemURL) & "',"
        strSQL = strSQL & "ItemIMG='" & G_objService.SB_FormatSQLString(Me.strItemIMG) & "',"
        strSQL = strSQL & "PvValIndex=" & Me.lPvValIndex & ","
        strSQL = strSQL & "PvBitIndex=" & Me.lPvBitIndex & ","
        strSQL = strSQL & "ItemTarget='" & G_objService.SB_FormatSQLString(Me.strItemTarget) & "',"
        strSQL = strSQL & "FrameIndex=" & Me.lFrameIndex & ","
        strSQL = strSQL & "MenuTreeType=" & Me.lMenuTreeType & ","
        strSQL = strSQL & "ExtItemIMG='" & G_objService.SB_FormatSQLString(Me.strExtItemIMG) & "',"
        strSQL = strSQL & "PrvShowFlag=" & Me.lPrvShowFlag & ","
        strSQL = strSQL & "MenuTreeExpand=" & Me.lMenuTreeExpand & ""

        ' The current index chooses the row, so changing MenuItemIdx before saving redirects the
        ' UPDATE to another row.
        strSQL = strSQL & " Where MenuItemIdx=" & Me.lMenuItemIdx

        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        Dim strLeft As String
        Dim strVal As String
        Dim strSQL As String

        ' MenuItemIdx is left out of the column list because the database supplies the key, which
        ' SaveToDB reads back through DB_GetInsertID.
        strSQL = "Insert Into SysMenuItem ("

        ' strLeft and strVal start as Nothing, which the & operator treats as an empty string.
        strLeft = strLeft & "MenuItemType,"
        strLeft = strLeft & "Description,"
        strLeft = strLeft & "AttachSQL,"
        strLeft = strLeft & "ValidFlag,"
        strLeft = strLeft & "ItemCapIndex,"
        strLeft = strLeft & "OrderIndex,"
        strLeft = strLeft & "ItemURL,"
        strLeft = strLeft & "ItemIMG,"
        strLeft = strLeft & "PvValIndex,"
        strLeft = strLeft & "PvBitIndex,"
        strLeft = strLeft & "ItemTarget,"
        strLeft = strLeft & "FrameIndex,"
        strLeft = strLeft & "MenuTreeType,"
        strLeft = strLeft & "ExtItemIMG,"
        strLeft = strLeft & "PrvShowFlag,"
        ' This list of 16 columns must stay in the same order as the 16 values below. With
        ' MenuItemType 2, for example, the values part begins "2,'" followed by the formatted
        ' Description.
        strLeft = strLeft & "MenuTreeExpand"

        strLeft = strLeft & ") Values("

        strVal = strVal & Me.lMenuItemType & ","
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strDescription) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strAttachSQL) & "',"
        strVal = strVal & Me.lValidFlag & ","
        strVal = strVal & Me.lItemCapIndex & ","
        strVal = strVal & Me.lOrderIndex & ","
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strItemURL) & "',"
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strItemIMG) & "',"
        strVal = strVal & Me.lPvValIndex & ","
        strVal = strVal & Me.lPvBitIndex & ","
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strItemTarget) & "',"
        strVal = strVal & Me.lFrameIndex & ","
        strVal = strVal & Me.lMenuTreeType & ","
        strVal = strVal & "'" & G_objService.SB_FormatSQLString(Me.strExtItemIMG) & "',"
        strVal = strVal & Me.lPrvShowFlag & ","
        strVal = strVal & Me.lMenuTreeExpand & ""

        strVal = strVal & ")"

        GetInsertSQL = strSQL & strLeft & strVal
    End Function

    '清除数据对象属性值==尽量把属性值设置为空值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting to New means the next SaveToDB inserts. Index 0 is not negative, so a
        ' parameterless LoadFromDB after a clear looks up key 0.
        Me.lObjStatus = SysObjStatusConstants.SysObjStatusNew

        Me.lMenuItemIdx = 0
        Me.lMenuItemType = 0
        Me.strDescription = ""
        Me.strAttachSQL = ""
        Me.lValidFlag = 0
        Me.lItemCapIndex = 0
        Me.lOrderIndex = 0
        Me.strItemURL = ""
        Me.strItemIMG = ""
        Me.lPvValIndex = 0
        Me.lPvBitIndex = 0
        Me.strItemTarget = ""
        Me.lFrameIndex = 0
        Me.lMenuTreeType = 0
        Me.strExtItemIMG = ""
        Me.lPrvShowFlag = 0
        Me.lMenuTreeExpand = 0
    End Sub

    '设置缺省值,在初始化对象时被调用
    Private Sub SetDefaultNew()
        ' Every field is reset through ClearData, so the object starts in status New with zero and
        ' empty-string values.
        ClearData(False)

    End Sub

    '当改变一个对象的可编辑属性时，自动改变对象的状态
    Private Sub ChangeObjStatus()
        ' Only ReadOnly moves, to Update. A New object stays New so that it is still inserted, and
        ' Update and Deleted stay as they are. For example, after LoadFromDB the first changed
        ' property turns ReadOnly into Update, and later edits keep it Update.
        Select Case Me.lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew              '对象刚刚新增时的状态
            Case SysObjStatusConstants.SysObjStatusUpdate           '对象被编辑处于修改的状态
            Case SysObjStatusConstants.SysObjStatusReadOnly         '从数据库中读出，处于只读状态
                Me.lObjStatus = SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusDeleted          '已经被删除

        End Select
    End Sub

#End Region


End Class
