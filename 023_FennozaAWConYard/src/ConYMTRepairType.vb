' Holds one row of the ConYMTRepairType table in private fields and moves it to and from the
' database through the service object G_objService, which SetService must store before any
' database call. LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB. The property
' setters mark a read row as modified through ChangeObjStatus. SaveToDB chooses an INSERT or an
' UPDATE from the status field lObjStatus: New inserts, Modified updates and Read writes nothing.
' Delete removes a row by key, and error text collects in strErrorMsg, which callers read through
' ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Runtime.InteropServices
Public Class ConYMTRepairType
    Inherits CalvoBex.SysBaseCargo

    '---------------------------------------------------------
    '对象的内部数据部分
    '---------------------------------------------------------
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '对象的状态
    ''' <summary>
    ''' The error paths of LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this field
    ''' rather than replace it, so earlier text stays until one of the direct assignments overwrites
    ''' it.
    ''' </summary>
    Private strErrorMsg As String '错误消息内容

    '---------------------------------------------------------
    '对象包含的数据
    '---------------------------------------------------------
    Private strRepairTypeNo As String            '维修类型编码
    Private strRepairTypeNameC As String        '中文名称
    Private strRepairTypeNameE As String        '英文名称
    Private strRemberCode As String        '助记码
    ''' <summary>
    ''' ClearData sets this to 1 and DeleteFlag to 0, and both are written to the table as bare
    ''' numbers, not quoted text.
    ''' </summary>
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    Private strNote As String
    '节点层号
    Private lSubLevel As Integer
    '变更父节点编号
    Private strFatherNo As String
    '标准编号
    Private strStandarCode As String
    '部门编号
    Private strSectionNo As String
    Private strDepartmentNo As String

    ''' <summary>
    ''' ClearData resets this to 1900-01-01, and the MakingDate setter refuses years before 1900, so
    ''' the reset value falls inside the range the setter accepts.
    ''' </summary>
    Private dtMakingDate As Date                 '创建日期
    Private strMakingPersonNo As String
    ''' <summary>
    ''' When this is empty, SaveToDB fills it from service parameter 106 just before an insert,
    ''' while an update writes whatever it holds.
    ''' </summary>
    Private strClassNo As String

    '===========================================================================
    '构造函数
    '为内部的对象变量附缺省值,进行初始化。
    '===========================================================================
    Public Sub New()
        MyBase.New()
        ' ClearData leaves a new object in the New state with default values, so a SaveToDB call
        ' after filling in the properties inserts a row.
        Call SetDefaultNew()
    End Sub

    '===========================================================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '描述:Object应用系统中最基本的一个函数，必须由所有的功能模块调用才能使本功能模块发挥作用。
        '     这个函数完成以下几个重要任务:建立本地数据库联接、中间层联接、Socket联接，并且将这些
        '     联接的连接指针在系统内部存放，供Object服务系统的内部或外部从功能模块需要与数据库服务
        '     、中间层服务或是Socket网络通讯使进行数据通讯的时候使用。
        '输入:
        '     objSvc 服务管理类实例
        '---------------------------------------------------------------------------
        If objSvc.DB_IsConnect Then
            ' Every database method here reads the connection from G_objService, so this must
            ' succeed before LoadFromDB, CopyFromDB, SaveToDB or Delete is used; a service without
            ' a connection is not stored, and whatever was stored before stays.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '===========================================================================
    '对象状态设置\获取函数
    '---------------------------------------------------------------------------
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '描述: 设置\获取对象状态。
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            '如果原来的状态相同，则不做变更，免得影响变更标志。
            If Not (lObjStatus = Value) Then lObjStatus = Value
        End Set
    End Property

    '===========================================================================
    '错误消息只读函数
    '---------------------------------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '===========================================================================
    Public Property RepairTypeNo() As String
        '内容: 设置\获取编号
        Get
            RepairTypeNo = strRepairTypeNo
        End Get
        Set(ByVal Value As String)
            ' Unlike the other setters this one does not call ChangeObjStatus, so changing only
            ' the key of a Read object leaves it in Read and SaveToDB writes nothing. On a
            ' Modified object the new key becomes the WHERE target of the UPDATE instead of the
            ' key it was loaded with.
            strRepairTypeNo = Value
        End Set
    End Property

    '===========================================================================

    Public Property RepairTypeNameC() As String
        '内容: 设置\获取名称
        Get
            RepairTypeNameC = strRepairTypeNameC
        End Get
        Set(ByVal Value As String)
            ' Assigning the value already held is ignored, so it neither writes nor moves a Read
            ' object to Modified; the other setters follow the same pattern.
            If Not (strRepairTypeNameC = Value) Then
                strRepairTypeNameC = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================

    Public Property RepairTypeNameE() As String
        '内容: 设置\获取名称
        Get
            RepairTypeNameE = strRepairTypeNameE
        End Get
        Set(ByVal Value As String)
            If Not (strRepairTypeNameE = Value) Then
                strRepairTypeNameE = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================

    Public Property RemberCode() As String
        '内容: 设置\获取助记码
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If Not (strRemberCode = Value) Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取激活标志
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Not (lValidFlag = Value) Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取是否允许删除
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If Not (lDeleteFlag = Value) Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取备注
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If Not (strNote = Value) Then
                strNote = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取节点层号
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If Not (lSubLevel = Value) Then
                lSubLevel = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取变更父节点编号
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If Not (strFatherNo = Value) Then
                strFatherNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取标准编号
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If Not (strStandarCode = Value) Then
                strStandarCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingDate() As Date
        '内容:设置\获取建立日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' A date with a year before 1900 is dropped without notice, so the field keeps its
                ' old value and the status does not change.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    Call ChangeObjStatus()
                End If
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取部门编号
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If Not (strDepartmentNo = Value) Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '内容: 设置\获取班组编号
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If Not (strSectionNo = Value) Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingPersonNo() As String
        '内容:设置\获取建立人员编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Not (strMakingPersonNo = Value) Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If Not (strClassNo = Value) Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    '===========================================================================
    '从数据库中读取数据。strKey是要取的记录的主键值，如果没有指定主键值，
    '则默认采用对象中已有的主键值。
    '如果从数据库中读取数据失败，返回False，并且不填充数据缓冲区; 否则返回
    'True，并将数据填充入对象的数据缓冲区。strKey可缺省，缺省值为"", 最长
    '可接收50个字节的输入。
    '===========================================================================
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        ' With no key given, the held RepairTypeNo is used; if that is empty too, the function
        ' returns its default False without touching the buffer, the status or strErrorMsg.
        If strKey = "" Then strKey = strRepairTypeNo
        If strKey = "" Then Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' A missing row or a read error jumps to L1, which calls ClearData, so a failed load
            ' leaves an empty New object rather than the earlier data.
            If Not LoadDataFromDB(strKey) Then GoTo L1
            strRepairTypeNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load reaches this line, so later setter calls can turn the object into
        ' Modified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
        Exit Function
L1:
        Call ClearData()
        ' ErrorToString with no argument gives the text of the current Err, which is appended
        ' after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '===========================================================================
    '从数据库中读取数据。strKey是要取的记录的主键值，如果没有指定主键值，
    '则默认采用对象中已有的主键值。
    '如果从数据库中读取数据失败，返回False，并且不填充数据缓冲区; 否则返回
    'True，并将数据填充入对象的数据缓冲区。strKey可缺省，缺省值为"", 最长
    '可接收50个字节的输入。
    '与LoadFromDB的区别是，最后对象的状态不是Read，而是save状态。
    '===========================================================================
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean

        If strKey = "" Then strKey = strRepairTypeNo
        If strKey = "" Then
            CopyFromDB = False
            Exit Function
        End If
        ' When the requested key is the one already loaded, no query runs, and flipping the status
        ' alone makes the next SaveToDB insert the held values. SaveToDB checks the key first, so
        ' the caller must set a different RepairTypeNo before saving, or the insert is refused as
        ' a duplicate.
        If strKey = strRepairTypeNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            ' Otherwise the row is loaded again; if that fails, LoadFromDB has already cleared the
            ' buffer and this returns False.
            If LoadFromDB(strKey) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    '===========================================================================
    '将缓冲区中的数据存入数据库 ，并且将对象的状态属性改为读取状态。数据存入
    '数据库后，如果对象的主键值与原来不一致(主要是状态==新建状态的情况下)，
    '应该修改主键值。如果对象的状态已经是读取，则无须作存盘动作，直接返回
    '真; 否则返回真或假，根据数据存盘成功与否。
    '===========================================================================
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' For example, after ClearData and setting RepairTypeNo and the names, the status is
            ' still New and the insert branch runs; after LoadFromDB and a Note change the status
            ' is Modified and the update branch runs.
            Select Case lObjStatus
                ' CheckKeyExist has no error handler of its own, so a query error inside it lands
                ' in L2 here.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    '新建状态 (需要保存至数据库)
                    If CheckKeyExist(strRepairTypeNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    If strClassNo.Length = 0 Then
                        ' An empty ClassNo is filled before the INSERT is built, so the buffer and
                        ' the stored row get the same value.
                        strClassNo = G_objService.LG_GetParaStr(106)    'LG_NodeFactory 
                    End If
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' After a successful write the status becomes Read, so calling SaveToDB
                        ' again with no changes returns True without running SQL.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
                    '变更状态 (需要保存至数据库)
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing has changed since the last load or save, so success is reported with no
                ' database work.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                    SaveToDB = True
                ' This branch is reached for NoInit or any other value set through the ObjStatus
                ' property.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        ' On failure the status is left as it was, so a retry takes the same branch again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '===========================================================================
    '删除数据库中的记录，成功时返回True, 失败时返回False, 成功时清空
    '缓冲区中的数据。strKey是要删除的记录的主键值，如果没有指定主键值，则默
    '认采用对象中已有的主键值。可缺省，缺省值为"", 最长可接收50个字节的输
    '入。
    '===========================================================================
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean

        Dim strSQL As String
        On Error GoTo L1
        strSQL = ""      '初始化strSQL
        ' Len treats Nothing as zero, so both a missing key and an empty key fall back to the held
        ' key.
        If Len(strKey) = 0 Then strKey = strRepairTypeNo
        If Len(strKey) = 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key passes through SB_FormatSQLString before it is placed inside the quotes, as
            ' in every statement this class builds.
            strSQL = strSQL & "Delete from ConYMTRepairType Where RepairTypeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status is NoInit only until ClearData below, which sets it to New. After a
                ' successful delete of its own record the object is an empty new record.
                If strKey = strRepairTypeNo Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNoInit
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
        ' The buffer is cleared only when strKey named the record this object holds.
        If strKey = strRepairTypeNo Then Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '===========================================================================
    '从数据库中读取数据。如果从数据库中读取数据失败，返回False, 并且不填充数
    '据缓冲区; 否则返回True，并将数据填充入对象的数据缓冲区。
    '===========================================================================
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0
        Dim objRec As ADODB.Recordset
        objRec = G_objService.DB_ExecSelectSQL("Select * From ConYMTRepairType Where RepairTypeNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' When no row matches, the recordset is closed and False is returned without touching any
        ' field, and LoadFromDB then decides to clear the buffer.
        If objRec.EOF Then objRec.Close() : LoadDataFromDB = False : Exit Function
        LoadDataFromDB = True
        ' Fields are overwritten one at a time: text columns through SB_MyTrim, numeric ones
        ' through SB_MyVal and the date through DB_MyDate. If a read fails partway through, L0
        ' returns False with some fields already replaced, and LoadFromDB then wipes them through
        ' ClearData.
        strRepairTypeNo = strKey
        strRepairTypeNameC = G_objService.SB_MyTrim(objRec.Fields("RepairTypeNameC").Value)
        strRepairTypeNameE = G_objService.SB_MyTrim(objRec.Fields("RepairTypeNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(objRec.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRec.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(objRec.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(objRec.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(objRec.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(objRec.Fields("StandarCode").Value)
        strSectionNo = G_objService.SB_MyTrim(objRec.Fields("SectionNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)

        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRec.Fields("ClassNo").Value)
        objRec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was assigned and is still open, because the error may
        ' occur before the query returns a recordset.
        If Not objRec Is Nothing AndAlso (objRec.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then objRec.Close()
        LoadDataFromDB = False
    End Function

    '===========================================================================
    '生成Update SQL语句
    '===========================================================================
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every column except RepairTypeNo is written, so an update never changes the key column,
        ' and the WHERE clause uses the key held at this moment.
        strSQL = "Update ConYMTRepairType Set "
        strSQL = strSQL & "RepairTypeNameC='" & G_objService.SB_FormatSQLString(strRepairTypeNameC) & "',"
        strSQL = strSQL & "RepairTypeNameE='" & G_objService.SB_FormatSQLString(strRepairTypeNameE) & "',"
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        ' Integer fields are joined unquoted; with ValidFlag 1, DeleteFlag 0 and SubLevel 2 the
        ' text gets ValidFlag=1, DeleteFlag=0 and SubLevel=2.
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"

        ' The date is written as a quoted text literal, so the ClearData default becomes
        ' '1900-01-01 00:00:00'. This is the last SET item, so it has no trailing comma.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'"   '建立日期

        strSQL = strSQL & " Where RepairTypeNo='" & G_objService.SB_FormatSQLString(strRepairTypeNo) & "'"
        GetUpdateSQL = strSQL
    End Function

    '===========================================================================
    '生成Insert SQL语句
    '===========================================================================
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list must stay in the same order; here MakingDate comes
        ' before ClassNo and MakingPersonNo in both lists, which differs from the order in
        ' GetUpdateSQL.
        strSQL = "Insert Into ConYMTRepairType ("
        strSQL = strSQL & "RepairTypeNo,"
        strSQL = strSQL & "RepairTypeNameC,"
        strSQL = strSQL & "RepairTypeNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingDate,"         '建立日期
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "MakingPersonNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairTypeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairTypeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairTypeNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        ' This uses the same format as GetUpdateSQL, so an object that never had a date set is
        ' stored with '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"      '建立人员

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '===========================================================================
    '将缓冲区中的数据清空
    '===========================================================================
    Public Sub ClearData()
        ' The status goes back to New, so the next SaveToDB inserts a cleared object rather than
        ' updating the row it held before.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        strRepairTypeNo = ""
        strRepairTypeNameC = ""
        strRepairTypeNameE = ""
        strRemberCode = ""
        ' New objects start with ValidFlag 1 and DeleteFlag 0, and these values are inserted as
        ' they stand unless a setter changes them.
        lValidFlag = 1
        lDeleteFlag = 0
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strSectionNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strClassNo = ""
    End Sub

    '===========================================================================
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    '===========================================================================
    '根据在激活变更时对象所处的状态，进行状态的转换。
    Private Sub ChangeObjStatus()
        ' Only Read changes here. A New object stays New so it is still inserted, a Modified one
        ' already has its change pending, and NoInit is left for SaveToDB to reject.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusRead
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNoInit
        End Select
    End Sub

    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objRec As ADODB.Recordset
        ' Only the key column is selected because only existence is tested, and any matching row
        ' makes the result True.
        objRec = G_objService.DB_ExecSelectSQL("Select RepairTypeNo From ConYMTRepairType Where RepairTypeNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If objRec.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        objRec.Close()
    End Function

End Class
