' Keeps one row of the SysFrame table in memory and moves it to and from the database through the
' service given to SetService, which must hold a connected service before any load, save or
' delete. LoadFromDB reads a row by FrameIndex through LoadDataFromDB and marks the object as
' browsing. Each property setter except FrameIndex and ObjStatus calls ChangeObjStatus when its
' value changes, and that turns a browsing object into an edited one. SaveToDB reads that status
' to choose the statement from GetInsertSQL, the one from GetUpdateSQL, or no write at all.
' CopyFromDB and Delete follow the same default-key rule, and ClearData resets every field to the
' new-record defaults. Failed database calls return False and usually add text to the message read
' through ErrorMessage.
Option Explicit On

Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants

''' <summary>
''' 子系统界面模块菜单
''' </summary>
Public Class SysFrame
    Inherits CalvoBex.SysBaseCargo


#Region "Property Object Private Variable"

    ''' <summary>用于描述对象的状态 </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>错误信息</summary>
    Private strErrorMsg As String

    ''' <summary>模块菜单序号</summary>
    Private lFrameIndex As Integer

    ''' <summary>模块主菜单类型 :0-筛选页面,1-列表页面,2-单张表单编辑</summary>
    Private lFrameType As Integer

    ''' <summary>模块名称</summary>
    Private strFrameName As String

    ''' <summary>所属系统大模块序号，必须填写</summary>
    Private lFrameCapIndex As Integer

    ''' <summary>查询条件筛选表单序号</summary>
    Private lFormQryIdx As Integer

    ''' <summary>列表信息表单序号</summary>
    Private lFormListIdx As Integer

    ''' <summary>单张表单记录序号，或者实体对象的表单设计序号</summary>
    Private lFormRecIdx As Integer

    ''' <summary>单张表单设计序号</summary>
    Private lFormPageIndex As Integer

    ''' <summary>界面模块文件名称</summary>
    Private strASPXName As String

    ''' <summary>有效标志</summary>
    Private lValidFlag As Integer

    ''' <summary>模块描述</summary>
    Private strDescription As String

    ''' <summary>该模块的序号，从小到大顺序排列</summary>
    Private lOrderIdx As Integer

    ''' <summary>表单设置的列数</summary>
    Private lTableCol As Integer

    ''' <summary>表单设置的行数</summary>
    Private lTableRow As Integer

    ''' <summary>表单的高度</summary>
    Private lTableHeight As Integer

    ''' <summary>表单设定的宽度</summary>
    Private lTableWidth As Integer

    ''' <summary>对象名称：没有具体的表单信息，用于简单对象生成单张表单</summary>
    Private strObjectName As String

    ''' <summary>从Namespace起的对象完整描述: Namespace.Class </summary>
    Private strObjectClass As String

    ''' <summary>单张表单主键字段名称(单主键字段)</summary>
    Private strObjectKeyField As String

    ''' <summary>菜单提示</summary>
    Private strMenuItemCode As String

#End Region
#Region "Constructor Method"
    ''' <summary>
    ''' Starts every instance through ClearData, so a fresh object is in StatusNew with FrameIndex
    ''' 0, FrameType 1 and ValidFlag 1. SaveToDB will insert it once a service has been set.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
#End Region
#Region "Property Method"

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a connection. On False, the G_objService
    ''' held before is kept, so callers should check the result before using any database method;
    ''' each of those methods also tests the connection again.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>是否有改动过</summary>
    ''' <value>操作标志</value>
    ''' <returns>操作标志</returns>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lNewValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status directly, without ChangeObjStatus, so a caller can force any
            ' state. For example, setting StatusBrowse on an edited object makes SaveToDB return
            ' True without writing anything.
            If lObjStatus <> lNewValue Then lObjStatus = lNewValue
        End Set
    End Property

    ''' <summary>错误信息</summary>
    ''' <returns>错误信息字符串</returns>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the text gathered from failed database calls. Nothing in this class clears
            ' it, not ClearData and not a successful load, so the text grows across failures.
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>模块菜单序号</summary>
    ''' <value>Long 模块菜单序号</value>
    ''' <returns>Long 模块菜单序号</returns>
    Public Property FrameIndex() As Integer
        Get
            Return lFrameIndex
        End Get
        Set(ByVal lNewValue As Integer)
            ' Unlike the other setters, this one leaves the status alone. Yet this value is the
            ' default key for LoadFromDB, CopyFromDB and Delete, and the Where target of
            ' GetUpdateSQL, so changing it on an edited object sends the next update to a
            ' different row.
            lFrameIndex = lNewValue
        End Set
    End Property

    ''' <summary>模块主菜单类型 :0-筛选页面,1-列表页面,2-单张表单编辑</summary>
    ''' <value>Long 模块主菜单类型</value>
    ''' <returns>Long 模块主菜单类型</returns>
    Public Property FrameType() As Integer
        Get
            Return lFrameType
        End Get
        Set(ByVal lNewValue As Integer)
            ' Comparing before assigning keeps a browsing object unchanged when the same value is
            ' written back. A loaded FrameType of 1 set to 1 stays StatusBrowse, while setting it
            ' to 2 moves the object to StatusEdit so that SaveToDB will update it.
            If lFrameType <> lNewValue Then
                lFrameType = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>模块名称</summary>
    ''' <value>String 模块名称</value>
    ''' <returns>String 模块名称</returns>
    Public Property FrameName() As String
        Get
            Return strFrameName
        End Get
        Set(ByVal strNewValue As String)
            ' VB string comparison treats Nothing and an empty string as equal. So assigning
            ' Nothing over an empty name neither stores Nothing nor marks the object edited, and
            ' the same holds for every string setter below.
            If strFrameName <> strNewValue Then
                strFrameName = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>所属系统大模块序号，必须填写</summary>
    ''' <value>Long 所属系统大模块序号，必须填写</value>
    ''' <returns>Long 所属系统大模块序号，必须填写</returns>
    Public Property FrameCapIndex() As Integer
        Get
            Return lFrameCapIndex
        End Get
        Set(ByVal lNewValue As Integer)
            If lFrameCapIndex <> lNewValue Then
                lFrameCapIndex = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>查询条件筛选表单序号</summary>
    ''' <value>Long 查询条件筛选表单序号</value>
    ''' <returns>Long 查询条件筛选表单序号</returns>
    Public Property FormQryIdx() As Integer
        Get
            Return lFormQryIdx
        End Get
        Set(ByVal lNewValue As Integer)
            If lFormQryIdx <> lNewValue Then
                lFormQryIdx = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>列表信息表单序号</summary>
    ''' <value>Long 列表信息表单序号</value>
    ''' <returns>Long 列表信息表单序号</returns>
    Public Property FormListIdx() As Integer
        Get
            Return lFormListIdx
        End Get
        Set(ByVal lNewValue As Integer)
            If lFormListIdx <> lNewValue Then
                lFormListIdx = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>单张表单记录序号，或者实体对象的表单设计序号</summary>
    ''' <value>Long 单张表单记录序号</value>
    ''' <returns>Long 单张表单记录序号</returns>
    Public Property FormRecIdx() As Integer
        Get
            Return lFormRecIdx
        End Get
        Set(ByVal lNewValue As Integer)
            If lFormRecIdx <> lNewValue Then
                lFormRecIdx = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>单张表单设计序号</summary>
    ''' <value>Long 单张表单设计序号</value>
    ''' <returns>Long 单张表单设计序号</returns>
    Public Property FormPageIndex() As Integer
        Get
            Return lFormPageIndex
        End Get
        Set(ByVal lNewValue As Integer)
            If lFormPageIndex <> lNewValue Then
                lFormPageIndex = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>界面模块文件名称</summary>
    ''' <value>String 界面模块文件名称</value>
    ''' <returns>String 界面模块文件名称</returns>
    Public Property ASPXName() As String
        Get
            Return strASPXName
        End Get
        Set(ByVal strNewValue As String)
            If strASPXName <> strNewValue Then
                strASPXName = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>有效标志</summary>
    ''' <value>Long 有效标志</value>
    ''' <returns>Long 有效标志</returns>
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal lNewValue As Integer)
            ' ClearData starts this flag at 1, while a loaded row keeps its stored value; as with
            ' the other setters, a real change makes a browsing object editable.
            If lValidFlag <> lNewValue Then
                lValidFlag = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>模块描述</summary>
    ''' <value>String 模块描述</value>
    ''' <returns>String 模块描述</returns>
    Public Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal strNewValue As String)
            If strDescription <> strNewValue Then
                strDescription = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>该模块的序号，从小到大顺序排列</summary>
    ''' <value>Long 该模块的序号</value>
    ''' <returns>Long 该模块的序号</returns>
    Public Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal lNewValue As Integer)
            If lOrderIdx <> lNewValue Then
                lOrderIdx = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>表单设置的列数</summary>
    ''' <value>Long 表单设置的列数</value>
    ''' <returns>Long 表单设置的列数</returns>
    Public Property TableCol() As Integer
        Get
            Return lTableCol
        End Get
        Set(ByVal lNewValue As Integer)
            If lTableCol <> lNewValue Then
                lTableCol = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>表单设置的行数</summary>
    ''' <value>Long 表单设置的行数</value>
    ''' <returns>Long 表单设置的行数</returns>
    Public Property TableRow() As Integer
        Get
            Return lTableRow
        End Get
        Set(ByVal lNewValue As Integer)
            If lTableRow <> lNewValue Then
                lTableRow = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>表单的高度</summary>
    ''' <value>Long 表单的高度</value>
    ''' <returns>Long 表单的高度</returns>
    Public Property TableHeight() As Integer
        Get
            Return lTableHeight
        End Get
        Set(ByVal lNewValue As Integer)
            If lTableHeight <> lNewValue Then
                lTableHeight = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>表单设定的宽度</summary>
    ''' <value>Long 表单的宽度</value>
    ''' <returns>Long 表单的宽度</returns>
    Public Property TableWidth() As Integer
        Get
            Return lTableWidth
        End Get
        Set(ByVal lNewValue As Integer)
            If lTableWidth <> lNewValue Then
                lTableWidth = lNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>对象名称：没有具体的表单信息，用于简单对象生成单张表单</summary>
    ''' <value>String 对象名称</value>
    ''' <returns>String 对象名称</returns>
    Public Property ObjectName() As String
        Get
            Return strObjectName
        End Get
        Set(ByVal strNewValue As String)
            If strObjectName <> strNewValue Then
                strObjectName = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>从Namespace起的对象完整描述: Namespace.Class </summary>
    ''' <value>String 对象完整描述: Namespace.Class </value>
    ''' <returns>String 对象完整描述: Namespace.Class </returns>
    Public Property ObjectClass() As String
        Get
            Return strObjectClass
        End Get
        Set(ByVal strNewValue As String)
            If strObjectClass <> strNewValue Then
                strObjectClass = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>单张表单主键字段名称(单主键字段)</summary>
    ''' <value>String 单张表单主键字段名称</value>
    ''' <returns>String 单张表单主键字段名称</returns>
    Public Property ObjectKeyField() As String
        Get
            Return strObjectKeyField
        End Get
        Set(ByVal strNewValue As String)
            If strObjectKeyField <> strNewValue Then
                strObjectKeyField = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>菜单提示</summary>
    ''' <value>String 菜单提示</value>
    ''' <returns>String 菜单提示</returns>
    Public Property MenuItemCode() As String
        Get
            Return strMenuItemCode
        End Get
        Set(ByVal strNewValue As String)
            If strMenuItemCode <> strNewValue Then
                strMenuItemCode = strNewValue
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "DataBase Operate Method"
    ''' <summary>
    ''' 从数据库加载数据
    ''' </summary>
    ''' <param name="lKey">关键字,不满足时用当前值</param>
    ''' <returns>数据库操作状态</returns>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Errors raised anywhere below, including one from an unset service object, jump to L1. L1
        ' clears the data and appends the error text.
        On Error GoTo L1
        ' A negative argument means use the current key. After ClearData that key is 0, so a plain
        ' call on a fresh object looks for FrameIndex 0. After CopyFromDB it is -1, and the next
        ' line returns False without touching the data or the message.
        If lKey < 0 Then lKey = lFrameIndex
        If lKey < 0 Then GoTo ExitLine
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False for a missing row without raising an error, so the jump
            ' to L1 clears the object and appends only what ErrorToString reports.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            ' Set only after the row has been read, so a failed load never leaves the requested
            ' key in place; L1 resets the key to 0 instead.
            lFrameIndex = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success. Marking the object StatusBrowse here is what lets later
        ' property changes switch it to StatusEdit.
        lObjStatus = StatusBrowse
        Exit Function
' strErrorMsg is not reset on entry, so repeated failures keep adding to the same message.
L1:         Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
ExitLine:   Return False
    End Function

    ''' <summary>
    ''' 用当前数据库记录复制当前数据,用于新建时的初始数值
    ''' </summary>
    ''' <param name="lKey">关键字,不满足时用当前值</param>
    ''' <returns>数据库操作状态</returns>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Follows the same default-key rule as LoadFromDB. After a previous copy the key is -1, so
        ' calling again with no argument fails on the next test.
        If lKey < 0 Then lKey = lFrameIndex
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lFrameIndex And lObjStatus = StatusBrowse Then
            lFrameIndex = -1
            lObjStatus = StatusNew
            CopyFromDB = True
        Else
            ' Reached when the key differs or the object is not browsing. An object with unsaved
            ' edits to row 7 rereads row 7 here, and those edits are lost before the copy.
            If LoadFromDB(lKey) = True Then
                ' The -1 key makes later default-key calls to LoadFromDB, CopyFromDB and Delete
                ' refuse to run, and StatusNew makes SaveToDB insert rather than update.
                lFrameIndex = -1
                lObjStatus = StatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' 保存当前数值到数据库,如果成功后数据状态返回 StatusBrowse
    ''' </summary>
    ''' <returns>数据库操作状态</returns>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Any raised error, including one from an unset service, goes to ExitLine, which appends
        ' the error text and returns False.
        On Error GoTo ExitLine
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                ' A new object is inserted and takes its key from DB_GetInsertID. Only a positive
                ' key counts as success. On failure, lFrameIndex keeps whatever value came back
                ' and the status stays StatusNew.
                Case StatusNew
                    strSQL = GetInsertSQL()
                    lFrameIndex = G_objService.DB_GetInsertID(strSQL, False)
                    If lFrameIndex > 0 Then
                        lObjStatus = StatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ExitLine
                    End If
                ' An edited object is written back by key through GetUpdateSQL. A failed update
                ' leaves it in StatusEdit, so the save can be tried again.
                Case StatusEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = StatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ExitLine
                    End If
                ' Nothing has changed since the last load or save, so no statement is sent and the
                ' call still succeeds.
                Case StatusBrowse
                    SaveToDB = True
                ' Any other status is refused, including StatusDelete, which ChangeObjStatus never
                ' moves away from.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ExitLine
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ExitLine
        End If
        Exit Function
ExitLine:   strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 删除当前记录
    ''' </summary>
    ''' <param name="lKey">关键字,不满足时用当前值</param>
    ''' <returns>数据库操作状态</returns>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ExitLine
        ' Only a negative key is rejected. A fresh object whose key is 0 still sends a delete for
        ' FrameIndex 0, while after CopyFromDB the key is -1 and the call stops here.
        If lKey < 0 Then lKey = lFrameIndex
        If lKey < 0 Then
            Delete = False
            ' This message replaces any earlier text instead of being appended, and the error
            ' handler does not run on this path.
            strErrorMsg = "请输入编号!"
        Else
            Delete = False
            If G_objService.DB_IsConnect = True Then
                ' The key is an Integer, so the statement text holds only its digits and sign.
                strSQL = "Delete From SysFrame Where FrameIndex= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    lObjStatus = StatusNew
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ExitLine
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ExitLine
            End If
            ' Reached only after a successful delete. Every field is reset and the status returns
            ' to StatusNew, even when an explicit lKey named a row other than the one this object
            ' held.
            Call ClearData(False)
        End If
        Exit Function
ExitLine:   strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 直接从数据库加载数据
    ''' </summary>
    ''' <param name="lKey">关键字</param>
    ''' <returns>数据库操作状态</returns>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Called only by LoadFromDB, which sets the status. This function fills the fields and
        ' leaves lObjStatus untouched.
        On Error GoTo ExitLine
        Dim rsInfo As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From SysFrame " _
        & "Where FrameIndex = " & lKey

        rsInfo = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' An empty result means no row has that key. The fields keep their previous values, and
        ' the caller treats the False as a failure.
        If rsInfo.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        ' Only the first row is read. Numeric columns pass through SB_MyVal and text columns
        ' through SB_MyTrim, and the results go straight into the fields, so no setter marks the
        ' object edited.
        lFrameIndex = G_objService.SB_MyVal(rsInfo.Fields("FrameIndex").Value)
        lFrameType = G_objService.SB_MyVal(rsInfo.Fields("FrameType").Value)
        strFrameName = G_objService.SB_MyTrim(rsInfo.Fields("FrameName").Value)
        lFrameCapIndex = G_objService.SB_MyVal(rsInfo.Fields("FrameCapIndex").Value)
        lFormQryIdx = G_objService.SB_MyVal(rsInfo.Fields("FormQryIdx").Value)
        lFormListIdx = G_objService.SB_MyVal(rsInfo.Fields("FormListIdx").Value)
        lFormRecIdx = G_objService.SB_MyVal(rsInfo.Fields("FormRecIdx").Value)
        lFormPageIndex = G_objService.SB_MyVal(rsInfo.Fields("FormPageIndex").Value)
        strASPXName = G_objService.SB_MyTrim(rsInfo.Fields("ASPXName").Value)
        lValidFlag = G_objService.SB_MyVal(rsInfo.Fields("ValidFlag").Value)
        strDescription = G_objService.SB_MyTrim(rsInfo.Fields("Description").Value)
        lOrderIdx = G_objService.SB_MyVal(rsInfo.Fields("OrderIdx").Value)
        lTableCol = G_objService.SB_MyVal(rsInfo.Fields("TableCol").Value)
        lTableRow = G_objService.SB_MyVal(rsInfo.Fields("TableRow").Value)
        lTableHeight = G_objService.SB_MyVal(rsInfo.Fields("TableHeight").Value)
        lTableWidth = G_objService.SB_MyVal(rsInfo.Fields("TableWidth").Value)
        strObjectName = G_objService.SB_MyTrim(rsInfo.Fields("ObjectName").Value)
        strObjectClass = G_objService.SB_MyTrim(rsInfo.Fields("ObjectClass").Value)
        strObjectKeyField = G_objService.SB_MyTrim(rsInfo.Fields("ObjectKeyField").Value)
        strMenuItemCode = G_objService.SB_MyTrim(rsInfo.Fields("MenuItemCode").Value)
        Exit Function
ExitLine:   strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 构造更新语句(SqlServer)
    ''' </summary>
    ''' <returns>更新语句(SqlServer)</returns>
    Private Function GetUpdateSQL() As String
        Dim strRet As String

        ' Integer fields are joined in as numbers, and text fields go through SB_FormatSQLString
        ' inside single quotes. The key is not in the Set list. The last pair has no trailing
        ' comma, so a column added at the end needs a comma put on the line before it.
        strRet = "Update SysFrame Set "
        strRet = strRet & "FrameType=" & lFrameType & ","
        strRet = strRet & "FrameName='" & G_objService.SB_FormatSQLString(strFrameName) & "',"
        strRet = strRet & "FrameCapIndex=" & lFrameCapIndex & ","
        strRet = strRet & "FormQryIdx=" & lFormQryIdx & ","
        strRet = strRet & "FormListIdx=" & lFormListIdx & ","
        strRet = strRet & "FormRecIdx=" & lFormRecIdx & ","
        strRet = strRet & "FormPageIndex=" & lFormPageIndex & ","
        strRet = strRet & "ASPXName='" & G_objService.SB_FormatSQLString(strASPXName) & "',"
        strRet = strRet & "ValidFlag=" & lValidFlag & ","
        strRet = strRet & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strRet = strRet & "OrderIdx=" & lOrderIdx & ","
        strRet = strRet & "TableCol=" & lTableCol & ","
        strRet = strRet & "TableRow=" & lTableRow & ","
        strRet = strRet & "TableHeight=" & lTableHeight & ","
        strRet = strRet & "TableWidth=" & lTableWidth & ","
        strRet = strRet & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strRet = strRet & "ObjectClass='" & G_objService.SB_FormatSQLString(strObjectClass) & "',"
        strRet = strRet & "ObjectKeyField='" & G_objService.SB_FormatSQLString(strObjectKeyField) & "',"
        strRet = strRet & "MenuItemCode='" & G_objService.SB_FormatSQLString(strMenuItemCode) & "'"
        ' Takes the row from the current lFrameIndex, so the FrameIndex property decides which
        ' record the update changes.
        strRet = strRet & " Where FrameIndex=" & lFrameIndex
        Return strRet

    End Function

    ''' <summary>
    ''' 构造插入记录语句(SqlServer)
    ''' </summary>
    ''' <returns>插入记录语句(SqlServer)</returns>
    Private Function GetInsertSQL() As String
        Dim strRet As String

        ' FrameIndex is left out of both lists, so SaveToDB takes the new key from DB_GetInsertID
        ' rather than from this object.
        strRet = "Insert Into SysFrame ("
        strRet = strRet & "FrameType,"
        strRet = strRet & "FrameName,"
        strRet = strRet & "FrameCapIndex,"
        strRet = strRet & "FormQryIdx,"
        strRet = strRet & "FormListIdx,"
        strRet = strRet & "FormRecIdx,"
        strRet = strRet & "FormPageIndex,"
        strRet = strRet & "ASPXName,"
        strRet = strRet & "ValidFlag,"
        strRet = strRet & "Description,"
        strRet = strRet & "OrderIdx,"
        strRet = strRet & "TableCol,"
        strRet = strRet & "TableRow,"
        strRet = strRet & "TableHeight,"
        strRet = strRet & "TableWidth,"
        strRet = strRet & "ObjectName,"
        strRet = strRet & "ObjectClass,"
        strRet = strRet & "ObjectKeyField,"
        strRet = strRet & "MenuItemCode"
        strRet = strRet & ") Values("

        ' The 19 values must stay in the same order as the 19 columns above. Text values are
        ' quoted and passed through SB_FormatSQLString, as in GetUpdateSQL.
        strRet = strRet & lFrameType & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strFrameName) & "',"
        strRet = strRet & lFrameCapIndex & ","
        strRet = strRet & lFormQryIdx & ","
        strRet = strRet & lFormListIdx & ","
        strRet = strRet & lFormRecIdx & ","
        strRet = strRet & lFormPageIndex & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strASPXName) & "',"
        strRet = strRet & lValidFlag & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strRet = strRet & lOrderIdx & ","
        strRet = strRet & lTableCol & ","
        strRet = strRet & lTableRow & ","
        strRet = strRet & lTableHeight & ","
        strRet = strRet & lTableWidth & ","
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strObjectClass) & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strObjectKeyField) & "',"
        strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMenuItemCode) & "'"
        strRet = strRet & ")"
        Return strRet

    End Function
#End Region

#Region "Other Private Procedure"
    ''' <summary>
    ''' 清除当前所有的数据,用于新建时一些初始数值
    ''' </summary>
    ''' <param name="bCopy">是否按照拷贝时处理(即不清除唯一性要求的属性)</param>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets to the new-record state used by the constructor, by LoadFromDB's failure path and
        ' by Delete. The key becomes 0 rather than -1, and strErrorMsg is left as it was.
        lObjStatus = StatusNew
        lFrameIndex = 0
        lFrameType = 1 '//模块主菜单类型: 1=列表页面, 2=单张表单编辑, 0=筛选页面
        strFrameName = ""
        lFrameCapIndex = 0
        lFormQryIdx = 0
        lFormListIdx = 0
        lFormRecIdx = 0
        lFormPageIndex = 0
        strASPXName = ""
        ' New records start with the valid flag set to 1, and the constructor relies on this for
        ' its defaults.
        lValidFlag = 1
        strDescription = ""
        lOrderIdx = 0
        lTableCol = 0
        lTableRow = 0
        lTableHeight = 0
        lTableWidth = 0
        strObjectName = ""
        strObjectClass = ""
        strObjectKeyField = ""
        strMenuItemCode = ""
    End Sub

    ''' <summary>
    ''' 设置当前对象状态(新建时)
    ''' </summary>
    Private Sub SetDefaultNew()
        ' The constructor's only initialisation step, so any change to the ClearData defaults also
        ' changes what a new instance holds.
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' 因更新原因造成当前对象被从BROWSE状态变为EDIT
    ''' </summary>
    Private Sub ChangeObjStatus()

        ' Only StatusBrowse changes, becoming StatusEdit so that SaveToDB will update. A new
        ' object stays StatusNew so it is still inserted, an edited one stays StatusEdit, and
        ' StatusDelete is left as it is, which SaveToDB then rejects.
        Select Case lObjStatus
            Case StatusNew
            Case StatusEdit
            Case StatusBrowse
                lObjStatus = StatusEdit
            Case StatusDelete
        End Select
    End Sub
#End Region

End Class
