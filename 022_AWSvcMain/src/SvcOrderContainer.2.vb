' Holds one row of the SvcOrderContainer table in memory and keeps an object status (new, loaded
' or updated) that decides what SaveToDB writes. Every database step goes through the service
' object in G_objService, so SetService must succeed before loading, saving or deleting. Property
' setters move a loaded object to the updated state through ChangeObjStatus. SaveToDB then inserts
' or updates the row and runs the container status-change procedure. Private helpers roll all
' containers of an order bill or truck bill up into summary text on related records, and
' MakingConBill creates packing bills from the container's codes. Failure messages build up in
' strErrorMsg, which ErrorMessage exposes.
Option Strict Off
Option Explicit On

Imports EvaluationEngine
Imports Microsoft.VisualBasic
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports Fennoza.AWCommonObj
Partial Public Class SvcOrderContainer
    Inherits SysBaseCargo
    ''' <summary>
    ''' A new object starts as a blank record in the new state, because SetDefaultNew calls
    ''' ClearData.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The service is stored only when its database reports a connection. On False, any service
    ''' stored earlier is kept, and the database methods below will use that earlier one.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' ChangeObjStatus runs before the assignment, so whatever it changes is overwritten at once.
    ''' The stored status is therefore always the value assigned.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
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
    ''' Unlike the data setters, this one does not call ChangeObjStatus. The value is the key that
    ''' LoadFromDB, CopyFromDB and Delete fall back to, and it forms the Where clause of the update.
    ''' </summary>
    Public Property OrderContainerID() As Integer
        Get
            OrderContainerID = lOrderContainerID
        End Get
        Set(ByVal Value As Integer)
            lOrderContainerID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each data setter from here on stores a value and marks the object changed only when the
    ''' value really differs. Assigning the same value leaves a loaded object in the loaded state,
    ''' so SaveToDB writes nothing.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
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
    ''' A key of -1 means the current OrderContainerID is used. If the key is still negative, the
    ''' function returns the default False and touches neither the fields nor the message. Example:
    ''' LoadFromDB() on an object holding ID 42 reloads row 42.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        Dim bSuccess As Boolean
        If lKey < 0 Then lKey = lOrderContainerID
        If lKey < 0 Then Exit Function

        bSuccess = False
        ' Any failure jumps to L1: no connection, no row found or a runtime error. There ClearData
        ' resets the object to a blank new record with ID -1, so the old contents are lost even
        ' when the load fails.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderContainerID = lKey
                bSuccess = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This line is reached only on success, so the loaded state always means the fields match
        ' a row that was read.
        lObjStatus = SysObjStatusConstants.COM_OBJ_LOADED
        LoadFromDB = bSuccess
        Exit Function
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy. After it succeeds the ID is -1 and the status is
    ''' new, so the next SaveToDB inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bSuccess As Boolean
        If lKey < 0 Then lKey = lOrderContainerID
        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lOrderContainerID And lObjStatus = SysObjStatusConstants.COM_OBJ_LOADED Then
            lOrderContainerID = -1
            lObjStatus = SysObjStatusConstants.COM_OBJ_NEW
            CopyFromDB = True
            Exit Function
        Else
            bSuccess = LoadFromDB(lKey)
            If bSuccess Then
                lOrderContainerID = -1
                lObjStatus = SysObjStatusConstants.COM_OBJ_NEW
                CopyFromDB = True
                Exit Function
            Else
                ' Here LoadFromDB has already cleared the fields and set the error message.
                CopyFromDB = bSuccess
                Exit Function
            End If
        End If

    End Function

    ''' <summary>
    ''' Chooses the action from the status. A new object is inserted, an updated one is updated, a
    ''' loaded one has nothing to write and returns True, and any other status is an error. Both
    ''' write paths set the status to loaded and then run the status-change procedure with the
    ''' matching operation code. The procedure's return value does not affect the result.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.COM_OBJ_NEW
                    ' The system setting is read as a number, and a value above zero enables this
                    ' step. It runs before GetInsertSQL, so any field it changes goes into the
                    ' insert.
                    If Val(G_objService.DB_GetSystemValue(SysSystemID.COM_AUTO_CHECK_CON_MCON)) > 0 Then
                        MakeConMCon(-1)
                    End If
                    ' This must come before GetInsertSQL so that a house bill ID looked up here is
                    ' part of the inserted values.
                    CheckHBillID()
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the new key. Zero or less counts as a failed
                    ' insert, and lOrderContainerID keeps that value.
                    lOrderContainerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderContainerID > 0 Then
                        lObjStatus = SysObjStatusConstants.COM_OBJ_LOADED
                        SaveToDB = True
                        ' The procedure runs only after the row exists, so it receives the new key
                        ' rather than -1.
                        ExecProcedure(G_objService, SysTriggerID.COM_ORDER_CONTAINER_STATUS_CHANGE, SysProcObjOp.COM_OBJ_OP_ADD, lOrderContainerID, -1, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.COM_OBJ_UPDATE
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.COM_OBJ_LOADED
                        SaveToDB = True
                        ExecProcedure(G_objService, SysTriggerID.COM_ORDER_CONTAINER_STATUS_CHANGE, SysProcObjOp.COM_OBJ_OP_UPDATE, lOrderContainerID, -1, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' The loaded state means no setter changed a value since the last load or save.
                Case SysObjStatusConstants.COM_OBJ_LOADED
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
' The error path leaves the status unchanged, so a caller can correct the problem and call
' SaveToDB again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' The key is resolved as in LoadFromDB, but a negative key also sets a message.
    ''' DeleteContainer first loads the target row into this object. Deleting a key other than the
    ''' current one therefore replaces this object's contents. A successful delete ends with
    ''' ClearData.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderContainerID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If G_objService.DB_IsConnect Then
                If DeleteContainer(lKey) Then
                    lObjStatus = SysObjStatusConstants.COM_OBJ_NEW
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
        End If
        ' Reached only on success, leaving a blank new record so the deleted row is not saved back
        ' by mistake.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Fills the data fields from the single row whose key matches. Numeric columns go through
    ''' SB_MyVal and text columns through SB_MyTrim. It does not set the ID or the status;
    ''' LoadFromDB does that after a True result.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoRec As Recordset
        On Error GoTo L0

        adoRec = G_objService.DB_ExecSelectSQL("Select * From SvcOrderContainer Where OrderContainerID = " & lKey, False)
        ' When no row matches, it returns False with the recordset closed and the fields
        ' untouched. LoadFromDB then clears them.
        If adoRec.EOF Then
            LoadDataFromDB = False
            adoRec.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        lOrderBillID = G_objService.SB_MyVal(adoRec.Fields("OrderBillID").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNo").Value)
        lContainerCount = G_objService.SB_MyVal(adoRec.Fields("ContainerCount").Value)
        strContainerCode = G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value)
        strSealCode = G_objService.SB_MyTrim(adoRec.Fields("SealCode").Value)
        lHBillID = G_objService.SB_MyVal(adoRec.Fields("HBillID").Value)
        lConBillID = G_objService.SB_MyVal(adoRec.Fields("ConBillID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(adoRec.Fields("TrkCarBillID").Value)
        lTruckBillID = G_objService.SB_MyVal(adoRec.Fields("TruckBillID").Value)
        lConMConID = G_objService.SB_MyVal(adoRec.Fields("ConMConID").Value)
        strEIRCode = G_objService.SB_MyTrim(adoRec.Fields("EIRCode").Value)
        lStatusCon = G_objService.SB_MyVal(adoRec.Fields("StatusCon").Value)
        adoRec.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it is still open, so an error raised before or after
        ' opening is handled the same way.
        If Not adoRec Is Nothing AndAlso adoRec.State = ObjectStateEnum.adStateOpen Then adoRec.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes every data column from the fields, not just the ones that changed, and keys on
    ''' lOrderContainerID. Text values are passed through SB_FormatSQLString and quoted, while
    ''' integers are put in as they are. Example: OrderBillID 5 and ID 42 give "Update
    ''' SvcOrderContainer Set OrderBillID=5,... Where OrderContainerID=42".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strUpdateSQL As String
        strUpdateSQL = "Update SvcOrderContainer Set "
        strUpdateSQL = strUpdateSQL & "OrderBillID=" & lOrderBillID & ","
        strUpdateSQL = strUpdateSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strUpdateSQL = strUpdateSQL & "ContainerCount=" & lContainerCount & ","
        strUpdateSQL = strUpdateSQL & "ContainerCode='" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strUpdateSQL = strUpdateSQL & "SealCode='" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strUpdateSQL = strUpdateSQL & "HBillID=" & lHBillID & ","
        strUpdateSQL = strUpdateSQL & "ConBillID=" & lConBillID & ","
        strUpdateSQL = strUpdateSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        strUpdateSQL = strUpdateSQL & "TruckBillID=" & lTruckBillID & ","
        strUpdateSQL = strUpdateSQL & "ConMConID=" & lConMConID & ","
        strUpdateSQL = strUpdateSQL & "EIRCode='" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strUpdateSQL = strUpdateSQL & "StatusCon=" & lStatusCon & ""
        strUpdateSQL = strUpdateSQL & " Where OrderContainerID=" & lOrderContainerID
        GetUpdateSQL = strUpdateSQL

    End Function
    ''' <summary>
    ''' The column list and the value list must stay in the same order. OrderContainerID is not in
    ''' the list; the new key is read back through DB_GetInsertID. Unset IDs are written as their -1
    ''' defaults.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strInsertSQL As String
        strInsertSQL = "Insert Into SvcOrderContainer ("
        strInsertSQL = strInsertSQL & "OrderBillID,"
        strInsertSQL = strInsertSQL & "ContainerTypeNo,"
        strInsertSQL = strInsertSQL & "ContainerCount,"
        strInsertSQL = strInsertSQL & "ContainerCode,"
        strInsertSQL = strInsertSQL & "SealCode,"
        strInsertSQL = strInsertSQL & "HBillID,"
        strInsertSQL = strInsertSQL & "ConBillID,"
        strInsertSQL = strInsertSQL & "TrkCarBillID,"
        strInsertSQL = strInsertSQL & "TruckBillID,"
        strInsertSQL = strInsertSQL & "ConMConID,"
        strInsertSQL = strInsertSQL & "EIRCode,"
        strInsertSQL = strInsertSQL & "StatusCon"
        strInsertSQL = strInsertSQL & ") Values("

        strInsertSQL = strInsertSQL & lOrderBillID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strInsertSQL = strInsertSQL & lContainerCount & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strContainerCode) & "',"
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strSealCode) & "',"
        strInsertSQL = strInsertSQL & lHBillID & ","
        strInsertSQL = strInsertSQL & lConBillID & ","
        strInsertSQL = strInsertSQL & lTrkCarBillID & ","
        strInsertSQL = strInsertSQL & lTruckBillID & ","
        strInsertSQL = strInsertSQL & lConMConID & ","
        strInsertSQL = strInsertSQL & "'" & G_objService.SB_FormatSQLString(strEIRCode) & "',"
        strInsertSQL = strInsertSQL & lStatusCon & ""
        strInsertSQL = strInsertSQL & ")"
        GetInsertSQL = strInsertSQL

    End Function

    ''' <summary>
    ''' IDs are reset to -1, which fails the "&gt; 0" and "&lt; 1" checks used elsewhere for "no
    ''' linked record". Counts are reset to 0, strings to empty, and the status to new.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.COM_OBJ_NEW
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
    ''' Only the loaded state moves to updated. A new object stays new, so edits before the first
    ''' save still end in an insert; the updated and deleted states stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysObjStatusConstants.COM_OBJ_NEW
            Case SysObjStatusConstants.COM_OBJ_UPDATE
            Case SysObjStatusConstants.COM_OBJ_LOADED
                lObjStatus = SysObjStatusConstants.COM_OBJ_UPDATE
            Case SysObjStatusConstants.COM_OBJ_DELETE
        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds the container summaries on the order sea record linked to this container's order
    ''' bill. It reads OrderSeaID and WholePartType from SvcOrderBill, groups all containers of the
    ''' bill by type name, saves the totals to SvcOrderSea and sets HBLConChar on that bill's
    ''' SvcHBill rows.
    ''' </summary>
    Private Sub AddToOrderSea()
        Dim adoRec As New Recordset
        Dim objSvcOrderSea As New SvcOrderSea
        Dim strFBLConNote As String = ""
        Dim strContainerCodeByBill As String = ""
        Dim strSealCodeByBill As String = ""
        Dim strContainerTypeNo As String = ""
        Dim lEqualCountByBill As Integer = 0
        Dim strSQL As String
        Dim strItem As String
        Dim lStatusPART As Integer
        Dim lCount As Integer
        Dim bNew As Boolean
        Dim lOrderSeaID As Integer = -1
        Dim strContainerTypeNameC As String = ""

        objSvcOrderSea.SetService(G_objService)

        ' Nothing happens unless an order bill is set and that bill points to an order sea record
        ' with a positive ID.
        If lOrderBillID > 0 Then
            G_objService.DB_GetRecordSet(adoRec, "Select OrderSeaID,WholePartType From SvcOrderBill Where OrderBillID=" & lOrderBillID, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            If Not adoRec.EOF Then
                lOrderSeaID = adoRec.Fields("OrderSeaID").Value
                lStatusPART = adoRec.Fields("WholePartType").Value
            End If
            adoRec.Close()

            If lOrderSeaID > 0 Then
                ' Sorting by ContainerTypeNameC keeps rows of the same type next to each other,
                ' which the grouping loop below relies on.
                G_objService.DB_GetRecordSet(adoRec, "Select ContainerTypeNameC,ContainerCount*EqualToCount As TotalCount,SvcOrderContainer.* From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo And (OrderBillID=" & lOrderBillID & ") Order By ContainerTypeNameC", CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
                Do Until adoRec.EOF
                    ' TotalCount is ContainerCount times EqualToCount from MTContainerType, so the
                    ' sum counts equivalent units rather than raw containers.
                    lEqualCountByBill = lEqualCountByBill + G_objService.SB_MyVal(adoRec.Fields("TotalCount").Value)
                    ' Each group's "name X count " is appended only when the type name changes.
                    ' Example: rows (A,2), (A,1), (B,3) give "A X 3 " at the switch to B, and the
                    ' line after the loop adds "B X 3 ".
                    If strContainerTypeNameC <> G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value) Then
                        If strContainerTypeNameC <> "" Then
                            strFBLConNote = strFBLConNote & strContainerTypeNameC & " X " & lCount & " "
                        End If
                        strContainerTypeNameC = G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value)
                        lCount = G_objService.SB_MyVal(adoRec.Fields("ContainerCount").Value)
                        bNew = True
                    Else
                        lCount = lCount + G_objService.SB_MyVal(adoRec.Fields("ContainerCount").Value)
                        bNew = False
                    End If
                    strItem = G_objService.SB_MyTrim(adoRec.Fields("SealCode").Value)
                    ' Seal codes and container codes are each collected one per CRLF-ended line,
                    ' and blank codes are skipped.
                    strSealCodeByBill = strSealCodeByBill & IIf(strItem <> "", strItem & vbCrLf, "")
                    strItem = G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value)
                    strContainerCodeByBill = strContainerCodeByBill & IIf(strItem <> "", strItem & vbCrLf, "")
                    ' This local strContainerTypeNo hides the field of the same name. For each row
                    ' it builds a line such as "A X2 C1/S1". The "code/seal" part is left out when
                    ' the container code is blank.
                    strContainerTypeNo = strContainerTypeNo & G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value) & " X" & G_objService.SB_MyTrim(adoRec.Fields("ContainerCount").Value) & " " & IIf(G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value) <> "", G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value) & "/" & G_objService.SB_MyTrim(adoRec.Fields("SealCode").Value), "") & Chr(13) & Chr(10)
                    adoRec.MoveNext()
                Loop
                ' This appends the last group, which the loop never appends itself. With no rows
                ' lCount stays 0 and nothing is added.
                If lCount > 0 Then
                    strFBLConNote = strFBLConNote & strContainerTypeNameC & " X " & lCount & " "
                End If
                adoRec.Close()

                ' 取得相关的货代提单数据
                If objSvcOrderSea.LoadFromDB(lOrderSeaID) Then
                    objSvcOrderSea.AllContainerChar = strFBLConNote
                    objSvcOrderSea.AllContainerCode = strContainerCodeByBill
                    If Trim(strContainerCodeByBill) <> "" Then
                        ' Removing the last two characters drops the trailing CRLF. Example: "C1"
                        ' CRLF "C2" CRLF becomes "C1" CRLF "C2".
                        objSvcOrderSea.AllContainerCode = Left(strContainerCodeByBill, Len(strContainerCodeByBill) - 2)
                    Else
                        objSvcOrderSea.AllContainerCode = ""
                    End If

                    If Trim(strSealCodeByBill) <> "" Then
                        objSvcOrderSea.AllSealCode = Left(strSealCodeByBill, Len(strSealCodeByBill) - 2)
                    Else
                        objSvcOrderSea.AllSealCode = ""
                    End If
                    objSvcOrderSea.ContainerCount = Math.Abs(lEqualCountByBill)
                    objSvcOrderSea.SeaConNote = strContainerTypeNo
                    objSvcOrderSea.SaveToDB(0, lOrderBillID)
                    ' When IsPartType judges the bill's WholePartType as a part type, the house
                    ' bill text gets the "PART OF " prefix in front of the same summary.
                    If IsPartType(lStatusPART) Then
                        strSQL = "Update SvcHBill Set HBLConChar='PART OF " & G_objService.SB_FormatSQLString(strFBLConNote) & "' Where SvcHBill.OrderBillID=" & lOrderBillID

                    Else
                        strSQL = "Update SvcHBill Set HBLConChar='" & G_objService.SB_FormatSQLString(strFBLConNote) & "' Where SvcHBill.OrderBillID=" & lOrderBillID
                    End If
                    G_objService.DB_ExecSelectSQL(strSQL, False)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Does the same grouping as AddToOrderSea, but over all containers carrying this TruckBillID.
    ''' The type summary, container codes and seal codes are written to the matching SvcTruckBill
    ''' record. A negative truck bill ID exits at once.
    ''' </summary>
    Private Sub AddToTruck()

        Dim adoRec As New Recordset
        Dim objTruckBill As New SvcTruckBill
        Dim strFBLConNote As String = ""
        Dim strContainerCodeByBill As String = ""
        Dim strSealCodeByBill As String = ""
        Dim strContainerTypeNo As String = ""
        Dim strItem As String = ""
        Dim bNew As Boolean
        Dim lEqualCountByBill As Integer
        Dim lCount As Integer
        Dim strContainerTypeNameC As String = ""

        If lTruckBillID < 0 Then Exit Sub

        objTruckBill.SetService(G_objService)
        G_objService.DB_GetRecordSet(adoRec, "Select ContainerTypeNameC,ContainerCount*EqualToCount As TotalCount,SvcOrderContainer.* From SvcOrderContainer,MTContainerType Where SvcOrderContainer.ContainerTypeNo = MTContainerType.ContainerTypeNo And (TruckBillID=" & lTruckBillID & ") Order By ContainerTypeNameC", CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        Do Until adoRec.EOF
            lEqualCountByBill = lEqualCountByBill + G_objService.SB_MyVal(adoRec.Fields("TotalCount").Value)
            If strContainerTypeNameC <> G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value) Then
                If strContainerTypeNameC <> "" Then
                    strFBLConNote = strFBLConNote & strContainerTypeNameC & " X " & lCount & " "
                End If
                strContainerTypeNameC = G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value)
                lCount = G_objService.SB_MyVal(adoRec.Fields("ContainerCount").Value)
                bNew = True
            Else
                lCount = lCount + G_objService.SB_MyVal(adoRec.Fields("ContainerCount").Value)
                bNew = False
            End If
            strItem = G_objService.SB_MyTrim(adoRec.Fields("SealCode").Value)
            strSealCodeByBill = strSealCodeByBill & IIf(strItem <> "", strItem & vbCrLf, "")
            strItem = G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value)
            strContainerCodeByBill = strContainerCodeByBill & IIf(strItem <> "", strItem & vbCrLf, "")
            strContainerTypeNo = strContainerTypeNo & G_objService.SB_MyTrim(adoRec.Fields("ContainerTypeNameC").Value) & " X" & G_objService.SB_MyTrim(adoRec.Fields("ContainerCount").Value) & " " & IIf(G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value) <> "", G_objService.SB_MyTrim(adoRec.Fields("ContainerCode").Value) & "/" & G_objService.SB_MyTrim(adoRec.Fields("SealCode").Value), "") & Chr(13) & Chr(10)
            adoRec.MoveNext()
        Loop
        If lCount > 0 Then
            strFBLConNote = strFBLConNote & strContainerTypeNameC & " X " & lCount & " "
        End If
        adoRec.Close()

        If objTruckBill.LoadFromDB(lTruckBillID) Then
            objTruckBill.TkContainerChar = strFBLConNote
            ' As in AddToOrderSea, the last two characters are the trailing CRLF, and an empty
            ' list is stored as an empty string.
            If Trim(strContainerCodeByBill) <> "" Then
                objTruckBill.TkContainerCode = Left(strContainerCodeByBill, Len(strContainerCodeByBill) - 2)
            Else
                objTruckBill.TkContainerCode = ""
            End If

            If Trim(strSealCodeByBill) <> "" Then
                objTruckBill.TkSealCode = Left(strSealCodeByBill, Len(strSealCodeByBill) - 2)
            Else
                objTruckBill.TkSealCode = ""
            End If
            objTruckBill.SaveToDB(0, lOrderBillID)
        End If

    End Sub

    ''' <summary>
    ''' Keys below 1 are rejected. Loading the row first gives lConBillID and lets the status-change
    ''' procedure run while the row still exists. The container row is then deleted in one batch of
    ''' CRLF-separated statements, together with its packing bill and that bill's details when one
    ''' is linked.
    ''' </summary>
    Private Function DeleteContainer(ByVal lKey As Integer) As Boolean
        Dim strSQL As String

        If lKey < 1 Then
            DeleteContainer = False
            Exit Function
        Else
            If LoadFromDB(lKey) Then
                ExecProcedure(G_objService, SysTriggerID.COM_ORDER_CONTAINER_STATUS_CHANGE, SysProcObjOp.COM_OBJ_OP_DELETE, lKey, -1, "", "")
                strSQL = "Delete SvcOrderContainer Where OrderContainerID= " & lKey & vbCrLf
                If lConBillID > 0 Then
                    strSQL = strSQL & "Delete SvcConBill Where ConBillID= " & lConBillID & vbCrLf
                    strSQL = strSQL & "Delete SvcConDetail Where ConBillID= " & lConBillID
                End If

                DeleteContainer = G_objService.DB_ExecUpdateSQL(strSQL, False)
            Else
                DeleteContainer = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Creates one SvcConBill for each container counted in ContainerCount. The row is loaded first
    ''' unless this object already holds it with that ID and is not new. The function refuses when a
    ''' packing bill already exists. If a save fails partway through, False is returned, and the
    ''' bills saved earlier in the loop stay saved.
    ''' </summary>
    Public Function MakingConBill(ByVal lConID As Integer) As Boolean
        Dim lCount As Integer
        Dim objConbill As New SvcConBill
        Dim objConDetail As New SvcConDetail
        Dim adoRec As New Recordset
        Dim strConNoList, strSealNoList, strSQL As String

        If Not (lOrderContainerID = lConID And lObjStatus <> SysObjStatusConstants.COM_OBJ_NEW) Then
            If Not LoadFromDB(lConID) Then Return False
        End If

        If lConBillID > 0 Then
            strErrorMsg = "已经生成过装箱单!"
            Return False
        End If

        objConbill.SetService(G_objService)
        objConDetail.SetService(G_objService)

        strConNoList = strContainerCode
        strSealNoList = strSealCode

        ' Codes are stored one per line. Turning them into comma lists lets SB_SeperateGetItem
        ' pick the nth item for the nth bill. Example: ContainerCount 2 and codes "C1" CRLF "C2"
        ' give "C1,C2", so bill 1 gets C1 and bill 2 gets C2.
        strConNoList = Replace(strConNoList, vbCrLf, ",")
        strSealNoList = Replace(strSealNoList, vbCrLf, ",")

        ' With ContainerCount 0 or less the loop does not run and no bill is created.
        For lCount = 0 To lContainerCount - 1
            objConbill.ClearData()
            objConbill.ContainerTypeNo = strContainerTypeNo
            objConbill.ContainerCode = G_objService.SB_SeperateGetItem(strConNoList, lCount + 1, ",")
            objConbill.SealCode = G_objService.SB_SeperateGetItem(strSealNoList, lCount + 1, ",")
            objConbill.OrderBillID = lOrderBillID
            objConbill.HBillID = lHBillID
            objConbill.PackingDate = Today()
            If Not objConbill.SaveToDB(False) Then
                strErrorMsg = "新增数据错误!"
                Return False
            End If
            objConbill.SetConBillTotal(objConbill.ConBillID)
        Next

        ' Only the ID of the last bill created is kept in ConBillID.
        lConBillID = objConbill.ConBillID

        ' The link is written by direct SQL rather than through SaveToDB. The object's status is
        ' therefore not changed, even though lConBillID has changed in memory.
        strSQL = "Update SvcOrderContainer Set ConBillID=" & lConBillID & " Where OrderContainerID=" & lOrderContainerID
        G_objService.DB_ExecSelectSQL(strSQL, False)
        Return True
    End Function

    ''' <summary>
    ''' Looks up the house bill through GetMBLToHBLID only when an order bill is set and no house
    ''' bill is linked yet (ID below 1). It does not overwrite an existing link.
    ''' </summary>
    Private Sub CheckHBillID()
        If lOrderBillID > 0 And lHBillID < 1 Then
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If
    End Sub
End Class
