' Holds one order-quantity row (counts, weights, volume, packaging and cargo details) and moves it
' to and from the SvcOrderQuantity table through the shared G_objService connection. LoadFromDB
' and Delete read the row by key, SaveToDB writes it back, and CopyFromDB detaches a loaded row so
' it can be saved as a new one. The lObjStatus field drives all of this: property setters call
' ChangeObjStatus to move a saved object to edited, and SaveToDB picks insert, update or no action
' from that status. A connection must be attached with SetService before any database method is
' called.
Option Strict On
Option Explicit On

Public Class SvcOrderQuantity
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state: SYS_NEW_UNSAVE means SaveToDB will insert, SYS_IS_EDIT means it will
    ''' update, and SYS_IS_SAVE means the object matches the database row.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Failure paths set this or append the current Err description to it, so the text can build up
    ''' across failed calls until a path assigns it again.
    ''' </summary>
    Private strErrorMsg As String

    Public Sub New()
        ' Starts every instance as an unsaved new object with key -1 and empty fields, which is
        ' the same state that ClearData restores.
        SetDefaultNew()
    End Sub

#Region "共享方法:SetService"
    ' ===============================================
    ' 函数名称:Public Function SetService
    ' 功能说明:设置系统服务实体
    ' ===============================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports an open connection; otherwise the previous
        ' G_objService stays in place and False tells the caller.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    ' ===============================================
    ' 函数名称:ObjStatus
    ' 功能说明:定义实体的状态
    ' ===============================================
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status here skips ChangeObjStatus, so a caller can force a state such
            ' as SYS_NEW_UNSAVE to make the next SaveToDB insert.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' ===============================================
    ' 函数名称:ErrorMessage
    ' 功能说明:错误描述(只读)
    ' ===============================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' ===============================================
    ' 函数名称:OrderQuantityID
    ' 功能说明:编号
    ' ===============================================
    Public Property OrderQuantityID() As Integer
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data properties, changing the key does not mark the object edited, so
            ' SaveToDB will not write a key change by itself.
            lOrderQuantityID = Value
        End Set
    End Property
    Private lOrderQuantityID As Integer

    ' ===============================================
    ' 函数名称:QuantityCount
    ' 功能说明:件数
    ' ===============================================
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: assigning the same value leaves the status
            ' alone, and a real change moves a saved object to SYS_IS_EDIT. For example,
            ' QuantityCount going from 3 to 5 on a loaded object makes the next SaveToDB run an
            ' Update.
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lQuantityCount As Integer

    ' ===============================================
    ' 函数名称:ConQtyCount
    ' 功能说明:箱数
    ' ===============================================
    Public Property ConQtyCount() As Integer
        Get
            Return lConQtyCount
        End Get
        Set(ByVal Value As Integer)
            If lConQtyCount <> Value Then
                lConQtyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lConQtyCount As Integer

    ' ===============================================
    ' 函数名称:WeightCount
    ' 功能说明:重量
    ' ===============================================
    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeightCount <> Value Then
                cWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private cWeightCount As Decimal

    ' ===============================================
    ' 函数名称:VolumnCount
    ' 功能说明:体积
    ' ===============================================
    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private cVolumnCount As Decimal

    ' ===============================================
    ' 函数名称:Package
    ' 功能说明:包装
    ' ===============================================
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strPackage As String

    ' ===============================================
    ' 函数名称:CargoNameC
    ' 功能说明:货物名称
    ' ===============================================
    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCargoNameC As String

    ' ===============================================
    ' 函数名称:CargoNameNo
    ' 功能说明:货物名称编号
    ' ===============================================
    Public Property CargoNameNo() As String
        Get
            Return strCargoNameNo
        End Get
        Set(ByVal Value As String)
            If strCargoNameNo <> Value Then
                strCargoNameNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strCargoNameNo As String

    ' ===============================================
    ' 函数名称:FeeWeightCount
    ' 功能说明:结算重量
    ' ===============================================
    Public Property FeeWeightCount() As Decimal
        Get
            Return cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private cFeeWeightCount As Decimal

    ' ===============================================
    ' 函数名称:PackageNo
    ' 功能说明:包装(编号)
    ' ===============================================
    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private strPackageNo As String

    ' ===============================================
    ' 函数名称:NewWtCount
    ' 功能说明:新增重量
    ' ===============================================
    Public Property NewWtCount() As Decimal
        Get
            Return cNewWtCount
        End Get
        Set(ByVal Value As Decimal)
            If cNewWtCount <> Value Then
                cNewWtCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private cNewWtCount As Decimal

    ' ===============================================
    ' 函数名称:CargoType
    ' 功能说明:货物类型
    ' ===============================================
    Public Property CargoType() As Integer
        Get
            Return lCargoType
        End Get
        Set(ByVal Value As Integer)
            If lCargoType <> Value Then
                lCargoType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Private lCargoType As Integer


#Region "共享方法:LoadFromDB"
    ' ===============================================
    ' 函数名称:LoadFromDB
    ' 功能说明:由数据库中读入数据
    ' 函数说明:1.lKey:编号
    '          2.False:错误,exp:指定编号在数据库中不存在
    ' ===============================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on jumps to L1, which clears the object and returns False.
        On Error GoTo L1
        ' 初始化
        If lKey < 0 Then
            ' A negative or omitted key falls back to the object's own key. For example,
            ' LoadFromDB() on an object whose key is 15 reloads row 15.
            lKey = lOrderQuantityID
        End If
        ' A new object still holds -1, so there is nothing to load; this returns False without
        ' touching the error text or the current data.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        Dim bRet As Boolean = False
        ' 判断数据库联结是否存在
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB fills the fields without going through the setters, so loading does
            ' not change the status; SYS_IS_SAVE is set below once loading succeeds.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            Else
                ' The key is recorded only after the row was found, so a failed load never leaves
                ' the object pointing at a row that is not there.
                lOrderQuantityID = lKey
                bRet = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 数据已调入
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE
        ' 返回成功代码
        LoadFromDB = bRet
        ' Exit before L1 so a successful load does not fall into the cleanup code.
        Exit Function
' The failure path wipes all fields and resets the status to SYS_NEW_UNSAVE, so a failed load
' leaves a blank new object rather than a mix of old and new values.
L1:
        ' 清除数据
        ClearData()
        ' 返回出错
        strErrorMsg &= ErrorToString()
        LoadFromDB = False
    End Function
#End Region

#Region "共享方法:CopyFromDB"
    ' ===============================================
    ' 函数名称:CopyFromDB
    ' 功能说明:建立新的数据库入数据 
    ' 函数说明:1.lKey:编号
    '          2.False:错误,exp:指定编号在数据库中不存在
    ' ===============================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '初始化
        If lKey < 0 Then
            ' The key is resolved the same way as in LoadFromDB: a negative argument means use the
            ' current key.
            lKey = lOrderQuantityID
        End If
        If lKey < 0 Then
            Return False
        End If
        '相同数据,主键置-1并修改状态,返回成功
        If lKey = lOrderQuantityID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE Then
            ' When the object already holds this saved row, no database read is needed: key -1
            ' with SYS_NEW_UNSAVE makes the next SaveToDB insert a copy and get a fresh key.
            lOrderQuantityID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
            Return True
        End If
        ' 调入数据
        If LoadFromDB(lKey) Then
            ' 过度并设置新单号
            lOrderQuantityID = -1
            ' After a fresh load, the same detach step runs. If the load failed, LoadFromDB has
            ' already cleared the object, and False is returned.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "共享方法:SaveToDB"
    ' ===============================================
    ' 函数名称:SaveToDB
    ' 功能说明:保存到数据库
    ' ===============================================
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String
        ' 判断数据库联结是否存在
        If G_objService.DB_IsConnect = True Then
            ' The status selects the action: insert for new objects, update for edited ones,
            ' nothing for saved ones, and an error for any other status such as SYS_NO_DATA.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
                    ' Insert模式
                    strSQL = GetInsertSQL()
                    ' 执行SQL
                    lOrderQuantityID = G_objService.DB_GetInsertID(strSQL, False)
                    ' DB_GetInsertID returns the key the database gave the new row, and only a
                    ' positive value counts as success. The returned value is stored in the key
                    ' even on failure, and the status stays SYS_NEW_UNSAVE, so a retry inserts
                    ' again.
                    If lOrderQuantityID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' Update mode relies on lOrderQuantityID still naming the loaded row, because
                ' GetUpdateSQL uses it in the Where clause.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_EDIT
                    ' Update模式
                    strSQL = GetUpdateSQL()
                    ' 执行SQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged saved object counts as a successful save without touching the
                ' database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE
                    bRet = True
                ' Any other status, including SYS_NO_DATA, fails with a status error.
                Case Else
                    ' 数据状态错误
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 返回
        SaveToDB = bRet
        Exit Function
L1:
        ' 保存错误,返回
        strErrorMsg &= ErrorToString()
        SaveToDB = False
    End Function

#End Region

#Region "共享方法:Delete"
    ' ===============================================
    ' 函数名称:Delete
    ' 功能说明:删除数据库中对应数据
    ' 函数说明:1.lKey:编号
    '          2.False:错误,exp:指定编号在数据库中不存在
    ' ===============================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        ' 初始化
        If lKey < 0 Then
            ' With no argument, the object deletes its own row; a new object with key -1 is
            ' rejected below.
            lKey = lOrderQuantityID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        ' 调入数据
        If LoadDataFromDB(lKey) = False Then
            ' 调入错误
            strErrorMsg = "LoadDataFromDB错误!"
            ' The row must exist before it is deleted. This read also overwrites the data fields
            ' with the stored values, but it leaves the key unchanged.
            Return False
        End If
        ' 判断数据库联结是否存在
        If G_objService.DB_IsConnect = True Then
            ' The key is an Integer turned into text by CStr, so the statement holds only digits
            ' at this spot.
            Dim strSQL As String = "Delete From SvcOrderQuantity Where OrderQuantityID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After the row is gone, ClearData below resets the key to -1 and blanks all
                ' fields, leaving the object ready to be filled and inserted as new.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 清除数据
        ClearData()
        ' 返回执行成功代码
        Delete = bRet
        Exit Function
L1:
        ' 删除错误
        strErrorMsg &= ErrorToString()
        Delete = False
    End Function
#End Region

    ' ===============================================
    '从数据库中读取数据
    ' ===============================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Errors jump to L0, which still closes the recordset. CloseReader accepts Nothing, so a
        ' failure before the recordset exists is handled too.
        On Error GoTo L0
        Dim bRet As Boolean
        Dim rdReader As ADODB.Recordset
        Dim strSQL As String

        ' 数据库查询
        strSQL = "Select * From SvcOrderQuantity Where OrderQuantityID= " & CStr(lKey)
        rdReader = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row: the function name is never assigned on this path, so the Boolean result
        ' defaults to False.
        If rdReader.EOF Then
            bRet = False
            CloseReader(rdReader)
            Exit Function
        End If
        bRet = True
        ' 设置数据
        lQuantityCount = CInt(G_objService.SB_MyVal(rdReader.Fields("QuantityCount").Value))
        lConQtyCount = CInt(G_objService.SB_MyVal(rdReader.Fields("ConQtyCount").Value))
        cWeightCount = CDec(G_objService.SB_MyVal(rdReader.Fields("WeightCount").Value))
        cVolumnCount = CDec(G_objService.SB_MyVal(rdReader.Fields("VolumnCount").Value))
        strPackage = G_objService.SB_MyTrim(rdReader.Fields("Package").Value)
        strCargoNameC = G_objService.SB_MyTrim(rdReader.Fields("CargoNameC").Value)
        strCargoNameNo = G_objService.SB_MyTrim(rdReader.Fields("CargoNameNo").Value)
        cFeeWeightCount = CDec(G_objService.SB_MyVal(rdReader.Fields("FeeWeightCount").Value))
        strPackageNo = G_objService.SB_MyTrim(rdReader.Fields("PackageNo").Value)
        cNewWtCount = CDec(G_objService.SB_MyVal(rdReader.Fields("NewWtCount").Value))
        lCargoType = CInt(G_objService.SB_MyVal(rdReader.Fields("CargoType").Value))
        ' 返回
        CloseReader(rdReader)
        LoadDataFromDB = bRet
        Exit Function
L0:
        strErrorMsg &= ErrorToString()
        CloseReader(rdReader)
        LoadDataFromDB = False
    End Function

    ' ===============================================
    '关闭记录集
    ' ===============================================
    Private Sub CloseReader(ByVal rdReader As ADODB.Recordset)
        ' Closing an ADODB recordset that is already closed raises an error, so both the Nothing
        ' case and the closed case are skipped.
        If rdReader IsNot Nothing AndAlso rdReader.State <> ADODB.ObjectStateEnum.adStateClosed Then
            rdReader.Close()
        End If
    End Sub

#Region "属性:UpdateSQL"
    ' ===============================================
    ' 函数名称:GetUpdateSQL
    ' 功能说明:获得更新数据SQL脚本
    ' ===============================================
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Numeric columns are written as bare CStr values. The string columns are passed through
        ' SB_FormatSQLString and wrapped in single quotes.
        strSQL = "Update SvcOrderQuantity Set "
        strSQL &= "QuantityCount =" & CStr(lQuantityCount) & ","
        strSQL &= "ConQtyCount =" & CStr(lConQtyCount) & ","
        strSQL &= "WeightCount =" & CStr(cWeightCount) & ","
        strSQL &= "VolumnCount =" & CStr(cVolumnCount) & ","
        strSQL &= "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL &= "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL &= "CargoNameNo ='" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL &= "FeeWeightCount =" & CStr(cFeeWeightCount) & ","
        strSQL &= "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL &= "NewWtCount =" & CStr(cNewWtCount) & ","
        strSQL &= "CargoType =" & CStr(lCargoType) & ""
        ' Only the row named by the current key is updated, and the key column itself is never
        ' changed by this statement.
        strSQL &= " Where OrderQuantityID =" & CStr(lOrderQuantityID)
        GetUpdateSQL = strSQL
    End Function
#End Region

#Region "属性:InsertSQL"
    ' ===============================================
    ' 函数名称:GetInsertSQL
    ' 功能说明:获得插入数据SQL脚本
    ' ===============================================
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' OrderQuantityID is left out of the column list because the database assigns it; SaveToDB
        ' reads it back through DB_GetInsertID.
        strSQL = "Insert Into SvcOrderQuantity ("
        strSQL &= "QuantityCount,"
        strSQL &= "ConQtyCount,"
        strSQL &= "WeightCount,"
        strSQL &= "VolumnCount,"
        strSQL &= "Package,"
        strSQL &= "CargoNameC,"
        strSQL &= "CargoNameNo,"
        strSQL &= "FeeWeightCount,"
        strSQL &= "PackageNo,"
        strSQL &= "NewWtCount,"
        strSQL &= "CargoType"
        strSQL &= ") Values("
        ' The values must stay in the same order as the eleven columns listed above, because they
        ' are matched by position.
        strSQL &= CStr(lQuantityCount) & ","
        strSQL &= CStr(lConQtyCount) & ","
        strSQL &= CStr(cWeightCount) & ","
        strSQL &= CStr(cVolumnCount) & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL &= CStr(cFeeWeightCount) & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL &= CStr(cNewWtCount) & ","
        strSQL &= CStr(lCargoType) & ""
        strSQL &= ")"
        GetInsertSQL = strSQL
    End Function
#End Region

    ' ===============================================
    ' 函数名称:ClearData
    ' 功能说明:清除数据
    ' ===============================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
        ' A key of -1 is the "no row" marker that LoadFromDB, CopyFromDB and Delete test for with
        ' lKey < 0.
        lOrderQuantityID = -1
        lQuantityCount = 0
        lConQtyCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        strPackage = ""
        strCargoNameC = ""
        strCargoNameNo = ""
        cFeeWeightCount = 0
        strPackageNo = ""
        cNewWtCount = 0
        lCargoType = 0
    End Sub

#Region "共享方法:SetDefaultNew"
    ' ===============================================
    ' 函数名称:SetDefaultNew
    ' 功能说明:设置成默认值
    ' ===============================================
    Private Sub SetDefaultNew()
        ' Defaults are the same as the cleared state, so a new object and a cleared one cannot
        ' drift apart.
        ClearData()
    End Sub
#End Region


    Private Sub ChangeObjStatus()
        ' Only a saved object changes state. A new object stays SYS_NEW_UNSAVE so SaveToDB still
        ' inserts it, and an edited one is already marked.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_NEW_UNSAVE
                ' 数据未变化
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_EDIT
                ' 无事情发生
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_SAVE
                ' This is the single move from saved to edited that makes SaveToDB choose Update.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_IS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_NO_DATA
                ' 没有数据，不作处理
        End Select
    End Sub
End Class
