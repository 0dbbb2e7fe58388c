' Holds one WMSOutPreItemDtl row in memory, loads it by its OutPreItemDtlID, and writes it back
' with an INSERT or UPDATE built as literal SQL text. The object status field chooses between
' insert and update. Property setters move the status from Exist to Changed, and ClearData resets
' everything to New with -1 keys. After each insert, update or delete, SubCheckTotal asks the
' linked WMSOutPreItem, WMSPalletDtl and WMSInItem objects to recompute their totals. The helper
' operations (allocation changes, check reset, cascading deletes) each load a fresh copy of the
' row, change it through its properties and save it, so SetService must first be given a connected
' service.
Imports System.Math
Imports System.Convert
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class WMSOutPreItemDtl
    Inherits SysBaseCargo

    '本类用于定义WMSOutPreItemDtl表的值对象及操作方法
    Dim lObjStatus As SysObjStatusConstants = 0 '表示当前值对象的状态
    ''' <summary>
    ''' Failure paths either replace this text with a fixed message or append ErrorToString to what
    ''' is already here, so it can still carry text from an earlier failure.
    ''' </summary>
    Dim strErrorMsg As String = ""      '表示最后出错的出错信息

    '定义值对象变量
    Dim lOutPreItemDtlID As Integer          '出库配货分单明细编号
    Dim lInItemID As Integer           '入库明细编号
    Dim lOutPreItemID As Integer           '出库配货分单编号
    Dim cPreItemDtlQty As Decimal           '计划出库件数
    Dim lPrePalletDtlID As Integer           '计划托盘货物编号
    Dim strPreLocationNo As String          '计划库位
    ''' <summary>
    ''' Declared Decimal despite its prefix. When PreItemType is 1, SaveToDB copies it into
    ''' PreItemDtlQty on insert, and CheckTotal derives the remaining quantity from it.
    ''' </summary>
    Dim lPreLocationQty As Decimal           '计划库位数量
    Dim lPreItemType As Integer           '计划出库方式
    ''' <summary>
    ''' Refers to another row of this same table. CheckTotal sums PreItemDtlQty over the rows whose
    ''' PreFromID equals a given ID, and Delete recalculates that row when a type-0 row pointing at
    ''' it is removed.
    ''' </summary>
    Dim lPreFromID As Integer           '拆零主项编号
    Dim lPreFixInMainID As Integer           '定点入库单编号
    Dim lPreFixInItemID As Integer           '定点入库单编号
    Dim lPreChkFlag As Integer           '计划盘点标志
    Dim strPreChkPersonNo As String          '计划盘点员工编号
    Dim dtPreChkDate As Date             '计划盘点日期
    Dim cPreChkQty As Decimal           '计划盘点数量
    Dim cPreItemDtlPkgQty As Decimal           '出库配货单明细的件中数量

#Region "业务类变量定义"
    '业务类定义


#End Region

    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise it returns False and
    ''' keeps the previously stored service. The helpers below create further objects and hand each
    ''' of them this same service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function


    '检查当前值对象的状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus, so a caller can force an
            ' insert (New) or suppress a write (Exist).
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '最后出错的出错信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    '以下是各个字段的属性定义

    '定义Property
    Public Property OutPreItemDtlID() As Integer
        Get
            Return lOutPreItemDtlID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus, so assigning a key
            ' alone causes no write. LoadFromDB with no argument and GetUpdateSQL both use the
            ' value stored here.
            lOutPreItemDtlID = Value
        End Set
    End Property

    '定义Property
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get

        Set(ByVal Value As Integer)
            ' Each data setter follows this pattern: only a real change calls ChangeObjStatus, so
            ' assigning the same value leaves an Exist object unwritten by SaveToDB.
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get

        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreItemDtlQty() As Decimal
        Get
            Return cPreItemDtlQty
        End Get

        Set(ByVal Value As Decimal)
            If cPreItemDtlQty <> Value Then
                cPreItemDtlQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PrePalletDtlID() As Integer
        Get
            Return lPrePalletDtlID
        End Get

        Set(ByVal Value As Integer)
            If lPrePalletDtlID <> Value Then
                lPrePalletDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreLocationNo() As String
        Get
            Return strPreLocationNo
        End Get

        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between them does not mark a change.
            If strPreLocationNo <> Value Then
                strPreLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreLocationQty() As Decimal
        Get
            Return lPreLocationQty
        End Get

        Set(ByVal Value As Decimal)
            If lPreLocationQty <> Value Then
                lPreLocationQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreItemType() As Integer
        Get
            Return lPreItemType
        End Get

        Set(ByVal Value As Integer)
            If lPreItemType <> Value Then
                lPreItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreFromID() As Integer
        Get
            Return lPreFromID
        End Get

        Set(ByVal Value As Integer)
            If lPreFromID <> Value Then
                lPreFromID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreFixInMainID() As Integer
        Get
            Return lPreFixInMainID
        End Get

        Set(ByVal Value As Integer)
            If lPreFixInMainID <> Value Then
                lPreFixInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreFixInItemID() As Integer
        Get
            Return lPreFixInItemID
        End Get

        Set(ByVal Value As Integer)
            If lPreFixInItemID <> Value Then
                lPreFixInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreChkFlag() As Integer
        Get
            Return lPreChkFlag
        End Get

        Set(ByVal Value As Integer)
            If lPreChkFlag <> Value Then
                lPreChkFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreChkPersonNo() As String
        Get
            Return strPreChkPersonNo
        End Get

        Set(ByVal Value As String)
            If strPreChkPersonNo <> Value Then
                strPreChkPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreChkDate() As Date
        Get
            Return dtPreChkDate
        End Get

        Set(ByVal Value As Date)
            If dtPreChkDate <> Value Then
                dtPreChkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreChkQty() As Decimal
        Get
            Return cPreChkQty
        End Get

        Set(ByVal Value As Decimal)
            If cPreChkQty <> Value Then
                cPreChkQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '定义Property
    Public Property PreItemDtlPkgQty() As Decimal
        Get
            Return cPreItemDtlPkgQty
        End Get

        Set(ByVal Value As Decimal)
            If cPreItemDtlPkgQty <> Value Then
                cPreItemDtlPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '从数据库中装入WMSOutPreItemDtl的一行到WMSOutPreItemDtl值对象中
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' A negative argument means the object's own key is used. If that is also negative (the -1
        ' that ClearData sets), the call fails without touching the error message.
        If lKey < 0 Then lKey = lOutPreItemDtlID
        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields; the key is stored only after the row has been
            ' found.
            If Not LoadDataFromDB(lKey) Then GoTo L1
            lOutPreItemDtlID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Loaded data counts as already saved, so property edits after this point produce an
        ' UPDATE.
        lObjStatus = SysObjStatusConstants.SysObjStatusExist
        Return LoadFromDB

L1:
        ' Any failure, including a missing row, resets every field to the ClearData defaults and
        ' the status to New, so no stale values remain. A later SaveToDB on this object would then
        ' insert rather than update.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '保存值对象到数据库中
    '如果值对象的状态是SysObjStatusNew，则增加一行到数据库中
    '如果值对象的状态是SysObjStatusChange，则更新数据库中的相应行到值对象的当前值
    Public Function SaveToDB() As Boolean
        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    ' For PreItemType 1, the planned quantity is overwritten by the location
                    ' quantity, on insert only. For example, PreLocationQty 10 and PreItemDtlQty 4
                    ' are inserted with 10. Updates keep whatever PreItemDtlQty holds, which
                    ' CheckTotal relies on.
                    If lPreItemType = 1 Then cPreItemDtlQty = lPreLocationQty
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. A value of 0 or
                    ' below is treated as failure, and the object stays New.
                    lOutPreItemDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOutPreItemDtlID > 0 Then
                        ' Parent totals are recalculated before the status becomes Exist.
                        ' ExecProcedure then runs with 225 and mode 0 here, and mode 1 on the
                        ' update path below.
                        Call SubCheckTotal(lInItemID, lOutPreItemID, lPrePalletDtlID)
                        lObjStatus = SysObjStatusConstants.SysObjStatusExist
                        SaveToDB = True
                        ExecProcedure(G_objService, 225, 0, lOutPreItemDtlID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If


                Case SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Call SubCheckTotal(lInItemID, lOutPreItemID, lPrePalletDtlID)
                        lObjStatus = SysObjStatusConstants.SysObjStatusExist
                        SaveToDB = True
                        ExecProcedure(G_objService, 225, 1, lOutPreItemDtlID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If

                ' Nothing has changed since the last load or save, so no SQL runs and no
                ' recalculation happens.
                Case SysObjStatusConstants.SysObjStatusExist
                    SaveToDB = True

                ' Reached for SysObjStatusFrozen or any other status value.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Return SaveToDB

L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '从数据库中删除一行
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' Uses the same key rule as LoadFromDB, but a missing key sets an explicit message.
        If lKey < 0 Then lKey = lOutPreItemDtlID
        If lKey < 0 Then
            Dim nReturn As Boolean = False
            strErrorMsg = "请输入编号!"
            Return nReturn
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            ' The stored row is read into a separate object, so the links used afterwards
            ' (InItemID, OutPreItemID, PrePalletDtlID, PreFromID, PreItemType) come from the
            ' database rather than from fields that may have been edited on this object. If that
            ' row is not found, the method falls through to ClearData and returns False without
            ' setting a message of its own.
            Dim objSelf As New WMSOutPreItemDtl
            objSelf.SetService(G_objService)

            If objSelf.LoadFromDB(lKey) Then
                strSQL = "Delete From WMSOutPreItemDtl Where OutPreItemDtlID=" & lKey & vbCrLf
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    '清除分单明细各项(如果有)
                    strSQL = "Update WMSInItemDtl Set OutPreMainID=-1,OutPreItemID=-1,OutPreItemDtlID=-1 Where OutPreItemDtlID=" & lKey
                    ' Inbound detail rows that pointed at the deleted row are unlinked by setting
                    ' all three outbound references to -1.
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                    ' A type-0 row carved out of another row (PreFromID > 0) affects that source
                    ' row's remaining quantity, so the source is recalculated through CheckTotal.
                    If objSelf.PreItemType = 0 And objSelf.lPreItemType = 0 And objSelf.PreFromID > 0 Then
                        objSelf.CheckTotal(objSelf.PreFromID)
                    End If
                    ' This object is marked New, and ClearData below resets all its fields, even
                    ' when the deleted key was passed in rather than taken from this object.
                    lObjStatus = SysObjStatusConstants.SysObjStatusNew

                    ' Parent totals are recalculated only after the row has been deleted and
                    ' unlinked.
                    Call SubCheckTotal(objSelf.InItemID, objSelf.OutPreItemID, objSelf.PrePalletDtlID)
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If

                Delete = True
            End If
        End If
        Call ClearData()
        Return Delete

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a detail row together with its parent WMSOutPreItem, but only when the detail's
    ''' PreItemDtlQty equals the parent's OutPreItemQty. For example, parent 12 with detail 12
    ''' deletes both, while parent 12 with detail 8 is refused. The detail is deleted first, then
    ''' the parent, and a failed parent delete leaves the detail already gone. A missing detail, a
    ''' detail without a parent, or a parent that fails to load all end with the same generic
    ''' message.
    ''' </summary>
    Public Function DeleteCon(ByVal lMyOutPreItemDtlID As Integer) As Boolean

        Dim objMain As New WMSOutPreItem
        objMain.SetService(G_objService)

        Dim objDtl As New WMSOutPreItemDtl
        objDtl.SetService(G_objService)
        If objDtl.LoadFromDB(lMyOutPreItemDtlID) Then
            If objDtl.OutPreItemID > 0 Then
                If objMain.LoadFromDB(objDtl.OutPreItemID) Then
                    If objMain.OutPreItemQty = objDtl.PreItemDtlQty Then
                        If objDtl.Delete(lMyOutPreItemDtlID) Then
                            Return objMain.Delete(objDtl.OutPreItemID)
                        End If
                        strErrorMsg = objDtl.ErrorMessage
                        Return False
                    End If
                    strErrorMsg = "不是装箱配货，数量不一致!"
                    Return False
                End If
            End If
        End If
        strErrorMsg = "数据错误，请检查!"
        Return False
    End Function

    '从数据库中装入WMSOutPreItemDtl的一行到WMSOutPreItemDtl值对象中
    '一行由关键项指定
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRec As ADODB.Recordset

        Dim strSQL As String
        ' The key is an Integer, so the concatenated WHERE clause can only contain a number.
        strSQL = "Select * From WMSOutPreItemDtl Where OutPreItemDtlID = " & lKey
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' With no matching row, the method returns False after closing the recordset and leaves
        ' the fields unchanged; LoadFromDB then clears them.
        If objRec.EOF Then
            LoadDataFromDB = False
            objRec.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        '从数据库中装入各个字段
        lInItemID = G_objService.SB_MyVal(objRec.Fields("InItemID").Value)
        lOutPreItemID = G_objService.SB_MyVal(objRec.Fields("OutPreItemID").Value)
        cPreItemDtlQty = G_objService.SB_MyVal(objRec.Fields("PreItemDtlQty").Value)
        lPrePalletDtlID = G_objService.SB_MyVal(objRec.Fields("PrePalletDtlID").Value)
        strPreLocationNo = G_objService.SB_MyTrim(objRec.Fields("PreLocationNo").Value)
        lPreLocationQty = G_objService.SB_MyVal(objRec.Fields("PreLocationQty").Value)
        lPreItemType = G_objService.SB_MyVal(objRec.Fields("PreItemType").Value)
        lPreFromID = G_objService.SB_MyVal(objRec.Fields("PreFromID").Value)
        lPreFixInMainID = G_objService.SB_MyVal(objRec.Fields("PreFixInMainID").Value)
        lPreFixInItemID = G_objService.SB_MyVal(objRec.Fields("PreFixInItemID").Value)
        lPreChkFlag = G_objService.SB_MyVal(objRec.Fields("PreChkFlag").Value)
        strPreChkPersonNo = G_objService.SB_MyTrim(objRec.Fields("PreChkPersonNo").Value)
        dtPreChkDate = G_objService.DB_MyDate(objRec.Fields("PreChkDate").Value)
        cPreChkQty = G_objService.SB_MyVal(objRec.Fields("PreChkQty").Value)
        cPreItemDtlPkgQty = G_objService.SB_MyVal(objRec.Fields("PreItemDtlPkgQty").Value)
        objRec.Close()

        Return LoadDataFromDB

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '取得更新的SQL语句，以便更新数据库
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Writes every column from the current fields, not just the changed ones. Strings pass
        ' through SB_FormatSQLString and are quoted, dates are written as yyyy-MM-dd HH:mm:ss
        ' text, and numbers are concatenated directly.
        strSQL = "Update WMSOutPreItemDtl Set "
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "PreItemDtlQty=" & cPreItemDtlQty & ","
        strSQL = strSQL & "PrePalletDtlID=" & lPrePalletDtlID & ","
        strSQL = strSQL & "PreLocationNo='" & G_objService.SB_FormatSQLString(strPreLocationNo) & "',"
        strSQL = strSQL & "PreLocationQty=" & lPreLocationQty & ","
        strSQL = strSQL & "PreItemType=" & lPreItemType & ","
        strSQL = strSQL & "PreFromID=" & lPreFromID & ","
        strSQL = strSQL & "PreFixInMainID=" & lPreFixInMainID & ","
        strSQL = strSQL & "PreFixInItemID=" & lPreFixInItemID & ","
        strSQL = strSQL & "PreChkFlag=" & lPreChkFlag & ","
        strSQL = strSQL & "PreChkPersonNo='" & G_objService.SB_FormatSQLString(strPreChkPersonNo) & "',"
        strSQL = strSQL & "PreChkDate='" & Format(dtPreChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreChkQty=" & cPreChkQty & ","
        strSQL = strSQL & "PreItemDtlPkgQty=" & cPreItemDtlPkgQty & ""

        ' The row is chosen by the in-memory key, so changing OutPreItemDtlID after a load
        ' redirects the update to that other row.
        strSQL = strSQL & " Where OutPreItemDtlID=" & lOutPreItemDtlID

        GetUpdateSQL = strSQL
    End Function

    '取得增加的SQL语句，以便在数据库中增加一行
    Private Function GetInsertSQL() As String

        Dim strSQL As String
        ' OutPreItemDtlID is left out of the column list and read back from DB_GetInsertID. The
        ' value list below must stay in the same order as these columns.
        strSQL = "Insert Into WMSOutPreItemDtl ("
        strSQL = strSQL & "InItemID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "PreItemDtlQty,"
        strSQL = strSQL & "PrePalletDtlID,"
        strSQL = strSQL & "PreLocationNo,"
        strSQL = strSQL & "PreLocationQty,"
        strSQL = strSQL & "PreItemType,"
        strSQL = strSQL & "PreFromID,"
        strSQL = strSQL & "PreFixInMainID,"
        strSQL = strSQL & "PreFixInItemID,"
        strSQL = strSQL & "PreChkFlag,"
        strSQL = strSQL & "PreChkPersonNo,"
        strSQL = strSQL & "PreChkDate,"
        strSQL = strSQL & "PreChkQty,"
        strSQL = strSQL & "PreItemDtlPkgQty"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lInItemID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & cPreItemDtlQty & ","
        strSQL = strSQL & lPrePalletDtlID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreLocationNo) & "',"
        strSQL = strSQL & lPreLocationQty & ","
        strSQL = strSQL & lPreItemType & ","
        strSQL = strSQL & lPreFromID & ","
        strSQL = strSQL & lPreFixInMainID & ","
        strSQL = strSQL & lPreFixInItemID & ","
        strSQL = strSQL & lPreChkFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreChkPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtPreChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cPreChkQty & ","
        strSQL = strSQL & cPreItemDtlPkgQty & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    '清除属性数值
    'bCopy参数指出是否从拷贝信息到新的记录(为True时，将不会清除其主键)
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Keys become -1, which LoadFromDB, Delete and SubCheckTotal treat as absent because they
        ' test for < 0 or > 0. Quantities become 0, and the check date becomes 1900-01-01, the
        ' same value MakeCheckPalletDtl writes when it resets a check. The constructor also runs
        ' this method through SetDefaultNew.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        '清空各个字段
        lOutPreItemDtlID = -1
        lInItemID = -1
        lOutPreItemID = -1
        cPreItemDtlQty = 0
        lPrePalletDtlID = -1
        strPreLocationNo = ""
        lPreLocationQty = 0
        lPreItemType = 0
        lPreFromID = -1
        lPreFixInMainID = -1
        lPreFixInItemID = -1
        lPreChkFlag = 0
        strPreChkPersonNo = ""
        dtPreChkDate = CDate("1900-01-01")
        cPreChkQty = 0
        cPreItemDtlPkgQty = 0
    End Sub

    '设置对象中属性的缺省值
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '检查当前状态，并改变状态到已改变状态
    Private Sub ChangeObjStatus()
        ' Only Exist moves to Changed. A New object stays New, so it is still inserted. A Frozen
        ' object keeps its status, which makes SaveToDB reject it.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
                '新增状态，不用检查

            Case SysObjStatusConstants.SysObjStatusChanged
                '已改变状态，不用检查

            Case SysObjStatusConstants.SysObjStatusExist
                lObjStatus = SysObjStatusConstants.SysObjStatusChanged
            Case SysObjStatusConstants.SysObjStatusFrozen
        End Select
    End Sub

    ''' <summary>
    ''' Reloads the given row and refreshes its parents' totals. For a PreItemType 1 row, it also
    ''' recomputes its own PreItemDtlQty as PreLocationQty minus the sum of PreItemDtlQty over the
    ''' rows whose PreFromID points at it.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim objSelf As New WMSOutPreItemDtl
        objSelf.SetService(G_objService)
        If objSelf.LoadFromDB(lKeyID) Then
            Call SubCheckTotal(objSelf.InItemID, objSelf.OutPreItemID, objSelf.PrePalletDtlID)

            If objSelf.PreItemType = 1 Then
                Dim objRec As ADODB.Recordset
                ' ISNULL turns an empty sum into 0, so the query still returns one row when
                ' nothing points here.
                objRec = G_objService.DB_ExecSelectSQL("Select ISNULL(SUM(PreItemDtlQty), 0) AS ScanQty From WMSOutPreItemDtl Where PreFromID=" & lKeyID, False)
                If Not objRec.EOF Then
                    ' For example, PreLocationQty 10 and derived rows totalling 4 give
                    ' PreItemDtlQty 6. If that differs from the stored value, the setter marks the
                    ' row Changed and SaveToDB issues an UPDATE, which recalculates the parents
                    ' again.
                    objSelf.PreItemDtlQty = objSelf.lPreLocationQty - G_objService.SB_MyVal(objRec.Fields("ScanQty").Value)
                Else
                    objSelf.PreItemDtlQty = objSelf.lPreLocationQty
                End If
                objRec.Close()
                objSelf.SaveToDB()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks each linked parent to recompute its totals, in the order outbound item, pallet detail,
    ''' inbound item. Any ID of 0 or below, such as the -1 default, is skipped.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal lMyInItemID As Integer, _
        ByVal lMyOutPreItemID As Integer, ByVal lMyPrePalletDtlID As Integer)

        If lMyOutPreItemID > 0 Then
            Dim objMain As New WMSOutPreItem
            objMain.SetService(G_objService)
            objMain.CheckTotal(lMyOutPreItemID)
        End If

        If lMyPrePalletDtlID > 0 Then
            Dim objPalletDtl As New WMSPalletDtl
            objPalletDtl.SetService(G_objService)
            objPalletDtl.CheckTotal(lMyPrePalletDtlID)
        End If

        If lMyInItemID > 0 Then
            Dim objInItem As New WMSInItem
            objInItem.SetService(G_objService)
            objInItem.CheckTotal(lMyInItemID)
        End If
    End Sub

    ''' <summary>
    ''' Adds lAddQty to a row's PreItemDtlQty when bAdd is True, or removes it otherwise, after
    ''' checking the limits. It then saves the row and recalculates the parents.
    ''' </summary>
    Friend Function MakeAllocateAdd(ByVal bAdd As Boolean, ByVal lKeyID As Integer, ByVal lAddQty As Single) As Boolean
        Dim objSelf As New WMSOutPreItemDtl
        objSelf.SetService(G_objService)
        If objSelf.LoadFromDB(lKeyID) Then
            Dim objPalletDtl As New WMSPalletDtl
            objPalletDtl.SetService(G_objService)
            If objPalletDtl.LoadFromDB(objSelf.PrePalletDtlID) Then
                If bAdd Then
                    ' An addition must fit in the pallet's unallocated count. With PalletInCount
                    ' 20 and AllocateQty 15, at most 5 can be added, so lAddQty 6 is refused.
                    If lAddQty > CType(objPalletDtl.PalletInCount - objPalletDtl.AllocateQty, Single) Then
                        strErrorMsg = "托盘货物最大可配件数" & CStr(objPalletDtl.PalletInCount - objPalletDtl.AllocateQty) & "小于配货件数" & lAddQty & "，不可配货！"
                        Return False
                    End If
                End If
                If bAdd Then
                    ' A zero amount leaves the value unchanged, so the object stays Exist and
                    ' SaveToDB writes nothing but still returns True.
                    objSelf.PreItemDtlQty = objSelf.PreItemDtlQty + lAddQty
                    If Not objSelf.SaveToDB() Then
                        strErrorMsg = objSelf.ErrorMessage
                        Return False
                    End If
                    Call SubCheckTotal(objSelf.InItemID, objSelf.OutPreItemID, objSelf.PrePalletDtlID)
                    Return True
                Else
                    ' A removal cannot exceed the row's current quantity. With 3 allocated,
                    ' cancelling 5 is refused, while cancelling 3 leaves 0.
                    If objSelf.PreItemDtlQty < lAddQty Then
                        strErrorMsg = "OutPreItemDtl已配货件数" & CStr(objSelf.PreItemDtlQty) & "小于取消配货件数" & lAddQty & "，不可取消配货！"
                        Return False
                    End If
                    objSelf.PreItemDtlQty = objSelf.PreItemDtlQty - lAddQty
                    If Not objSelf.SaveToDB() Then
                        strErrorMsg = objSelf.ErrorMessage
                        Return False
                    End If
                    Call SubCheckTotal(objSelf.InItemID, objSelf.OutPreItemID, objSelf.PrePalletDtlID)
                    Return True
                End If
            Else
                strErrorMsg = "OutPreItemDtl装载数据错误！"
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Clears a recorded check on a row, but only when PreChkFlag is 1. The flag, date, person and
    ''' quantity go back to the ClearData defaults, and because each setter marks the loaded row
    ''' Changed, SaveToDB writes them with an UPDATE. Any other flag value, or a row that fails to
    ''' load, returns False with a message.
    ''' </summary>
    Public Function MakeCheckPalletDtl(ByVal lMyOutPreItemDtlID As Integer) As Boolean
        Dim objSelf As New WMSOutPreItemDtl
        objSelf.SetService(G_objService)
        If objSelf.LoadFromDB(lMyOutPreItemDtlID) Then
            If objSelf.PreChkFlag = 1 Then
                objSelf.PreChkFlag = 0
                objSelf.PreChkDate = CDate("1900-01-01")
                objSelf.PreChkPersonNo = ""
                objSelf.PreChkQty = 0
                Return objSelf.SaveToDB()
            Else
                strErrorMsg = "未手持机扫描，不可操作!"
                Return False
            End If
        Else
            strErrorMsg = "装载验托数据错误!"
            Return False
        End If
    End Function

End Class
