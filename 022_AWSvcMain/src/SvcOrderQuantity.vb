' Holds one row of the SvcOrderQuantity table (quantity, pallet count, weights, volume, package
' and cargo names) and moves it between memory and the database through g_objService, which
' SetService fills and every database method uses. The lObjStatus field drives persistence:
' ClearData starts the object as New with ID -1, LoadFromDB marks it Loaded, any setter that
' really changes a value turns Loaded into Updated, and SaveToDB chooses insert, update or nothing
' from that status. The database methods report failure by returning False and leaving text in
' ErrorMessage instead of raising errors. After an insert, SaveToDB can also run a second
' statement that records the new ID against a bill key.
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants
Imports CalvoBex.SysConst.SvcIDOrderBillConstants
Public Class SvcOrderQuantity
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state read by SaveToDB. It is set directly by the load, save, delete and clear
    ''' paths, and changed from Loaded to Updated only through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure text for the last failed call. The error handlers append to it, so a message set
    ''' just before a jump is followed by the runtime error text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row this object maps to. A value of -1 means no row yet. The methods that take an
    ''' optional key use this value when they are called without one.
    ''' </summary>
    Private lOrderQuantityID As Int32
    Private lQuantityCount As Decimal     '数量
    Private lConQtyCount As Int32        '托盘数
    Private cWeightCount As Decimal      '重量
    Private cVolumnCount As Decimal      '体积
    Private strPackage As String          '包装种类
    Private strCargoNameC As String       '中文名称
    Private strCargoNameNo As String      '英文名称
    Private cFeeWeightCount As Decimal    '收费重量
    Private strPackageNo As String        '包装代码
    Private cNewWtCount As Decimal        '单位重量
    Private lCargoType As Int32           '写单票货物状态  1:称重  2: 称体积重量 0: 未处理

    ''' <summary>
    ''' ClearData leaves a fresh object in the New state with ID -1, so its first SaveToDB inserts a
    ''' row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    '==联结服务器组件==================================================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            g_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status has no side effects. Callers can force Updated or New here to
            ' make SaveToDB update or insert.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OrderQuantityID() As Int32
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal Value As Int32)
            lOrderQuantityID = Value
        End Set
    End Property

    Public Property QuantityCount() As Decimal
        Get
            QuantityCount = lQuantityCount
        End Get
        Set(ByVal Value As Decimal)
            ' The setters compare before storing, so assigning an unchanged value keeps a Loaded
            ' object Loaded and SaveToDB then writes nothing.
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConQtyCount() As Int32
        Get
            ConQtyCount = lConQtyCount
        End Get
        Set(ByVal Value As Int32)
            If lConQtyCount <> Value Then
                lConQtyCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WeightCount() As Decimal
        Get
            WeightCount = cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeightCount <> Value Then
                cWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VolumnCount() As Decimal
        Get
            VolumnCount = cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Package() As String
        Get
            Package = strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameNo() As String
        Get
            CargoNameNo = strCargoNameNo
        End Get
        Set(ByVal Value As String)
            If strCargoNameNo <> Value Then
                strCargoNameNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeWeightCount() As Decimal
        Get
            FeeWeightCount = cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NewWtCount() As Decimal
        Get
            NewWtCount = cNewWtCount
        End Get
        Set(ByVal Value As Decimal)
            If cNewWtCount <> Value Then
                cNewWtCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoType() As Int32
        Get
            CargoType = lCargoType
        End Get
        Set(ByVal Value As Int32)
            If lCargoType <> Value Then
                lCargoType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' With the default key of -1 the current ID is reloaded. If that ID is also negative the call
    ''' returns False at once, leaving the data and ErrorMessage untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        Dim bSucc As Boolean

        If lKey < 0 Then lKey = lOrderQuantityID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        bSucc = False
        ' LoadDataFromDB fills the fields but not the key, so the ID is assigned here only after a
        ' row was found.
        If g_objService.DB_IsConnect Then
            bSucc = LoadDataFromDB(lKey)
            If bSucc Then
                lOrderQuantityID = lKey
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = ObjectStatusLoaded
        LoadFromDB = bSucc
        Exit Function
' Every failure clears the object back to New with ID -1, so a failed reload discards the values
' that were held before the call.
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Makes this object a detached copy of a stored row. Its ID becomes -1 and its status New, so
    ''' the next SaveToDB inserts a second row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lOrderQuantityID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderQuantityID And lObjStatus = ObjectStatusLoaded Then
            lOrderQuantityID = -1
            lObjStatus = ObjectStatusNew
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                lOrderQuantityID = -1
                lObjStatus = ObjectStatusNew
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' lFromType below zero skips the link step. lQtyType 0 links through bCQuantityID and 1
    ''' through bPQuantityID, and any other value builds no link statement, so only the row is
    ''' inserted.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Int32, ByVal lBillKey As Int32, ByVal lQtyType As Int32) As Boolean
        Dim bSucc As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If g_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case ObjectStatusNew
                    '新增记录
                    Call ConvertData()
                    strSQL = GetInsertSQL()
                    ' The insert SQL has no ID column, so the database assigns the key and
                    ' DB_GetInsertID returns it. A result of 0 or less is treated as a failed
                    ' insert.
                    lOrderQuantityID = g_objService.DB_GetInsertID(strSQL, False)

                    '写入成功
                    If lOrderQuantityID > 0 Then
                        ' The status becomes Loaded before the link step. If the link statement
                        ' then fails, the inserted row and its new ID stay on the object while the
                        ' call returns False.
                        lObjStatus = ObjectStatusLoaded
                        bSucc = True

                        '更新调用关系
                        Dim strLinkContent As String = ""
                        If lFromType >= 0 Then
                            Select Case lQtyType
                                Case 0
                                    strLinkContent = GetSetIDsString(g_objService, lFromType, bCQuantityID, lBillKey, lOrderQuantityID)
                                Case 1
                                    strLinkContent = GetSetIDsString(g_objService, lFromType, bPQuantityID, lBillKey, lOrderQuantityID)
                            End Select
                            ' An empty string from GetSetIDsString means there is nothing to link,
                            ' and the insert alone counts as success.
                            If strLinkContent <> "" Then
                                If Not g_objService.DB_ExecUpdateSQL(strLinkContent, False) Then
                                    strErrorMsg = "关联单据错误!"
                                    GoTo L1
                                End If
                            End If
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case ObjectStatusUpdated
                    '修改记录
                    Call ConvertData()
                    strSQL = GetUpdateSQL()
                    If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = ObjectStatusLoaded
                        bSucc = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A Loaded object has nothing pending, so this is a successful no-op.
                Case ObjectStatusLoaded
                    '数据已经保存
                    bSucc = True
                ' ObjectStatusEmpty and any other value end here, because only New, Updated and
                ' Loaded have a save path.
                Case Else

                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bSucc
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The key argument picks the row to delete. Whatever key is used, a successful delete also
    ''' clears this object's fields and sets its ID to -1. For example, an object holding ID 7
    ''' called with Delete(9) removes row 9 and is still emptied.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bSucc As Boolean
        Dim strSQL As String

        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderQuantityID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bSucc = False

        If g_objService.DB_IsConnect Then
            strSQL = "Delete SvcOrderQuantity Where OrderQuantityID= " & lKey
            If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = ObjectStatusNew
                bSucc = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bSucc = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData()

        Delete = bSucc
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    ''' <summary>
    ''' Reads the fields of one row by key. A missing row returns False without setting
    ''' ErrorMessage, and LoadFromDB then clears the object. Numbers pass through SB_MyVal and text
    ''' through SB_MyTrim.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rsTmp As ADODB.Recordset
        Dim bFind As Boolean

        On Error GoTo L0
        rsTmp = g_objService.DB_ExecSelectSQL("Select * From SvcOrderQuantity Where OrderQuantityID = " & lKey, False)
        If rsTmp.EOF Then
            rsTmp.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        bFind = True
        lQuantityCount = g_objService.SB_MyVal(rsTmp.Fields("QuantityCount").Value)
        lConQtyCount = g_objService.SB_MyVal(rsTmp.Fields("ConQtyCount").Value)
        cWeightCount = g_objService.SB_MyVal(rsTmp.Fields("WeightCount").Value)
        cVolumnCount = g_objService.SB_MyVal(rsTmp.Fields("VolumnCount").Value)
        strPackage = g_objService.SB_MyTrim(rsTmp.Fields("Package").Value)
        strCargoNameC = g_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
        strCargoNameNo = g_objService.SB_MyTrim(rsTmp.Fields("CargoNameNo").Value)
        cFeeWeightCount = g_objService.SB_MyVal(rsTmp.Fields("FeeWeightCount").Value)
        strPackageNo = g_objService.SB_MyTrim(rsTmp.Fields("PackageNo").Value)
        cNewWtCount = g_objService.SB_MyVal(rsTmp.Fields("NewWtCount").Value)
        lCargoType = g_objService.SB_MyVal(rsTmp.Fields("CargoType").Value)

        rsTmp.Close()

        LoadDataFromDB = bFind
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if the query got as far as opening it. If the error came
        ' from the select itself, rsTmp may never have been assigned.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        LoadDataFromDB = False
    End Function


    ''' <summary>
    ''' Numbers are written unquoted, and text columns are quoted after passing through
    ''' SB_FormatSQLString. The row is found by the current ID, so this statement only makes sense
    ''' for an object whose ID came from a load or an insert.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderQuantity Set "
        strSQL = strSQL & "QuantityCount=" & lQuantityCount & ","
        strSQL = strSQL & "ConQtyCount=" & lConQtyCount & ","
        strSQL = strSQL & "WeightCount=" & cWeightCount & ","
        strSQL = strSQL & "VolumnCount=" & cVolumnCount & ","
        strSQL = strSQL & "Package='" & g_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "CargoNameC='" & g_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "CargoNameNo='" & g_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & "FeeWeightCount=" & cFeeWeightCount & ","
        strSQL = strSQL & "PackageNo='" & g_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "NewWtCount=" & cNewWtCount & ","
        strSQL = strSQL & "CargoType=" & lCargoType & ""
        strSQL = strSQL & " Where OrderQuantityID=" & lOrderQuantityID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the values list must stay in the same order. Adding a field means adding
    ''' it at the same position in both lists, and also in GetUpdateSQL and LoadDataFromDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderQuantity ("
        strSQL = strSQL & "QuantityCount,"
        strSQL = strSQL & "ConQtyCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "CargoNameNo,"
        strSQL = strSQL & "FeeWeightCount,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "NewWtCount,"
        strSQL = strSQL & "CargoType"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lQuantityCount & ","
        strSQL = strSQL & lConQtyCount & ","
        strSQL = strSQL & cWeightCount & ","
        strSQL = strSQL & cVolumnCount & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & cFeeWeightCount & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & cNewWtCount & ","
        strSQL = strSQL & lCargoType & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' With bCopy set to True the cargo descriptions and measures are kept, but the quantity is
    ''' still zeroed and the key and status are reset. The object then saves as a new row.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
            strPackage = ""
            strCargoNameC = ""
            strCargoNameNo = ""
            lQuantityCount = 0
            lConQtyCount = 0
            cWeightCount = 0
            cVolumnCount = 0
            cFeeWeightCount = 0
            strPackageNo = ""
            cNewWtCount = 0
            lCargoType = 0
        End If
        ' The quantity is reset on both paths, so a bCopy clear never carries the quantity across.
        lQuantityCount = 0 '数量
        lObjStatus = ObjectStatusNew
        lOrderQuantityID = -1
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub


    ''' <summary>
    ''' Only Loaded becomes Updated. A New object stays New so that it is still inserted, and Empty
    ''' and Updated stay unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case ObjectStatusEmpty
            Case ObjectStatusNew
            Case ObjectStatusLoaded
                lObjStatus = ObjectStatusUpdated
            Case ObjectStatusUpdated
        End Select
    End Sub

    ''' <summary>
    ''' Fills a missing package name from its code. When PackageNo is set and Package is empty, the
    ''' name is taken from the bPackage maintenance list, and a name that is already set is never
    ''' overwritten.
    ''' </summary>
    Private Sub ConvertData()
        If Len(strPackageNo) > 0 And strPackage.Length = 0 Then
            strPackage = g_objService.MT_GetFieldContent(MaintainTypeConstants.bPackage, strPackageNo)
        End If
    End Sub
End Class
