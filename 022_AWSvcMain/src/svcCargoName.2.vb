' Holds one TsCargoName row, keyed by CargoNameID and made up only of text columns, in the fields
' of a SysBaseCargo-derived object, and saves it through the inherited G_objService. Setters
' record edits by moving the status from Value to ValueChange. SaveToDB reads that status to
' choose between an insert that returns the new key, an update, or no work. LoadFromDB, CopyFromDB
' and Delete take an optional key that defaults to the current one, and failed loads reset the
' object through ClearData. A connected service must be bound before any of them run.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports CalvoBex
Imports AWSysPrevlige

Public Class SvcCargoName
    Inherits SysBaseCargo

#Region "内部变量定义"

    ''' <summary>
    ''' SaveToDB switches on this value. It is NewDefault after construction, ClearData or a
    ''' successful Delete, Value after a load or save, and ValueChange after an edit.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' This text is appended to on failures and never reset by this class, so it can contain
    ''' messages from several earlier calls.
    ''' </summary>
    Dim strErrorMsg As String


    ''' <summary>
    ''' A value of -1 means the object has no row. Methods called without a key use this value.
    ''' </summary>
    Dim lCargoNameID As Integer '配置ID，主键
    ''' <summary>
    ''' The seven text fields all reset to "" in ClearData, are trimmed through SB_MyTrim on load,
    ''' and are quoted after SB_FormatSQLString on save.
    ''' </summary>
    Dim strRemberCode As String
    Dim strCargoNameNo As String
    Dim strCargoNameC As String
    Dim strCargoName As String
    Dim strMark As String
    Dim strCustomerNo As String
    Dim strConsigneeNo As String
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
        ' A new instance starts with key -1 and status NewDefault, so the first SaveToDB inserts.
        Call Me.SetDefaultNew()
    End Sub

    '===========================================================================
    '函 数 名： SetService
    '功能描述：绑定基础需要的服务
    '返 回 值：True -- 成功；False -- 没有数据库连接
    '参数清单：objSvc -- 数据库服务，具有连接状态IsConnect;
    '其他说明：N/A
    '===========================================================================
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' objSvc is declared ByRef but is only read. A disconnected service returns False and
        ' keeps whatever G_objService was already bound.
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
            ' A direct assignment skips ChangeObjStatus. For example, setting ValueChange on an
            ' unedited object makes the next SaveToDB run an update anyway.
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

    Public Property CargoNameID() As Integer
        Get
            Return Me.lCargoNameID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object as edited. While the status is
            ' ValueChange, it moves the target of the next update to the new key.
            Me.lCargoNameID = Value
        End Set
    End Property


    Public Property RemberCode() As String
        Get
            Return Me.strRemberCode
        End Get
        Set(ByVal Value As String)
            ' An unchanged value returns here, so assigning the same text again does not turn
            ' Value into ValueChange.
            If Me.strRemberCode = Value Then Exit Property
            Me.strRemberCode = Value
            ' This is the only path by which ordinary edits make SaveToDB choose an update.
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property CargoNameNo() As String
        Get
            Return Me.strCargoNameNo
        End Get
        Set(ByVal Value As String)
            If Me.strCargoNameNo = Value Then Exit Property
            Me.strCargoNameNo = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            Return Me.strCargoNameC
        End Get
        Set(ByVal Value As String)
            If Me.strCargoNameC = Value Then Exit Property
            Me.strCargoNameC = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property CargoName() As String
        Get
            Return Me.strCargoName
        End Get
        Set(ByVal Value As String)
            If Me.strCargoName = Value Then Exit Property
            Me.strCargoName = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return Me.strMark
        End Get
        Set(ByVal Value As String)
            If Me.strMark = Value Then Exit Property
            Me.strMark = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return Me.strCustomerNo
        End Get
        Set(ByVal Value As String)
            If Me.strCustomerNo = Value Then Exit Property
            Me.strCustomerNo = Value
            Call Me.ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            Return Me.strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If Me.strConsigneeNo = Value Then Exit Property
            Me.strConsigneeNo = Value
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
        ' Any runtime error in this method or in the service calls lands at L1.
        On Error GoTo L1
        ' The default argument -1 reloads the current key. If that key is negative too, the method
        ' returns False without clearing the fields or changing the message.
        If lKey < 0 Then
            lKey = Me.lCargoNameID
        End If

        If lKey < 0 Then Return False

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect = True Then
            ' The field assignments in LoadDataFromDB do not alter the status, so it is set to
            ' Value below only after the read succeeds.
            If Me.LoadDataFromDB(lKey) = True Then
                Me.lCargoNameID = lKey
                bResult = True
            Else
                ' A missing row is handled like an error: all fields are cleared and the key
                ' becomes -1.
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
        Return bResult

L1:
        ' Clearing happens on every failure, so the previous contents are lost even when only the
        ' row lookup failed.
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
        ' This method relies on the error handling inside LoadFromDB and has none of its own.
        If lKey < 0 Then lKey = Me.lCargoNameID
        '
        If lKey < 0 Then
            Return False
        ElseIf lKey = Me.lCargoNameID And Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value Then
            Me.lCargoNameID = -1
            Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault
            Return True
        Else
            ' Otherwise the row is fetched again, dropping any pending edits. A failed fetch
            ' leaves the object cleared.
            If Me.LoadFromDB(lKey) = True Then
                Me.lCargoNameID = -1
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
        ' Errors from the service calls jump to L1, and the method then reports False with the
        ' message appended.
        On Error GoTo L1
        If G_objService.DB_IsConnect = True Then
            Dim strSql As String
            Select Case Me.lObjStatus
                Case SysConst.SysObjStatusConstants.SysObj_NewDefault
                    strSql = Me.GetInsertSQL()
                    ' The return value of DB_GetInsertID is stored as the key before it is
                    ' checked. A value of 0 or less is treated as failure, leaving the status at
                    ' NewDefault so a later save inserts again.
                    Me.lCargoNameID = G_objService.DB_GetInsertID(strSql, False)
                    If Me.lCargoNameID > 0 Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
                        Return True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SysObj_ValueChange
                    strSql = Me.GetUpdateSQL()
                    ' The update is matched on the current CargoNameID, so a key changed through
                    ' the CargoNameID property retargets it.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_Value
                        Return True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unedited object needs no SQL, so success is returned without using the
                ' connection.
                Case SysConst.SysObjStatusConstants.SysObj_Value
                    Return True

                ' This branch is reached by statuses that ChangeObjStatus and ClearData never set
                ' themselves, such as a value assigned through ObjStatus.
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
        ' A missing or negative key replaces the message with a prompt and returns False, without
        ' appending ErrorToString().
        If lKey < 0 Then lKey = Me.lCargoNameID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bResult As Boolean
        Dim strSql As String

        bResult = False
        If G_objService.DB_IsConnect = True Then
            ' This removes the row with the given key, which may differ from the row loaded into
            ' this object.
            strSql = "Delete TsCargoName Where CargoNameID= " & lKey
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

        ' After a successful delete the fields are cleared in every case, even if lKey named
        ' another row.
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
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        ' lKey is ByRef but only read, so the caller's key is never changed here.
        On Error GoTo L0
        Dim bResult As Boolean
        Dim rs As ADODB.Recordset
        Dim strSql As String

        '        配置ID:lCargoNameID
        '        备注代号:strRemberCode
        '        货物代号:strCargoNameNo
        '        中文名称:strCargoNameC
        '        英文名称:strCargoName
        '        备注:strMark
        '        客户代号:strCustomerNo
        '        收货人代号:strConsigneeNo


        strSql = "Select * From TsCargoName Where CargoNameID = " & lKey
        ' lKey is an Integer, so the WHERE clause contains only its digits.
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' With no matching row the recordset is closed and the function returns its default of
        ' False, leaving the fields unchanged.
        If rs.EOF = True Then
            bResult = False
            rs.Close()
            Exit Function
        Else
            bResult = True
        End If
        '
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        ' These reads, starting with RemberCode above, assign the fields directly and skip the
        ' setters, so the status is untouched. CargoNameID is not read from the row; LoadFromDB
        ' assigns it after this returns True.
        strCargoNameNo = G_objService.SB_MyTrim(rs.Fields("CargoNameNo").Value)
        strCargoNameC = G_objService.SB_MyTrim(rs.Fields("CargoNameC").Value)
        strCargoName = G_objService.SB_MyTrim(rs.Fields("CargoName").Value)
        strMark = G_objService.SB_MyTrim(rs.Fields("Mark").Value)
        strCustomerNo = G_objService.SB_MyTrim(rs.Fields("CustomerNo").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rs.Fields("ConsigneeNo").Value)
        rs.Close()
        Return bResult

L0:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        ' When the select itself raised the error, rs is still Nothing. When the error came after
        ' Close, rs is already closed. Close runs only when neither case holds.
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

        ' This produces a statement such as Update TsCargoName Set
        ' RemberCode='…',CargoNameNo='…',…,ConsigneeNo='…' Where CargoNameID=15. Every column is
        ' text, so each value is wrapped in quotes after SB_FormatSQLString.
        strSql = "Update TsCargoName Set "
        strSql &= "RemberCode='" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        strSql &= "CargoNameNo='" & G_objService.SB_FormatSQLString(Me.strCargoNameNo) & "',"
        strSql &= "CargoNameC='" & G_objService.SB_FormatSQLString(Me.strCargoNameC) & "',"
        strSql &= "CargoName='" & G_objService.SB_FormatSQLString(Me.strCargoName) & "',"
        strSql &= "Mark='" & G_objService.SB_FormatSQLString(Me.strMark) & "',"
        strSql &= "CustomerNo='" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        strSql &= "ConsigneeNo='" & G_objService.SB_FormatSQLString(Me.strConsigneeNo) & "'"
        ' The row is chosen by the current key, which must still match the row that was loaded.
        strSql &= " Where CargoNameID=" & Me.lCargoNameID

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

        ' The key column is not listed, because SaveToDB obtains the new key from DB_GetInsertID.
        ' The columns and the quoted values below must stay in the same order.
        strSql = "Insert Into TsCargoName ("
        strSql &= "RemberCode,"
        strSql &= "CargoNameNo,"
        strSql &= "CargoNameC,"
        strSql &= "CargoName,"
        strSql &= "Mark,"
        strSql &= "CustomerNo,"
        strSql &= "ConsigneeNo"
        strSql &= ") Values("
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strCargoNameNo) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strCargoNameC) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strCargoName) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strMark) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
        strSql &= "'" & G_objService.SB_FormatSQLString(Me.strConsigneeNo) & "'"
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
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' This is also called by LoadFromDB after a failed load and by Delete after a successful
        ' delete. It does not reset strErrorMsg.
        Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_NewDefault

        ' Key -1 is the value that the keyless calls of LoadFromDB, CopyFromDB and Delete reject.
        Me.lCargoNameID = -1
        Me.strRemberCode = ""
        Me.strCargoNameNo = ""
        Me.strCargoNameC = ""
        Me.strCargoName = ""
        Me.strMark = ""
        Me.strCustomerNo = ""
        Me.strConsigneeNo = ""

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
    ''' Only Value turns into ValueChange. New objects remain NewDefault so SaveToDB inserts them,
    ''' and ValueChange stays as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case SysConst.SysObjStatusConstants.SysObj_NewDefault
                ' 不改变状态

            Case SysConst.SysObjStatusConstants.SysObj_ValueChange
                ' 不改变状态

            Case SysConst.SysObjStatusConstants.SysObj_Value
                Me.lObjStatus = SysConst.SysObjStatusConstants.SysObj_ValueChange

            ' Unrecognised statuses are left alone, and SaveToDB later rejects them.
            Case Else
                '错误状态不处理

        End Select
    End Sub
#End Region

End Class
