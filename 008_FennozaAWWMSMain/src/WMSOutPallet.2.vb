' Maps one row of the WMSOutPallet table onto an object that tracks its own persistence state.
' SetService supplies the connection that every database method uses. LoadFromDB fills the fields
' and marks the object as existing, the property setters then move an existing object to modified,
' and SaveToDB inserts or updates according to that state. Delete first removes the WMSOutBoxDtl
' rows that point at the pallet and then removes the pallet row itself. CheckTotal rebuilds a
' pallet's quantity and cargo lists from its box lines, and also the WMSOutPreItem totals when a
' system setting is on. MakeFromPallet creates an outbound pallet with one box line for each stock
' line of a stored pallet that still has quantity left, then calls CheckTotal.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class WMSOutPallet
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' SaveToDB branches on this value: Unknown inserts, Modified updates, Exist writes nothing,
    ''' and any other value fails. The constructor's ClearData call sets it to Unknown.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.SysObjStatusUnknow
    ''' <summary>
    ''' Some failure paths replace this text and others append to it. ClearData never touches it, so
    ''' text from an earlier failure can still be present after a later call.
    ''' </summary>
    Private strErrorMsg As String = ""

    '物件属性

    Private lOutPalletID As Integer
    ''' <summary>
    ''' ClearData sets these ID fields to -1. For lOutPalletID, -1 means the object has no database
    ''' row yet.
    ''' </summary>
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lPalletID As Integer
    Private strOutPalletFlowCode As String
    Private strOutPalletBarCode As String
    Private strOutPalletBoxBarCode As String
    Private strLocationNo As String
    ''' <summary>
    ''' The quantities are Decimal and reset to 0 by ClearData. CheckTotal recomputes
    ''' OutPalletPcsQty in the database as the sum of the pallet's box-line quantities.
    ''' </summary>
    Private cOutPalletPcsQty As Decimal
    Private cOutPalletPkgQty As Decimal
    Private cOutPalletWTQty As Decimal
    Private cOutPalletVolQty As Decimal
    Private cOutPalletOwnWTQty As Decimal
    Private strOutPalletCargoNos As String
    Private strOutPalletCargoNames As String
    Private lAddType As Integer
    Private lOverFlag As Integer
    ''' <summary>
    ''' ClearData sets both date fields to 1900-01-01, so an unset date is still written as a real
    ''' value by the insert and update statements.
    ''' </summary>
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strOutPalletNote As String

    Public Sub New()
        ' A new object starts with no row: its ID is -1 and its status is Unknown, so the first
        ' SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '传入服务

    '设定服务
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only while it reports a live connection. Otherwise the call
        ' returns False and the previously stored service is kept. Every method that reaches the
        ' database goes through G_objService, so this call has to succeed first.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '物件状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get

        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. A caller can use this to
            ' force Exist or Modified and so decide what SaveToDB will do.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '编号
    Public Property OutPalletID() As Integer
        Get
            Return lOutPalletID
        End Get

        Set(ByVal Value As Integer)
            ' This is the only data setter that never calls ChangeObjStatus, so assigning a key
            ' does not by itself make SaveToDB write anything. The key is read by LoadFromDB,
            ' CopyFromDB, Delete and the Where clause of GetUpdateSQL.
            lOutPalletID = Value
        End Set
    End Property

    '出库预发布编号
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get

        Set(ByVal Value As Integer)
            ' The status moves only when the value really changes. For example, if a loaded row
            ' has OutPreMainID 12, assigning 12 again leaves it at Exist and SaveToDB writes
            ' nothing.
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出库编号
    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get

        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '托板编号
    Public Property PalletID() As Integer
        Get
            Return lPalletID
        End Get

        Set(ByVal Value As Integer)
            If lPalletID <> Value Then
                lPalletID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '流水号
    Public Property OutPalletFlowCode() As String
        Get
            Return strOutPalletFlowCode
        End Get

        Set(ByVal Value As String)
            ' Each setter below follows the same pattern: compare with the stored value, store the
            ' new one, then let ChangeObjStatus turn Exist into Modified.
            If strOutPalletFlowCode <> Value Then
                strOutPalletFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出库托板条码
    Public Property OutPalletBarCode() As String
        Get
            Return strOutPalletBarCode
        End Get

        Set(ByVal Value As String)
            If strOutPalletBarCode <> Value Then
                strOutPalletBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '箱子条码
    Public Property OutPalletBoxBarCode() As String
        Get
            Return strOutPalletBoxBarCode
        End Get

        Set(ByVal Value As String)
            If strOutPalletBoxBarCode <> Value Then
                strOutPalletBoxBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '库位代码
    Public Property LocationNo() As String
        Get
            Return strLocationNo
        End Get

        Set(ByVal Value As String)
            If strLocationNo <> Value Then
                strLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '托板数
    Public Property OutPalletPcsQty() As Decimal
        Get
            Return cOutPalletPcsQty
        End Get

        Set(ByVal Value As Decimal)
            ' Decimal comparison is exact, so 5 and 5.00 count as equal and do not mark the object
            ' modified.
            If cOutPalletPcsQty <> Value Then
                cOutPalletPcsQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '托板件数
    Public Property OutPalletPkgQty() As Decimal
        Get
            Return cOutPalletPkgQty
        End Get

        Set(ByVal Value As Decimal)
            If cOutPalletPkgQty <> Value Then
                cOutPalletPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '托板重量
    Public Property OutPalletWTQty() As Decimal
        Get
            Return cOutPalletWTQty
        End Get

        Set(ByVal Value As Decimal)
            If cOutPalletWTQty <> Value Then
                cOutPalletWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '体积
    Public Property OutPalletVolQty() As Decimal
        Get
            Return cOutPalletVolQty
        End Get

        Set(ByVal Value As Decimal)
            If cOutPalletVolQty <> Value Then
                cOutPalletVolQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '自重量
    Public Property OutPalletOwnWTQty() As Decimal
        Get
            Return cOutPalletOwnWTQty
        End Get

        Set(ByVal Value As Decimal)
            If cOutPalletOwnWTQty <> Value Then
                cOutPalletOwnWTQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物编码
    Public Property OutPalletCargoNos() As String
        Get
            Return strOutPalletCargoNos
        End Get

        Set(ByVal Value As String)
            If strOutPalletCargoNos <> Value Then
                strOutPalletCargoNos = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物名称
    Public Property OutPalletCargoNames() As String
        Get
            Return strOutPalletCargoNames
        End Get

        Set(ByVal Value As String)
            If strOutPalletCargoNames <> Value Then
                strOutPalletCargoNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '添加类型
    Public Property AddType() As Integer
        Get
            Return lAddType
        End Get

        Set(ByVal Value As Integer)
            If lAddType <> Value Then
                lAddType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '复核标记
    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get

        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '复核时间
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get

        Set(ByVal Value As Date)
            ' Date comparison includes the time part, so assigning Now always counts as a change.
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '复核员工号
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get

        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单时间
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get

        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单员工号
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get

        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '备注
    Public Property OutPalletNote() As String
        Get
            Return strOutPalletNote
        End Get

        Set(ByVal Value As String)
            If strOutPalletNote <> Value Then
                strOutPalletNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '从数据库中装载一个对象,成功为真
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears the object and returns False.
        On Error GoTo L1

        ' With no key given (or a negative one), the object's own ID is used. After ClearData that
        ' ID is -1, so the function exits and returns False without touching the database or the
        ' error text.
        If lKey < 0 Then
            lKey = lOutPalletID
        End If
        If lKey < 0 Then
            Exit Function '装载键无效
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB already copies OutPalletID from the row. Assigning lKey here keeps
            ' the ID equal to the key that was asked for.
            If LoadDataFromDB(lKey) Then
                lOutPalletID = lKey
                LoadFromDB = True
            Else
                GoTo L1 '装载失败
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1 '没有数据库联结
        End If

        ' This is reached only when the row was read, so a loaded object always ends up as Exist.
        lObjStatus = SysObjStatusConstants.SysObjStatusExist
        Exit Function

L1:
        ' A failed load wipes every field, including any values loaded earlier, and puts the
        ' status back to Unknown with ID -1.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    'Load based on existing object.
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' As with LoadFromDB, a missing key falls back to the object's own ID, and -1 makes the
        ' copy fail at once.
        If lKey < 0 Then
            lKey = lOutPalletID
        End If
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function '装载键无效
        End If
        ' When this key is already loaded, the fields are kept; as on the reload path, the ID is
        ' set to -1 and the status drops to unknown, so the next SaveToDB inserts a new row.
        If (lKey = lOutPalletID) And (lObjStatus = SysObjStatusConstants.SysObjStatusExist) Then
            lOutPalletID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusUnknow
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lOutPalletID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusUnknow

            CopyFromDB = True
        Else
            CopyFromDB = False '装载失败
        End If

    End Function

    '保存到数据库中,成功为真
    Public Function SaveToDB() As Boolean
        ' Any runtime error jumps to L2, which appends the error text and returns False without
        ' changing the status.
        On Error GoTo L2
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            '存在数据库联结服务
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusUnknow '新对象
                    ' A new pallet with no flow code gets one from the service's flow-number
                    ' generator before the insert statement is built, so the generated code is
                    ' stored in the row.
                    If strOutPalletFlowCode.Length = 0 Then
                        strOutPalletFlowCode = G_objService.FL_GenerateFlowNo(1005, "")
                    End If
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key. Only a value above 0
                    ' counts as success.
                    lOutPalletID = G_objService.DB_GetInsertID(strSQL, False)

                    If lOutPalletID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusExist
                        SaveToDB = True
                        Exit Function
                    Else
                        '保存失败
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.SysObjStatusModified '修改后的对象
                    strSQL = GetUpdateSQL()
                    ' The update rewrites every column of the row whose ID is lOutPalletID. After
                    ' success the object is back at Exist, so saving again does nothing until
                    ' another field changes.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusExist
                        SaveToDB = True
                        Exit Function
                    Else
                        '保存失败
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unchanged object returns True without any database work.
                Case SysObjStatusConstants.SysObjStatusExist '存在数据库中的对象，没有更改
                    SaveToDB = True  '不需要保存
                ' Temp and any other status reach this branch, so SaveToDB fails for them.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            '不存在数据库联结服务
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:

        strErrorMsg = strErrorMsg & ErrorToString()

        SaveToDB = False
    End Function

    '删除数据库中的某一对象,成功为真
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which returns False and leaves the fields as they were.
        On Error GoTo L1

        Dim strSQL As String

        ' With no key given, the object's own ID is used. An ID of -1 fails here with a message
        ' and no database call.
        If lKey < 0 Then
            lKey = lOutPalletID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function '装载键无效
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            '存在数据库联结服务

            Dim objWMSOutBoxDtl As New WMSOutBoxDtl
            Dim rsDelete As ADODB.Recordset

            Call objWMSOutBoxDtl.SetService(G_objService)

            ' The box lines are deleted first, one at a time, through WMSOutBoxDtl.Delete, so each
            ' line goes through that class's own delete logic.
            rsDelete = G_objService.DB_ExecSelectSQL("Select OutBoxDtlID From WMSOutBoxDtl Where OutPalletID=" & CStr(lKey), False)
            Do While Not rsDelete.EOF
                ' If a box line fails to delete, the function returns False at once. Lines deleted
                ' before it stay deleted, the pallet row remains, and this object's fields are
                ' unchanged.
                If Not objWMSOutBoxDtl.Delete(CInt(rsDelete.Fields("OutBoxDtlID").Value)) Then
                    strErrorMsg = "删除WMSOutBoxDtl错误!" & objWMSOutBoxDtl.ErrorMessage
                    Exit Function
                End If

                rsDelete.MoveNext()
            Loop

            ' The pallet row is deleted only after every box line is gone.
            strSQL = "Delete From WMSOutPallet" & _
                         " Where OutPalletID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusUnknow
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1 '删除失败
            End If

            Delete = True
        Else
            '不存在数据库联结服务
            strErrorMsg = "没有数据库联结!"
            GoTo L1 '没有数据库联结
        End If

        ' After a successful delete the object is cleared: ID -1 and status Unknown, so a later
        ' SaveToDB would insert a fresh row.
        ClearData()
        Exit Function

L1:

        strErrorMsg = strErrorMsg & ErrorToString()

        Delete = False
    End Function

    '从数据库中装载一个对象,成功为真
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' The caller sets the ID and status. This method only copies column values into the fields
        ' and reports whether a row was found.
        On Error GoTo L0

        Dim rs As ADODB.Recordset

        rs = G_objService.DB_ExecSelectSQL("Select * From WMSOutPallet" & _
                           " Where OutPalletID = " & CStr(lKey), False)

        ' No matching row returns False without setting an error. LoadFromDB then clears the
        ' object.
        If rs.EOF Then
            '没有该对象
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Integer and decimal columns pass through SB_MyVal, text columns through SB_MyTrim, and
        ' dates through DB_MyDate, so every field is filled from the service's converters and not
        ' straight from the Variant.
        lOutPalletID = G_objService.SB_MyVal(rs.Fields("OutPalletID").Value)
        lOutPreMainID = G_objService.SB_MyVal(rs.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(rs.Fields("OutMainID").Value)
        lPalletID = G_objService.SB_MyVal(rs.Fields("PalletID").Value)
        strOutPalletFlowCode = G_objService.SB_MyTrim(rs.Fields("OutPalletFlowCode").Value)
        strOutPalletBarCode = G_objService.SB_MyTrim(rs.Fields("OutPalletBarCode").Value)
        strOutPalletBoxBarCode = G_objService.SB_MyTrim(rs.Fields("OutPalletBoxBarCode").Value)
        strLocationNo = G_objService.SB_MyTrim(rs.Fields("LocationNo").Value)
        cOutPalletPcsQty = G_objService.SB_MyVal(rs.Fields("OutPalletPcsQty").Value)
        cOutPalletPkgQty = G_objService.SB_MyVal(rs.Fields("OutPalletPkgQty").Value)
        cOutPalletWTQty = G_objService.SB_MyVal(rs.Fields("OutPalletWTQty").Value)
        cOutPalletVolQty = G_objService.SB_MyVal(rs.Fields("OutPalletVolQty").Value)
        cOutPalletOwnWTQty = G_objService.SB_MyVal(rs.Fields("OutPalletOwnWTQty").Value)
        strOutPalletCargoNos = G_objService.SB_MyTrim(rs.Fields("OutPalletCargoNos").Value)
        strOutPalletCargoNames = G_objService.SB_MyTrim(rs.Fields("OutPalletCargoNames").Value)
        lAddType = G_objService.SB_MyVal(rs.Fields("AddType").Value)
        lOverFlag = G_objService.SB_MyVal(rs.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rs.Fields("OverPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        strOutPalletNote = G_objService.SB_MyTrim(rs.Fields("OutPalletNote").Value)
        rs.Close()

        Exit Function

L0:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, so an error raised
        ' before or after the query does not leave it open.
        If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False
    End Function

    '获取更新语句
    Private Function GetUpdateSQL() As String
        ' Every column except OutPalletID is written from the current fields. Text passes through
        ' SB_FormatSQLString, numbers through CStr, and dates through a fixed format.
        Dim strSQL As String

        strSQL = "Update WMSOutPallet Set "
        strSQL = strSQL & "OutPreMainID=" & CStr(lOutPreMainID) & ","
        strSQL = strSQL & "OutMainID=" & CStr(lOutMainID) & ","
        strSQL = strSQL & "PalletID=" & CStr(lPalletID) & ","
        strSQL = strSQL & "OutPalletFlowCode='" & G_objService.SB_FormatSQLString(strOutPalletFlowCode) & "',"
        strSQL = strSQL & "OutPalletBarCode='" & G_objService.SB_FormatSQLString(strOutPalletBarCode) & "',"
        strSQL = strSQL & "OutPalletBoxBarCode='" & G_objService.SB_FormatSQLString(strOutPalletBoxBarCode) & "',"
        strSQL = strSQL & "LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & "OutPalletPcsQty=" & CStr(cOutPalletPcsQty) & ","
        strSQL = strSQL & "OutPalletPkgQty=" & CStr(cOutPalletPkgQty) & ","
        strSQL = strSQL & "OutPalletWTQty=" & CStr(cOutPalletWTQty) & ","
        strSQL = strSQL & "OutPalletVolQty=" & CStr(cOutPalletVolQty) & ","
        strSQL = strSQL & "OutPalletOwnWTQty=" & CStr(cOutPalletOwnWTQty) & ","
        strSQL = strSQL & "OutPalletCargoNos='" & G_objService.SB_FormatSQLString(strOutPalletCargoNos) & "',"
        strSQL = strSQL & "OutPalletCargoNames='" & G_objService.SB_FormatSQLString(strOutPalletCargoNames) & "',"
        strSQL = strSQL & "AddType=" & CStr(lAddType) & ","
        strSQL = strSQL & "OverFlag=" & CStr(lOverFlag) & ","
        ' A date left at the ClearData default is written as '1900-01-01 00:00:00'.
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutPalletNote='" & G_objService.SB_FormatSQLString(strOutPalletNote) & "'"
        ' The row is chosen by lOutPalletID, so the ID must still be the key of the loaded row
        ' when a Modified object is saved.
        strSQL = strSQL & " Where OutPalletID=" & CStr(lOutPalletID)
        GetUpdateSQL = strSQL
    End Function

    '获取插入数据语句
    Private Function GetInsertSQL() As String
        ' OutPalletID is left out so the database assigns it. The column list and the value list
        ' below must keep the same order and count, 21 entries each.
        Dim strSQL As String

        strSQL = "Insert Into WMSOutPallet ("
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "PalletID,"
        strSQL = strSQL & "OutPalletFlowCode,"
        strSQL = strSQL & "OutPalletBarCode,"
        strSQL = strSQL & "OutPalletBoxBarCode,"
        strSQL = strSQL & "LocationNo,"
        strSQL = strSQL & "OutPalletPcsQty,"
        strSQL = strSQL & "OutPalletPkgQty,"
        strSQL = strSQL & "OutPalletWTQty,"
        strSQL = strSQL & "OutPalletVolQty,"
        strSQL = strSQL & "OutPalletOwnWTQty,"
        strSQL = strSQL & "OutPalletCargoNos,"
        strSQL = strSQL & "OutPalletCargoNames,"
        strSQL = strSQL & "AddType,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutPalletNote"
        strSQL = strSQL & ") Values("
        ' The values follow the column list position by position. For example, the third value,
        ' lPalletID, fills PalletID.
        strSQL = strSQL & CStr(lOutPreMainID) & ","
        strSQL = strSQL & CStr(lOutMainID) & ","
        strSQL = strSQL & CStr(lPalletID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletFlowCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletBoxBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocationNo) & "',"
        strSQL = strSQL & CStr(cOutPalletPcsQty) & ","
        strSQL = strSQL & CStr(cOutPalletPkgQty) & ","
        strSQL = strSQL & CStr(cOutPalletWTQty) & ","
        strSQL = strSQL & CStr(cOutPalletVolQty) & ","
        strSQL = strSQL & CStr(cOutPalletOwnWTQty) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletCargoNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletCargoNames) & "',"
        strSQL = strSQL & CStr(lAddType) & ","
        strSQL = strSQL & CStr(lOverFlag) & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPalletNote) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    '清除对象中的数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The error text is kept. Everything else goes back to the state of a new object: Unknown
        ' status, IDs -1, empty strings, zero quantities and amounts, and 1900-01-01 dates.
        lObjStatus = SysObjStatusConstants.SysObjStatusUnknow
        lOutPalletID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        lPalletID = -1
        strOutPalletFlowCode = ""
        strOutPalletBarCode = ""
        strOutPalletBoxBarCode = ""
        strLocationNo = ""
        cOutPalletPcsQty = 0
        cOutPalletPkgQty = 0
        cOutPalletWTQty = 0
        cOutPalletVolQty = 0
        cOutPalletOwnWTQty = 0
        strOutPalletCargoNos = ""
        strOutPalletCargoNames = ""
        lAddType = 0
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strOutPalletNote = ""

    End Sub

    '设置默认信息
    Private Sub SetDefaultNew()
        ' A new object starts from exactly the same values as a cleared one.
        ClearData()
    End Sub

    '修改对象
    Private Sub ChangeObjStatus()
        ' Only Exist becomes Modified. An Unknown object stays Unknown so it is still inserted,
        ' and Modified and Temp are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusUnknow
                Exit Sub
            Case SysObjStatusConstants.SysObjStatusModified
                Exit Sub
            Case SysObjStatusConstants.SysObjStatusExist
                lObjStatus = SysObjStatusConstants.SysObjStatusModified
            Case SysObjStatusConstants.SysObjStatusTemp
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Works from the key alone. It reads the pallet row through a separate instance and writes
    ''' totals straight to the database, so the fields of this object and of that instance are not
    ''' refreshed; reload to see the new totals. Errors are appended to this object's text and
    ''' nothing is returned.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim objWMSOutPallet As New WMSOutPallet
        Dim rsCheckTotal As ADODB.Recordset
        Dim strSQL As String
        Dim strCargoNos As String
        Dim strCargoNames As String

        Call objWMSOutPallet.SetService(G_objService)
        ' The row is loaded only to learn its OutPreMainID. If the load fails, the whole method
        ' does nothing, and the load error stays on the temporary instance.
        If objWMSOutPallet.LoadFromDB(lKeyID) Then

            strCargoNos = ""
            strCargoNames = ""

            ' The *= operator is the legacy outer join, so box lines with no matching MTMaterial
            ' row still appear, with an empty material name. DISTINCT removes repeated cargo/name
            ' pairs.
            strSQL = "Select DISTINCT WMSOutBoxDtl.OutCargoNo,MaterialNameC " & _
                     "From WMSOutBoxDtl,MTMaterial " & _
                     "Where WMSOutBoxDtl.OutCargoNo*=MTMaterial.MaterialNo " & _
                     "And WMSOutBoxDtl.OutPalletID=" & CStr(lKeyID)
            rsCheckTotal = G_objService.DB_ExecSelectSQL(strSQL, False)
            ' Each value is prefixed with two spaces. For example, rows A1 and B2 give "  A1  B2",
            ' with the separator also in front of the first entry.
            Do Until rsCheckTotal.EOF
                strCargoNos = strCargoNos & "  " & G_objService.SB_MyTrim(rsCheckTotal.Fields("OutCargoNo").Value)
                strCargoNames = strCargoNames & "  " & G_objService.SB_MyTrim(rsCheckTotal.Fields("MaterialNameC").Value)
                rsCheckTotal.MoveNext()
            Loop

            '更新出库托板
            strSQL = "Update WMSOutPallet " & _
                     "Set OutPalletPcsQty=(Select ISNULL(SUM(OutCargoQty),0) From WMSOutBoxDtl Where WMSOutBoxDtl.OutPalletID=WMSOutPallet.OutPalletID)," & _
                     "OutPalletCargoNos='" & G_objService.SB_FormatSQLString(strCargoNos) & "'," & _
                     "OutPalletCargoNames='" & G_objService.SB_FormatSQLString(strCargoNames) & "'" & _
                     " Where WMSOutPallet.OutPalletID=" & CStr(lKeyID)
            ' The update sets OutPalletPcsQty to the sum of the pallet's box-line quantities, or 0
            ' when it has none, and replaces both cargo lists. A failed update only adds a
            ' message.
            If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                strErrorMsg = strErrorMsg & "更新出库托板汇总错误!"
            End If

            '更新出库预发布
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21063)) > 0 Then '工作底稿级别,根据箱子信息生成

                ' Runs only when the system value is above 0. For every WMSOutPreItem of the same
                ' OutPreMainID, OutPreItemOutQty becomes the total box quantity of that cargo
                ' number across all pallets under that OutPreMainID, not just this pallet.
                strSQL = "Update WMSOutPreItem " & _
                         "Set OutPreItemOutQty=(Select ISNULL(SUM(OutCargoQty),0) From WMSOutBoxDtl,WMSOutPallet Where WMSOutBoxDtl.OutPalletID=WMSOutPallet.OutPalletID And OutCargoNo=WMSOutPreItem.OutPreItemCargoNo And WMSOutPallet.OutPreMainID=" & CStr(objWMSOutPallet.OutPreMainID) & ")" & _
                         " Where OutPreMainID=" & CStr(objWMSOutPallet.OutPreMainID)
                ' A failure here only adds to the error text, just like the pallet update above.
                If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    strErrorMsg = strErrorMsg & "更新出库预发布汇总错误!"
                End If

            End If

        End If

    End Sub

    '生成箱内明细
    Public Function MakeFromPallet( _
                    ByVal lMyOutPreMainID As Integer, _
                    ByVal lMyPalletID As Integer) As Boolean

        ' The pallet, the new outbound pallet and the box-line writer are separate instances that
        ' share this object's service. This object itself is used only to carry the error text.
        Dim objWMSPallet As New WMSPallet
        Call objWMSPallet.SetService(G_objService)
        Dim objWMSOutPallet As New WMSOutPallet
        Call objWMSOutPallet.SetService(G_objService)
        Dim objWMSOutBoxDtl As New WMSOutBoxDtl
        Call objWMSOutBoxDtl.SetService(G_objService)
        Dim rsMakeItem As ADODB.Recordset
        Dim strSQL As String

        ' A pallet that cannot be loaded stops everything and takes over the pallet object's error
        ' text.
        If objWMSPallet.LoadFromDB(lMyPalletID) Then
            ' Only one outbound pallet may exist for each OutPreMainID and PalletID pair. If a row
            ' exists already, the call fails before anything is written.
            rsMakeItem = G_objService.DB_ExecSelectSQL("Select OutPalletID From WMSOutPallet Where OutPreMainID=" & CStr(lMyOutPreMainID) & " And PalletID=" & CStr(lMyPalletID), False)
            If Not rsMakeItem.EOF Then
                strErrorMsg = "已经出库，不可操作!"
                Return False
            End If

            '生成托板
            objWMSOutPallet.OutPreMainID = lMyOutPreMainID
            ' Each assignment goes into a new object whose status is Unknown, so these values are
            ' stored as-is and SaveToDB inserts a row, generating a flow code along the way.
            objWMSOutPallet.PalletID = lMyPalletID
            objWMSOutPallet.OutPalletBoxBarCode = objWMSPallet.PalletBarCode
            objWMSOutPallet.AddType = 1
            ' AddType 1 marks pallets made by this method. The operator number comes from the
            ' service parameter shown.
            objWMSOutPallet.MakingDate = Now
            objWMSOutPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)

            ' When the insert succeeds, objWMSOutPallet.OutPalletID holds the new key, which every
            ' box line below refers to.
            If objWMSOutPallet.SaveToDB Then

                '更新托板库存

                strSQL = "Select InItemCargoNo,(PalletInCount-WMSPalletDtl.OutPcsQty) AS RestQty " & _
                         "From WMSPalletDtl,WMSInItem " & _
                         "Where WMSPalletDtl.InItemID=WMSInItem.InItemID " & _
                         "And (PalletInCount-WMSPalletDtl.OutPcsQty)>0 And (WMSPalletDtl.PalletID=" & CStr(lMyPalletID) & ")"
                ' Only stock lines with a positive remainder are read. For example, PalletInCount
                ' 50 and OutPcsQty 20 give a RestQty of 30, which becomes that box line's
                ' OutCargoQty, while a line with 50 and 50 is skipped.
                rsMakeItem = G_objService.DB_ExecSelectSQL(strSQL, False)

                Do While Not rsMakeItem.EOF
                    ' A single box-line object is reused for every row, so it is cleared before
                    ' being refilled.
                    objWMSOutBoxDtl.ClearData()
                    objWMSOutBoxDtl.OutPalletID = objWMSOutPallet.OutPalletID
                    objWMSOutBoxDtl.OutCargoNo = G_objService.SB_MyTrim(rsMakeItem.Fields("InItemCargoNo").Value)
                    objWMSOutBoxDtl.OutCargoQty = G_objService.SB_MyVal(rsMakeItem.Fields("RestQty").Value)
                    objWMSOutBoxDtl.MakingDate = Now
                    objWMSOutBoxDtl.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    ' A failed box line ends the call with False. The outbound pallet and any
                    ' lines saved before it stay in the database, and CheckTotal is not run.
                    If Not objWMSOutBoxDtl.SaveToDB() Then
                        strErrorMsg = "保存WMSOutBoxDtl错误!" & objWMSOutBoxDtl.ErrorMessage
                        Return False
                    End If

                    rsMakeItem.MoveNext()
                Loop
            Else
                ' When the outbound pallet cannot be saved, no box lines are made and the pallet's
                ' error text is passed up.
                strErrorMsg = objWMSOutPallet.ErrorMessage
                Return False
            End If

            '更新托板汇总
            Call objWMSOutPallet.CheckTotal(objWMSOutPallet.OutPalletID)

            ' CheckTotal runs on the new pallet's key just before this point. Its errors are
            ' recorded on objWMSOutPallet and not here, so the result is True even if the totals
            ' update failed.
            MakeFromPallet = True

        Else
            ' The pallet load failed, so nothing was written and the loader's message is passed
            ' on.
            strErrorMsg = objWMSPallet.ErrorMessage
            MakeFromPallet = False
        End If

    End Function

End Class
