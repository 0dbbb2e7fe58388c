' Wraps one row of the MTUserGroup table: LoadFromDB fills the private fields from the database,
' the property setters edit them, and SaveToDB writes them back. The object's status decides
' whether SaveToDB inserts, updates or does nothing: ClearData and CopyFromDB set Created, loads
' and successful saves set DBSaved, and setters move DBSaved to Changed. SetService must be given
' a connected service before any database call, because every query goes through G_objService. The
' class also links employees to the group and copies or resets privilege records through
' SysSetUserGroup, MTEmployee and SysPrevilige. Failures come back as False, with text appended to
' ErrorMessage.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Runtime.InteropServices.Marshal
Public Class MTUserGroup
    Inherits CalvoBex.SysBaseCargo

    '------------------------------------------
    '描述:本模块封装了对'用户组主表'-(MTUserGroup)相关的操作
    '
    '数据库表结构
    'Create Table "Informix"."MTUserGroup"
    '    (
    '    "UserGroupNo"           nchar(10) Not Null  Primary Key,
    '    "RemberCode"            nchar(20)   Not Null,
    '    "UserGroupNameC"        nchar(40)   Not Null,
    '    "UserGroupNameE"        nchar(40)   Not Null,
    '    "ValidFlag"             integer     Not Null,
    '    "DeleteFlag"            integer     Not Null,
    '    "PreviligeID"           integer         Null,
    '    "Note"                  nchar(80)       Null,
    '    "SubLevel"              integer     not null,
    '    "FatherNo"              nchar(12)   not null,
    '    "StandarCode"           nchar(4)    Not Null,
    '    "DepartmentNo"          nchar(2)    Not Null,
    '    "SectionNo"             nchar(2)   Not Null,
    '    "MakingDate"            datetime year to fraction(5)    Not Null,
    '    "MakingPersonNo"        nchar(8)    Not Null,
    '    "ClassNo"               nchar(2)    not null,
    '    "PrvLevel"              integer   Not Null
    '    )
    '
    '------------------------------------------

    '------------------------------------------
    '内部保存用户组信息的变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Messages are appended here and never reset, so ErrorMessage can hold text from earlier
    ''' failed calls followed by the runtime error description.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. Its setter does not change the object status, so renaming a Created
    ''' copy still inserts, and renaming a DBSaved record does not cause an update.
    ''' </summary>
    Private strUserGroupNo As String 'UserGroupNo
    Private strRemberCode As String 'RemberCode
    Private strUserGroupNameC As String 'UserGroupNameC
    Private strUserGroupNameE As String 'UserGroupNameE
    Private lValidFlag As Int32 'ValidFlag
    Private lDeleteFlag As Int32 'DeleteFlag
    ''' <summary>
    ''' Stays -1 after ClearData until PreInsertAttach stores the ID of the privilege record it
    ''' creates for a new group.
    ''' </summary>
    Private lPreviligeID As Int32 'PreviligeID
    Private strNote As String 'Note
    Private lSubLevel As Int32 'SubLevel
    Private strFatherNo As String 'FatherNo
    Private strStandarCode As String 'StandarCode
    Private strDepartmentNo As String 'DepartmentNo
    Private lPrvLevel As Int32 'PrvLevel
    Private strSectionNo As String 'SectionNo
    ''' <summary>
    ''' Holds the year-1900 default from ClearData until a load or the setter replaces it.
    ''' </summary>
    Private dtMakingDate As Date 'MakingDate
    Private strMakingPersonNo As String 'MakingPersonNo
    Private strClassNo As String 'ClassNo
    '------------------------------------------

    Sub New()
        ' Starts every new object in the Created state with default field values, so a first
        ' SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '设置数据库服务类
    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a live connection. Otherwise G_objService
        ' keeps whatever it held before and False is returned.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '-------------------------------------------------
    ' 对象属性设置 
    '-------------------------------------------------
    '---获取错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '对象状态属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the state directly and skips ChangeObjStatus, so a caller can force any
            ' state, including ones SaveToDB rejects with the state error.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '---UserGroupNo
    Public Property UserGroupNo() As String
        Get
            UserGroupNo = strUserGroupNo
        End Get
        Set(Value As String)
            ' Unlike the other setters, this one does not call ChangeObjStatus.
            strUserGroupNo = Value
        End Set
    End Property
    ':RemberCode
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            ' Each setter marks the object changed only when the new value differs. Assigning the
            ' same value leaves a loaded record DBSaved, so SaveToDB sends no update.
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---UserGroupNameC
    Public Property UserGroupNameC() As String
        Get
            UserGroupNameC = strUserGroupNameC
        End Get
        Set(ByVal Value As String)
            If strUserGroupNameC <> Value Then
                strUserGroupNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---UserGroupNameE
    Public Property UserGroupNameE() As String
        Get
            UserGroupNameE = strUserGroupNameE
        End Get
        Set(ByVal Value As String)
            If strUserGroupNameE <> Value Then
                strUserGroupNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---ValidFlag
    Public Property ValidFlag() As Int32
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---DeleteFlag
    Public Property DeleteFlag() As Int32
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Int32)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---PreviligeID
    Public Property PreviligeID() As Int32
        Get
            PreviligeID = lPreviligeID
        End Get
        Set(ByVal Value As Int32)
            If lPreviligeID <> Value Then
                lPreviligeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---Note
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---SubLevel
    Public Property SubLevel() As Int32
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Int32)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---FatherNo
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---StandarCode
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---DepartmentNo
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---PrvLevel
    Public Property PrvLevel() As Int32
        Get
            PrvLevel = lPrvLevel
        End Get
        Set(ByVal Value As Int32)
            If lPrvLevel <> Value Then
                lPrvLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---MakingDate
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Values before year 1900 are dropped silently, so the field and the status both
                ' stay as they were.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property
    '---SectionNo
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---MakingPersonNo
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '---ClassNo
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '-------------------------------------------------
    '描述: 以UserGroupNo为主键加载数据库中保存的一条纪录
    '参数: UserGroupNo
    '返回: 是否成功
    '-------------------------------------------------
    Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim rsTemp As Recordset
        On Error GoTo LoadFromDB_Err

        'Request from current object
        If (strKey = "") Then
            strKey = strUserGroupNo
        End If
        ' With no key given and no current number, the function returns its default False without
        ' setting an error message.
        If (strKey = "") Then
            Exit Function
        End If
        LoadFromDB = False
        ' Uses the stored service, so SetService must have succeeded earlier.
        If (G_objService.DB_IsConnect = True) Then
            If LoadDataFromDB(strKey) = False Then
                GoTo LoadFromDB_Err
            End If
            ' The key becomes the current number only after the row was found.
            strUserGroupNo = strKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Marking the object DBSaved means a later SaveToDB is a no-op until a setter changes a
        ' value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved
        Exit Function

LoadFromDB_Err:
        ' Any failure, including a missing row, wipes the fields and resets the status to Created,
        ' so the object never keeps a half-loaded record.
        ClearData()
        strErrorMsg = strErrorMsg & Err.Description()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Prepares the object as a template for a new group: the stored values are kept but the status
    ''' becomes Created, so the next SaveToDB inserts instead of updating.
    ''' </summary>
    Function CopyFromDB(Optional strKey As String = "") As Boolean
        If strKey = "" Then
            strKey = strUserGroupNo
        End If
        If strKey = "" Then
            CopyFromDB = False
        Else
            ' When the same key is already loaded and unchanged, no database read is needed. Only
            ' the status is flipped.
            If strKey = strUserGroupNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated
                CopyFromDB = True
            ElseIf LoadFromDB(strKey) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    '-------------------------------------------------
    '描述: 将纪录保存到数据库
    '参数: 
    '返回: 是否成功
    '-------------------------------------------------
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim blnRet As Boolean

        ' Runtime errors, including the exception thrown by PreInsertAttach, jump to the handler,
        ' which appends the error description and returns False.
        On Error GoTo SaveToDB_Err
        If (G_objService.DB_IsConnect = True) Then
            ' The status picks the action: Created inserts, Changed updates, DBSaved succeeds
            ' without touching the database, and any other state such as Empty fails.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated ' 新创建
                    ' The existence check runs before the empty-number check. A duplicate number
                    ' is reported as already existing.
                    If CheckKeyExist(strUserGroupNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    Else
                        If strUserGroupNo.Length = 0 Then
                            strErrorMsg = "编号不能为空!!"
                            Return False
                        End If
                        If strClassNo.Length = 0 Then
                            ' An empty class number is filled from service parameter 106 before
                            ' the insert SQL is built.
                            strClassNo = G_objService.LG_GetParaStr(106)
                        End If
                        '建立一级权限代码
                        PreInsertAttach()
                        '执行插入操作
                        strSQL = GetInsertSQL()
                        ' PreInsertAttach has already stored the new privilege ID in lPreviligeID,
                        ' so the insert writes it into the PreviligeID column.
                        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved
                            SaveToDB = True
                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo SaveToDB_Err
                        End If
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged ' 已更改
                    '执行更新
                    strSQL = GetUpdateSQL()
                    ' The update writes every column, not only the edited ones, keyed on the
                    ' current UserGroupNo.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved    ' 已从数据库加载或已保存
                    SaveToDB = True
                    Return True
                Case Else    ' 默认 
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function

SaveToDB_Err:
        strErrorMsg = strErrorMsg & Err.Description()
        SaveToDB = False

    End Function

    '-------------------------------------------------
    '描述: 删除数据库中的一条纪录,如果没有KEY则删除当前的一条纪录
    '参数: 
    '返回: 是否删除成功
    '-------------------------------------------------
    Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String
        On Error GoTo Delete_Err
        ' An empty key means the current group. When both are empty, False is returned with a
        ' prompt message.
        If strKey.Length = 0 Then
            strKey = strUserGroupNo
        End If
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            ' Two statements go in one batch separated by a line break. The privilege row is
            ' deleted first because it is found through a join on the group row, which the second
            ' statement removes.
            strSQL = "Delete SysPrevilige From SysPrevilige,MTUserGroup Where MTUserGroup.PreviligeID=SysPrevilige.PreviligeID And UserGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'" & vbCrLf
            strSQL = strSQL & "Delete MTUserGroup Where UserGroupNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After deleting, the object returns to Created, so saving it again would insert
                ' the same data as a new row.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        ' The current object's fields are cleared after any successful delete, even when strKey
        ' named a different group.
        ClearData()
        Exit Function
Delete_Err:
        strErrorMsg = strErrorMsg & Err.Description()
        Delete = False
    End Function


    '-------------------------------------------------
    '描述: 加载数据
    '参数: strKey 查询关键字
    '返回: 是否成功
    '-------------------------------------------------
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Fills every field from the row but leaves lObjStatus untouched. LoadFromDB sets the
        ' status, while UserAdd only uses the loaded values.
        Dim rsTemp As Recordset

        On Error GoTo Load_DB_Err
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From MTUserGroup Where UserGroupNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' An empty result returns False without adding a message. LoadFromDB then clears the
        ' object.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        strUserGroupNo = strKey
        ' Text columns go through SB_MyTrim and integer columns through SB_MyVal before they are
        ' stored in the typed fields.
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        strUserGroupNameC = G_objService.SB_MyTrim(rsTemp.Fields("UserGroupNameC").Value)
        strUserGroupNameE = G_objService.SB_MyTrim(rsTemp.Fields("UserGroupNameE").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        lPreviligeID = G_objService.SB_MyVal(rsTemp.Fields("PreviligeID").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        lPrvLevel = G_objService.SB_MyVal(rsTemp.Fields("PrvLevel").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        rsTemp.Close()
        Exit Function

Load_DB_Err:
        strErrorMsg = strErrorMsg & Err.Description
        ' The recordset is closed here only if it was opened, because the error can happen before
        ' or after the query returns.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False

    End Function

    '-------------------------------------------------
    '描述: 生成更新记录的SQL语句
    '参数: 
    '返回: 更新记录的SQL语句
    '-------------------------------------------------
    Private Function GetUpdateSQL() As String
        ' Quoted text values go through SB_FormatSQLString, and integers are written unquoted with
        ' CStr. UserGroupNo appears only in the Where clause.
        Dim strSQL As String

        strSQL = "Update MTUserGroup Set "
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "UserGroupNameC='" & G_objService.SB_FormatSQLString(strUserGroupNameC) & "',"
        strSQL = strSQL & "UserGroupNameE='" & G_objService.SB_FormatSQLString(strUserGroupNameE) & "',"
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "DeleteFlag=" & CStr(lDeleteFlag) & ","
        strSQL = strSQL & "PreviligeID=" & CStr(lPreviligeID) & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubLevel=" & CStr(lSubLevel) & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The date is written as text to the second, so any fractional part the column could hold
        ' is not kept.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "PrvLevel=" & CStr(lPrvLevel) & ""
        strSQL = strSQL & " Where UserGroupNo='" & G_objService.SB_FormatSQLString(strUserGroupNo) & "'"
        GetUpdateSQL = strSQL

    End Function

    '-------------------------------------------------
    '描述: 生成插入记录的SQL语句
    '参数: 
    '返回: 插入记录的SQL语句
    '-------------------------------------------------
    Private Function GetInsertSQL() As String
        ' The column list and the value list must stay in the same order. MakingDate comes before
        ' MakingPersonNo in both.
        Dim strSQL As String

        strSQL = "Insert Into MTUserGroup ("
        strSQL = strSQL & "UserGroupNo,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "UserGroupNameC,"
        strSQL = strSQL & "UserGroupNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "PreviligeID,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "PrvLevel"
        strSQL = strSQL & ") Values("
        ' Values are built from the fields exactly as they stand, so PreInsertAttach and the
        ' ClassNo default must already have run, as SaveToDB arranges.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserGroupNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserGroupNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserGroupNameE) & "',"
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & CStr(lDeleteFlag) & ","
        strSQL = strSQL & CStr(lPreviligeID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & CStr(lSubLevel) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & CStr(lPrvLevel) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function
    '-------------------------------------------------
    '描述: 清除对象中的数据数据
    '参数: 
    '返回: 
    '-------------------------------------------------
    Public Sub ClearData()
        ' Resetting to Created means a cleared object is saved by inserting.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated
        strUserGroupNo = ""
        strRemberCode = ""
        strUserGroupNameC = ""
        strUserGroupNameE = ""
        ' Defaults are ValidFlag 1, DeleteFlag 0, and PreviligeID -1, which marks that no
        ' privilege record is linked yet.
        lValidFlag = 1
        lDeleteFlag = 0
        lPreviligeID = -1
        strNote = ""
        lSubLevel = 0
        strFatherNo = ""
        strStandarCode = ""
        strDepartmentNo = ""
        lPrvLevel = 0
        strSectionNo = ""
        strMakingPersonNo = ""
        ' Under Option Strict Off the string literal converts to a Date. It is the lowest year the
        ' MakingDate setter accepts.
        dtMakingDate = "1900-01-01"
        strClassNo = ""
    End Sub

    '设置初始化数据，如果有缺省值，在该程序中设定
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '修改对象状态
    Private Sub ChangeObjStatus()
        ' Only DBSaved moves to Changed. Created stays Created, so edits before the first save
        ' still lead to an insert, and Changed and Empty are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjCreated
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDBSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjEmpty
        End Select
    End Sub

    '检查是否有该编号的纪录存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTemp As Recordset
        ' This function has no error handler, so query errors pass to the caller's On Error
        ' handler in SaveToDB.
        rsTemp = G_objService.DB_ExecSelectSQL("Select UserGroupNo From MTUserGroup Where UserGroupNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsTemp.EOF = True Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rsTemp.Close()
    End Function

    ''' <summary>
    ''' Creates and saves a fresh SysPrevilige record for a new group and stores its ID. On failure
    ''' it throws, which SaveToDB's handler turns into a False result.
    ''' </summary>
    Private Sub PreInsertAttach()
        Dim objPrevilige As New SysPrevilige
        objPrevilige.SetService(G_objService)
        If objPrevilige.SaveToDB() Then
            '有权限更新的过程
            lPreviligeID = objPrevilige.PreviligeID
        Else
            Throw New Exception("建立权限记录错误!")
        End If
    End Sub

    ''' <summary>
    ''' Loads the group, checks that the employee exists, and saves a SysSetUserGroup link. It then
    ''' copies the group's privilege record onto the employee's privilege record.
    ''' </summary>
    Function UserAdd(ByVal strUserGrpNo As String, ByVal strEmployeeNo As String) As Boolean
        Dim objUser As MTEmployee
        Dim objSetUserGroup As SysSetUserGroup
        Dim blnRet As Boolean

        blnRet = False

        ' This overwrites the current object's fields with the requested group but keeps its
        ' status. When the group is not found, False is returned without a message.
        If LoadDataFromDB(strUserGrpNo) Then
            objUser = New MTEmployee
            objUser.SetService(G_objService)
            If objUser.LoadFromDB(strEmployeeNo) Then
                '插入新记录
                objSetUserGroup = New SysSetUserGroup
                objSetUserGroup.SetService(G_objService)
                objSetUserGroup.UserGroupNo = strUserGrpNo
                objSetUserGroup.EmployeeNo = strEmployeeNo

                blnRet = objSetUserGroup.SaveToDB()
                If blnRet Then
                    '建立权限记录号,新建用户则依附权限到用户表，其他不设置
                    Dim objPre As New SysPrevilige
                    objPre.SetService(G_objService)
                    ' The result is that of the privilege copy, from the group's lPreviligeID to
                    ' the employee's PreviligeID, so the link can be saved even when this returns
                    ' False.
                    Return objPre.CopyPrevilige(lPreviligeID, objUser.PreviligeID, True)
                Else
                    Return blnRet
                End If
            Else
                strErrorMsg = "用户编号错误!"
                Return False
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Removes one membership link by its ID. When the employee and the employee's privilege record
    ''' can be loaded, that privilege record is first reset to defaults and saved.
    ''' </summary>
    Function UserRemove(ByVal lSetUserGroupID As Int32) As Boolean
        Dim objSetUserGroup As SysSetUserGroup
        Dim objUser As MTEmployee

        objSetUserGroup = New SysSetUserGroup
        objSetUserGroup.SetService(G_objService)
        If objSetUserGroup.LoadFromDB(lSetUserGroupID) Then

            objUser = New MTEmployee
            objUser.SetService(G_objService)
            ' When the employee or the privilege record cannot be loaded, the reset is skipped but
            ' the link is still deleted below.
            If objUser.LoadFromDB(objSetUserGroup.EmployeeNo) Then
                '获取用户权限
                Dim objPre1 As New SysPrevilige
                objPre1.SetService(G_objService)
                If objPre1.LoadFromDB(objUser.PreviligeID) Then
                    '权限设定为默认值
                    objPre1.MakeDefPrv()
                    If Not objPre1.SaveToDB() Then
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                End If
            End If
            Return objSetUserGroup.Delete(lSetUserGroupID)
        Else
            Return False
        End If
    End Function

    Private Function GetLogString() As String
        Dim strLog As String

        ' Builds one line of text from the number, code, Chinese name, department, valid flag and
        ' level. Trim turns the integers into strings.
        strLog = "(Delete UserGroup) -- GroupNo:" & strUserGroupNo & "," & strRemberCode & "," & strUserGroupNameC & "|"
        strLog = strLog & " Dep=" & strDepartmentNo & "," & Trim(lValidFlag) & "," & Trim(lPrvLevel)

        GetLogString = strLog

    End Function

    '设置组内所有人的权限 2006-4-26
    Public Sub SetPrvToAllUser(ByVal strGroupNo As String)
        Dim rsTemp As Recordset
        Dim strSQL As String
        Dim strPrvSQL As String
        Dim objPrev As SysPrevilige
        Dim lPrvID As Int32

        ' An empty argument means the current group, and then the cached lPreviligeID is used
        ' without a query.
        If strGroupNo = "" Then
            strGroupNo = strUserGroupNo
        End If
        lPrvID = lPreviligeID
        If strGroupNo <> strUserGroupNo Then
            lPrvID = -1
            ' For any other group its PreviligeID is read with a parameterized ADODB command. When
            ' the group is missing, lPrvID stays -1.
            Dim cmdGrp As New ADODB.Command
            cmdGrp.ActiveConnection = G_objService.DBConnection
            cmdGrp.CommandText = "Select PreviligeID From MTUserGroup Where UserGroupNo=?"
            cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@UserGroupNo", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 200, strGroupNo))
            rsTemp = cmdGrp.Execute()
            If Not rsTemp.EOF Then
                lPrvID = G_objService.SB_MyVal(rsTemp.Fields("PreviligeID").Value)
            End If
            rsTemp.Close()
        End If

        ' Only IDs above 1 continue, so -1, 0 and 1 all make the method return without changes.
        If lPrvID > 1 Then
            objPrev = New SysPrevilige
            objPrev.SetService(G_objService)
            ' The SQL from PrvGetAllPrvSQL serves as a template for every member. Each pass of the
            ' loop copies it and puts the member's own PreviligeID in place of the marker text.
            strPrvSQL = objPrev.PrvGetAllPrvSQL(lPrvID, True)
            '取人员列表
            rsTemp = G_objService.DB_ExecSelectSQL("Select MTEmployee.EmployeeNo,MTEmployee.PreviligeID from SysSetUserGroup,MTEmployee Where SysSetUserGroup.EmployeeNo=MTEmployee.EmployeeNo And SysSetUserGroup.UserGroupNo='" & G_objService.SB_FormatSQLString(strGroupNo) & "'", False)
            Do While (Not rsTemp.EOF)
                ' Replace works on a fresh copy each time, so the template keeps its marker for
                ' the next member.
                strSQL = strPrvSQL.Replace("-88888888", G_objService.SB_MyTrim(rsTemp.Fields("PreviligeID").Value))
                ' The update result is not checked, so a failed statement for one member does not
                ' stop the rest. Each statement is also written to the debug log.
                G_objService.DB_ExecUpdateSQL(strSQL, False)
                G_objService.Sys_WriteDebug("PrvSQL", strSQL)
                rsTemp.MoveNext()
            Loop
        End If

    End Sub

    '制作复制权限 
    Function MakeCopPrv(ByVal strFromUserGrpNo As String, ByVal strToUserGrpNo As String) As Boolean
        Dim rsTemp As Recordset
        Dim strSQL As String
        Dim lFromPrvID As Int32
        Dim lToPrvID As Int32
        Dim objPrevilige As SysPrevilige

        ' Both IDs start at -1, so a group that is not found fails the check below.
        lFromPrvID = -1
        lToPrvID = -1
        strSQL = "Select PreviligeID From MTUserGroup Where UserGroupNo ='" & G_objService.SB_FormatSQLString(strFromUserGrpNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTemp.EOF Then
            lFromPrvID = G_objService.SB_MyVal(rsTemp.Fields("PreviligeID").Value)
        End If

        strSQL = "Select PreviligeID From MTUserGroup Where UserGroupNo ='" & G_objService.SB_FormatSQLString(strToUserGrpNo) & "'"
        rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rsTemp.EOF Then
            lToPrvID = G_objService.SB_MyVal(rsTemp.Fields("PreviligeID").Value)
        End If

        ' A missing group or an ID below 1 on either side returns False with the same message,
        ' whichever side is at fault.
        If lFromPrvID < 1 Or lToPrvID < 1 Then
            strErrorMsg = "来源用户组错误!"
            Return False
        Else
            objPrevilige = New SysPrevilige
            objPrevilige.SetService(G_objService)
            ' The copy goes from the source group's privilege record to the target's. The target
            ' group's PreviligeID itself stays unchanged.
            Return objPrevilige.CopyPrevilige(lFromPrvID, lToPrvID, True)
        End If

    End Function
End Class
