Option Explicit On
Imports CalvoBex

''' <summary>
''' Holds one row of the BCMakeRule table in private fields and uses lObjStatus to decide what
''' SaveToDB writes. A new object is New and is inserted. A loaded object is InDB and is left alone
''' until a property setter changes a value, which moves it to Change so that it gets updated. Every
''' database method uses the inherited G_objService, so SetService must succeed before load, save or
''' delete.
''' </summary>
Public Class BCMakeRule
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: New inserts, Change updates, InDB writes nothing, and any other value,
    ''' including SysDataDelete, is treated as an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Failure paths set a fixed text with = and then append ErrorToString() with &amp;=, so one
    ''' message can carry both the fixed text and the runtime error text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The key is -1 when the object has no row, after ClearData or a copy. SaveToDB fills it from
    ''' the ID returned by the insert.
    ''' </summary>
    Private lBCMakeRuleID As Integer
    Private strMakeCargoNo As String
    Private strMakeStyle1 As String
    Private strMakeStyle2 As String
    Private strExampleCode As String
    Private strMakeType1No As String
    Private strMakeType2No As String
    Private strMakeType3No As String
    Private strMakeType4No As String
    Private strMakeType5No As String
    Private strMakeType6No As String
    Private strMakeType7No As String
    Private strMakeType8No As String
    Private strMakeType9No As String
    Private strMakeNote As String
    ''' <summary>
    ''' ClearData resets this to 1900-01-01, so a record saved without a date is stored as
    ''' 1900-01-01 00:00:00.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    Public Sub New()
        ' Runs ClearData through SetDefaultNew, so a fresh object has ID -1, empty strings and
        ' status New.
        SetDefaultNew()
    End Sub

#Region "属性"

    ''' <summary>
    ''' 对象状态
    ''' </summary>
    ''' <returns>状态</returns>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            ' The new status is written directly and ChangeObjStatus is not called. A caller can
            ' set SysDataInDB here, and SaveToDB then returns True without writing anything.
            If Not lObjStatus = value Then
                lObjStatus = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' 返回错误信息
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' 编号
    ''' </summary>
    Public Property BCMakeRuleID() As Integer
        Get
            Return lBCMakeRuleID
        End Get
        Set(ByVal value As Integer)
            ' Setting the key does not call ChangeObjStatus, so the status stays as it was. An
            ' update always targets whatever key is set when SaveToDB runs.
            lBCMakeRuleID = value
        End Set
    End Property

    ''' <summary>
    ''' 源材料代码
    ''' </summary>
    Public Property MakeCargoNo() As String
        Get
            Return strMakeCargoNo
        End Get
        Set(ByVal value As String)
            ' Only a real change calls ChangeObjStatus, so assigning a loaded record its current
            ' value keeps it InDB. In VB a string compare treats Nothing and "" as equal, so
            ' swapping one for the other is not a change.
            If strMakeCargoNo <> value Then
                strMakeCargoNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 样式代码1
    ''' </summary>
    Public Property MakeStyle1() As String
        Get
            Return strMakeStyle1
        End Get
        Set(ByVal value As String)
            If strMakeStyle1 <> value Then
                strMakeStyle1 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 样式代码2
    ''' </summary>
    Public Property MakeStyle2() As String
        Get
            Return strMakeStyle2
        End Get
        Set(ByVal value As String)
            If strMakeStyle2 <> value Then
                strMakeStyle2 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 例样编码
    ''' </summary>
    Public Property ExampleCode() As String
        Get
            Return strExampleCode
        End Get
        Set(ByVal value As String)
            If strExampleCode <> value Then
                strExampleCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码1
    ''' </summary>
    Public Property MakeType1No() As String
        Get
            Return strMakeType1No
        End Get
        Set(ByVal value As String)
            If strMakeType1No <> value Then
                strMakeType1No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码2
    ''' </summary>
    Public Property MakeType2No() As String
        Get
            Return strMakeType2No
        End Get
        Set(ByVal value As String)
            If strMakeType2No <> value Then
                strMakeType2No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码3
    ''' </summary>
    Public Property MakeType3No() As String
        Get
            Return strMakeType3No
        End Get
        Set(ByVal value As String)
            If strMakeType3No <> value Then
                strMakeType3No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码4
    ''' </summary>
    Public Property MakeType4No() As String
        Get
            Return strMakeType4No
        End Get
        Set(ByVal value As String)
            If strMakeType4No <> value Then
                strMakeType4No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码5
    ''' </summary>
    Public Property MakeType5No() As String
        Get
            Return strMakeType5No
        End Get
        Set(ByVal value As String)
            If strMakeType5No <> value Then
                strMakeType5No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码6
    ''' </summary>
    Public Property MakeType6No() As String
        Get
            Return strMakeType6No
        End Get
        Set(ByVal value As String)
            If strMakeType6No <> value Then
                strMakeType6No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 分类编码7
    ''' </summary>
    Public Property MakeType7No() As String
        Get
            Return strMakeType7No
        End Get
        Set(ByVal value As String)
            If strMakeType7No <> value Then
                strMakeType7No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 分类编码8
    ''' </summary>
    Public Property MakeType8No() As String
        Get
            Return strMakeType8No
        End Get
        Set(ByVal value As String)
            If strMakeType8No <> value Then
                strMakeType8No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' 分类编码9
    ''' </summary>
    Public Property MakeType9No() As String
        Get
            Return strMakeType9No
        End Get
        Set(ByVal value As String)
            If strMakeType9No <> value Then
                strMakeType9No = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制造备注
    ''' </summary>
    Public Property MakeNote() As String
        Get
            Return strMakeNote
        End Get
        Set(ByVal value As String)
            If strMakeNote <> value Then
                strMakeNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制造日期
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            ' Dates are compared by value, so writing the same date and time again leaves the
            ' status unchanged.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 制造人员代码
    ''' </summary>
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "公共方法"
    ''' <summary>
    ''' 设置联结
    ''' </summary>
    ''' <param name="objSvc">联结</param>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only while it is connected. On False, the previous G_objService
        ' stays in use.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' 从数据库读数据
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Every failure below jumps to Err3, which also wipes the object's fields.
        On Error GoTo Err3
        ' A key of -1 means "reload the current ID". A new object also has ID -1, so it returns
        ' False here without touching strErrorMsg or the fields.
        If lKey < 0 Then lKey = lBCMakeRuleID
        If lKey < 0 Then Return False
        strErrorMsg = ""
        Dim daData As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields directly. A missing row sends control to Err3, so
            ' loading a key with no row leaves the object cleared, with ID -1 and status New.
            If LoadDataFromDB(lKey) Then
                lBCMakeRuleID = lKey
                daData = True
            Else
                GoTo Err3
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err3
        End If
        ' The status is set only after a successful read, because the direct field writes during
        ' loading bypass ChangeObjStatus.
        lObjStatus = SysConst.SysObjStatusConstants.SysDataInDB
        Return daData
' Reached on any error. ClearData resets status to New, so a failed load never leaves a
' half-filled object marked InDB.
Err3:
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' 复制到当前表
    ''' </summary>
    ''' <param name="lKey">数据库主键</param>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lBCMakeRuleID
        If lKey < 0 Then Return False

        ' Shortcut when the key is the record already loaded and unchanged: the fields are kept
        ' and the status flips to New, so the next SaveToDB inserts a copy. The ID is -1 until
        ' SaveToDB sets it to the new insert ID.
        If lKey = lBCMakeRuleID And lObjStatus = SysConst.SysObjStatusConstants.SysDataInDB Then
            lBCMakeRuleID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysDataNew
            Return True
        End If

        ' Otherwise the row is read, then detached by setting ID -1 and status New, so saving
        ' inserts a new row rather than updating the source.
        If LoadFromDB(lKey) Then
            lBCMakeRuleID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysDataNew
            Return True
        Else
            ' LoadFromDB has already cleared the object on failure, so the old contents are lost
            ' here too.
            Return False
        End If
    End Function

    ''' <summary>
    ''' 保存到数据库中
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo Err1
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysDataNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. Only a value above 0
                    ' counts as success. For example, a return of 0 leaves the ID at 0 and reports
                    ' "新增数据错误!".
                    lBCMakeRuleID = G_objService.DB_GetInsertID(strSQL, False)
                    If lBCMakeRuleID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysDataInDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Err1
                    End If
                ' A changed record is written with an UPDATE keyed on the current lBCMakeRuleID,
                ' then marked InDB again so that a second save is a no-op.
                Case SysConst.SysObjStatusConstants.SysDataChange
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysDataInDB
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Err1
                    End If
                ' The row already matches the object, so this is reported as success with no
                ' database call.
                Case SysConst.SysObjStatusConstants.SysDataInDB
                    SaveToDB = True
                ' Covers SysDataDelete and any other value, so a status set to deleted through
                ' ObjStatus cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Err1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err1
        End If
        ' Keeps the success path from falling into Err1, which would append error text and return
        ' False.
        Exit Function
Err1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库删除数据
    ''' </summary>
    ''' <param name="lKey">主键,如果不注明，就为当前值</param>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo Err1
        ' With no argument the current ID is used. A new object with ID -1 stops with "请输入编号!".
        If lKey < 0 Then lKey = lBCMakeRuleID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim strSQL As String
        Dim daDelete As Boolean = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so it is written as plain digits. It may name a row other
            ' than the loaded one, yet the object is still cleared afterwards.
            strSQL = "Delete From BCMakeRule Where BCMakeRuleID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets New again and resets the ID to -1, so the deleted record
                ' can only be saved back as a new insert.
                lObjStatus = SysConst.SysObjStatusConstants.SysDataNew
                daDelete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Err1
            End If
            daDelete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Err1
        End If
        Call ClearData()
        Return daDelete
' On failure the fields are kept, unlike a failed load, so the caller can retry or inspect them.
Err1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从数据库获取数据
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo Err0
        Dim rsData As ADODB.Recordset = Nothing
        Dim strSQL As String

        Dim daData As Boolean

        ' The integer key is concatenated into the query, so it selects at most the rows with that
        ' exact ID.
        strSQL = "Select * From BCMakeRule Where BCMakeRuleID = " & lKey

        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No row returns False with no error text, so LoadFromDB's message then holds only
        ' whatever ErrorToString() returns.
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If
        daData = True
        ' SB_MyVal, SB_MyTrim and DB_MyDate convert raw field values. Assigning fields directly
        ' rather than through the properties keeps ChangeObjStatus from firing during a load.
        lBCMakeRuleID = CInt(G_objService.SB_MyVal(rsData.Fields("BCMakeRuleID").Value))
        strMakeCargoNo = G_objService.SB_MyTrim(rsData.Fields("MakeCargoNo").Value)
        strMakeStyle1 = G_objService.SB_MyTrim(rsData.Fields("MakeStyle1").Value)
        strMakeStyle2 = G_objService.SB_MyTrim(rsData.Fields("MakeStyle2").Value)
        strExampleCode = G_objService.SB_MyTrim(rsData.Fields("ExampleCode").Value)
        strMakeType1No = G_objService.SB_MyTrim(rsData.Fields("MakeType1No").Value)
        strMakeType2No = G_objService.SB_MyTrim(rsData.Fields("MakeType2No").Value)
        strMakeType3No = G_objService.SB_MyTrim(rsData.Fields("MakeType3No").Value)
        strMakeType4No = G_objService.SB_MyTrim(rsData.Fields("MakeType4No").Value)
        strMakeType5No = G_objService.SB_MyTrim(rsData.Fields("MakeType5No").Value)
        strMakeType6No = G_objService.SB_MyTrim(rsData.Fields("MakeType6No").Value)
        strMakeType7No = G_objService.SB_MyTrim(rsData.Fields("MakeType7No").Value)
        strMakeType8No = G_objService.SB_MyTrim(rsData.Fields("MakeType8No").Value)
        strMakeType9No = G_objService.SB_MyTrim(rsData.Fields("MakeType9No").Value)
        strMakeNote = G_objService.SB_MyTrim(rsData.Fields("MakeNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        rsData.Close()

        Return daData
' A bad or missing column lands here after some fields may already have been overwritten.
' LoadFromDB then clears the whole object.
Err0:
        strErrorMsg &= ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function

    ''' <summary>
    ''' 获取数据更新的SQL语句
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        ' Sets every column except the key. Strings go through SB_FormatSQLString inside single
        ' quotes. For example, ID 7 ends the statement with " Where BCMakeRuleID=7".
        Dim strSQL As String
        strSQL = "Update BCMakeRule Set "
        strSQL = strSQL & "MakeCargoNo='" & G_objService.SB_FormatSQLString(strMakeCargoNo) & "',"
        strSQL = strSQL & "MakeStyle1='" & G_objService.SB_FormatSQLString(strMakeStyle1) & "',"
        strSQL = strSQL & "MakeStyle2='" & G_objService.SB_FormatSQLString(strMakeStyle2) & "',"
        strSQL = strSQL & "ExampleCode='" & G_objService.SB_FormatSQLString(strExampleCode) & "',"
        strSQL = strSQL & "MakeType1No='" & G_objService.SB_FormatSQLString(strMakeType1No) & "',"
        strSQL = strSQL & "MakeType2No='" & G_objService.SB_FormatSQLString(strMakeType2No) & "',"
        strSQL = strSQL & "MakeType3No='" & G_objService.SB_FormatSQLString(strMakeType3No) & "',"
        strSQL = strSQL & "MakeType4No='" & G_objService.SB_FormatSQLString(strMakeType4No) & "',"
        strSQL = strSQL & "MakeType5No='" & G_objService.SB_FormatSQLString(strMakeType5No) & "',"
        strSQL = strSQL & "MakeType6No='" & G_objService.SB_FormatSQLString(strMakeType6No) & "',"
        strSQL = strSQL & "MakeType7No='" & G_objService.SB_FormatSQLString(strMakeType7No) & "',"
        strSQL = strSQL & "MakeType8No='" & G_objService.SB_FormatSQLString(strMakeType8No) & "',"
        strSQL = strSQL & "MakeType9No='" & G_objService.SB_FormatSQLString(strMakeType9No) & "',"
        strSQL = strSQL & "MakeNote='" & G_objService.SB_FormatSQLString(strMakeNote) & "',"
        ' Uses a 24-hour format. For example, 1900-01-01 is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & " Where BCMakeRuleID=" & lBCMakeRuleID
        Return strSQL
    End Function

    ''' <summary>
    ''' 获取插入数据的SQL语句
    ''' </summary>
    Friend Function GetInsertSQL() As String
        ' The column list and the values list must stay in the same order, 16 entries each.
        ' BCMakeRuleID is left out because SaveToDB reads the new key back from DB_GetInsertID.
        Dim strSQL As String

        strSQL = "Insert Into BCMakeRule ("

        strSQL = strSQL & "MakeCargoNo,"
        strSQL = strSQL & "MakeStyle1,"
        strSQL = strSQL & "MakeStyle2,"
        strSQL = strSQL & "ExampleCode,"
        strSQL = strSQL & "MakeType1No,"
        strSQL = strSQL & "MakeType2No,"
        strSQL = strSQL & "MakeType3No,"
        strSQL = strSQL & "MakeType4No,"
        strSQL = strSQL & "MakeType5No,"
        strSQL = strSQL & "MakeType6No,"
        strSQL = strSQL & "MakeType7No,"
        strSQL = strSQL & "MakeType8No,"
        strSQL = strSQL & "MakeType9No,"
        strSQL = strSQL & "MakeNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeStyle1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeStyle2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExampleCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType6No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType7No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType8No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeType9No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' 清除数据
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to the same state as a new object: status New, ID -1, empty strings and the
        ' 1900-01-01 date. Called by the constructor, after a failed load and after a delete.
        lObjStatus = SysConst.SysObjStatusConstants.SysDataNew

        lBCMakeRuleID = -1
        strMakeCargoNo = ""
        strMakeStyle1 = ""
        strMakeStyle2 = ""
        strExampleCode = ""
        strMakeType1No = ""
        strMakeType2No = ""
        strMakeType3No = ""
        strMakeType4No = ""
        strMakeType5No = ""
        strMakeType6No = ""
        strMakeType7No = ""
        strMakeType8No = ""
        strMakeType9No = ""
        strMakeNote = ""
        ' CDate parses this ISO-style literal as 1 January 1900, midnight.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
    End Sub

#End Region

    ''' <summary>
    ''' 置为缺省的新对象的状态
    ''' </summary>
    Private Sub SetDefaultNew()
        ' Gives a new object the same field and status values that ClearData produces.
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only InDB moves, to Change. A New record stays New so it is still inserted, and a Change
    ''' record stays Change.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysDataNew
                ' 如果已经是新对象了。那么就不用改变了。

            Case SysConst.SysObjStatusConstants.SysDataChange
                ' 如果已经是更新状态，那么就不用再保留它的原值

            Case SysConst.SysObjStatusConstants.SysDataInDB
                ' 如果已经是数据库中一条，那么就应该转变为更新状态了。
                lObjStatus = SysConst.SysObjStatusConstants.SysDataChange

            Case SysConst.SysObjStatusConstants.SysDataDelete
                ' 数据被删除。那么不能再更改了。
                ' 如果外面再想改变了，就应该新建一个数据.
        End Select
    End Sub
End Class
