' Keeps one stock-out line item in memory and moves it to and from the StkOutItem table, together
' with the fee record it points to through StkFeeItemID. The property setters track edits through
' ChangeObjStatus, and SaveToDB uses that status to decide between INSERT, UPDATE or no write for
' the item row. LoadFromDB and CopyFromDB fill the fields, Delete removes the fee row and the item
' row, and CancelOut undoes a stock-out across the out and in tables. All database work goes
' through G_objService, so SetService or an earlier connection must be in place before any load,
' save or delete.
Option Strict Off
Option Explicit On 
Imports ADODB

Public Class StkOutItem
    ''' <summary>
    ''' Drives SaveToDB: New means insert, Modify means update, Normal means the item row is already
    ''' in step with the database.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only ever appended to by the error handlers, so text from earlier failed calls stays in
    ''' front of new text.
    ''' </summary>
    Private strErrorMsg As String

    Private objFeeItem As New StkFeeItem                          '费用信息(只用于新增,修改)

    ''' <summary>
    ''' The value -1 means the row has not been saved yet; SaveToDB sets it from the insert result.
    ''' </summary>
    Private lStkOutItemID As Integer
    Private lStkInItemID As Integer
    Private lStkInMainID As Integer
    Private lStkOutMainID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lItQuantity As Integer
    Private cItWeight As Decimal
    Private cItVolumn As Decimal
    Private cItNetWt As Decimal
    Private lStkFeeItemID As Integer



    Public Sub New()
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' G_objService is replaced only when the given service reports a live connection, so a failed
    ''' call leaves the previous service in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    'Object Properter
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning here sets the status directly without going through ChangeObjStatus, so a
            ' caller can force New, Modify or Normal.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '其他对象
    Public ReadOnly Property Obj_FeeItem() As StkFeeItem
        Get
            Return objFeeItem
        End Get
    End Property

    'Data Properter
    Public Property StkOutItemID() As Integer
        Get
            Return lStkOutItemID
        End Get
        Set(ByVal Value As Integer)
            ' No equality check and no status change here, because the ID names the row rather
            ' than being data to write.
            lStkOutItemID = Value
        End Set
    End Property
    Public Property StkInItemID() As Integer
        Get
            Return lStkInItemID
        End Get
        Set(ByVal Value As Integer)
            If lStkInItemID = Value Then Exit Property
            lStkInItemID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkInMainID() As Integer
        Get
            Return lStkInMainID
        End Get
        Set(ByVal Value As Integer)
            If lStkInMainID = Value Then Exit Property
            lStkInMainID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkOutMainID() As Integer
        Get
            Return lStkOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lStkOutMainID = Value Then Exit Property
            lStkOutMainID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID = Value Then Exit Property
            lHBillID = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItQuantity() As Integer
        Get
            Return lItQuantity
        End Get
        Set(ByVal Value As Integer)
            If lItQuantity = Value Then Exit Property
            lItQuantity = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItWeight() As Decimal
        Get
            Return cItWeight
        End Get
        Set(ByVal Value As Decimal)
            If cItWeight = Value Then Exit Property
            cItWeight = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItVolumn() As Decimal
        Get
            Return cItVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cItVolumn = Value Then Exit Property
            cItVolumn = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property ItNetWt() As Decimal
        Get
            Return cItNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cItNetWt = Value Then Exit Property
            cItNetWt = Value
            ChangeObjStatus()
        End Set
    End Property
    Public Property StkFeeItemID() As Integer
        Get
            Return lStkFeeItemID
        End Get
        Set(ByVal Value As Integer)
            If lStkFeeItemID = Value Then Exit Property
            lStkFeeItemID = Value
            ChangeObjStatus()
        End Set
    End Property

    'DataBase Operate
    Public Function LoadFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        On Error GoTo LOAD_ERR
        If lKey < 0 Then lKey = lStkOutItemID
        If lKey < 0 Then Return False

        Dim bLoadFromDB As Boolean = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lStkOutItemID = lKey
                bLoadFromDB = True
            Else
                GoTo LOAD_ERR
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LOAD_ERR
        End If
        ' Status becomes Normal only after a successful read, so a fresh load followed by SaveToDB
        ' writes nothing to the item row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal
        Return bLoadFromDB

LOAD_ERR:
        ' On any failure every field is reset and the ID becomes -1, so the object never keeps
        ' half-loaded data.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' After loading, the ID is dropped to -1 and the status set to New, so the next SaveToDB
    ''' inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        If lKey < 0 Then lKey = lStkOutItemID
        If lKey < 0 Then Return False

        ' Reuses the data already in memory when it was loaded from this key and not changed. No
        ' database read happens, and the ID becomes -1.
        If lKey = lStkOutItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal Then
            lStkOutItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
            Return True
        End If

        If LoadFromDB(lKey) Then
            lStkOutItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo SAVE_ERR
        Dim bSaveToDB As Boolean
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' The Select runs on the status set by the property setters; a fresh object is New,
            ' and editing a loaded one turns it into Modify.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
                    '保存费用信息
                    objFeeItem.FeeItemType = CalvoBex.SysConst.StkEnum.Eve_StkFeeItem_Type_Out
                    ' The fee record is saved before the insert so its new ID can go into the
                    ' StkFeeItemID column. Setting StkFeeItemID keeps the status New, because
                    ' ChangeObjStatus only moves Normal to Modify. If the fee save fails,
                    ' nothing is inserted.
                    If objFeeItem.SaveToDB Then
                        StkFeeItemID = objFeeItem.FeeItemID
                    Else
                        strErrorMsg = "新增收费数据错误!"
                        GoTo SAVE_ERR
                    End If

                    strSQL = GetInsertSQL()
                    ' Success is judged by a positive returned ID; zero or less counts as a failed
                    ' insert.
                    lStkOutItemID = G_objService.DB_GetInsertID(strSQL)
                    If lStkOutItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal
                        bSaveToDB = True
                        '记录系统操作
                        ExecProcedure(CalvoBex.SysConst.StkEnum.Eve_SysOperLog_Object_StkOutItem, _
                                CalvoBex.SysConst.SysOperEnum.Eve_SysOper_Add, lStkOutItemID, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SAVE_ERR
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Modify
                    strSQL = GetUpdateSQL()
                    ' The UPDATE writes every column, not only the changed ones, keyed on the
                    ' current StkOutItemID.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal
                        bSaveToDB = True
                        '记录系统操作
                        ExecProcedure(CalvoBex.SysConst.StkEnum.Eve_SysOperLog_Object_StkOutItem, _
                        CalvoBex.SysConst.SysOperEnum.Eve_SysOper_Modify, lStkOutItemID, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SAVE_ERR
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal
                    ' Nothing changed, so the item row is not written, but the fee block below
                    ' still runs.
                    bSaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SAVE_ERR
            End Select

            '保存费用信息
            If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New And objFeeItem.FeeItemID > 0 Then
                If Not objFeeItem.SaveToDB() Then
                    strErrorMsg = "更新收费数据错误!"
                    GoTo SAVE_ERR
                End If
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SAVE_ERR
        End If
        ' The normal exit returns before the label; only GoTo reaches SAVE_ERR.
        Return bSaveToDB
SAVE_ERR:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' A negative or omitted key falls back to the current StkOutItemID; if that is still negative,
    ''' the method fails with a prompt for an ID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = (-1)) As Boolean
        On Error GoTo DEL_ERR
        Dim strSQL As String
        If lKey < 0 Then lKey = lStkOutItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            '删除费用
            strSQL = "Delete StkFeeItem From StkFeeItem,StkOutItem " & _
                        "Where StkOutItem.StkFeeItemID=StkFeeItem.FeeItemID And (StkOutItemID= " & lKey & ")" & vbCr & vbLf
            strSQL = strSQL & "Delete StkOutItem Where StkOutItemID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                ' ClearData below resets the status and all fields anyway, including when lKey
                ' named a different row than the one loaded.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
                Delete = True
                '记录系统操作
                ExecProcedure(CalvoBex.SysConst.StkEnum.Eve_SysOperLog_Object_StkOutItem, _
                CalvoBex.SysConst.SysOperEnum.Eve_SysOper_Delete, lKey, 0, "", "")
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DEL_ERR
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DEL_ERR
        End If
        ClearData()
        Exit Function
DEL_ERR:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    'Private Operate
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo LOAD_ERR
        Dim objRST As Recordset
        ' lKey is put straight into the SQL text as an integer.
        objRST = G_objService.DB_ExecSelectSQL("Select * From StkOutItem Where StkOutItemID = " & lKey)
        ' A key with no row returns False after closing the recordset, and the caller then clears
        ' the object.
        If objRST.EOF Then
            objRST.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True
        ' Every column passes through SB_MyVal before assignment; with Option Strict Off the
        ' result is converted implicitly to Integer or Decimal.
        lStkInItemID = G_objService.SB_MyVal(objRST.Fields("StkInItemID").Value)
        lStkInMainID = G_objService.SB_MyVal(objRST.Fields("StkInMainID").Value)
        lStkOutMainID = G_objService.SB_MyVal(objRST.Fields("StkOutMainID").Value)
        lOrderBillID = G_objService.SB_MyVal(objRST.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objRST.Fields("HBillID").Value)
        lItQuantity = G_objService.SB_MyVal(objRST.Fields("ItQuantity").Value)
        cItWeight = G_objService.SB_MyVal(objRST.Fields("ItWeight").Value)
        cItVolumn = G_objService.SB_MyVal(objRST.Fields("ItVolumn").Value)
        cItNetWt = G_objService.SB_MyVal(objRST.Fields("ItNetWt").Value)
        lStkFeeItemID = G_objService.SB_MyVal(objRST.Fields("StkFeeItemID").Value)
        objRST.Close()

        '加载费用信息
        If lStkFeeItemID > 0 Then
            objFeeItem.LoadFromDB(lStkFeeItemID)
        Else
            objFeeItem = New StkFeeItem
        End If
        Exit Function
LOAD_ERR:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed only if it was created and is still open, since the failure may
        ' have happened before or after Close.
        If Not objRST Is Nothing AndAlso objRST.State = ObjectStateEnum.adStateOpen Then objRST.Close()
        LoadDataFromDB = False
    End Function
    Private Function GetUpdateSQL() As String
        ' Builds the UPDATE from the in-memory fields. For example, ID 42 with fee ID 7 ends in
        ' "StkFeeItemID=7 Where StkOutItemID=42".
        GetUpdateSQL = "Update StkOutItem Set "
        GetUpdateSQL = GetUpdateSQL & "StkInItemID=" & lStkInItemID & ","
        GetUpdateSQL = GetUpdateSQL & "StkInMainID=" & lStkInMainID & ","
        GetUpdateSQL = GetUpdateSQL & "StkOutMainID=" & lStkOutMainID & ","
        GetUpdateSQL = GetUpdateSQL & "OrderBillID=" & lOrderBillID & ","
        GetUpdateSQL = GetUpdateSQL & "HBillID=" & lHBillID & ","
        GetUpdateSQL = GetUpdateSQL & "ItQuantity=" & lItQuantity & ","
        GetUpdateSQL = GetUpdateSQL & "ItWeight=" & cItWeight & ","
        GetUpdateSQL = GetUpdateSQL & "ItVolumn=" & cItVolumn & ","
        GetUpdateSQL = GetUpdateSQL & "ItNetWt=" & cItNetWt & ","
        GetUpdateSQL = GetUpdateSQL & "StkFeeItemID=" & lStkFeeItemID & ""
        GetUpdateSQL = GetUpdateSQL & " Where StkOutItemID=" & lStkOutItemID
    End Function
    Private Function GetInsertSQL() As String
        ' StkOutItemID is left out of the column list; SaveToDB reads the new key back through
        ' DB_GetInsertID. Column order must match the value order below.
        GetInsertSQL = "Insert Into StkOutItem ("
        GetInsertSQL = GetInsertSQL & "StkInItemID,"
        GetInsertSQL = GetInsertSQL & "StkInMainID,"
        GetInsertSQL = GetInsertSQL & "StkOutMainID,"
        GetInsertSQL = GetInsertSQL & "OrderBillID,"
        GetInsertSQL = GetInsertSQL & "HBillID,"
        GetInsertSQL = GetInsertSQL & "ItQuantity,"
        GetInsertSQL = GetInsertSQL & "ItWeight,"
        GetInsertSQL = GetInsertSQL & "ItVolumn,"
        GetInsertSQL = GetInsertSQL & "ItNetWt,"
        GetInsertSQL = GetInsertSQL & "StkFeeItemID"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & lStkInItemID & ","
        GetInsertSQL = GetInsertSQL & lStkInMainID & ","
        GetInsertSQL = GetInsertSQL & lStkOutMainID & ","
        GetInsertSQL = GetInsertSQL & lOrderBillID & ","
        GetInsertSQL = GetInsertSQL & lHBillID & ","
        GetInsertSQL = GetInsertSQL & lItQuantity & ","
        GetInsertSQL = GetInsertSQL & cItWeight & ","
        GetInsertSQL = GetInsertSQL & cItVolumn & ","
        GetInsertSQL = GetInsertSQL & cItNetWt & ","
        GetInsertSQL = GetInsertSQL & lStkFeeItemID & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function
    ''' <summary>
    ''' IDs use -1 for none and measures use 0. The fee object is replaced by an empty one.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        ' Status New makes the next SaveToDB insert rather than update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
        lStkOutItemID = (-1)
        lStkInItemID = (-1)
        lStkInMainID = (-1)
        lStkOutMainID = (-1)
        lOrderBillID = (-1)
        lHBillID = (-1)
        lItQuantity = 0
        cItWeight = 0
        cItVolumn = 0
        cItNetWt = 0
        lStkFeeItemID = (-1)
        ' A new fee object replaces the old one, so a reference returned earlier by Obj_FeeItem no
        ' longer belongs to this item.
        objFeeItem = New StkFeeItem
    End Sub
    Private Sub SetDefaultNew()
        ' The constructor relies on this to start every object in the cleared, New state.
        ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        ' Only Normal moves to Modify. New stays New, so edits before the first save still lead to
        ' an insert, and Modify and Delete are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_New
            Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Modify
            Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Normal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Modify
            Case CalvoBex.SysConst.SysObjStatusConstants.EVE_ObjStatus_Delete
        End Select
    End Sub
    'Special Business

    Public Function CancelOut(ByVal lItemID As Integer) As Boolean
        '删除出仓记录，并更新入仓的数量及状态，更新出仓的数量及状态
        If lItemID < 1 Then lItemID = lStkOutItemID
        ' Unlike the other methods, IDs below 1 fall back to the current ID, so 0 is also treated
        ' as missing.
        If lItemID < 1 Then
            strErrorMsg = "ID号错误!"
            Return False
        End If

        ' On failure the error text is overwritten rather than appended, so details from
        ' LoadFromDB are lost here.
        If Not LoadFromDB(lItemID) Then
            strErrorMsg = "LoadFromDB错误!"
            Return False
        End If


        Dim objStkOut As New StkOutMain
        objStkOut.SetService(G_objService)
        If Not objStkOut.LoadFromDB(lStkOutMainID) Then
            strErrorMsg = "LoadFromDB错误!"
            Return False
        End If
        ' The out header's total drops by this line's quantity; for example, a total of 10 with a
        ' line quantity of 3 becomes 7. A note records the quantity and the source in-item.
        objStkOut.StkOutQuantity = objStkOut.StkOutQuantity - lItQuantity
        objStkOut.CargoOutNote = objStkOut.CargoOutNote & "取消出仓: Qty-" & lItQuantity & " InID=" & lStkInItemID

        Dim strSQL As String
        Dim bReturn As Boolean = False
        ' If the header save fails, the method returns False without setting its own error text.
        If Not objStkOut.SaveToDB Then
            Return bReturn
        End If

        ' The quantity is added back to the remaining quantity on both the in header and the in
        ' item. For example, a StkElseQty of 5 with a line quantity of 3 becomes 8. No transaction
        ' is opened in this method, so the header change above stays if this step fails.
        strSQL = "Update StkInMain Set StkElseQty=StkElseQty+" & lItQuantity & _
                    " Where StkInMainID=" & lStkInMainID & vbCr & vbLf

        strSQL = strSQL & "Update StkInItem Set ItElseQty=ItElseQty+" & lItQuantity & _
                    " Where StkInItemID=" & lStkInItemID & vbCr & vbLf
        If Not G_objService.DB_ExecUpdateSQL(strSQL) Then
            strErrorMsg = "更新数据错误!"
            Return bReturn
        End If

        ' The line and its fee record are deleted last, after the quantities have been moved back,
        ' and this object's fields are cleared.
        bReturn = Delete(lItemID)
        Return bReturn
    End Function
End Class
