' Holds one row of the ConYOPMoveLocation table in memory: a source and a destination position,
' each a region string plus floor, column and row numbers, with a warehouse, move and closing
' data, and a move code. The object can load that row, insert or update it, or delete it, all
' through the shared G_objService connection. Its status field decides what SaveToDB does. A new
' or cleared object inserts, an object loaded or saved since its last change does nothing, and an
' object changed through a setter updates its row by MoveLocationID. G_objService must be
' connected, for example through SetService, before any database call.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

Public Class ConYOPMoveLocation
    Inherits SysBaseCargo

#Region "字段声明"

    ''' <summary>
    ''' Drives SaveToDB. Status_New inserts, Status_Modified updates, Status_Exist writes nothing,
    ''' and any other value fails with an error message.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     'Object status.
    ''' <summary>
    ''' The error handlers append to this text rather than replace it, and nothing here resets it,
    ''' so it can hold text from several failures until the caller reads ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String                   'Error message when functions failed.

    ''' <summary>
    ''' Set to -1 by ClearData and CopyFromDB to mean there is no database row. A positive value
    ''' comes from a successful load or from the id returned by an insert.
    ''' </summary>
    Private lMoveLocationID As Integer	'MoveLocationID (Property ID)
    Private lConYInOutID As Integer	'ConYInOutID (Property ID)
    Private strLCFromRegion As String	'源航次计划货位
    Private lLCFromFloor As Integer	'源航次计划货位1
    Private lLCFromCol As Integer	'源航次计划货位2
    Private lLCFromRow As Integer	'源航次计划货位3
    Private strLCToRegion As String	'目的航次计划货位
    Private lLCToFloor As Integer	'目的航次计划货位1
    Private lLCToCol As Integer	'目的航次计划货位2
    Private lLCToRow As Integer	'目的航次计划货位3
    Private dtMoveDate As Date	'移动时间
    Private strMakingPersonNo As String	'操作人员
    Private dtMakingDate As Date	'操作时间
    Private lOverFlag As Integer	'完全标记（0表示还未结）
    Private dtOverDate As Date	'完全日期
    Private strOverPersonNo As String	'完全人员
    Private strMoveCode As String	'货位变更单号
    Private strWareHouseNo As String	'仓库

#End Region

#Region "初始化新实例"
    ''' <summary>
    ''' A fresh object starts with status New, key -1 and every field at its cleared default, so its
    ''' first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
#End Region

#Region "设置服务"
    '设置服务
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is replaced only when it is already connected. On False, the previous
        ' G_objService stays in use.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function
#End Region

#Region "属性设置"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal ObjStatus As SysObjStatusConstants)
            ' This setter writes the status directly, without ChangeObjStatus, so a caller can
            ' force Exist to skip a save or Modified to force an update.
            If lObjStatus <> ObjStatus Then
                lObjStatus = ObjStatus
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property MoveLocationID() As Integer
        Get
            MoveLocationID = lMoveLocationID
        End Get
        Set(ByVal MoveLocationID As Integer)
            ' Unlike the other setters, this one has no equality check and does not call
            ' ChangeObjStatus. Changing the key on an Exist object leaves it Exist, so SaveToDB
            ' writes nothing; on a Modified object the update goes to the row with the new key.
            lMoveLocationID = MoveLocationID
        End Set
    End Property

    Public Property ConYInOutID() As Integer
        Get
            ConYInOutID = lConYInOutID
        End Get
        Set(ByVal ConYInOutID As Integer)
            ' Every data setter follows this pattern. Only a real change calls ChangeObjStatus, so
            ' assigning the same value keeps an Exist object from being rewritten.
            If lConYInOutID <> ConYInOutID Then
                lConYInOutID = ConYInOutID
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCFromRegion() As String
        Get
            LCFromRegion = strLCFromRegion
        End Get
        Set(ByVal LCFromRegion As String)
            If strLCFromRegion <> LCFromRegion Then
                strLCFromRegion = LCFromRegion
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCFromFloor() As Integer
        Get
            LCFromFloor = lLCFromFloor
        End Get
        Set(ByVal LCFromFloor As Integer)
            If lLCFromFloor <> LCFromFloor Then
                lLCFromFloor = LCFromFloor
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCFromCol() As Integer
        Get
            LCFromCol = lLCFromCol
        End Get
        Set(ByVal LCFromCol As Integer)
            If lLCFromCol <> LCFromCol Then
                lLCFromCol = LCFromCol
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCFromRow() As Integer
        Get
            LCFromRow = lLCFromRow
        End Get
        Set(ByVal LCFromRow As Integer)
            If lLCFromRow <> LCFromRow Then
                lLCFromRow = LCFromRow
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCToRegion() As String
        Get
            LCToRegion = strLCToRegion
        End Get
        Set(ByVal LCToRegion As String)
            If strLCToRegion <> LCToRegion Then
                strLCToRegion = LCToRegion
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCToFloor() As Integer
        Get
            LCToFloor = lLCToFloor
        End Get
        Set(ByVal LCToFloor As Integer)
            If lLCToFloor <> LCToFloor Then
                lLCToFloor = LCToFloor
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCToCol() As Integer
        Get
            LCToCol = lLCToCol
        End Get
        Set(ByVal LCToCol As Integer)
            If lLCToCol <> LCToCol Then
                lLCToCol = LCToCol
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LCToRow() As Integer
        Get
            LCToRow = lLCToRow
        End Get
        Set(ByVal LCToRow As Integer)
            If lLCToRow <> LCToRow Then
                lLCToRow = LCToRow
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MoveDate() As Date
        Get
            MoveDate = dtMoveDate
        End Get
        Set(ByVal MoveDate As Date)
            If dtMoveDate <> MoveDate Then
                dtMoveDate = MoveDate
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal MakingPersonNo As String)
            If strMakingPersonNo <> MakingPersonNo Then
                strMakingPersonNo = MakingPersonNo
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal MakingDate As Date)
            If dtMakingDate <> MakingDate Then
                dtMakingDate = MakingDate
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal OverFlag As Integer)
            If lOverFlag <> OverFlag Then
                lOverFlag = OverFlag
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal OverDate As Date)
            If dtOverDate <> OverDate Then
                dtOverDate = OverDate
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal OverPersonNo As String)
            If strOverPersonNo <> OverPersonNo Then
                strOverPersonNo = OverPersonNo
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MoveCode() As String
        Get
            MoveCode = strMoveCode
        End Get
        Set(ByVal MoveCode As String)
            If strMoveCode <> MoveCode Then
                strMoveCode = MoveCode
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal WareHouseNo As String)
            If strWareHouseNo <> WareHouseNo Then
                strWareHouseNo = WareHouseNo
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "从数据库读取数据 - LoadFromDB"
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        ' With no argument the object reloads its own key. For example, an object holding key 12
        ' reloads row 12, while a cleared object (key -1) returns False here without touching its
        ' fields or its message.
        If lKey < 0 Then lKey = lMoveLocationID
        If lKey < 0 Then Return False   '没有关键字
        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row matches. The jump to the handler then
            ' clears every field, so a failed load leaves an empty New object rather than the
            ' earlier data.
            If LoadDataFromDB(lKey) Then
                lMoveLocationID = lKey      '设置关键字
                bReturn = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Only the success path reaches this point, and it discards any pending Modified state,
        ' since the fields now match the row.
        lObjStatus = SysObjStatusConstants.Status_Exist
        Return bReturn

ErrorHandler: '取数据错误 ,清除所有字段
        ' ClearData also sets the key to -1 and the status to New.
        Call ClearData(False)
        strErrorMsg &= ErrorToString()
        Return False
    End Function

#End Region

#Region "读入复制项目数据 - CopyFrom"
    '返回值:True-可以复制，False-不能复制
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lMoveLocationID
        If lKey < 0 Then Return False   '没有关键字
        ' Reloading the row already held is skipped. As on the reload path, the key drops to -1
        ' and the object becomes New.
        If (lKey = lMoveLocationID) And (lObjStatus = SysObjStatusConstants.Status_Exist) Then
            Me.lMoveLocationID = -1
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        ElseIf LoadFromDB(lKey) Then
            ' With key -1 and status New, the next SaveToDB inserts a new row carrying the copied
            ' values. MoveCode is copied as well, so SetFlowNo finds it non-empty and keeps it.
            Me.lMoveLocationID = -1      '设置关键字
            lObjStatus = SysObjStatusConstants.Status_New
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "保存数据 - SaveToDB"
    '保存数据 - 新对象增加，旧对象更新
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandler
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Status_New   'NEW
                    ' The code must be set before GetInsertSQL, because the insert statement reads
                    ' strMoveCode.
                    Call SetFlowNo()                    '设置单号
                    strSQL = GetInsertSQL()             '生成插入语句
                    ' The returned id is stored before it is checked. After a failed insert the
                    ' key holds that non-positive value while the status stays New, so a retry
                    ' inserts again.
                    lMoveLocationID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMoveLocationID > 0 Then         '增加成功
                        lObjStatus = SysObjStatusConstants.Status_Exist
                        Return True
                    Else                                '增加失败
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.Status_Modified  'MODIFY
                    ' The update targets the row named by the current lMoveLocationID and rewrites
                    ' every column, not just the changed ones.
                    strSQL = GetUpdateSQL()                 '生成更新语句
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Status_Exist
                        Return True
                    Else                                    '更新失败
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                ' Exist means nothing has changed since the last load or save, so no SQL is run
                ' and the call counts as success.
                Case SysObjStatusConstants.Status_Exist
                    Return True 'Has saved
                ' Status_Deleted ends up here, as does any other value not matched above.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function
ErrorHandler:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

#End Region

#Region "删除数据  - Delete"
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler
        ' The same key fallback as LoadFromDB. With no argument and no loaded row, lKey stays -1
        ' and the call stops with a message.
        If lKey < 0 Then lKey = lMoveLocationID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From ConYOPMoveLocation Where MoveLocationID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only deleting this object's own row resets its status. Deleting another key
                ' leaves this object's fields and status as they were.
                If lKey = lMoveLocationID Then lObjStatus = SysObjStatusConstants.Status_New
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
        ' This object is emptied only when lKey named its own row.
        If lKey = lMoveLocationID Then Call ClearData(False)
        Exit Function
ErrorHandler:
        strErrorMsg &= ErrorToString()
        Return False
    End Function
#End Region

#Region "从数据库装载数据（建议用于ErrorHandler）- LoadDataFromDB"
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandler

        Dim rsData As ADODB.Recordset
        ' The integer key is joined into the statement, and only the first returned row is read.
        rsData = G_objService.DB_ExecSelectSQL("Select * From ConYOPMoveLocation Where MoveLocationID = " & lKey, False)
        ' When no row matches, the recordset is closed here, because the caller only sees False
        ' and then clears the fields.
        If rsData.EOF Then
            rsData.Close()
            Return False    '没有这项数据
        Else
            LoadDataFromDB = True
        End If

        ' Columns are read by name, so their order in the table does not matter, but a missing
        ' column raises an error that lands in the handler below.
        lConYInOutID = G_objService.SB_MyVal(rsData.Fields("ConYInOutID").Value)
        strLCFromRegion = G_objService.SB_MyTrim(rsData.Fields("LCFromRegion").Value)
        lLCFromFloor = G_objService.SB_MyVal(rsData.Fields("LCFromFloor").Value)
        lLCFromCol = G_objService.SB_MyVal(rsData.Fields("LCFromCol").Value)
        lLCFromRow = G_objService.SB_MyVal(rsData.Fields("LCFromRow").Value)
        strLCToRegion = G_objService.SB_MyTrim(rsData.Fields("LCToRegion").Value)
        lLCToFloor = G_objService.SB_MyVal(rsData.Fields("LCToFloor").Value)
        lLCToCol = G_objService.SB_MyVal(rsData.Fields("LCToCol").Value)
        lLCToRow = G_objService.SB_MyVal(rsData.Fields("LCToRow").Value)
        dtMoveDate = G_objService.DB_MyDate(rsData.Fields("MoveDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        lOverFlag = G_objService.SB_MyVal(rsData.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OverPersonNo").Value)
        strMoveCode = G_objService.SB_MyTrim(rsData.Fields("MoveCode").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsData.Fields("WareHouseNo").Value)
        rsData.Close()
        Exit Function
ErrorHandler:
        strErrorMsg &= ErrorToString()
        ' rsData is still Nothing if the select call itself failed, and it may already be closed,
        ' so both are checked before closing it.
        If Not rsData Is Nothing Then
            If (rsData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsData.Close()
        End If
        Return False
    End Function
#End Region

#Region "生成更新语句 - GetUpdateSQL"
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Every column except MoveLocationID is set; the key appears only in the Where clause.
        strSQL = "Update ConYOPMoveLocation Set "
        ' Numbers go in unquoted (lLCFromFloor = 3 gives "LCFromFloor=3,"). Strings pass through
        ' SB_FormatSQLString inside single quotes, and dates are written with the fixed yyyy-MM-dd
        ' HH:mm:ss pattern.
        strSQL &= "ConYInOutID=" & lConYInOutID & ","          '航次计划信息
        strSQL &= "LCFromRegion='" & G_objService.SB_FormatSQLString(strLCFromRegion) & "',"		'源航次计划货位
        strSQL &= "LCFromFloor=" & lLCFromFloor & ","          '源航次计划货位1
        strSQL &= "LCFromCol=" & lLCFromCol & ","          '源航次计划货位2
        strSQL &= "LCFromRow=" & lLCFromRow & ","          '源航次计划货位3
        strSQL &= "LCToRegion='" & G_objService.SB_FormatSQLString(strLCToRegion) & "',"		'目的航次计划货位
        strSQL &= "LCToFloor=" & lLCToFloor & ","          '目的航次计划货位1
        strSQL &= "LCToCol=" & lLCToCol & ","          '目的航次计划货位2
        strSQL &= "LCToRow=" & lLCToRow & ","          '目的航次计划货位3
        strSQL &= "MoveDate='" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"	'移动时间
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"		'操作人员
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"	'操作时间
        strSQL &= "OverFlag=" & lOverFlag & ","          '完全标记（0表示还未结）
        strSQL &= "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"	'完全日期
        strSQL &= "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"		'完全人员
        strSQL &= "MoveCode='" & G_objService.SB_FormatSQLString(strMoveCode) & "',"		'货位变更单号
        ' This is the last column, so it has no trailing comma before the Where clause.
        strSQL &= "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"		'仓库
        strSQL &= " Where MoveLocationID=" & lMoveLocationID
        GetUpdateSQL = strSQL
    End Function
#End Region

#Region "生成插入语句 - GetInsertSQL"
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list are matched by position and must keep the same 17
        ' entries in the same order. A new field needs the same slot in both, plus entries in
        ' GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL = "Insert Into ConYOPMoveLocation ("
        strSQL &= "ConYInOutID,"
        strSQL &= "LCFromRegion,"
        strSQL &= "LCFromFloor,"
        strSQL &= "LCFromCol,"
        strSQL &= "LCFromRow,"
        strSQL &= "LCToRegion,"
        strSQL &= "LCToFloor,"
        strSQL &= "LCToCol,"
        strSQL &= "LCToRow,"
        strSQL &= "MoveDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "OverFlag,"
        strSQL &= "OverDate,"
        strSQL &= "OverPersonNo,"
        strSQL &= "MoveCode,"
        strSQL &= "WareHouseNo"
        strSQL &= ") Values("
        ' MoveLocationID is left out, so the database assigns it and SaveToDB receives it from
        ' DB_GetInsertID.
        strSQL &= lConYInOutID & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLCFromRegion) & "',"
        strSQL &= lLCFromFloor & ","
        strSQL &= lLCFromCol & ","
        strSQL &= lLCFromRow & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strLCToRegion) & "',"
        strSQL &= lLCToFloor & ","
        strSQL &= lLCToCol & ","
        strSQL &= lLCToRow & ","
        strSQL &= "'" & Format(dtMoveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= lOverFlag & ","
        strSQL &= "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMoveCode) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"
        strSQL &= ")"
        GetInsertSQL = strSQL
    End Function
#End Region

#Region "清除数据 - ClearData"
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting the status to New means a cleared object inserts on its next save, even if it
        ' was loaded before.
        lObjStatus = SysObjStatusConstants.Status_New
        lMoveLocationID = -1
        ' ConYInOutID is cleared to -1, while the position numbers and OverFlag are cleared to 0.
        lConYInOutID = -1
        strLCFromRegion = ""
        lLCFromFloor = 0
        lLCFromCol = 0
        lLCFromRow = 0
        strLCToRegion = ""
        lLCToFloor = 0
        lLCToCol = 0
        lLCToRow = 0
        ' Assigning a string to a Date depends on Option Strict Off. A cleared object that is
        ' saved writes this date through Format as the move, making and over times.
        dtMoveDate = "1900-01-01"
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        strMoveCode = ""
        strWareHouseNo = ""
    End Sub
#End Region

#Region "新建对象的缺省值 - SetDefaultNew"
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
#End Region

#Region "改变对象状态 - ChangeObjStatus"
    ''' <summary>
    ''' Only Exist becomes Modified. New stays New, so an unsaved object still inserts, Modified
    ''' needs no change, and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Status_New
            Case SysObjStatusConstants.Status_Modified
            Case SysObjStatusConstants.Status_Exist
                lObjStatus = SysObjStatusConstants.Status_Modified
            Case SysObjStatusConstants.Status_Deleted
        End Select
    End Sub
#End Region

#Region "设置单号  - SetFlowNo"
    Private Sub SetFlowNo()
        ' A code is generated only when none is set, so a code given by the caller or copied by
        ' CopyFromDB is kept.
        If strMoveCode = "" Then
            Dim strNumber As String
            strNumber = G_objService.FL_GenerateFlowNo(7005, "")
            ' An empty result leaves strMoveCode empty, and the insert still goes ahead with an
            ' empty MoveCode.
            If strNumber <> "" Then
                strMoveCode = strNumber
            End If
        End If
    End Sub

#End Region

End Class
