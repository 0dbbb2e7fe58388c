' Holds one SvcConDetail table row in memory and reads, inserts, updates and deletes that row
' through G_objService, building each SQL statement as text. The property setters and
' ChangeObjStatus keep lObjStatus in step with the data. ClearData makes a blank sysNew record, a
' successful load marks it sysLoaded, and a real change to a loaded value marks it sysEdited.
' SaveToDB picks INSERT, UPDATE or no write from that status. Every load, save and delete goes
' through G_objService, so it must hold a connected service first; SetService is the method here
' that stores one.
Imports CalvoBex.SysConst


Public Class SvcConDetail
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: sysNew means insert, sysEdited means update, and sysLoaded means there is
    ''' nothing to write. Any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Set only when SaveToDB or Delete fails, to exception text or a fixed message. No method here
    ''' clears it, so it can still hold an old message after a later call succeeds.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. After ClearData it is -1, which LoadFromDB, CopyFromDB and Delete
    ''' treat as no key when called without an argument.
    ''' </summary>
    Private lConDetailID As Integer
    Private lConBillID As Integer
    Private strConBLCode As String
    Private lConQty As Integer
    Private cConWt As Decimal
    Private cConVol As Decimal
    Private strConPackage As String
    Private strCargoNameC As String
    Private strMark As String
    Private strConDetailNote As String
    Private strCustomerNo As String
    Private strCustomerName As String
    Private strSubDRCode As String
    Private lHBillID As Integer
    Private cConRealWt As Decimal
    Private strPackageNo As String
    Private lOrderBillID As Integer
    Private strConStockCode As String
    Private cItemLength As Decimal
    Private cItemWidth As Decimal
    Private cItemHeight As Decimal
    Private strOrderCode As String
    Private strHSCode As String

    '==========================================
    ' Public Sub New
    '==========================================
    Public Sub New()
        ' Starts the object blank with status sysNew, so a record filled only through setters is
        ' inserted by its first SaveToDB.
        SetDefaultNew()
    End Sub

    '==========================================
    ' Public SetService
    '==========================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A service that reports no connection is not stored. The earlier G_objService, if there
        ' is one, stays in use, and False tells the caller.
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '==========================================
    ' Get Set
    '==========================================
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            ' Writes the status directly and skips ChangeObjStatus. Setting sysEdited forces an
            ' UPDATE on the next SaveToDB, and setting sysNew forces an INSERT even for a loaded
            ' row.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property ConDetailID() As Integer
        Get
            Return lConDetailID
        End Get
        Set(value As Integer)
            ' Unlike the data setters, this one does not call ChangeObjStatus. Changing only the
            ' key leaves a loaded record sysLoaded, so SaveToDB writes nothing. On an edited
            ' record, the UPDATE then targets the new key.
            lConDetailID = value
        End Set
    End Property

    Public Property ConBillID() As Integer
        Get
            Return lConBillID
        End Get
        Set(value As Integer)
            ' Every data setter follows this pattern, and assigning an equal value is ignored.
            ' Example: a record loaded with ConBillID 7 stays sysLoaded when 7 is assigned again,
            ' and becomes sysEdited when 8 is assigned.
            If lConBillID <> value Then
                lConBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConBLCode() As String
        Get
            Return strConBLCode
        End Get
        Set(value As String)
            If strConBLCode <> value Then
                strConBLCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConQty() As Integer
        Get
            Return lConQty
        End Get
        Set(value As Integer)
            If lConQty <> value Then
                lConQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConWt() As Decimal
        Get
            Return cConWt
        End Get
        Set(value As Decimal)
            ' Decimal comparison is by value, so assigning 1.00 over a stored 1.0 counts as no
            ' change and does not mark the record edited.
            If cConWt <> value Then
                cConWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConVol() As Decimal
        Get
            Return cConVol
        End Get
        Set(value As Decimal)
            If cConVol <> value Then
                cConVol = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConPackage() As String
        Get
            Return strConPackage
        End Get
        Set(value As String)
            If strConPackage <> value Then
                strConPackage = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(value As String)
            If strCargoNameC <> value Then
                strCargoNameC = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mark() As String
        Get
            Return strMark
        End Get
        Set(value As String)
            If strMark <> value Then
                strMark = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConDetailNote() As String
        Get
            Return strConDetailNote
        End Get
        Set(value As String)
            If strConDetailNote <> value Then
                strConDetailNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(value As String)
            If strCustomerNo <> value Then
                strCustomerNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(value As String)
            If strCustomerName <> value Then
                strCustomerName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubDRCode() As String
        Get
            Return strSubDRCode
        End Get
        Set(value As String)
            If strSubDRCode <> value Then
                strSubDRCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConRealWt() As Decimal
        Get
            Return cConRealWt
        End Get
        Set(value As Decimal)
            If cConRealWt <> value Then
                cConRealWt = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            Return strPackageNo
        End Get
        Set(value As String)
            If strPackageNo <> value Then
                strPackageNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(value As Integer)
            If lOrderBillID <> value Then
                lOrderBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConStockCode() As String
        Get
            Return strConStockCode
        End Get
        Set(value As String)
            If strConStockCode <> value Then
                strConStockCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemLength() As Decimal
        Get
            Return cItemLength
        End Get
        Set(value As Decimal)
            If cItemLength <> value Then
                cItemLength = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemWidth() As Decimal
        Get
            Return cItemWidth
        End Get
        Set(value As Decimal)
            If cItemWidth <> value Then
                cItemWidth = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemHeight() As Decimal
        Get
            Return cItemHeight
        End Get
        Set(value As Decimal)
            If cItemHeight <> value Then
                cItemHeight = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderCode() As String
        Get
            Return strOrderCode
        End Get
        Set(value As String)
            If strOrderCode <> value Then
                strOrderCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HSCode() As String
        Get
            Return strHSCode
        End Get
        Set(value As String)
            If strHSCode <> value Then
                strHSCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '==========================================
    ' LoadFromDB
    '==========================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' With no argument the current key is used. A cleared record has -1, so it returns False
        ' without querying the database. Key 0 passes this check and is queried.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then Return False

        ' The key and status are set only after a successful read, because LoadDataFromDB fills
        ' the fields but leaves both alone.
        If LoadDataFromDB(lKey) = True Then
            lConDetailID = lKey
            ' Status after a successful load is sysLoaded, so a SaveToDB right after loading
            ' writes nothing unless a field was changed.
            lObjStatus = SysObjStatusConstants.sysLoaded
            Return True
        Else
            ' A failed load wipes every field, including unsaved edits and the key, and leaves
            ' status sysNew. A later SaveToDB would then insert a row of default values instead of
            ' updating the old row.
            Call ClearData()
            Return False
        End If
    End Function

    '==========================================
    ' CopyFromDB
    '==========================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Same key rule as LoadFromDB. Example: after LoadFromDB(42), CopyFromDB() resolves to 42
        ' and takes the shortcut below, while CopyFromDB(43) reads row 43 from the database.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then Return False

        ' This shortcut is taken after a load or a SaveToDB with no later change. It keeps
        ' the values in memory and resets lConDetailID, so the copy no longer points at the
        ' source row.
        If lKey = lConDetailID And lObjStatus = SysObjStatusConstants.sysLoaded Then
            lConDetailID = -1
            lObjStatus = SysObjStatusConstants.sysNew
            Return True
        End If

        ' Setting key -1 and sysNew after the load turns the record into an unsaved duplicate. The
        ' next SaveToDB runs GetInsertSQL and gets a new key. If the load fails, LoadFromDB has
        ' already cleared every field.
        If LoadFromDB(lKey) = True Then
            lConDetailID = -1
            lObjStatus = SysObjStatusConstants.sysNew
            Return True
        Else
            Return False
        End If
    End Function

    '==========================================
    ' SaveToDB
    '==========================================
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            ' Example: a record loaded as key 42 with ConQty changed from 5 to 6 is sysEdited.
            ' This builds an UPDATE ending in Where ConDetailID =42 and, on success, returns the
            ' record to sysLoaded. A second SaveToDB then returns True with no SQL run.
            Select Case lObjStatus
                Case SysObjStatusConstants.sysNew
                    strSQL = GetInsertSQL()
                    ' The key is overwritten with whatever DB_GetInsertID returns before the
                    ' check. After a failed insert, lConDetailID holds that value (0 or less) and
                    ' the status stays sysNew.
                    lConDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lConDetailID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.sysEdited
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.sysLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.sysLoaded
                    ' Nothing has changed since the last load or save, so success is reported
                    ' without a database call.
                    Return True
                ' Reached for sysDeleted, which no method here sets but the ObjStatus setter can.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As Exception
            ' An exception from building or running the SQL becomes a False return, with its text
            ' kept for ErrorMessage. Status and key stay as they were, because both are assigned
            ' only after the database call returns.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '==========================================
    ' Delete
    '==========================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        ' Same key rule as LoadFromDB. A cleared record (-1) called without a key fails with a
        ' message before any database access.
        If lKey < 0 Then lKey = lConDetailID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read first so a missing key gives an error and no delete runs. This read
        ' overwrites the field values in memory, so the key follows them, even if the delete then
        ' fails.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        lConDetailID = lKey

        ' The key is an Integer, so it is appended as plain digits with no quoting.
        strSQL = "Delete From SvcConDetail Where ConDetailID= " & lKey

        Try
            ' On success ClearData resets the key to -1 and the status to sysNew, so the object no
            ' longer refers to the removed row. A later SaveToDB would insert its default values
            ' as a new row.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.sysNew
                Call ClearData()
                Return True
            Else
                ' On failure the fields hold the freshly read row, and the status is whatever it
                ' was before the call.
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    '==========================================
    '==========================================
    ' 内部处理函数
    '==========================================
    '==========================================

    '==========================================
    '  LoadDataFromDB
    '==========================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every data field from the row with key lKey but sets neither lConDetailID nor
        ' lObjStatus. LoadFromDB and Delete set those after it returns True.
        Dim objRs As DataTable

        Try
            objRs = G_objService.DB_ExecSelectSQLTable("Select * From SvcConDetail Where ConDetailID= " & lKey, False)

            ' A missing result or no matching row returns False before any field is assigned, so
            ' the object keeps its previous values.
            If objRs Is Nothing Then Return False
            If objRs.Rows.Count = 0 Then Return False

            ' Load Data
            lConBillID = CInt(G_objService.SB_MyVal(objRs.Rows(0)("ConBillID")))
            ' Like the ConBillID line above, each column is read from row 0 only. Numeric columns
            ' pass through SB_MyVal and then CInt or CDec, and text columns pass through
            ' SB_MyTrim.
            strConBLCode = G_objService.SB_MyTrim(objRs.Rows(0)("ConBLCode"))
            lConQty = CInt(G_objService.SB_MyVal(objRs.Rows(0)("ConQty")))
            cConWt = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ConWt")))
            cConVol = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ConVol")))
            strConPackage = G_objService.SB_MyTrim(objRs.Rows(0)("ConPackage"))
            strCargoNameC = G_objService.SB_MyTrim(objRs.Rows(0)("CargoNameC"))
            strMark = G_objService.SB_MyTrim(objRs.Rows(0)("Mark"))
            strConDetailNote = G_objService.SB_MyTrim(objRs.Rows(0)("ConDetailNote"))
            strCustomerNo = G_objService.SB_MyTrim(objRs.Rows(0)("CustomerNo"))
            strCustomerName = G_objService.SB_MyTrim(objRs.Rows(0)("CustomerName"))
            strSubDRCode = G_objService.SB_MyTrim(objRs.Rows(0)("SubDRCode"))
            lHBillID = CInt(G_objService.SB_MyVal(objRs.Rows(0)("HBillID")))
            cConRealWt = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ConRealWt")))
            strPackageNo = G_objService.SB_MyTrim(objRs.Rows(0)("PackageNo"))
            lOrderBillID = CInt(G_objService.SB_MyVal(objRs.Rows(0)("OrderBillID")))
            strConStockCode = G_objService.SB_MyTrim(objRs.Rows(0)("ConStockCode"))
            cItemLength = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ItemLength")))
            cItemWidth = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ItemWidth")))
            cItemHeight = CDec(G_objService.SB_MyVal(objRs.Rows(0)("ItemHeight")))
            strOrderCode = G_objService.SB_MyTrim(objRs.Rows(0)("OrderCode"))
            strHSCode = G_objService.SB_MyTrim(objRs.Rows(0)("HSCode"))

            Return True

        Catch ex As Exception
            ' If a column lookup or conversion throws, the error is only logged and False is
            ' returned. Fields assigned before the failing column keep their new values, and the
            ' later ones keep the old.
            G_objService.Sys_WriteDebug("SvcConDetail.LoadDataFromDB", ex.Message)
            Return False
        End Try

    End Function

    '==========================================
    ' GetUpdateSQL
    '==========================================
    Public Function GetUpdateSQL() As String
        ' Writes all 22 data columns, not only the changed ones, so an update overwrites the whole
        ' row with the values in memory. Text goes through SB_FormatSQLString inside single
        ' quotes. Integers and Decimals are appended with VB's default conversion to text.
        Dim strSQL As String = "Update SvcConDetail Set "

        strSQL = strSQL & "ConBillID =" & lConBillID & ","
        strSQL = strSQL & "ConBLCode ='" & G_objService.SB_FormatSQLString(strConBLCode) & "',"
        strSQL = strSQL & "ConQty =" & lConQty & ","
        strSQL = strSQL & "ConWt =" & cConWt & ","
        strSQL = strSQL & "ConVol =" & cConVol & ","
        strSQL = strSQL & "ConPackage ='" & G_objService.SB_FormatSQLString(strConPackage) & "',"
        strSQL = strSQL & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "ConDetailNote ='" & G_objService.SB_FormatSQLString(strConDetailNote) & "',"
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CustomerName ='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "SubDRCode ='" & G_objService.SB_FormatSQLString(strSubDRCode) & "',"
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "ConRealWt =" & cConRealWt & ","
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "ConStockCode ='" & G_objService.SB_FormatSQLString(strConStockCode) & "',"
        strSQL = strSQL & "ItemLength =" & cItemLength & ","
        strSQL = strSQL & "ItemWidth =" & cItemWidth & ","
        strSQL = strSQL & "ItemHeight =" & cItemHeight & ","
        strSQL = strSQL & "OrderCode ='" & G_objService.SB_FormatSQLString(strOrderCode) & "',"
        ' The last column has no trailing comma, so a column added after it must add one here.
        strSQL = strSQL & "HSCode ='" & G_objService.SB_FormatSQLString(strHSCode) & "'"

        ' The WHERE clause uses the current lConDetailID. For a record never loaded or saved that
        ' is -1, so the statement targets whatever row has that key.
        strSQL = strSQL & " Where ConDetailID =" & lConDetailID

        Return strSQL
    End Function

    '==========================================
    ' GetInsertSQL
    '==========================================
    Public Function GetInsertSQL() As String
        ' ConDetailID is left out of both lists, so the database supplies the key, which SaveToDB
        ' reads back through DB_GetInsertID. Adding a field means changing its field, its
        ' property, ClearData, LoadDataFromDB and both SQL builders together.
        Dim strSQL As String = "Insert Into SvcConDetail ("

        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "ConBLCode,"
        strSQL = strSQL & "ConQty,"
        strSQL = strSQL & "ConWt,"
        strSQL = strSQL & "ConVol,"
        strSQL = strSQL & "ConPackage,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "ConDetailNote,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "SubDRCode,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "ConRealWt,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ConStockCode,"
        strSQL = strSQL & "ItemLength,"
        strSQL = strSQL & "ItemWidth,"
        strSQL = strSQL & "ItemHeight,"
        strSQL = strSQL & "OrderCode,"
        strSQL = strSQL & "HSCode"

        strSQL = strSQL & ") Values("

        ' Values must follow the column list above one for one, in the same order and count, from
        ' ConBillID first to HSCode last. A mismatch either fails the insert or puts values into
        ' the wrong columns.
        strSQL = strSQL & lConBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConBLCode) & "',"
        strSQL = strSQL & lConQty & ","
        strSQL = strSQL & cConWt & ","
        strSQL = strSQL & cConVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConDetailNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDRCode) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & cConRealWt & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConStockCode) & "',"
        strSQL = strSQL & cItemLength & ","
        strSQL = strSQL & cItemWidth & ","
        strSQL = strSQL & cItemHeight & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHSCode) & "'"

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '==========================================
    ' ClearData
    '==========================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the record to a blank new one. The status becomes sysNew, the key and the bill
        ' and order ID fields become -1, quantities, weights and measures become 0, and text
        ' fields become empty. It is public, so a caller can blank an object for reuse, and the
        ' next SaveToDB will insert.
        lObjStatus = SysObjStatusConstants.sysNew

        lConDetailID = -1
        lConBillID = -1
        strConBLCode = ""
        lConQty = 0
        cConWt = 0
        cConVol = 0
        strConPackage = ""
        strCargoNameC = ""
        strMark = ""
        strConDetailNote = ""
        strCustomerNo = ""
        strCustomerName = ""
        strSubDRCode = ""
        lHBillID = -1
        cConRealWt = 0
        strPackageNo = ""
        lOrderBillID = -1
        strConStockCode = ""
        cItemLength = 0
        cItemWidth = 0
        cItemHeight = 0
        strOrderCode = ""
        strHSCode = ""
    End Sub

    '==========================================
    ' SetDefaultNew
    '==========================================
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '==========================================
    ' ChangeObjStatus
    '==========================================
    Private Sub ChangeObjStatus()
        ' Only sysLoaded moves, and it moves to sysEdited. sysNew stays so a new record is still
        ' inserted rather than updated, sysEdited stays as it is, and sysDeleted is left alone so
        ' SaveToDB keeps failing for it.
        Select Case lObjStatus
            Case SysObjStatusConstants.sysNew
            Case SysObjStatusConstants.sysEdited
            Case SysObjStatusConstants.sysLoaded
                lObjStatus = SysObjStatusConstants.sysEdited
            Case SysObjStatusConstants.sysDeleted
        End Select

    End Sub

End Class
