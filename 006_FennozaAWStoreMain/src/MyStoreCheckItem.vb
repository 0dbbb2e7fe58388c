' Maps one row of the MyStoreCheckItem table to an object that can be loaded, copied, saved and
' deleted through the service held in G_objService. The property setters feed a small state
' machine. ClearData starts the object at FLAG_NEW. A successful load or save sets FLAG_SAVE, and
' a real change to a field moves FLAG_SAVE to FLAG_MODITY through ChangeObjStatus. SaveToDB reads
' that state to choose an INSERT from GetInsertSQL, an UPDATE from GetUpdateSQL, or no write at
' all. Every database method needs G_objService to be set and connected, and each failure leaves
' its text in ErrorMessage.
Imports System
Imports CalvoBex
Imports CalvoBex.SysConst

Imports ADODB

Public Class MyStoreCheckItem

    'Structure
    'DataObject
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The fixed messages below overwrite this field, and the handlers append ErrorToString text to
    ''' it. No method clears it, so after a failure with no message of its own it can still hold
    ''' text from an earlier call.
    ''' </summary>
    Private strErrorMsg As String

    '----------------------------------------------------------------
    '附加的信息

    '----------------------------------------------------------------

    '属性
    '1.MyCheckItemID        int     auto_increment    盘点明细编号
    '2.MyCheckMainID        int             盘点单主表编号
    '3.CargoNo        int             货主编号
    '4.CheckCacuQty        int             计算盘点数量
    '5.CheckRealQty        int             实际盘点数量
    '6.CheckItemNote        varchar(50)             说明
    Private lMyCheckItemID As Integer
    ''' <summary>
    ''' ClearData sets this to -1, and it is written to the database exactly as it stands.
    ''' </summary>
    Private lMyCheckMainID As Integer
    Private lCargoNo As Integer
    Private lCheckCacuQty As Integer
    Private lCheckRealQty As Integer
    Private strCheckItemNote As String

    ''' <summary>
    ''' The object starts empty in FLAG_NEW with ID -1, so the first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' A service that is not connected is refused, and G_objService keeps whatever it held
        ' before.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' The state is written directly, so a caller can force FLAG_MODITY or FLAG_SAVE and
            ' change what SaveToDB will do.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '1.MyCheckItemID        int     auto_increment    盘点明细编号
    '2.MyCheckMainID        int             盘点单主表编号
    '3.CargoNo        int             货主编号
    '4.CheckCacuQty        int             计算盘点数量
    '5.CheckRealQty        int             实际盘点数量
    '6.CheckItemNote        varchar(50)             说明
    Public Property MyCheckItemID() As Integer
        Get
            Return lMyCheckItemID
        End Get
        Set(ByVal lValue As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so pointing the
            ' object at another ID leaves the state alone. A later UPDATE then targets the new ID.
            lMyCheckItemID = lValue
        End Set
    End Property
    Public Property MyCheckMainID() As Integer
        Get
            Return lMyCheckMainID
        End Get
        Set(ByVal lValue As Integer)
            ' Only a real change calls ChangeObjStatus. Assigning the same value keeps a FLAG_SAVE
            ' object unchanged, so SaveToDB skips the write.
            If lMyCheckMainID <> lValue Then
                lMyCheckMainID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNo() As Integer
        Get
            Return lCargoNo
        End Get
        Set(ByVal lValue As Integer)
            If lCargoNo <> lValue Then
                lCargoNo = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckCacuQty() As Integer
        Get
            Return lCheckCacuQty
        End Get
        Set(ByVal lValue As Integer)
            If lCheckCacuQty <> lValue Then
                lCheckCacuQty = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckRealQty() As Integer
        Get
            Return lCheckRealQty
        End Get
        Set(ByVal lValue As Integer)
            If lCheckRealQty <> lValue Then
                lCheckRealQty = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckItemNote() As String
        Get
            Return strCheckItemNote
        End Get
        Set(ByVal strValue As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other is not counted as a change.
            If strCheckItemNote <> strValue Then
                strCheckItemNote = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '------------------------------------------------------------------------------------
    '增删改的方法集合
    '一 读取
    'Load方法
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative or omitted key falls back to the current ID. A fresh object has ID -1, so the
        ' call returns False here without touching the fields or ErrorMessage.
        If lKey < 0 Then
            lKey = lMyCheckItemID
        End If
        If lKey < 0 Then
            Return False
        End If

        Dim bReturnValue As Boolean = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills every field except the ID, so the key is stored only after a
            ' row was found.
            If LoadDataFromDB(lKey) Then
                lMyCheckItemID = lKey
                bReturnValue = True
            Else
                ' A missing row sets no message of its own, but the handler below still clears all
                ' fields.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' A freshly loaded object matches its row, so any later setter change moves it to
        ' FLAG_MODITY.
        lObjStatus = SysObjStatusConstants.FLAG_SAVE
        Return bReturnValue

' Control reaches this handler both through GoTo and through runtime errors. Either way ClearData
' resets the fields and sets FLAG_NEW with ID -1, so a failed load never leaves a half-filled
' object.
L1:
        '出错处理
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '表单查询时使用
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' This turns a stored row into the values of a new, unsaved item. The next SaveToDB
        ' inserts those values as a separate row.
        If lKey < 0 Then
            lKey = lMyCheckItemID
        End If
        If lKey < 0 Then
            Return False
        Else
            '键值等于当前在载入数据时，不重载
            If lKey = lMyCheckItemID And lObjStatus = SysObjStatusConstants.FLAG_SAVE Then
                ' Example: an object loaded as ID 12 and still in FLAG_SAVE calls CopyFromDB().
                ' The key 12 matches, so no query runs, the ID becomes -1 and the state becomes
                ' FLAG_NEW. In FLAG_MODITY the same call reloads row 12 instead, which drops any
                ' unsaved edits.
                lMyCheckItemID = -1
                lObjStatus = SysObjStatusConstants.FLAG_NEW
                Return True
            Else
                ' When the load fails, LoadFromDB has already cleared this object, so it is empty
                ' and in FLAG_NEW when this returns False.
                If LoadFromDB(lKey) Then
                    lMyCheckItemID = -1
                    lObjStatus = SysObjStatusConstants.FLAG_NEW
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    '二 保存
    Public Function SaveToDB() As Boolean
        Dim bReturnValue As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            ' The state chooses the statement. FLAG_SAVE means nothing changed since the last load
            ' or save, so no SQL runs and the result is True.
            Select Case lObjStatus
                Case SysObjStatusConstants.FLAG_NEW
                    strSQL = GetInsertSQL()
                    ' The database supplies the new ID. A value of 0 or less is taken as a failed
                    ' insert.
                    lMyCheckItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMyCheckItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.FLAG_SAVE
                        bReturnValue = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.FLAG_MODITY
                    ' Every column is rewritten, not only the changed ones, and the WHERE clause
                    ' uses the current ID.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.FLAG_SAVE
                        bReturnValue = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.FLAG_SAVE
                    bReturnValue = True
                ' FLAG_LOAD and any other state end here. Unlike a failed load, a failed save
                ' keeps the field values.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bReturnValue

L1:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '三 删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        ' The key defaults to this object's ID. With no usable key, the call fails with a message
        ' before any SQL runs.
        If lKey < 0 Then
            lKey = lMyCheckItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From MyStoreCheckItem Where MyCheckItemID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.FLAG_NEW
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

        ' Even when lKey names a row other than the loaded one, a successful delete clears this
        ' object's own fields and sets its ID to -1.
        ClearData()

        Exit Function

' A failed delete skips ClearData, so the fields and state stay as they were.
L1:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '1.private load data from database
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset

        Dim strSQL As String
        On Error GoTo L0

        ' Selects the single row for the key. An empty result returns False with no error text and
        ' leaves the fields untouched.
        strSQL = "Select * From MyStoreCheckItem Where MyCheckItemID = " & CStr(lKey)
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsData.EOF Then
            LoadDataFromDB = False
            rsData.Close()
            Exit Function
        End If

        ' From here the result is True, unless a later field conversion raises an error, which
        ' jumps to L0 and returns False.
        LoadDataFromDB = True

        '1.MyCheckItemID        int     auto_increment    盘点明细编号
        '2.MyCheckMainID        int             盘点单主表编号
        '3.CargoNo        int             货主编号
        '4.CheckCacuQty        int             计算盘点数量
        '5.CheckRealQty        int             实际盘点数量
        '6.CheckItemNote        varchar(50)             说明
        lMyCheckMainID = CInt(G_objService.SB_MyVal(rsData.Fields("MyCheckMainID").Value))
        ' SB_MyVal turns each raw value into a number before CInt is applied. The ID column is not
        ' read, because LoadFromDB stores the key itself.
        lCargoNo = CInt(G_objService.SB_MyVal(rsData.Fields("CargoNo").Value))
        lCheckCacuQty = CInt(G_objService.SB_MyVal(rsData.Fields("CheckCacuQty").Value))
        lCheckRealQty = CInt(G_objService.SB_MyVal(rsData.Fields("CheckRealQty").Value))
        strCheckItemNote = G_objService.SB_MyTrim(rsData.Fields("CheckItemNote").Value)
        rsData.Close()
        Exit Function

L0:
        '出错处理
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsData may be Nothing if the select itself failed, or it may already be closed, so both
        ' cases are checked before Close.
        If Not rsData Is Nothing Then
            If rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        End If
        Return False
    End Function

    '--------------------------------------------------------------------
    '1.get update sql
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' For example, ID 12 with sheet 5, cargo 3, counts 10 and 9 and note A gives Update
        ' MyStoreCheckItem Set
        ' MyCheckMainID=5,CargoNo=3,CheckCacuQty=10,CheckRealQty=9,CheckItemNote='A' Where
        ' MyCheckItemID=12.
        strSQL = "Update MyStoreCheckItem Set "
        '1.MyCheckItemID        int     auto_increment    盘点明细编号
        '2.MyCheckMainID        int             盘点单主表编号
        '3.CargoNo        int             货主编号
        '4.CheckCacuQty        int             计算盘点数量
        '5.CheckRealQty        int             实际盘点数量
        '6.CheckItemNote        varchar(50)             说明
        strSQL = strSQL & "MyCheckMainID=" & CStr(lMyCheckMainID) & ","
        strSQL = strSQL & "CargoNo=" & CStr(lCargoNo) & ","
        strSQL = strSQL & "CheckCacuQty=" & CStr(lCheckCacuQty) & ","
        strSQL = strSQL & "CheckRealQty=" & CStr(lCheckRealQty) & ","
        ' The note is the only string column, so only it passes through SB_FormatSQLString and is
        ' wrapped in single quotes.
        strSQL = strSQL & "CheckItemNote='" & G_objService.SB_FormatSQLString(strCheckItemNote) & "'"
        strSQL = strSQL & " Where MyCheckItemID=" & CStr(lMyCheckItemID)

        GetUpdateSQL = strSQL
    End Function

    '--------------------------------------------------------------------
    '2.get insert sql
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        '1.MyCheckItemID        int     auto_increment    盘点明细编号
        '2.MyCheckMainID        int             盘点单主表编号
        '3.CargoNo        int             货主编号
        '4.CheckCacuQty        int             计算盘点数量
        '5.CheckRealQty        int             实际盘点数量
        '6.CheckItemNote        varchar(50)             说明
        strSQL = "Insert Into MyStoreCheckItem ("
        ' The ID column is left out, and SaveToDB takes the new ID from DB_GetInsertID. The column
        ' list and the Values list must stay in the same order.
        strSQL = strSQL & "MyCheckMainID,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "CheckCacuQty,"
        strSQL = strSQL & "CheckRealQty,"
        strSQL = strSQL & "CheckItemNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lMyCheckMainID) & ","
        strSQL = strSQL & CStr(lCargoNo) & ","
        strSQL = strSQL & CStr(lCheckCacuQty) & ","
        strSQL = strSQL & CStr(lCheckRealQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckItemNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to a new, unsaved item. The ID and MyCheckMainID go to -1, while the
        ' counts go to 0.
        lObjStatus = SysObjStatusConstants.FLAG_NEW
        lMyCheckItemID = -1
        lMyCheckMainID = -1
        lCargoNo = 0
        lCheckCacuQty = 0
        lCheckRealQty = 0
        strCheckItemNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only FLAG_SAVE moves to FLAG_MODITY. A FLAG_NEW object stays new, so SaveToDB still
        ' inserts it, and FLAG_MODITY and FLAG_LOAD are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.FLAG_NEW
            Case SysObjStatusConstants.FLAG_MODITY
            Case SysObjStatusConstants.FLAG_SAVE
                lObjStatus = SysObjStatusConstants.FLAG_MODITY
            Case SysObjStatusConstants.FLAG_LOAD

        End Select
    End Sub
End Class
