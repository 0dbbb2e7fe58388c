' Loads, saves and deletes one row of the WMSOutPreItemDtl table through ADODB, using the
' inherited G_objService connection that SetService assigns. The property setters track whether
' the object needs saving: a successful load or save marks it SAVED, a setter that changes a value
' moves SAVED to MODIFIED, and SaveToDB chooses an insert or an update from that status. After
' each insert, update or delete, SubCheckTotal asks WMSOutPreItem, WMSPalletDtl and WMSInItem to
' recompute totals for the IDs this row references. The helper methods load a second copy of a
' row, change its quantities or scan fields, and save it, so the same recount chain runs.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Math
Imports CalvoBex.SysConst
Imports VB = Microsoft.VisualBasic

Public Class WMSOutPreItemDtl
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Starts as NEW_RECORD, so an object that was never loaded is inserted by SaveToDB rather than
    ''' updated.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.NEW_RECORD
    ''' <summary>
    ''' Assigned or appended on failures but never reset after a success, so it can still hold text
    ''' from an earlier failed call.
    ''' </summary>
    Dim strErrorMsg As String = ""

    Dim lOutPreItemDtlID As Integer
    Dim lInItemID As Integer
    Dim lOutPreItemID As Integer
    Dim cPreItemDtlQty As Decimal
    Dim lPrePalletDtlID As Integer
    Dim strPreLocationNo As String
    Dim lPreLocationQty As Decimal
    Dim lPreItemType As Integer
    ''' <summary>
    ''' Holds the OutPreItemDtlID of another row in this table; CheckTotal sums PreItemDtlQty over
    ''' the rows that point back to a key through this column.
    ''' </summary>
    Dim lPreFromID As Integer
    Dim lPreFixInMainID As Integer
    Dim lPreFixInItemID As Integer
    Dim lPreChkFlag As Integer
    Dim strPreChkPersonNo As String
    Dim dtPreChkDate As Date
    Dim cPreChkQty As Decimal
    Dim cPreItemDtlPkgQty As Decimal

    ' 资料
    Public Sub New()
        ' ClearData sets the IDs to -1, the quantities to 0 and the scan date to 1900-01-01, and
        ' leaves the status NEW_RECORD.
        SetDefaultNew()
    End Sub

    ' 获取设置连接对象
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only when it is connected; otherwise the previous G_objService stays
        ' in place and False is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' 资料状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Callers can force a status here, for example SAVED to make SaveToDB skip writing, or
            ' MODIFIED to force an update.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    ' 错误讯息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property OutPreItemDtlID() As Integer
        Get
            OutPreItemDtlID = lOutPreItemDtlID
        End Get
        Set(ByVal Value As Integer)
            ' The key setter does not call ChangeObjStatus, so changing only the key on a SAVED
            ' object leaves SaveToDB with nothing to write.
            lOutPreItemDtlID = Value
        End Set
    End Property

    Public Property InItemID() As Integer
        Get
            InItemID = lInItemID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter below follows this pattern: it assigns and calls ChangeObjStatus only
            ' when the value differs, so setting an equal value leaves a SAVED object SAVED.
            If lInItemID <> Value Then
                lInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreItemID <> Value Then
                lOutPreItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItemDtlQty() As Decimal
        Get
            PreItemDtlQty = cPreItemDtlQty
        End Get
        Set(ByVal Value As Decimal)
            If cPreItemDtlQty <> Value Then
                cPreItemDtlQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrePalletDtlID() As Integer
        Get
            PrePalletDtlID = lPrePalletDtlID
        End Get
        Set(ByVal Value As Integer)
            If lPrePalletDtlID <> Value Then
                lPrePalletDtlID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreLocationNo() As String
        Get
            PreLocationNo = strPreLocationNo
        End Get
        Set(ByVal Value As String)
            If strPreLocationNo <> Value Then
                strPreLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreLocationQty() As Decimal
        Get
            PreLocationQty = lPreLocationQty
        End Get
        Set(ByVal Value As Decimal)
            If lPreLocationQty <> Value Then
                lPreLocationQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 1-位置出库 0-托盘出库
    ''' </summary>
    Public Property PreItemType() As Integer
        Get
            PreItemType = lPreItemType
        End Get
        Set(ByVal Value As Integer)
            If lPreItemType <> Value Then
                lPreItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreFromID() As Integer
        Get
            PreFromID = lPreFromID
        End Get
        Set(ByVal Value As Integer)
            If lPreFromID <> Value Then
                lPreFromID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreFixInMainID() As Integer
        Get
            PreFixInMainID = lPreFixInMainID
        End Get
        Set(ByVal Value As Integer)
            If lPreFixInMainID <> Value Then
                lPreFixInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreFixInItemID() As Integer
        Get
            PreFixInItemID = lPreFixInItemID
        End Get
        Set(ByVal Value As Integer)
            If lPreFixInItemID <> Value Then
                lPreFixInItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 0未扫描 1已扫描
    ''' </summary>
    Public Property PreChkFlag() As Integer
        Get
            PreChkFlag = lPreChkFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreChkFlag <> Value Then
                lPreChkFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreChkPersonNo() As String
        Get
            PreChkPersonNo = strPreChkPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreChkPersonNo <> Value Then
                strPreChkPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreChkDate() As Date
        Get
            PreChkDate = dtPreChkDate
        End Get
        Set(ByVal Value As Date)
            If dtPreChkDate <> Value Then
                dtPreChkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreChkQty() As Decimal
        Get
            PreChkQty = cPreChkQty
        End Get
        Set(ByVal Value As Decimal)
            If cPreChkQty <> Value Then
                cPreChkQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreItemDtlPkgQty() As Decimal
        Get
            PreItemDtlPkgQty = cPreItemDtlPkgQty
        End Get
        Set(ByVal Value As Decimal)
            If cPreItemDtlPkgQty <> Value Then
                cPreItemDtlPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '获取资料
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bolRet As Boolean

        On Error GoTo ErrorHand

        ' The default of -1 means "use the current key"; after ClearData the key is also -1, so
        ' the call returns False without querying and without setting an error message.
        If lKey < 0 Then lKey = lOutPreItemDtlID
        If lKey < 0 Then Return False

        bolRet = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOutPreItemDtlID = lKey
                bolRet = True
            Else
                ' A missing row is treated as an error so that the handler below clears any fields
                ' from a previous load.
                GoTo ErrorHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' Only reached after a successful load, so later setter changes turn the status into
        ' MODIFIED and SaveToDB issues an update.
        lObjStatus = SysObjStatusConstants.SAVED

        Return bolRet

ErrorHand:
        ' Clearing also resets the status to NEW_RECORD, so calling SaveToDB after a failed load
        ' would insert a new row instead of updating one.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 保存资料
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHand

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.NEW_RECORD
                    ' For location-type rows the detail quantity is overwritten with the location
                    ' quantity on insert; for example, with PreLocationQty 12 the row is inserted
                    ' with PreItemDtlQty 12 whatever value was set.
                    If lPreItemType = 1 Then cPreItemDtlQty = lPreLocationQty
                    strSQL = GetInsertSQL()
                    ' The key column is left out of the insert, and the generated key is read back
                    ' here; a value above 0 is the only sign of success.
                    lOutPreItemDtlID = CInt(G_objService.DB_GetInsertID(strSQL, False))

                    If lOutPreItemDtlID > 0 Then
                        ' The recount runs after the write so that the parent plan item, pallet
                        ' detail and inbound item totals include this row.
                        SubCheckTotal(lInItemID, lOutPreItemID, lPrePalletDtlID)

                        lObjStatus = SysObjStatusConstants.SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHand
                    End If
                Case SysObjStatusConstants.MODIFIED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        SubCheckTotal(lInItemID, lOutPreItemID, lPrePalletDtlID)

                        lObjStatus = SysObjStatusConstants.SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHand
                    End If
                Case SysObjStatusConstants.SAVED
                    ' 已经保存
                    SaveToDB = True
                ' Covers DELETED and any other status value, which cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHand
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' Exit Function keeps a successful save from falling into the handler; the result is the
        ' SaveToDB value assigned above.
        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHand

        If lKey < 0 Then lKey = lOutPreItemDtlID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The row is first loaded into a separate object so its type, PreFromID and related
            ' IDs are still known for the recounts after the row is deleted.
            Dim W As New WMSOutPreItemDtl
            W.SetService(G_objService)
            If W.LoadFromDB(lKey) Then
                ' Barcode rows for this detail are removed, and their inbound details recounted,
                ' before the detail row itself is deleted.
                SubDeleteItemDtlBC(lKey)
                strSQL = "Delete From WMSOutPreItemDtl Where OutPreItemDtlID=" & lKey & vbCrLf
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    If W.PreItemType = 0 Then '托盘出库
                        ' Only pallet-type rows that came from another row trigger a recount of
                        ' that source row, which for a location-type source recalculates its
                        ' remaining quantity.
                        If W.lPreItemType = 0 And W.PreFromID > 0 Then
                            W.CheckTotal(W.PreFromID)
                        End If
                    Else
                    End If
                    lObjStatus = SysObjStatusConstants.NEW_RECORD
                    ' Uses the IDs saved in W, because this object's own fields may not describe
                    ' the deleted row when a key was passed in.
                    SubCheckTotal(W.InItemID, W.OutPreItemID, W.PrePalletDtlID)
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrorHand
                End If
                Delete = True
            End If
        End If

        ' Runs on success and also when the connection or the load failed, in which case Delete
        ' returns False with this object cleared.
        Call ClearData()
        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '删除连同的出库计划计划物品明细
    Public Function DeleteCon(ByVal lMyOutPreItemDtlID As Integer) As Boolean
        Dim W As New WMSOutPreItem
        W.SetService(G_objService)
        Dim WDtl As New WMSOutPreItemDtl
        WDtl.SetService(G_objService)
        If WDtl.LoadFromDB(lMyOutPreItemDtlID) Then
            If WDtl.OutPreItemID > 0 Then
                If W.LoadFromDB(WDtl.OutPreItemID) Then
                    If W.OutPreItemQty = WDtl.PreItemDtlQty Then
                        If WDtl.Delete(lMyOutPreItemDtlID) Then
                            ' The detail is deleted first, and the result of deleting the parent
                            ' becomes the result of this call.
                            Return W.Delete(WDtl.OutPreItemID)
                        Else
                            strErrorMsg = WDtl.ErrorMessage
                            Return False
                        End If
                    Else
                        strErrorMsg = "不是装箱配货，数量不一致!"
                        Return False
                    End If
                End If
            End If
        End If
        ' Reached when the detail cannot be loaded, has no parent ID, or its parent cannot be
        ' loaded.
        strErrorMsg = "数据错误，请检查!"
        Return False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strTableName As String
        Dim strSQL As String
        Dim objRecordset As Recordset
        Dim bEmpty As Boolean

        On Error GoTo ErrorHand
        strTableName = "WMSOutPreItemDtl"
        strSQL = "Select * From " & strTableName & " Where OutPreItemDtlID = " & lKey

        objRecordset = G_objService.DB_ExecSelectSQL(strSQL, False)

        With objRecordset
            ' An empty recordset means that no row has this key; the recordset is closed and False
            ' is returned without touching the fields.
            bEmpty = .EOF
            If bEmpty Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            End If

            LoadDataFromDB = True
            ' Column values go through the service's SB_MyVal, SB_MyTrim and DB_MyDate helpers
            ' before they are stored in the fields.
            lInItemID = G_objService.SB_MyVal(.Fields("InItemID").Value)
            lOutPreItemID = G_objService.SB_MyVal(.Fields("OutPreItemID").Value)
            cPreItemDtlQty = G_objService.SB_MyVal(.Fields("PreItemDtlQty").Value)
            lPrePalletDtlID = G_objService.SB_MyVal(.Fields("PrePalletDtlID").Value)
            strPreLocationNo = G_objService.SB_MyTrim(.Fields("PreLocationNo").Value)
            lPreLocationQty = G_objService.SB_MyVal(.Fields("PreLocationQty").Value)
            lPreItemType = G_objService.SB_MyVal(.Fields("PreItemType").Value)
            lPreFromID = G_objService.SB_MyVal(.Fields("PreFromID").Value)
            lPreFixInMainID = G_objService.SB_MyVal(.Fields("PreFixInMainID").Value)
            lPreFixInItemID = G_objService.SB_MyVal(.Fields("PreFixInItemID").Value)
            lPreChkFlag = G_objService.SB_MyVal(.Fields("PreChkFlag").Value)
            strPreChkPersonNo = G_objService.SB_MyTrim(.Fields("PreChkPersonNo").Value)
            dtPreChkDate = G_objService.DB_MyDate(.Fields("PreChkDate").Value)
            cPreChkQty = G_objService.SB_MyVal(.Fields("PreChkQty").Value)
            cPreItemDtlPkgQty = G_objService.SB_MyVal(.Fields("PreItemDtlPkgQty").Value)
            .Close()

        End With

        Exit Function
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Friend Function GetUpdateSQL() As String
        ' Every column is written, not only the changed ones, and the row is chosen by the current
        ' lOutPreItemDtlID.
        GetUpdateSQL = "Update WMSOutPreItemDtl Set "
        GetUpdateSQL = GetUpdateSQL & "InItemID=" & lInItemID & ","
        GetUpdateSQL = GetUpdateSQL & "OutPreItemID=" & lOutPreItemID & ","
        GetUpdateSQL = GetUpdateSQL & "PreItemDtlQty=" & cPreItemDtlQty & ","
        GetUpdateSQL = GetUpdateSQL & "PrePalletDtlID=" & lPrePalletDtlID & ","
        GetUpdateSQL = GetUpdateSQL & "PreLocationNo='" & G_objService.SB_FormatSQLString(strPreLocationNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "PreLocationQty=" & lPreLocationQty & ","
        GetUpdateSQL = GetUpdateSQL & "PreItemType=" & lPreItemType & ","
        GetUpdateSQL = GetUpdateSQL & "PreFromID=" & lPreFromID & ","
        GetUpdateSQL = GetUpdateSQL & "PreFixInMainID=" & lPreFixInMainID & ","
        GetUpdateSQL = GetUpdateSQL & "PreFixInItemID=" & lPreFixInItemID & ","
        GetUpdateSQL = GetUpdateSQL & "PreChkFlag=" & lPreChkFlag & ","
        GetUpdateSQL = GetUpdateSQL & "PreChkPersonNo='" & G_objService.SB_FormatSQLString(strPreChkPersonNo) & "',"
        ' The date is written as text in yyyy-MM-dd HH:mm:ss form, so the default date becomes
        ' '1900-01-01 00:00:00'.
        GetUpdateSQL = GetUpdateSQL & "PreChkDate='" & Format(dtPreChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "PreChkQty=" & cPreChkQty & ","
        GetUpdateSQL = GetUpdateSQL & "PreItemDtlPkgQty=" & cPreItemDtlPkgQty & ""
        GetUpdateSQL = GetUpdateSQL & " Where OutPreItemDtlID=" & lOutPreItemDtlID
    End Function

    Friend Function GetInsertSQL() As String
        ' The column list and the value list below must stay in the same order; OutPreItemDtlID is
        ' left to the database.
        GetInsertSQL = "Insert Into WMSOutPreItemDtl ("
        GetInsertSQL = GetInsertSQL & "InItemID,"
        GetInsertSQL = GetInsertSQL & "OutPreItemID,"
        GetInsertSQL = GetInsertSQL & "PreItemDtlQty,"
        GetInsertSQL = GetInsertSQL & "PrePalletDtlID,"
        GetInsertSQL = GetInsertSQL & "PreLocationNo,"
        GetInsertSQL = GetInsertSQL & "PreLocationQty,"
        GetInsertSQL = GetInsertSQL & "PreItemType,"
        GetInsertSQL = GetInsertSQL & "PreFromID,"
        GetInsertSQL = GetInsertSQL & "PreFixInMainID,"
        GetInsertSQL = GetInsertSQL & "PreFixInItemID,"
        GetInsertSQL = GetInsertSQL & "PreChkFlag,"
        GetInsertSQL = GetInsertSQL & "PreChkPersonNo,"
        GetInsertSQL = GetInsertSQL & "PreChkDate,"
        GetInsertSQL = GetInsertSQL & "PreChkQty,"
        GetInsertSQL = GetInsertSQL & "PreItemDtlPkgQty"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & "" & lInItemID & ","
        GetInsertSQL = GetInsertSQL & "" & lOutPreItemID & ","
        GetInsertSQL = GetInsertSQL & "" & cPreItemDtlQty & ","
        GetInsertSQL = GetInsertSQL & "" & lPrePalletDtlID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPreLocationNo) & "',"
        GetInsertSQL = GetInsertSQL & "" & lPreLocationQty & ","
        GetInsertSQL = GetInsertSQL & "" & lPreItemType & ","
        GetInsertSQL = GetInsertSQL & "" & lPreFromID & ","
        GetInsertSQL = GetInsertSQL & "" & lPreFixInMainID & ","
        GetInsertSQL = GetInsertSQL & "" & lPreFixInItemID & ","
        GetInsertSQL = GetInsertSQL & "" & lPreChkFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPreChkPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtPreChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "" & cPreChkQty & ","
        GetInsertSQL = GetInsertSQL & "" & cPreItemDtlPkgQty & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ' 清除资料
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Each key and ID is set to -1, which SubCheckTotal skips and LoadFromDB and Delete reject
        ' as a key.
        lObjStatus = SysObjStatusConstants.NEW_RECORD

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
        ' 1900-01-01 marks a row that has not been scanned; MakeCheckPalletDtl writes the same
        ' value when it undoes a scan.
        dtPreChkDate = CDate("1900-01-01")
        cPreChkQty = 0
        cPreItemDtlPkgQty = 0
    End Sub

    ' 设置预设值
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '资料状态改变
    Private Sub ChangeObjStatus()
        ' Only SAVED moves to MODIFIED; a NEW_RECORD object edited before its first save still
        ' gets inserted, and DELETED is left unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.NEW_RECORD

            Case SysObjStatusConstants.MODIFIED

            Case SysObjStatusConstants.SAVED
                lObjStatus = SysObjStatusConstants.MODIFIED
            Case SysObjStatusConstants.DELETED

        End Select
    End Sub

    ''' <summary>
    ''' Recounts the totals related to row lKeyID, then for a location-type row sets its quantity to
    ''' what remains after the rows derived from it.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim W As New WMSOutPreItemDtl
        W.SetService(G_objService)
        If W.LoadFromDB(lKeyID) Then
            SubCheckTotal(W.InItemID, W.OutPreItemID, W.PrePalletDtlID)
            If W.PreItemType = 1 Then
                Dim rstRow As Recordset
                rstRow = G_objService.DB_ExecSelectSQL("Select ISNULL(SUM(PreItemDtlQty), 0) AS ScanQty From WMSOutPreItemDtl Where PreFromID=" & lKeyID, False)
                If Not rstRow.EOF Then
                    ' For example, a PreLocationQty of 30 with derived rows of 8 and 5 gives a
                    ' PreItemDtlQty of 17.
                    W.PreItemDtlQty = W.lPreLocationQty - G_objService.SB_MyVal(rstRow.Fields("ScanQty").Value)
                Else
                    W.PreItemDtlQty = W.lPreLocationQty
                End If
                rstRow.Close()
                ' Because the object was loaded as SAVED, this writes only when the quantity
                ' actually changed, and that save runs SubCheckTotal again.
                W.SaveToDB()
            End If
        End If
    End Sub

    Private Sub SubCheckTotal(ByVal lMyInItemID As Integer, ByVal lMyOutPreItemID As Integer, ByVal lMyPrePalletDtlID As Integer)
        ' IDs of 0 or -1 (the cleared default) are skipped; the recounts run in the order plan
        ' item, pallet detail, inbound item.
        If lMyOutPreItemID > 0 Then
            Dim WOutItem As New WMSOutPreItem
            WOutItem.SetService(G_objService)
            WOutItem.CheckTotal(lMyOutPreItemID)
        End If
        If lMyPrePalletDtlID > 0 Then '预出库托盘，平面库位
            Dim WPalletDtl As New WMSPalletDtl
            WPalletDtl.SetService(G_objService)
            WPalletDtl.CheckTotal(lMyPrePalletDtlID)
        End If
        If lMyInItemID > 0 Then

            Dim WInItem As New WMSInItem
            WInItem.SetService(G_objService)
            WInItem.CheckTotal(lMyInItemID)
        End If
    End Sub

    ''' <summary>
    ''' bAdd True adds lAddQty to the row's allocated quantity, and bAdd False removes it; either
    ''' way the pallet detail named by PrePalletDtlID must load.
    ''' </summary>
    Friend Function MakeAllocateAdd(ByVal bAdd As Boolean, ByVal lKeyID As Integer, ByVal lAddQty As Single) As Boolean
        Dim WPreItemDtl As New WMSOutPreItemDtl
        WPreItemDtl.SetService(G_objService)
        ' If the detail row cannot be loaded, the function ends without a Return and yields False
        ' with no message.
        If WPreItemDtl.LoadFromDB(lKeyID) Then
            Dim WPalletDtl As New WMSPalletDtl
            WPalletDtl.SetService(G_objService)
            If WPalletDtl.LoadFromDB(WPreItemDtl.PrePalletDtlID) Then
                If bAdd Then '分配
                    ' The free pallet quantity is PalletInCount minus AllocateQty; for example,
                    ' with 50 in and 40 allocated, a request for 12 is refused and a request for
                    ' 10 is accepted.
                    If lAddQty > WPalletDtl.PalletInCount - WPalletDtl.AllocateQty Then
                        strErrorMsg = "托盘货物最大可配件数" & (WPalletDtl.PalletInCount - WPalletDtl.AllocateQty) & "小于配货件数" & lAddQty & "，不可配货！"
                        Return False
                    End If

                Else '取消分配
                End If
                If bAdd Then
                    WPreItemDtl.PreItemDtlQty = WPreItemDtl.PreItemDtlQty + lAddQty
                    If Not WPreItemDtl.SaveToDB() Then
                        strErrorMsg = WPreItemDtl.ErrorMessage
                        Return False
                    End If
                    ' The recount is repeated here because SaveToDB skips its own recount when
                    ' lAddQty is 0 and the status stays SAVED.
                    SubCheckTotal(WPreItemDtl.InItemID, WPreItemDtl.OutPreItemID, WPreItemDtl.PrePalletDtlID)
                    Return True
                Else
                    ' For example, with 6 already allocated, cancelling 8 is refused, while
                    ' cancelling 6 leaves 0.
                    If WPreItemDtl.PreItemDtlQty < lAddQty Then
                        strErrorMsg = "OutPreItemDtl已配货件数" & WPreItemDtl.PreItemDtlQty & "小于取消配货件数" & lAddQty & "，不可取消配货！"
                        Return False
                    Else
                        WPreItemDtl.PreItemDtlQty = WPreItemDtl.PreItemDtlQty - lAddQty
                        WPreItemDtl.SaveToDB()
                        SubCheckTotal(WPreItemDtl.InItemID, WPreItemDtl.OutPreItemID, WPreItemDtl.PrePalletDtlID)
                        Return True
                    End If

                End If
            Else
                strErrorMsg = "OutPreItemDtl装载数据错误！"
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Undoes a handheld scan by putting the flag, date, person and checked quantity back to the
    ''' ClearData defaults; a row that was not scanned is refused.
    ''' </summary>
    Public Function MakeCheckPalletDtl(ByVal lMyOutPreItemDtlID As Integer) As Boolean
        Dim W As New WMSOutPreItemDtl
        W.SetService(G_objService)
        If W.LoadFromDB(lMyOutPreItemDtlID) Then
            If W.PreChkFlag = 1 Then
                W.PreChkFlag = 0
                W.PreChkDate = CDate("1900-01-01")
                W.PreChkPersonNo = ""
                W.PreChkQty = 0

                Return W.SaveToDB()

            Else
                strErrorMsg = "未手持机扫描，不可操作!"
                Return False
            End If

        End If
        ' Reached only when the row cannot be loaded.
        strErrorMsg = "装载验托数据错误!"
        Return False
    End Function

    '删除其单号的条码信息
    Private Sub SubDeleteItemDtlBC(ByVal lMyOutPreItemDtlID As Integer)
        Dim strInItemDtlIDS As String = ""
        Dim rstRow As ADODB.Recordset
        rstRow = G_objService.DB_ExecSelectSQL("SELECT InItemDtlID FROM WMSOutPreItemDtlBC Where OutPreItemDtlID=" & lMyOutPreItemDtlID, False)
        While Not rstRow.EOF
            strInItemDtlIDS = strInItemDtlIDS & G_objService.SB_MyTrim(rstRow.Fields("InItemDtlID").Value) & ","
            rstRow.MoveNext()
        End While
        Dim strSQL As String = "Delete WMSOutPreItemDtlBC Where OutPreItemDtlID=" & lMyOutPreItemDtlID
        If strInItemDtlIDS.Length > 0 Then
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            Dim W As New WMSInItemDtl
            W.SetService(G_objService)
            ' Drops the trailing comma, so "101,102," splits into 101 and 102 with no empty entry.
            strInItemDtlIDS = Microsoft.VisualBasic.Left(strInItemDtlIDS, strInItemDtlIDS.Length - 1)
            For Each strInItemDtlID As String In strInItemDtlIDS.Split(","c)
                W.CheckTotal(CInt(strInItemDtlID))
            Next
        Else
            ' The delete runs even when no barcode rows were found; only the recount is skipped.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

End Class
