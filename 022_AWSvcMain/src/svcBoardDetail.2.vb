' Maps one SvcBoardDetail row, keyed by BoardDetailID, onto the fields of a SysBaseCargo-derived
' object and writes it back through the inherited G_objService database service. Property setters
' mark edits through ChangeObjStatus. SaveToDB then uses lObjStatus to choose: NewDefault runs an
' insert and stores the returned key, ValueChange runs an update, and Value runs nothing.
' LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB, while Delete and ClearData
' return the object to NewDefault with key -1. A connected service must be bound, through
' SetService or the base class, before any database method runs.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports CalvoBex
Imports AWSysPrevlige

Public Class SvcBoardDetail
    Inherits SysBaseCargo

#Region "内部变量定义"

    ''' <summary>
    ''' Drives SaveToDB. NewDefault means the object has no row yet, Value means it matches the row
    ''' last loaded or saved, and ValueChange means a setter has changed it since then.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append ErrorToString() to this text, and only some of them overwrite it first.
    ''' Nothing in this class ever empties it, so messages from earlier calls can pile up.
    ''' </summary>
    Dim strErrorMsg As String


    ''' <summary>
    ''' A value of -1 marks an object with no row. LoadFromDB, CopyFromDB and Delete fall back to
    ''' this value when they are called without a key.
    ''' </summary>
    Dim lBoardDetailID As Integer '配置ID，主键
    ''' <summary>
    ''' ClearData sets this and OrderBillID to -1, and they are written unquoted into the SQL text.
    ''' </summary>
    Dim lBoardID As Integer
    Dim lOrderBillID As Integer
    Dim strMBLCode As String
    Dim strOrderBillCode As String
    Dim lQtyCount As Integer
    ''' <summary>
    ''' These Decimal measures, like QtyCount, reset to 0 and go into the insert and update text as
    ''' plain numbers.
    ''' </summary>
    Dim cWTCount As Decimal
    Dim cVolCount As Decimal
    Dim cFeeWTCount As Decimal
#End Region

#Region "初始化设置"

    '===========================================================================
    '函 数 名： New
    '功能描述：类实例创建时，自动执行的方法
    '返 回 值：N/A
    '参数清单：N/A
    '其他说明：需要绑定数据库服务 SetService() 方法已在基类SysBaseCargo 完成；
    '===========================================================================
    Public Sub New()
        ' Every new instance starts in NewDefault with key -1, so a first SaveToDB performs an
        ' insert.
        Call Me.SetDefaultNew()
    End Sub

    '===========================================================================
    '函 数 名： SetService
    '功能描述：绑定基础需要的服务
    '返 回 值：True -- 成功；False -- 没有数据库连接
    '参数清单：objSvc -- 数据库服务，具有连接状态IsConnect;
    '其他说明：N/A
    '===========================================================================
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A disconnected service is refused and any G_objService bound earlier is kept, so the
        ' object goes on using the previous connection.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

#End Region

#Region "公有属性定义"

    '===========================================================================
    '属性名称：ObjStatus
    '功能描述：当前对象的数据状态
    '获取设置：设置和获取
    '数据类型：SysConst.SysObjStatusConstants
    '读写权限：读写
    '其他说明：当数据当前值改变但没有SaveToDB，状态不会变化
    '===========================================================================
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. Setting ValueChange forces
            ' the next SaveToDB to update, and setting NewDefault forces it to insert.
            If Me.lObjStatus = Value Then Exit Property
            Me.lObjStatus = Value

        End Set
    End Property


    '属性名称：ErrorMessage
    '功能描述：错误信息
    '获取设置：仅获取
    '数据类型：String
    '读写权限：只读
    '===========================================================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    Public Property BoardDetailID() As Integer
        Get
            Return Me.lBoardDetailID
        End Get
        Set(ByVal Value As Integer)
            ' This setter never calls ChangeObjStatus, so changing only the key leaves the status
            ' as it is. With status ValueChange, the next update then targets the new key.
            Me.lBoardDetailID = Value
        End Set
    End Property


    Public Property BoardID() As Integer
        Get
            Return Me.lBoardID
        End Get
        Set(ByVal Value As Integer)
            ' Re-assigning an equal value returns early, so it does not mark a loaded object as
            ' changed.
            If Me.lBoardID = Value Then Exit Property
            Me.lBoardID = Value
            ' If the object was in Value, it moves to ValueChange so that SaveToDB will issue an
            ' update.
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return Me.lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If Me.lOrderBillID = Value Then Exit Property
            Me.lOrderBillID = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            Return Me.strMBLCode
        End Get
        Set(ByVal Value As String)
            If Me.strMBLCode = Value Then Exit Property
            Me.strMBLCode = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property OrderBillCode() As String
        Get
            Return Me.strOrderBillCode
        End Get
        Set(ByVal Value As String)
            If Me.strOrderBillCode = Value Then Exit Property
            Me.strOrderBillCode = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property QtyCount() As Integer
        Get
            Return Me.lQtyCount
        End Get
        Set(ByVal Value As Integer)
            If Me.lQtyCount = Value Then Exit Property
            Me.lQtyCount = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property WTCount() As Decimal
        Get
            Return Me.cWTCount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cWTCount = Value Then Exit Property
            Me.cWTCount = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property VolCount() As Decimal
        Get
            Return Me.cVolCount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cVolCount = Value Then Exit Property
            Me.cVolCount = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property FeeWTCount() As Decimal
        Get
            Return Me.cFeeWTCount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cFeeWTCount = Value Then Exit Property
            Me.cFeeWTCount = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property
#End Region

#Region "公有方法定义"

    '===========================================================================
    '函 数 名： LoadFromDB
    '功能描述：根据提供编号装入数据到当前类
    '返 回 值：True -- 装入成功；False -- 装入失败
    '参数清单：lKey＝-1-- 使用当前主键编号；
    '其他说明：N/A
    '===========================================================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including one raised inside the database service, jumps to L1, which
        ' wipes all fields.
        On Error GoTo L1
        ' The default -1 means "reload the current key". If that key is also negative, as on a
        ' fresh object, the method returns False without touching the fields or the error text.
        If lKey < 0 Then
            lKey = Me.lBoardDetailID
        End If

        If lKey < 0 Then Return False

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB fills the fields without going through the setters. The status is
            ' therefore set to Value only once every field has been read.
            If Me.LoadDataFromDB(lKey) = True Then
                Me.lBoardDetailID = lKey
                bResult = True
            Else
                ' When no row matches, the object is cleared to NewDefault with key -1 rather than
                ' keeping its old values.
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
        Return bResult

L1:
        ' ClearData runs before the message is built, so after any failure the caller holds an
        ' empty NewDefault object.
        Call Me.ClearData()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

    '===========================================================================
    '函 数 名： CopyFromDB
    '功能描述：根据提供编号装入数据到当前类，主键设置为-1(新增对象状态)。
    '返 回 值：True -- 装入成功；False -- 装入失败
    '参数清单：lKey＝-1-- 使用当前主键编号；
    '其他说明：N/A
    '===========================================================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' There is no error handler in this method; database failures are caught inside
        ' LoadFromDB.
        If lKey < 0 Then lKey = Me.lBoardDetailID
        '
        If lKey < 0 Then
            Return False
        ElseIf lKey = Me.lBoardDetailID And Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value Then
            Me.lBoardDetailID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault
            Return True
        Else
            ' Otherwise the row is read again, which discards unsaved edits. A failed read leaves
            ' the object as LoadFromDB cleared it.
            If Me.LoadFromDB(lKey) = True Then
                Me.lBoardDetailID = -1
                Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault
                Return True
            Else
                Return False
            End If
        End If

    End Function

    '===========================================================================
    '函 数 名： SaveToDB
    '功能描述：保存数据到数据库
    '返 回 值：True -- 成功；False -- 失败
    '参数清单：N/A
    '其他说明：N/A
    '===========================================================================
    Public Function SaveToDB() As Boolean
        ' Every failure ends at L1 and returns False. The status changes only after the service
        ' reports success, so a failed save leaves the status ready for another attempt.
        On Error GoTo L1
        If G_objService.DB_IsConnect = True Then
            Dim strSql As String
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.SysObj_NewDefault
                    strSql = Me.GetInsertSQL()
                    ' The key field receives whatever DB_GetInsertID returns, even a failure
                    ' value. A result of 0 or below counts as an insert error, and the status
                    ' stays NewDefault.
                    Me.lBoardDetailID = G_objService.DB_GetInsertID(strSql, False)
                    If Me.lBoardDetailID > 0 Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
                        Return True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SysObj_ValueChange
                    strSql = Me.GetUpdateSQL()
                    ' The update is matched on the current BoardDetailID, so that key must still
                    ' be the row that was loaded.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
                        Return True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' reports success.
                Case SysConst.SysObjStatusConstants.SysObj_Value
                    Return True

                ' Any other status is refused, including a value assigned through ObjStatus that
                ' ChangeObjStatus leaves alone.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function


    '===========================================================================
    '函 数 名： Delete
    '功能描述：在数据库中删除配置ID等于当前主键编号数据
    '返 回 值：True -- 成功；False -- 失败
    '参数清单：lKey=-1 -- 使用当前主键编号
    '其他说明：N/A
    '===========================================================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' The default-key rule is the same as in LoadFromDB. For a negative key, the error text is
        ' replaced and False is returned without ErrorToString().
        If lKey < 0 Then lKey = Me.lBoardDetailID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bResult As Boolean
        Dim strSql As String

        bResult = False
        If G_objService.DB_IsConnect = True Then
            ' The delete is made by the given key, which does not have to be the row this object
            ' currently holds.
            strSql = "Delete From SvcBoardDetail Where BoardDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault
                bResult = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The object is cleared after every successful delete, even when lKey named a different
        ' row than the one held here.
        Call Me.ClearData()
        Return bResult

L1:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

#Region "内部方法定义"

    '===========================================================================
    '函 数 名： LoadDataFromDB
    '功能描述：根据提供编号（lKey）装入数据到当前类
    '返 回 值：True -- 装入成功；False -- 装入失败
    '参数清单：lKey -- 输入编号；
    '其他说明：N/A
    '===========================================================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' The result is False when no row matches, because the early Exit Function leaves the
        ' function value at its default of False.
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rs As ADODB.Recordset
        Dim strSql As String

        strSql = "Select * From SvcBoardDetail Where BoardDetailID = " & lKey
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' An empty result is closed before returning, and the fields keep their previous values.
        If rs.EOF = True Then
            bResult = False
            rs.Close()
            Exit Function
        Else
            bResult = True
        End If
        '
        Me.lBoardID = G_objService.SB_MyVal(rs.Fields("BoardID").Value)
        ' Each column is read by name straight into its field, skipping the setters so the status
        ' is not touched. Under Option Strict Off, the results of SB_MyVal and SB_MyTrim are
        ' converted implicitly to the field types.
        Me.lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        Me.strMBLCode = G_objService.SB_MyTrim(rs.Fields("MBLCode").Value)
        Me.strOrderBillCode = G_objService.SB_MyTrim(rs.Fields("OrderBillCode").Value)
        Me.lQtyCount = G_objService.SB_MyVal(rs.Fields("QtyCount").Value)
        Me.cWTCount = G_objService.SB_MyVal(rs.Fields("WTCount").Value)
        Me.cVolCount = G_objService.SB_MyVal(rs.Fields("VolCount").Value)
        Me.cFeeWTCount = G_objService.SB_MyVal(rs.Fields("FeeWTCount").Value)
        rs.Close()
        Return bResult

L0:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        ' rs is Nothing when the select itself failed, and it may already be closed if the error
        ' came after Close. Both cases are checked before closing.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        Return False
    End Function

    '===========================================================================
    '函 数 名： GetUpdateSQL
    '功能描述：构造更新SQL语句
    '返 回 值：SQL语句
    '参数清单：N/A
    '其他说明：N/A
    '===========================================================================
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        ' The result has the form Update SvcBoardDetail Set
        ' BoardID=5,OrderBillID=7,MBLCode='…',…,QtyCount=3,… Where BoardDetailID=12. Only the two
        ' code strings are quoted, after passing through SB_FormatSQLString.
        strSql = "Update SvcBoardDetail Set "
        strSql &= "BoardID=" & Me.lBoardID & ","
        strSql &= "OrderBillID=" & Me.lOrderBillID & ","
        strSql &= "MBLCode='" & G_objService.SB_FormatSQLString(Me.strMBLCode) & "',"
        strSql &= "OrderBillCode='" & G_objService.SB_FormatSQLString(Me.strOrderBillCode) & "',"
        strSql &= "QtyCount=" & Me.lQtyCount & ","
        strSql &= "WTCount=" & Me.cWTCount & ","
        strSql &= "VolCount=" & Me.cVolCount & ","
        strSql &= "FeeWTCount=" & Me.cFeeWTCount & ""
        ' The current key selects the row, so this statement is valid only while lBoardDetailID
        ' still names the loaded row.
        strSql &= " Where BoardDetailID=" & Me.lBoardDetailID

        Return strSql

    End Function

    '===========================================================================
    '函 数 名： GetInsertSQL
    '功能描述：构建插入SQL语句
    '返 回 值：SQL语句
    '参数清单：N/A
    '其他说明：N/A
    '===========================================================================
    Private Function GetInsertSQL() As String
        Dim strSql As String

        ' The key column is left out, because SaveToDB takes the new key from DB_GetInsertID. The
        ' order of the column list must match the order of the values added below.
        strSql = "Insert Into SvcBoardDetail ("
        strSql &= "BoardID,"
        strSql &= "OrderBillID,"
        strSql &= "MBLCode,"
        strSql &= "OrderBillCode,"
        strSql &= "QtyCount,"
        strSql &= "WTCount,"
        strSql &= "VolCount,"
        strSql &= "FeeWTCount"
        strSql &= ") Values("
        strSql &= "" & Me.lBoardID & ","
        strSql &= "" & Me.lOrderBillID & ","
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strMBLCode) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strOrderBillCode) & "',"
        strSql &= "" & Me.lQtyCount & ","
        strSql &= "" & Me.cWTCount & ","
        strSql &= "" & Me.cVolCount & ","
        strSql &= "" & Me.cFeeWTCount & ""
        strSql &= ")"

        Return strSql

    End Function

    '===========================================================================
    '函 数 名： ClearData
    '功能描述：清除当前数据
    '返 回 值：N/A
    '参数清单：bCopy=False -- 清除后不复制数值；True -- 清除后复制数据；
    '其他说明：N/A
    '===========================================================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' This public reset is also called by LoadFromDB on failure and by Delete on success, and
        ' it leaves strErrorMsg unchanged.
        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault

        Me.lBoardDetailID = -1 '配置ID，主键
        ' IDs reset to -1, while counts and measures reset to 0.
        Me.lBoardID = -1
        Me.lOrderBillID = -1
        Me.strMBLCode = ""
        Me.strOrderBillCode = ""
        Me.lQtyCount = 0
        Me.cWTCount = 0
        Me.cVolCount = 0
        Me.cFeeWTCount = 0

    End Sub

    '===========================================================================
    '函 数 名： SetDefaultNew
    '功能描述：设置类的默认新增状态
    '返 回 值：N/A
    '参数清单：N/A
    '其他说明：N/A
    '===========================================================================
    Private Sub SetDefaultNew()
        Call Me.ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Value moves, to ValueChange. A NewDefault object stays NewDefault so SaveToDB still
    ''' inserts, and an object already changed stays changed.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysConst.SysObjStatusConstants.SysObj_NewDefault
                ' 不改变状态

            Case SysConst.SysObjStatusConstants.SysObj_ValueChange
                ' 不改变状态

            Case SysConst.SysObjStatusConstants.SysObj_Value
                Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_ValueChange

            ' Unknown statuses are left as they are, and SaveToDB will later refuse them.
            Case Else
                '错误状态不处理

        End Select
    End Sub
#End Region

End Class
