' Wraps one SvcOrderContainer row (a container line of an order bill) as an object that loads,
' inserts, updates and deletes itself through the shared G_objService connection. lObjStatus
' drives SaveToDB: the constructor and ClearData start at New, a successful load sets DBValue, and
' property setters that change a value move DBValue to EditFromDB. SetService must succeed, or
' G_objService must already be connected, before any database method is called. MakingConBill
' creates one SvcConBill per container and stores the last ConBill ID back on the row.
' AddToOrderSea and AddToTruck roll every container row of an order bill or truck bill up into
' summary text on the related records.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Partial Public Class SvcOrderContainer
    Inherits SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that selects the SaveToDB branch: New inserts, EditFromDB updates, DBValue
    ''' saves nothing, and any other state is rejected.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text is appended here and never reset by this class, so earlier messages stay in front
    ''' of newer ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row; ClearData sets it to -1, and the load, copy and delete methods use
    ''' it when no key is passed.
    ''' </summary>
    Private lOrderContainerID As Integer
    Private lOrderBillID As Integer
    ''' <summary>
    ''' These two strings may hold several codes separated by vbCrLf; MakingConBill splits them into
    ''' one code per container.
    ''' </summary>
    Private strContainerTypeNo As String
    Private lContainerCount As Integer
    Private strContainerCode As String
    Private strSealCode As String
    Private lHBillID As Integer
    ''' <summary>
    ''' Set by MakingConBill; DeleteContainer also deletes the linked SvcConBill and SvcConDetail
    ''' rows when this is greater than 0.
    ''' </summary>
    Private lConBillID As Integer
    Private lTrkCarBillID As Integer
    ''' <summary>
    ''' AddToTruck exits when this is below 0, so a value of 0 still runs its query.
    ''' </summary>
    Private lTruckBillID As Integer
    Private lConMConID As Integer
    Private strEIRCode As String
    Private lStatusCon As Integer
    ''' <summary>
    ''' Each new instance starts with default field values and status New, so its first SaveToDB
    ''' inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub
    '----服务
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The server is stored only when it reports a live connection; on False, G_objService
        ' keeps its previous value.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' ChangeObjStatus runs first but its result is then overwritten, so the net effect is
            ' simply that the status becomes Value.
            If lObjStatus <> Value Then
                ChangeObjStatus()
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus, so changing the key alone
    ''' does not mark the object edited; the next update uses the new key in its WHERE clause.
    ''' </summary>
    Public Property OrderContainerID() As Integer
        Get
            OrderContainerID = lOrderContainerID
        End Get
        Set(ByVal Value As Integer)
            lOrderContainerID = Value
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Setters mark the object edited only when the value really changes, so assigning the
            ' same value to a loaded object leaves it at DBValue and SaveToDB issues no SQL.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerCount() As Integer
        Get
            ContainerCount = lContainerCount
        End Get
        Set(ByVal Value As Integer)
            If lContainerCount <> Value Then
                lContainerCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerCode() As String
        Get
            ContainerCode = strContainerCode
        End Get
        Set(ByVal Value As String)
            If strContainerCode <> Value Then
                strContainerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SealCode() As String
        Get
            SealCode = strSealCode
        End Get
        Set(ByVal Value As String)
            If strSealCode <> Value Then
                strSealCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConMConID() As Integer
        Get
            ConMConID = lConMConID
        End Get
        Set(ByVal Value As Integer)
            If lConMConID <> Value Then
                lConMConID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EIRCode() As String
        Get
            EIRCode = strEIRCode
        End Get
        Set(ByVal Value As String)
            If strEIRCode <> Value Then
                strEIRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StatusCon() As Integer
        Get
            StatusCon = lStatusCon
        End Get
        Set(ByVal Value As Integer)
            If lStatusCon <> Value Then
                lStatusCon = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads one row into the fields; a negative key means the current OrderContainerID is used.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        On Error GoTo LoadFromDB_err

        ' Two checks are needed: the first falls back to the stored key, and the second rejects
        ' the case where the stored key is also negative (for example -1 after ClearData). That
        ' path returns False without an error message.
        If lKey < 0 Then lKey = lOrderContainerID

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect Then
            ' The key is stored only after a successful read, so a missing row never leaves the
            ' object pointing at that key.
            If LoadDataFromDB(lKey) Then
                lOrderContainerID = lKey
                bResult = True
            Else
                GoTo LoadFromDB_err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_err
        End If
        ' Reached only on success; every failure jumps past this line to the error label.
        lObjStatus = SysObjStatusConstants.SysObjStatus_DBValue
        LoadFromDB = bResult
        Exit Function
LoadFromDB_err:
        ' Any failure resets every field to its default, so unsaved edits are lost whenever a load
        ' fails.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the fields are kept, but the key becomes -1 and the
    ''' status New, so SaveToDB inserts a new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderContainerID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderContainerID And (lObjStatus = SysObjStatusConstants.SysObjStatus_DBValue) Then
            lOrderContainerID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else

            If LoadFromDB(lKey) Then
                lOrderContainerID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to lObjStatus. Only a successful insert or update sets status
    ''' DBValue, and each of them calls ExecProcedure with a different second argument (0 after
    ''' insert, 1 after update).
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo SaveToDB_err
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    ' Calls MakeConMCon(-1) only when the system value read for this key is
                    ' positive.
                    If Val(G_objService.DB_GetSystemValue(20070)) > 0 Then
                        MakeConMCon(-1)
                    End If
                    ' Must run before GetInsertSQL, because the insert text reads lHBillID.
                    CheckHBillID()
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the new key; any value of 0 or less is treated as a
                    ' failed insert.
                    lOrderContainerID = G_objService.DB_GetInsertID(strSQL)
                    If lOrderContainerID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_DBValue
                        SaveToDB = True
                        ExecProcedure(G_objService, 29, 0, lOrderContainerID, -1, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_err
                    End If
                Case SysObjStatusConstants.SysObjStatus_EditFromDB
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_DBValue
                        SaveToDB = True
                        ExecProcedure(G_objService, 29, 1, lOrderContainerID, -1, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_err
                    End If
                Case SysObjStatusConstants.SysObjStatus_DBValue
                    SaveToDB = True
                ' Covers EditNew and any unknown state, which are reported as errors instead of
                ' saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_err
        End If
        Exit Function
SaveToDB_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row by key, falling back to the current OrderContainerID. A key of 0 passes the
    ''' check here but is rejected by DeleteContainer, so it ends with the delete-error message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean
        On Error GoTo Delete_err
        If lKey < 0 Then lKey = lOrderContainerID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bResult = False
        If G_objService.DB_IsConnect Then
            ' DeleteContainer reloads the row first, so the fields reflect the database before the
            ' linked rows are removed.
            If DeleteContainer(lKey) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_New
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_err
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_err
        End If
        ' After a successful delete, every field returns to its default and the key to -1, so the
        ' object behaves like a fresh one.
        ClearData()
        Delete = bResult
        Exit Function
Delete_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    '------私有程序
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads a single row by key into the fields without touching the key or the status;
        ' LoadFromDB sets those.
        Dim rs As Recordset
        On Error GoTo LoadDataFromDB_err
        Dim bResult As Boolean
        Dim strSQL As String
        strSQL = "Select * From SvcOrderContainer Where OrderContainerID = " & CStr(lKey)

        rs = G_objService.DB_ExecSelectSQL(strSQL)
        ' No matching row returns False (the function value is never assigned) after closing the
        ' recordset.
        If rs.EOF Then
            bResult = False
            rs.Close()
            Exit Function
        End If
        bResult = True
        ' Each column goes through SB_MyVal or SB_MyTrim before assignment; the order of these
        ' lines does not matter.
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rs.Fields("ContainerTypeNo").Value)
        lContainerCount = G_objService.SB_MyVal(rs.Fields("ContainerCount").Value)
        strContainerCode = G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value)
        strSealCode = G_objService.SB_MyTrim(rs.Fields("SealCode").Value)
        lHBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
        lConBillID = G_objService.SB_MyVal(rs.Fields("ConBillID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rs.Fields("TrkCarBillID").Value)
        lTruckBillID = G_objService.SB_MyVal(rs.Fields("TruckBillID").Value)
        lConMConID = G_objService.SB_MyVal(rs.Fields("ConMConID").Value)
        strEIRCode = G_objService.SB_MyTrim(rs.Fields("EIRCode").Value)
        lStatusCon = G_objService.SB_MyVal(rs.Fields("StatusCon").Value)
        rs.Close()
        LoadDataFromDB = bResult
        Exit Function
LoadDataFromDB_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed here only when it exists and is still open, because an error can
        ' occur before the query returns or after it was closed.
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds an UPDATE covering every column except the key. String fields are quoted after
    ''' SB_FormatSQLString, and numeric fields are inserted with CStr.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderContainer Set "
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "ContainerCount=" & CStr(lContainerCount) & ","
        strSQL = strSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "SealCode='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "ConBillID=" & CStr(lConBillID) & ","
        strSQL = strSQL & "TrkCarBillID=" & CStr(lTrkCarBillID) & ","
        strSQL = strSQL & "TruckBillID=" & CStr(lTruckBillID) & ","
        strSQL = strSQL & "ConMConID=" & CStr(lConMConID) & ","
        strSQL = strSQL & "EIRCode='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & "StatusCon=" & CStr(lStatusCon) & ""

        ' The row is addressed by lOrderContainerID, so changing OrderContainerID on a loaded
        ' object redirects the update.
        strSQL = strSQL & " Where OrderContainerID=" & CStr(lOrderContainerID)
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The column list and the VALUES list must stay in the same order; adding a column means
    ''' editing both halves.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderContainer ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "ContainerCount,"
        strSQL = strSQL & "ContainerCode,"
        strSQL = strSQL & "SealCode,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "ConMConID,"
        strSQL = strSQL & "EIRCode,"
        strSQL = strSQL & "StatusCon"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & CStr(lContainerCount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & CStr(lConBillID) & ","
        strSQL = strSQL & CStr(lTrkCarBillID) & ","
        strSQL = strSQL & CStr(lTruckBillID) & ","
        strSQL = strSQL & CStr(lConMConID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strSQL = strSQL & CStr(lStatusCon) & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its default and sets status New; -1 serves as "no link" for the ID
    ''' fields, matching the &gt; 0 and &lt; 0 tests elsewhere.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatus_New
        lOrderContainerID = -1
        lOrderBillID = -1
        strContainerTypeNo = ""
        lContainerCount = 0
        strContainerCode = ""
        strSealCode = ""
        lHBillID = -1
        lConBillID = -1
        lTrkCarBillID = -1
        lTruckBillID = -1
        lConMConID = -1
        strEIRCode = ""
        lStatusCon = 0
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only DBValue changes, becoming EditFromDB. New and EditNew stay as they are, so editing an
    ''' unsaved object still leads to an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New
            Case SysObjStatusConstants.SysObjStatus_EditFromDB
            Case SysObjStatusConstants.SysObjStatus_DBValue
                lObjStatus = SysObjStatusConstants.SysObjStatus_EditFromDB
            Case SysObjStatusConstants.SysObjStatus_EditNew
        End Select
    End Sub
    ''' <summary>
    ''' Rebuilds the container summary on the order's SvcOrderSea record and on SvcHBill.HBLConChar
    ''' from all container rows of this order bill. Inside this sub, strSealCode and
    ''' strContainerCode are locals that hide the fields of the same name.
    ''' </summary>
    Private Sub AddToOrderSea()
        '装柜信息-托单信息
        Dim bContainer As Boolean
        Dim lConTypeCount As Integer
        Dim blCountChar As Integer
        Dim strSQL As String, rs As New Recordset
        Dim orderSea As New SvcOrderSea
        Dim CountChar As String
        Dim lOrderSeaID As Integer
        Dim lWholePartType As Integer
        Dim strSealCode As String, strContainerCode As String, strConNote As String, blTempConCode As String
        Dim strLastConType As String

        CountChar = ""
        strSealCode = ""
        strContainerCode = ""
        blCountChar = 0
        strConNote = ""
        strLastConType = ""

        orderSea.SetService(G_objService)
        lOrderSeaID = -1
        ' lWholePartType is set only when the order bill row exists, so IsPartType later receives
        ' it only after that lookup.
        If lOrderBillID > 0 Then
            G_objService.DB_GetRecordSet(rs, _
                "Select OrderSeaID,WholePartType From SvcOrderBill Where OrderBillID=" & lOrderBillID)
            If Not rs.EOF Then
                lOrderSeaID = rs.Fields("OrderSeaID").Value
                lWholePartType = rs.Fields("WholePartType").Value
            End If
            rs.Close()
            If lOrderSeaID > 0 Then
                '箱型,箱数,封号,箱号
                strSQL = "Select ContainerTypeNameC,ContainerCount*EqualToCount As TotalCount," & _
                    "SvcOrderContainer.* From SvcOrderContainer,MTContainerType" & _
                    " Where SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo" & _
                    " And (OrderBillID=" & lOrderBillID & ") Order By ContainerTypeNameC"
                ' Rows are sorted by type name, so equal types arrive together and can be grouped
                ' in one pass.
                G_objService.DB_GetRecordSet(rs, strSQL)
                Do While Not rs.EOF
                    ' Sums ContainerCount*EqualToCount over all rows; this total becomes
                    ' orderSea.ContainerCount.
                    blCountChar = blCountChar + G_objService.SB_MyVal(rs.Fields("TotalCount").Value)

                    ' When the type name changes, the finished group is written out. Example: rows
                    ' 20GP×2, 20GP×1, 40HQ×3 give CountChar "20GP X 3 40HQ X 3 ", with the last
                    ' group added after the loop.
                    If strLastConType <> G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value) Then
                        If strLastConType <> "" Then
                            CountChar = CountChar & strLastConType & " X " & lConTypeCount & " "
                        End If
                        strLastConType = G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value)
                        lConTypeCount = G_objService.SB_MyVal(rs.Fields("ContainerCount").Value)
                        bContainer = True
                    Else
                        lConTypeCount = lConTypeCount + G_objService.SB_MyVal(rs.Fields("ContainerCount").Value)
                        bContainer = False
                    End If

                    blTempConCode = G_objService.SB_MyTrim(rs.Fields("SealCode").Value)
                    ' Empty codes are skipped, and each kept code ends with vbCrLf.
                    strSealCode = strSealCode _
                        & IIf(blTempConCode <> "", blTempConCode & vbCrLf, "")

                    blTempConCode = G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value)

                    strContainerCode = strContainerCode _
                        & IIf(blTempConCode <> "", blTempConCode & vbCrLf, "")

                    ' Each row adds one note line such as "20GP X2 C1/S1"; a row without a
                    ' container code contributes only "20GP X2 ".
                    strConNote = strConNote & G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value) & " X" _
                        & G_objService.SB_MyTrim(rs.Fields("ContainerCount").Value) & " " _
                        & IIf(G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value) = "", "", G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value) & "/" & G_objService.SB_MyTrim(rs.Fields("SealCode").Value)) & vbCrLf
                    rs.MoveNext()
                Loop
                ' The final group is added only when its count is positive, so with no rows
                ' CountChar stays empty.
                If lConTypeCount > 0 Then
                    CountChar = CountChar & strLastConType & " X " & lConTypeCount & " "
                End If
                rs.Close()

                If orderSea.LoadFromDB(lOrderSeaID) Then
                    orderSea.AllContainerChar = CountChar
                    orderSea.AllContainerCode = strContainerCode
                    ' Left(..., Len - 2) removes the trailing vbCrLf. Example: "C1" CrLf "C2" CrLf
                    ' becomes "C1" CrLf "C2".
                    If Trim(strContainerCode) <> "" Then
                        orderSea.AllContainerCode = Left(strContainerCode, Len(strContainerCode) - 2)
                    Else
                        orderSea.AllContainerCode = ""
                    End If
                    If Trim(strSealCode) <> "" Then
                        orderSea.AllSealCode = Left(strSealCode, Len(strSealCode) - 2)
                    Else
                        orderSea.AllSealCode = ""
                    End If
                    ' The summed total is stored as its absolute value.
                    orderSea.ContainerCount = Math.Abs(blCountChar)
                    orderSea.SeaConNote = strConNote
                    orderSea.SaveToDB(0, lOrderBillID)
                    Dim seaHSQL As String
                    With G_objService
                        ' Part-type orders get "PART OF " in front of the type summary on every
                        ' SvcHBill row of this order bill.
                        If IsPartType(lWholePartType) Then
                            seaHSQL = "Update SvcHBill Set HBLConChar='PART OF " _
                                & .SB_FormatSQLString(CountChar) _
                                & "' Where SvcHBill.OrderBillID=" & lOrderBillID
                        Else
                            seaHSQL = "Update SvcHBill Set HBLConChar='" _
                                & .SB_FormatSQLString(CountChar) _
                                & "' Where SvcHBill.OrderBillID=" & lOrderBillID
                        End If
                    End With
                    G_objService.DB_ExecSelectSQL(seaHSQL)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives the truck bill the same type-count, container-code and seal-code summary, gathered
    ''' from all container rows with this TruckBillID. It sets no container count or note. The
    ''' locals strSealCode and strContainerCode hide the fields here as well.
    ''' </summary>
    Private Sub AddToTruck()
        '装柜信息-托车信息
        Dim bContainer As Boolean
        Dim lConTypeCount As Integer
        Dim blCountChar As Integer
        Dim strSQL As String, rs As New Recordset
        Dim lastTruck As New SvcTruckBill
        Dim CountChar As String

        Dim strSealCode As String, strContainerCode As String, strConNote As String, blTempConCode As String
        Dim strLastConType As String

        CountChar = ""
        strSealCode = ""
        strContainerCode = ""
        strConNote = ""
        blTempConCode = ""
        strLastConType = ""

        If lTruckBillID < 0 Then Exit Sub

        lastTruck.SetService(G_objService)

        '箱型,箱数,封号,箱号
        strSQL = "Select ContainerTypeNameC,ContainerCount*EqualToCount As TotalCount," & _
            "SvcOrderContainer.* From SvcOrderContainer,MTContainerType" & _
            " Where SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo" & _
            " And (TruckBillID=" & lTruckBillID & ") Order By ContainerTypeNameC"
        G_objService.DB_GetRecordSet(rs, strSQL)
        Do While Not rs.EOF
            blCountChar = blCountChar + G_objService.SB_MyVal(rs.Fields("TotalCount").Value)

            ' The grouping works exactly as in AddToOrderSea and relies on the ORDER BY to keep
            ' equal types adjacent.
            If strLastConType <> G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value) Then
                If strLastConType <> "" Then
                    CountChar = CountChar & strLastConType & " X " & lConTypeCount & " "
                End If
                strLastConType = G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value)
                lConTypeCount = G_objService.SB_MyVal(rs.Fields("ContainerCount").Value)
                bContainer = True
            Else
                lConTypeCount = lConTypeCount + G_objService.SB_MyVal(rs.Fields("ContainerCount").Value)
                bContainer = False
            End If

            blTempConCode = G_objService.SB_MyTrim(rs.Fields("SealCode").Value)
            strSealCode = strSealCode _
                & IIf(blTempConCode <> "", blTempConCode & vbCrLf, "")

            blTempConCode = G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value)

            strContainerCode = strContainerCode _
                & IIf(blTempConCode <> "", blTempConCode & vbCrLf, "")

            strConNote = strConNote & G_objService.SB_MyTrim(rs.Fields("ContainerTypeNameC").Value) & " X" _
                & G_objService.SB_MyTrim(rs.Fields("ContainerCount").Value) & " " _
                & IIf(G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value) = "", "", G_objService.SB_MyTrim(rs.Fields("ContainerCode").Value) & "/" & G_objService.SB_MyTrim(rs.Fields("SealCode").Value)) & vbCrLf
            rs.MoveNext()
        Loop
        If lConTypeCount > 0 Then
            CountChar = CountChar & strLastConType & " X " & lConTypeCount & " "
        End If
        rs.Close()

        If lastTruck.LoadFromDB(lTruckBillID) Then
            lastTruck.TkContainerChar = CountChar
            ' The trailing vbCrLf is removed only when at least one code was collected.
            If Trim(strContainerCode) <> "" Then
                lastTruck.TkContainerCode = Left(strContainerCode, Len(strContainerCode) - 2)
            Else
                lastTruck.TkContainerCode = ""
            End If
            If Trim(strSealCode) <> "" Then
                lastTruck.TkSealCode = Left(strSealCode, Len(strSealCode) - 2)
            Else
                lastTruck.TkSealCode = ""
            End If
            lastTruck.SaveToDB(0, lOrderBillID)
        End If
    End Sub
    ''' <summary>
    ''' Keys below 1 are rejected. The row is loaded first so that lConBillID comes from the
    ''' database; ExecProcedure (second argument 2) runs before the delete statements.
    ''' </summary>
    Private Function DeleteContainer(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim bResult As Boolean
        If lKey < 1 Then
            DeleteContainer = False
            Exit Function
        End If
        If LoadFromDB(lKey) Then

            '调用删除过程,
            ExecProcedure(G_objService, 29, 2, lKey, -1, "", "")

            ' The statements are joined with vbCrLf and sent in a single DB_ExecUpdateSQL call, so
            ' the linked packing rows are deleted together with the container row.
            strSQL = "Delete SvcOrderContainer Where OrderContainerID= " & CStr(lKey) & vbCrLf
            If lConBillID > 0 Then
                strSQL = strSQL & "Delete SvcConBill Where ConBillID= " & CStr(lConBillID) & vbCrLf
                strSQL = strSQL & "Delete SvcConDetail Where ConBillID= " & CStr(lConBillID)
            End If
            bResult = G_objService.DB_ExecUpdateSQL(strSQL)
        Else
            bResult = False
        End If
        DeleteContainer = bResult
    End Function
    ''' <summary>
    ''' Creates one SvcConBill per container in this row and links the last one back through
    ''' ConBillID.
    ''' </summary>
    Public Function MakingConBill(ByVal lConID As Integer) As Boolean
        Dim ConBill As New SvcConBill
        Dim ConDetail As New SvcConDetail
        Dim rs As New Recordset
        Dim strSQL As String
        Dim i As Integer
        ' Reloads when another key is requested or the object is unsaved. A loaded or edited
        ' object with the same key is used as-is, including unsaved edits.
        If lOrderContainerID <> lConID Or lObjStatus = SysObjStatusConstants.SysObjStatus_New Then
            If Not LoadFromDB(lConID) Then
                MakingConBill = False
                Exit Function
            End If
        End If
        ' Refuses to run a second time once a ConBill is linked.
        If lConBillID > 0 Then
            strErrorMsg = "已经生成过装箱单!"
            MakingConBill = False
            Exit Function
        End If
        ConBill.SetService(G_objService)
        ConDetail.SetService(G_objService)
        Dim ConCodes As String, SealCodes As String

        ConCodes = strContainerCode
        SealCodes = strSealCode

        ' Turns the multi-line code lists into comma lists so that item i+1 can be taken per
        ' container.
        ConCodes = Replace(ConCodes, vbCrLf, ",")
        SealCodes = Replace(SealCodes, vbCrLf, ",")
        ' Example: ContainerCount 2 with codes "C1" CrLf "C2" gives ConBill 1 code C1 and ConBill
        ' 2 code C2. A count of 0 or less creates no ConBill.
        For i = 0 To lContainerCount - 1
            ConBill.ClearData()
            ConBill.ContainerTypeNo = strContainerTypeNo
            ConBill.ContainerCode = G_objService.SB_SeperateGetItem(ConCodes, i + 1, ",")
            ConBill.SealCode = G_objService.SB_SeperateGetItem(SealCodes, i + 1, ",")
            ConBill.OrderBillID = lOrderBillID
            ConBill.HBillID = lHBillID
            ConBill.PackingDate = Today

            ' If a save fails partway, the ConBills already saved remain and lConBillID stays
            ' unchanged.
            If Not ConBill.SaveToDB(False) Then
                strErrorMsg = "新增数据错误!"
                MakingConBill = False
                Exit Function
            End If
            ConBill.SetConBillTotal(ConBill.ConBillID)
        Next

        ' Only the last created ConBill's ID is stored.
        lConBillID = ConBill.ConBillID
        ' Updates only the ConBillID column directly and leaves lObjStatus as it was.
        strSQL = "Update SvcOrderContainer Set ConBillID=" & CStr(lConBillID) & " Where OrderContainerID=" & CStr(lOrderContainerID)
        G_objService.DB_ExecSelectSQL(strSQL)
        MakingConBill = True
    End Function
    Private Sub CheckHBillID()
        ' Looks up the house bill only when an order bill is set and no house bill is
        ' linked yet. An existing HBillID is never replaced.
        If lOrderBillID > 0 And lHBillID < 1 Then
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If
    End Sub
End Class
