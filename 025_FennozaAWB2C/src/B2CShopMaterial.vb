' Wraps one row of the B2CShopMaterial table as an object that can be loaded, inserted, updated or
' deleted through the service stored by SetService. A status field tracks where the row stands.
' ClearData, the constructor and copying put it in Creating, and a successful load or save puts it
' in Stored. A property setter that changes a value on a Stored object moves it to Updating.
' SaveToDB reads that status to choose between an INSERT, an UPDATE or sending nothing, so values
' should be changed through the properties. Failing calls return False and add their reason to
' ErrorMessage.
Imports ADODB
Imports CalvoBex

Public Class B2CShopMaterial
    Inherits SysBaseCargo
    '对象的状态，创建、复制、已存储
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Error text builds up here. The error paths append to it, and no method resets it on success,
    ''' so an old message can remain after a later call succeeds.
    ''' </summary>
    Private strErrorMsg As String

    '属性
    Private lShopMaterialID As Int32
    Private strNum_iid As String
    Private strCustomerNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strMaterialNo As String
    Private strTitle As String
    Private cPrice As Decimal
    Private lNum As Int32
    Private dtlist_time As Date
    Private dtdelist_time As Date
    Private dtmodified As Date
    Private strapprove_status As String
    Private citem_weight As Decimal
    Private citem_size As Decimal
    Private strbarcode As String
    Private strnick As String

    ''' <summary>
    ''' Every new instance starts in Creating status with empty values and ID -1, so its first
    ''' SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
	''' <summary>
	''' The service must already be connected. A disconnected one is rejected, and the previous
	''' G_objService stays in place. Every database method here goes through G_objService, so call
	''' this before loading or saving.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			Return False
		End If
	End Function
    
    Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Setting the status directly bypasses ChangeObjStatus, so a caller can force the next
            ' SaveToDB to insert (Creating) or update (Updating).
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Property ShopMaterialID() As Int32
        Get
            ShopMaterialID = lShopMaterialID
        End Get
        Set(ByVal Value As Int32)
            ' Changing the key does not mark the object as changed. On a Stored object SaveToDB
            ' still sends nothing, and a later update targets the new ID.
            lShopMaterialID = Value
        End Set
    End Property

    Public Property Num_iid() As String
        Get
            Num_iid = strNum_iid
        End Get
        Set(ByVal Value As String)
            ' Setters compare before assigning, so writing the same value back leaves a Stored
            ' object Stored. In VB string comparison Nothing equals "", so setting Nothing over an
            ' empty value counts as no change.
            If strNum_iid <> Value Then
                strNum_iid = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare to the tick, so a value that differs only below whole seconds still
            ' marks the object as changed, even though the SQL format drops that part.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNo() As String
        Get
            MaterialNo = strMaterialNo
        End Get
        Set(ByVal Value As String)
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Title() As String
        Get
            Title = strTitle
        End Get
        Set(ByVal Value As String)
            If strTitle <> Value Then
                strTitle = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Price() As Decimal
        Get
            Price = cPrice
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so changing 1.0 to 1.00 does not mark the object as
            ' changed.
            If cPrice <> Value Then
                cPrice = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Num() As Int32
        Get
            Num = lNum
        End Get
        Set(ByVal Value As Int32)
            If lNum <> Value Then
                lNum = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property list_time() As Date
        Get
            list_time = dtlist_time
        End Get
        Set(ByVal Value As Date)
            If dtlist_time <> Value Then
                dtlist_time = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property delist_time() As Date
        Get
            delist_time = dtdelist_time
        End Get
        Set(ByVal Value As Date)
            If dtdelist_time <> Value Then
                dtdelist_time = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property modified() As Date
        Get
            modified = dtmodified
        End Get
        Set(ByVal Value As Date)
            If dtmodified <> Value Then
                dtmodified = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property approve_status() As String
        Get
            approve_status = strapprove_status
        End Get
        Set(ByVal Value As String)
            If strapprove_status <> Value Then
                strapprove_status = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property item_weight() As Decimal
        Get
            item_weight = citem_weight
        End Get
        Set(ByVal Value As Decimal)
            If citem_weight <> Value Then
                citem_weight = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property item_size() As Decimal
        Get
            item_size = citem_size
        End Get
        Set(ByVal Value As Decimal)
            If citem_size <> Value Then
                citem_size = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property barcode() As String
        Get
            barcode = strbarcode
        End Get
        Set(ByVal Value As String)
            If strbarcode <> Value Then
                strbarcode = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property nick() As String
        Get
            nick = strnick
        End Get
        Set(ByVal Value As String)
            If strnick <> Value Then
                strnick = Value
                '更新对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ''返回值
        Dim lngRtnVal As Int32

        ' A negative argument means use the current ID. If that is also negative, as on a fresh or
        ' cleared object, there is no row to read and False is returned with the data untouched.
        If lKey < 0 Then
            lKey = lShopMaterialID
        End If
        
        If lKey < 0 Then
            Return False
        End If

        '预置返回值
        lngRtnVal = False

        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) Then
                ' The key is kept only after the row has been read.
                lShopMaterialID = lKey
                lngRtnVal = True
            Else
                ' A missing row jumps to L1, which clears all fields. A failed load therefore
                ' leaves the object empty in Creating status instead of holding stale values.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' From here SaveToDB sends nothing until a setter changes a value.
        lObjStatus = SysConst.SysObjStatusConstants.Stored

        LoadFromDB = lngRtnVal
        Exit Function

' Runtime errors raised anywhere above also land here, so a failed load always ends with
' ClearData.
L1:
        '出现错误、把所有状态设置为 初始状态
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()

		Return False
    End Function

    ''' <summary>
    ''' Looks up only the ID for a Num_iid and marks the object Stored. The other fields are not
    ''' read, and the parameter hides the field, so the Num_iid property is not changed either. Call
    ''' LoadFromDB with the found ID to get the data.
    ''' </summary>
    Public Function LoadFromDB(ByVal strNum_iid As String) As Boolean
        On Error GoTo L0

        ' A Nothing argument throws on .Length. It is handled at L0, which clears the object.
        If strNum_iid.Length = 0 Then
            strErrorMsg = "strNum_iid不能为空!"
            Return False
        End If

        Dim lngRtnVal As Boolean
        Dim rs As Recordset
        rs = G_objService.DB_ExecSelectSQL("Select ShopMaterialID From B2CShopMaterial Where Num_iid='" & G_objService.SB_FormatSQLString(strNum_iid) & "'", False)
        ' When no row matches, False is returned without clearing, so the object keeps its
        ' previous ID and status.
        If Not rs.EOF Then
            ' For example, if the Num_iid belongs to row 42, the ID becomes 42 and the status
            ' Stored, while Title and the other fields keep their old values.
            lShopMaterialID = CInt(G_objService.SB_MyVal(rs("ShopMaterialID").Value))
            lngRtnVal = True
            lObjStatus = SysConst.SysObjStatusConstants.Stored
        End If

		Return lngRtnVal
L0:
		ClearData()
		strErrorMsg += ErrorToString()
		Return False
    End Function

    ''' <summary>
    ''' Prepares the object as an unsaved copy of an existing row, so the next SaveToDB inserts a
    ''' new row holding the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim blnR As Boolean
        If lKey < 0 Then lKey = lShopMaterialID

        If lKey < 0 Then
            Return False
        End If

        ' Shortcut when this exact row is already loaded and unchanged: only the status flips to
        ' Creating. The ID is kept here, but the insert in SaveToDB overwrites it with the new
        ' row's ID.
        If lKey = lShopMaterialID And lObjStatus = SysConst.SysObjStatusConstants.Stored Then
            '已经读入的数据直接复制
            lObjStatus = SysConst.SysObjStatusConstants.Creating
            Return True
        Else
            ' An object with unsaved edits (Updating) on the same key is reloaded here, which
            ' discards those edits.
            blnR = LoadFromDB(lKey)
            If blnR Then
                ' For example, CopyFromDB(7) on an object holding row 3 loads row 7's values and
                ' then leaves ID -1 and Creating status.
                lShopMaterialID = -1
                lObjStatus = SysConst.SysObjStatusConstants.Creating
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' The status decides the action: Creating inserts, Updating updates, Stored returns True
    ''' without SQL, and anything else fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        ''SQL语句
        Dim strSQL As String

        ''返回值
        Dim lngRtnVal As Int32

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Creating
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the new key. A result that is not above zero is
                    ' treated as a failed insert.
                    lShopMaterialID = G_objService.DB_GetInsertID(strSQL, False)
                    If lShopMaterialID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Stored
                        lngRtnVal = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Updating
                    strSQL = GetUpdateSQL()
                    ' The UPDATE is keyed by the current ID, which must still point at the stored
                    ' row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Stored
                        lngRtnVal = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Stored
                    lngRtnVal = True

                ' Initialized, or any status not listed above, cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        SaveToDB = lngRtnVal
        Exit Function
' Unlike the load paths, a failed save keeps the field values and status, so the caller can retry
' the save.
L1:
        strErrorMsg = strErrorMsg + ErrorToString()

		Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current ID. This object's values are
    ''' cleared only after the delete succeeds.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ''SQL语句
        Dim strSQL As String

        ''返回值
        Dim lngRtnVal As Int32

        If lKey < 0 Then
            lKey = lShopMaterialID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        lngRtnVal = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From B2CShopMaterial Where ShopMaterialID= " & lKey

            ' Success depends only on DB_ExecUpdateSQL returning True. A key that matches no row
            ' is not checked separately.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.Creating
                lngRtnVal = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            lngRtnVal = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Delete = lngRtnVal

        ' This runs even when lKey named a different row than the loaded one, so any delete
        ' through this object also empties it. Afterwards the object is in Creating status with ID
        ' -1, and saving it would insert.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()

		Return False
    End Function

    ''' <summary>
    ''' Fills every data field from the row with the given ID, passing each column through the
    ''' service's trim, number or date helper. It does not set the ID or status; LoadFromDB does
    ''' that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0

        Dim rs As Recordset
        Dim lngRtnVal As Boolean


        rs = G_objService.DB_ExecSelectSQL("Select * From B2CShopMaterial Where ShopMaterialID = " & lKey, False)

        ' With no matching row the function exits before assigning its result, so it returns False
        ' and the fields stay as they were.
        If rs.EOF Then
            lngRtnVal = False
            rs.Close()
            Exit Function
        Else
            lngRtnVal = True
        End If

        strNum_iid = G_objService.SB_MyTrim(rs("Num_iid").Value)
        strCustomerNo = G_objService.SB_MyTrim(rs("CustomerNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs("MakingPersonNo").Value)
        strMaterialNo = G_objService.SB_MyTrim(rs("MaterialNo").Value)
        strTitle = G_objService.SB_MyTrim(rs("Title").Value)
        cPrice = CDec(G_objService.SB_MyVal(rs("Price").Value))
        lNum = CInt(G_objService.SB_MyVal(rs("Num").Value))
        dtlist_time = G_objService.DB_MyDate(rs("list_time").Value)
        dtdelist_time = G_objService.DB_MyDate(rs("delist_time").Value)
        dtmodified = G_objService.DB_MyDate(rs("modified").Value)
        strapprove_status = G_objService.SB_MyTrim(rs("approve_status").Value)
        citem_weight = CDec(G_objService.SB_MyVal(rs("item_weight").Value))
        citem_size = CDec(G_objService.SB_MyVal(rs("item_size").Value))
        strbarcode = G_objService.SB_MyTrim(rs("barcode").Value)
        strnick = G_objService.SB_MyTrim(rs("nick").Value)

        LoadDataFromDB = lngRtnVal
        rs.Close()
        Exit Function
L0:
        ' Fields are not cleared here. A column error partway through leaves earlier fields
        ' overwritten and later ones unchanged until LoadFromDB's L1 runs ClearData.
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column, whichever property changed. Strings pass through
    ''' SB_FormatSQLString and are quoted, dates are quoted text in yyyy-MM-dd HH:mm:ss, and numbers
    ''' are appended unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update B2CShopMaterial Set "
        strSQL = strSQL & "Num_iid='" & G_objService.SB_FormatSQLString(strNum_iid) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "Title='" & G_objService.SB_FormatSQLString(strTitle) & "',"
        strSQL = strSQL & "Price=" & cPrice & ","
        strSQL = strSQL & "Num=" & lNum & ","
        strSQL = strSQL & "list_time='" & Format(dtlist_time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "delist_time='" & Format(dtdelist_time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "modified='" & Format(dtmodified, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "approve_status='" & G_objService.SB_FormatSQLString(strapprove_status) & "',"
        strSQL = strSQL & "item_weight=" & citem_weight & ","
        strSQL = strSQL & "item_size=" & citem_size & ","
        strSQL = strSQL & "barcode='" & G_objService.SB_FormatSQLString(strbarcode) & "',"
        strSQL = strSQL & "nick='" & G_objService.SB_FormatSQLString(strnick) & "'"
        ' The WHERE clause uses lShopMaterialID as it stands. A changed ID makes the update target
        ' that row instead.
        strSQL = strSQL & " Where ShopMaterialID=" & lShopMaterialID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The ID column is left out, so the database assigns it, and SaveToDB reads it back through
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list must stay in the same order. A new column has to be
        ' added in both lists, and also in GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL = "Insert Into B2CShopMaterial ("
        strSQL = strSQL & "Num_iid,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "Title,"
        strSQL = strSQL & "Price,"
        strSQL = strSQL & "Num,"
        strSQL = strSQL & "list_time,"
        strSQL = strSQL & "delist_time,"
        strSQL = strSQL & "modified,"
        strSQL = strSQL & "approve_status,"
        strSQL = strSQL & "item_weight,"
        strSQL = strSQL & "item_size,"
        strSQL = strSQL & "barcode,"
        strSQL = strSQL & "nick"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNum_iid) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTitle) & "',"
        strSQL = strSQL & cPrice & ","
        strSQL = strSQL & lNum & ","
        strSQL = strSQL & "'" & Format(dtlist_time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtdelist_time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtmodified, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strapprove_status) & "',"
        strSQL = strSQL & citem_weight & ","
        strSQL = strSQL & citem_size & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strbarcode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strnick) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Public so callers can reset the object for reuse. Afterwards it behaves like a new instance,
    ''' and the next SaveToDB inserts.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.Creating
        lShopMaterialID = -1
        strNum_iid = ""
        strCustomerNo = ""
        ' Unset dates hold 1900-01-01 rather than the Date default, and an insert of an unset date
        ' writes that value.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strMaterialNo = ""
        strTitle = ""
        cPrice = 0
        lNum = 0
        dtlist_time = CDate("1900-01-01")
        dtdelist_time = CDate("1900-01-01")
        dtmodified = CDate("1900-01-01")
        strapprove_status = ""
        citem_weight = 0
        citem_size = 0
        strbarcode = ""
        strnick = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Stored becomes Updating. A Creating object stays Creating so it is still inserted, an
    ''' Updating one stays as it is, and Initialized is left alone, which SaveToDB then refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.Creating
            Case SysConst.SysObjStatusConstants.Updating
            Case SysConst.SysObjStatusConstants.Stored
                lObjStatus = SysConst.SysObjStatusConstants.Updating
            Case SysConst.SysObjStatusConstants.Initialized
        End Select
    End Sub


End Class
