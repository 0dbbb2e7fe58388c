' ----------------------------------------------------------------------------- 
' 系统名称： DorneZoWMSMain 
' 文件名：   WMSOutBoxDtl.vb 
' 创建时间： 2015-10-13 14:47 
' 功能说明： 对象WMSOutBoxDtl
' ----------------------------------------------------------------------------- 
Public Class WMSOutBoxDtl
        Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Lifecycle state that decides what SaveToDB does: NoExist means the next save inserts a row,
    ''' LoadFromDB means it updates the row, and Saved means there is nothing to write. LoadFromDB
    ''' and the insert and update paths set Saved; the tracked setters move Saved to LoadFromDB
    ''' through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Each failure path appends to this text with a line break, so one message can hold several
    ''' failures until a caller resets it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The row key. ClearData sets it to -1, and the methods that take an optional key read any
    ''' negative value as "no key given".
    ''' </summary>
    Private lOutBoxDtlID As Integer '出货箱明细编号
    Private lOutBoxID As Integer '出货箱编号
    Private lOutPalletID As Integer '出货栈板编号
    Private lOutPreItemID As Integer '航次货物编号
    Private strOutCargoNo As String '出货批次
    Private strOutStyleNo As String '出货型号
    Private strOutCodeNo As String '出货货号
    Private strOutColor As String '出货款色
    Private strOutDesc As String '出货描述
    Private cOutCargoQty As Decimal '出货数量(数量单位)
    Private cOutCargoPkgQty As Decimal '出货数量(包装单位)
    Private strOutCargoBarCode As String '出货条形码
    Private strOutPackage As String '出货包装单位名称
    Private dtMakingDate As Date '制单日期
    Private strMakingPersonNo As String '制单员编号
    Private strOutCargoNote As String '出货备注

    ''' <summary>
    ''' Stores the service only if it is connected, and returns False otherwise, leaving the current
    ''' G_objService unchanged. Every database method here goes through G_objService, so a connected
    ''' service must be set before LoadFromDB, SaveToDB or Delete is called.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal vNewValue As CalvoBex.SysConst.SysObjStatusConstants)
            If Me.lObjStatus <> vNewValue Then
                Me.lObjStatus = vNewValue
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
        Set(ByVal vNewValue As String)
            Me.strErrorMsg = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other data properties, this setter does not call ChangeObjStatus. Changing only
    ''' the key therefore leaves a Saved object Saved, and SaveToDB will not write anything.
    ''' </summary>
    Public Property OutBoxDtlID() As Integer
        Get
            Return Me.lOutBoxDtlID
        End Get
        Set(ByVal vNewValue As Integer)
            Me.lOutBoxDtlID = vNewValue
        End Set
    End Property

    ''' <summary>
    ''' All of the tracked setters follow this pattern. They assign and call ChangeObjStatus only
    ''' when the value really differs, so setting a loaded object to the values it already has keeps
    ''' it Saved and avoids a needless UPDATE.
    ''' </summary>
    Public Property OutBoxID() As Integer
        Get
            Return Me.lOutBoxID
        End Get
        Set(ByVal vNewValue As Integer)
            If Me.lOutBoxID <> vNewValue Then
                Me.lOutBoxID = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPalletID() As Integer
        Get
            Return Me.lOutPalletID
        End Get
        Set(ByVal vNewValue As Integer)
            If Me.lOutPalletID <> vNewValue Then
                Me.lOutPalletID = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemID() As Integer
        Get
            Return Me.lOutPreItemID
        End Get
        Set(ByVal vNewValue As Integer)
            If Me.lOutPreItemID <> vNewValue Then
                Me.lOutPreItemID = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoNo() As String
        Get
            Return Me.strOutCargoNo
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutCargoNo <> vNewValue Then
                Me.strOutCargoNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutStyleNo() As String
        Get
            Return Me.strOutStyleNo
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutStyleNo <> vNewValue Then
                Me.strOutStyleNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCodeNo() As String
        Get
            Return Me.strOutCodeNo
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutCodeNo <> vNewValue Then
                Me.strOutCodeNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutColor() As String
        Get
            Return Me.strOutColor
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutColor <> vNewValue Then
                Me.strOutColor = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutDesc() As String
        Get
            Return Me.strOutDesc
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutDesc <> vNewValue Then
                Me.strOutDesc = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoQty() As Decimal
        Get
            Return Me.cOutCargoQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If Me.cOutCargoQty <> vNewValue Then
                Me.cOutCargoQty = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoPkgQty() As Decimal
        Get
            Return Me.cOutCargoPkgQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If Me.cOutCargoPkgQty <> vNewValue Then
                Me.cOutCargoPkgQty = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoBarCode() As String
        Get
            Return Me.strOutCargoBarCode
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutCargoBarCode <> vNewValue Then
                Me.strOutCargoBarCode = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPackage() As String
        Get
            Return Me.strOutPackage
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutPackage <> vNewValue Then
                Me.strOutPackage = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return Me.dtMakingDate
        End Get
        Set(ByVal vNewValue As Date)
            If Me.dtMakingDate <> vNewValue Then
                Me.dtMakingDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return Me.strMakingPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If Me.strMakingPersonNo <> vNewValue Then
                Me.strMakingPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutCargoNote() As String
        Get
            Return Me.strOutCargoNote
        End Get
        Set(ByVal vNewValue As String)
            If Me.strOutCargoNote <> vNewValue Then
                Me.strOutCargoNote = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new object starts as NoExist with key -1 and empty fields, so its first SaveToDB inserts a
    ''' row.
    ''' </summary>
    Public Sub New()
        '初始化缺省值
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
        Me.strErrorMsg = ""
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Reads one row into this object. A negative key falls back to the object's own key. If that
    ''' key is still negative, the method returns False without touching the fields or the message.
    ''' A key of 0 passes this check and is queried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        On Error GoTo L1

        '如果是空就读本实例的编号
        If lKey < 0 Then
            lKey = Me.lOutBoxDtlID
        End If

        ' This check is reached only when the object itself has no key, which is the state after
        ' New or ClearData.
        If lKey < 0 Then
            Return False
        End If

        bRet = False

        ' LoadDataFromDB fills the fields directly and does not go through the setters, so loading
        ' never triggers ChangeObjStatus.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                Me.lOutBoxDtlID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Marking the object Saved after a load means an unchanged object is skipped by SaveToDB,
        ' and the first real edit switches it to LoadFromDB, which takes the update path.
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved

        Return bRet

L1:
        ' A failed load clears every field, sets the key to -1 and sets the status to NoExist. A
        ' missing row gives the same result as a database error, so callers cannot tell the two
        ' apart from the return value.
        ClearData(False)
        Me.strErrorMsg = Me.strErrorMsg & vbCrLf & Err.Description
        Return False
    End Function


    ''' <summary>
    ''' Uses a stored row as a template. The row is read in and then forgotten, so the next SaveToDB
    ''' inserts a new row with a new key instead of overwriting the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '读取资料,自身不变
        If lKey < 0 Then lKey = Me.lOutBoxDtlID
        If lKey < 0 Then Return False
        ' The same row is already loaded and unchanged, so it is not read again. As on the
        ' reload path, the key is dropped and the status becomes NoExist.
        If lKey = Me.lOutBoxDtlID And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved Then
            Me.lOutBoxDtlID = -1
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
            Return True
        End If

        ' LoadFromDB sets the status to Saved, and the two lines that follow undo that status and
        ' the key. If the load fails, LoadFromDB has already run ClearData on this object.
        If LoadFromDB(lKey) Then
            Me.lOutBoxDtlID = -1
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
            Return True
        Else
            Return False
        End If

    End Function


    ' 功能: 保存
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        ' The statement order in each branch matters. The row is written first, and only after the
        ' write succeeds are the pallet totals recomputed and the status set to Saved.
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Select Case Me.lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
                    strSQL = GetInsertSQL()
                    ' OutBoxDtlID is left out of the INSERT, so the database assigns it, and
                    ' DB_GetInsertID returns that new key. A result of 0 or less is treated as a
                    ' failed insert.
                    Me.lOutBoxDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lOutBoxDtlID > 0 Then
                        '更新装入栈板总数
                        If Me.lOutPalletID > 0 Then
                            ' A new detail line changes what its pallet holds, so CheckTotal is
                            ' run on that pallet. A line with no pallet (-1 after ClearData) skips
                            ' this step.
                            Dim objPallet As New WMSOutPallet
                            objPallet.SetService(G_objService)
                            objPallet.CheckTotal(Me.lOutPalletID)
                        End If
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                ' This case is reached only after a setter changed a loaded object, because
                ' ChangeObjStatus turns Saved into LoadFromDB.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_LoadFromDB
                    strSQL = GetUpdateSQL()
                    ' The stored row is read into a separate object before the UPDATE runs, so the
                    ' pallet it was on before the edit is still known. If this step ran after the
                    ' UPDATE, it would return the new pallet. If the read fails, the old object is
                    ' cleared and its OutPalletID becomes -1, so no old pallet is rechecked.
                    Dim objOldDtl As New WMSOutBoxDtl
                    objOldDtl.SetService(G_objService)
                    objOldDtl.LoadFromDB(Me.lOutBoxDtlID)
                    Dim lOldPalletID As Integer = objOldDtl.OutPalletID
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '更新装入栈板总数
                        If Me.lOutPalletID > 0 Then
                            Dim objPallet As New WMSOutPallet
                            objPallet.SetService(G_objService)
                            objPallet.CheckTotal(Me.lOutPalletID)
                        End If
                        ' Both pallets are recounted when the line moves between them. For
                        ' example, an old pallet 5 and a new pallet 8 give CheckTotal(8) and then
                        ' CheckTotal(5). If both are 8, only one recount runs. If the line is
                        ' taken off a pallet (new -1, old 5), only pallet 5 is recounted.
                        If lOldPalletID > 0 And lOldPalletID <> Me.lOutPalletID Then
                            Dim objOldPallet As New WMSOutPallet
                            objOldPallet.SetService(G_objService)
                            objOldPallet.CheckTotal(lOldPalletID)
                        End If

                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so the method reports success
                ' without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved
                    SaveToDB = True

                ' Covers every other status, including Changed, which no setter here produces.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        ' Reached by GoTo as well as by runtime errors. On a GoTo path Err.Description may add
        ' nothing after the line break.
        Me.strErrorMsg = Me.strErrorMsg & vbCrLf & Err.Description
        Return False
    End Function


    ' 功能: 删除
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Deletes by the given key, or by the object's own key when none is given. The instance is
        ' cleared afterwards even when the deleted key belongs to a different row.
        On Error GoTo L1

        If lKey < 0 Then lKey = Me.lOutBoxDtlID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' A separate object loads the row before it is deleted, because after the DELETE the
            ' pallet that must be recounted can no longer be read. If the row does not exist, the
            ' OutPalletID of that object is -1, and no recount happens.
            Dim oPall As New WMSOutBoxDtl

            oPall.SetService(G_objService)
            oPall.LoadFromDB(lKey)

            strSQL = "Delete From WMSOutBoxDtl Where OutBoxDtlID= " & lKey
            ' A delete that the service reports as successful recounts the pallet the line was on,
            ' then marks this instance NoExist.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '更新装入栈板总数
                If oPall.OutPalletID > 0 Then
                    Dim objPallet As New WMSOutPallet
                    objPallet.SetService(G_objService)
                    objPallet.CheckTotal(oPall.OutPalletID)
                End If
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Runs only on the success path. The fields and the key are reset, so a later SaveToDB on
        ' this instance would insert a new, empty row.
        ClearData(False)
        Exit Function
L1:
        Me.strErrorMsg = Me.strErrorMsg & vbCrLf & Err.Description
        Return False

    End Function


    ''' <summary>
    ''' Returns False with no error message when no row matches the key. Callers such as LoadFromDB
    ''' then treat that as a failed load.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRs As ADODB.Recordset

        On Error GoTo L0

        ' The key is an Integer and is joined into the text as a number.
        objRs = G_objService.DB_ExecSelectSQL("Select * From WMSOutBoxDtl Where OutBoxDtlID = " & lKey, False)
        If objRs.EOF Then
            objRs.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Each column is read by name and passed through the service's conversion helpers, not
        ' assigned directly. The numeric, text and date columns each use their own helper.
        Me.lOutBoxDtlID = G_objService.SB_MyVal(objRs.Fields("OutBoxDtlID").Value)
        Me.lOutBoxID = G_objService.SB_MyVal(objRs.Fields("OutBoxID").Value)
        Me.lOutPalletID = G_objService.SB_MyVal(objRs.Fields("OutPalletID").Value)
        Me.lOutPreItemID = G_objService.SB_MyVal(objRs.Fields("OutPreItemID").Value)
        Me.strOutCargoNo = G_objService.SB_MyTrim(objRs.Fields("OutCargoNo").Value)
        Me.strOutStyleNo = G_objService.SB_MyTrim(objRs.Fields("OutStyleNo").Value)
        Me.strOutCodeNo = G_objService.SB_MyTrim(objRs.Fields("OutCodeNo").Value)
        Me.strOutColor = G_objService.SB_MyTrim(objRs.Fields("OutColor").Value)
        Me.strOutDesc = G_objService.SB_MyTrim(objRs.Fields("OutDesc").Value)
        Me.cOutCargoQty = G_objService.SB_MyVal(objRs.Fields("OutCargoQty").Value)
        Me.cOutCargoPkgQty = G_objService.SB_MyVal(objRs.Fields("OutCargoPkgQty").Value)
        Me.strOutCargoBarCode = G_objService.SB_MyTrim(objRs.Fields("OutCargoBarCode").Value)
        Me.strOutPackage = G_objService.SB_MyTrim(objRs.Fields("OutPackage").Value)
        Me.dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        Me.strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        Me.strOutCargoNote = G_objService.SB_MyTrim(objRs.Fields("OutCargoNote").Value)
        objRs.Close()

        Exit Function

L0:
        Me.strErrorMsg = Me.strErrorMsg & vbCrLf & Err.Description
        ' The recordset is closed here only if it exists and is still open, because the error can
        ' happen before the query returns or after the recordset has already been closed.
        If objRs IsNot Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        Return False
    End Function


    '[Function GetUpdateSQL]
    '-----------------------------------------------------------------------------
    ' 功能: 获取更新的SQL
    '-----------------------------------------------------------------------------
    ' 返 回: string
    '-----------------------------------------------------------------------------
    Friend Function GetUpdateSQL() As String
        ' Writes every column back, including ones that were not changed, and identifies the row
        ' by the current OutBoxDtlID. That key must be the key of the loaded row for the right row
        ' to be updated.
        Dim strSQL As String

        strSQL = "Update WMSOutBoxDtl Set "
        ' Integer and Decimal values are joined without quotes. Text columns are passed through
        ' SB_FormatSQLString and wrapped in single quotes.
        strSQL = strSQL & "OutBoxID=" & lOutBoxID & ","
        strSQL = strSQL & "OutPalletID=" & lOutPalletID & ","
        strSQL = strSQL & "OutPreItemID=" & lOutPreItemID & ","
        strSQL = strSQL & "OutCargoNo='" & G_objService.SB_FormatSQLString(strOutCargoNo) & "',"
        strSQL = strSQL & "OutStyleNo='" & G_objService.SB_FormatSQLString(strOutStyleNo) & "',"
        strSQL = strSQL & "OutCodeNo='" & G_objService.SB_FormatSQLString(strOutCodeNo) & "',"
        strSQL = strSQL & "OutColor='" & G_objService.SB_FormatSQLString(strOutColor) & "',"
        strSQL = strSQL & "OutDesc='" & G_objService.SB_FormatSQLString(strOutDesc) & "',"
        strSQL = strSQL & "OutCargoQty=" & cOutCargoQty & ","
        strSQL = strSQL & "OutCargoPkgQty=" & cOutCargoPkgQty & ","
        strSQL = strSQL & "OutCargoBarCode='" & G_objService.SB_FormatSQLString(strOutCargoBarCode) & "',"
        strSQL = strSQL & "OutPackage='" & G_objService.SB_FormatSQLString(strOutPackage) & "',"
        ' The date is written as text in a fixed pattern. The ClearData default therefore goes out
        ' as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "OutCargoNote='" & G_objService.SB_FormatSQLString(strOutCargoNote) & "'"
        strSQL = strSQL & " Where OutBoxDtlID=" & lOutBoxDtlID

        GetUpdateSQL = strSQL

    End Function


    '[Function GetInsertSQL]
    '-----------------------------------------------------------------------------
    ' 功能: 获取增加的SQL
    '-----------------------------------------------------------------------------
    ' 返 回: string
    '-----------------------------------------------------------------------------
    Friend Function GetInsertSQL() As String

        Dim strSQL As String
        ' The column list and the Values list must stay in the same order, one entry for one
        ' entry. Any column added to one list must be added at the same position in the other
        ' list.
        strSQL = "Insert Into WMSOutBoxDtl ("
        strSQL = strSQL & "OutBoxID,"
        strSQL = strSQL & "OutPalletID,"
        strSQL = strSQL & "OutPreItemID,"
        strSQL = strSQL & "OutCargoNo,"
        strSQL = strSQL & "OutStyleNo,"
        strSQL = strSQL & "OutCodeNo,"
        strSQL = strSQL & "OutColor,"
        strSQL = strSQL & "OutDesc,"
        strSQL = strSQL & "OutCargoQty,"
        strSQL = strSQL & "OutCargoPkgQty,"
        strSQL = strSQL & "OutCargoBarCode,"
        strSQL = strSQL & "OutPackage,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "OutCargoNote"
        strSQL = strSQL & ") Values("
        ' Key columns still at -1 after ClearData are stored as -1, and the pallet recount in
        ' SaveToDB skips those values.
        strSQL = strSQL & lOutBoxID & ","
        strSQL = strSQL & lOutPalletID & ","
        strSQL = strSQL & lOutPreItemID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutStyleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCodeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutColor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutDesc) & "',"
        strSQL = strSQL & cOutCargoQty & ","
        strSQL = strSQL & cOutCargoPkgQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPackage) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCargoNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to the state it has after New: status NoExist, all keys -1, empty text,
    ''' zero quantities and a placeholder date. LoadFromDB and Delete both rely on this state.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist
        Me.lOutBoxDtlID = -1 '出货箱明细编号
        Me.lOutBoxID = -1 '出货箱编号
        Me.lOutPalletID = -1 '出货栈板编号
        Me.lOutPreItemID = -1 '航次货物编号
        Me.strOutCargoNo = "" '出货批次
        Me.strOutStyleNo = "" '出货型号
        Me.strOutCodeNo = "" '出货货号
        Me.strOutColor = "" '出货款色
        Me.strOutDesc = "" '出货描述
        Me.cOutCargoQty = 0 '出货数量(数量单位)
        Me.cOutCargoPkgQty = 0 '出货数量(包装单位)
        Me.strOutCargoBarCode = "" '出货条形码
        Me.strOutPackage = "" '出货包装单位名称
        ' The string is converted implicitly to a Date, which serves as the "no date" value here.
        Me.dtMakingDate = "1900-01-01" '制单日期
        Me.strMakingPersonNo = "" '制单员编号
        Me.strOutCargoNote = "" '出货备注
        Exit Sub

    End Sub

    ''' <summary>
    ''' Called only from New. It gives the constructor and ClearData the same starting values.
    ''' </summary>
    Private Sub SetDefaultNew()
        '初始化缺省值
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Converts a clean, loaded object into one that needs an UPDATE. The other statuses are left
    ''' as they are: NoExist must stay NoExist so that new objects are inserted, and LoadFromDB
    ''' already means that changes are pending.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_NoExist

            ' Saved is the only status that changes, so the first edit after a load or a save
            ' switches SaveToDB from doing nothing to running an UPDATE.
            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Saved
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_LoadFromDB

            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_LoadFromDB

            Case CalvoBex.SysConst.SysObjStatusConstants.sysObjStatus_Changed

        End Select
    End Sub

End Class
