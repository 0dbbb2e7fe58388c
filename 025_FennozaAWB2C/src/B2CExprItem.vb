' Maps one row of the B2CExprItem table onto an object and tracks whether that row must be
' inserted, updated or left alone. Property setters mark a loaded object as changed through
' ChangeObjStatus. SaveToDB picks an INSERT or UPDATE from that status, and LoadFromDB fills the
' fields through LoadDataFromDB. SetService must succeed before any database method runs, since
' every query goes through G_objService. Further helpers look up material numbers, flag import
' errors on B2CExpress, add gift rows with matching WMSOutPreItem records, and undo the conversion
' for a whole express order.
Imports CalvoBex
Imports Fennoza.AWWMSMain
Public Class B2CExprItem
    Inherits SysBaseCargo


    ''' <summary>
    ''' Persistence state. New makes SaveToDB insert, Changed makes it update, and Loaded means
    ''' there is nothing to write. Only ChangeObjStatus, the load, save, copy and delete paths and
    ''' the ObjStatus setter move it.
    ''' </summary>
    Private lObjStatus                  As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The load, save and delete paths append to this text rather than replace it, so it can hold
    ''' several messages. ClearData does not reset it; only CvtToMaterialNo overwrites it.
    ''' </summary>
    Private strErrorMsg         As String
    ''' <summary>
    ''' Row key. ClearData sets it to -1, and with that value the default-key calls to LoadFromDB,
    ''' CopyFromDB and Delete stop before any SQL.
    ''' </summary>
    Private lB2CItemID  As Integer
    Private lExpressID  As Integer
    Private lOutOrderID As Integer
    Private lOutItemNum As Integer
    Private strShopOrderNo      As String
    Private strShopLineNo       As String
    Private strShopLineStatus       As String
    Private strShopItemName     As String
    Private lItemStatus As Integer
    Private strItemName         As String
    Private strItemSkuCode      As String
    Private strItemSkuName      As String
    Private strItemBarCode      As String
    Private strItemPackage      As String
    Private cItemUnitPrice      As Decimal
    Private cItemQty            As Decimal
    Private cItemDiscountFee        As Decimal
    Private cItemAdjustFee      As Decimal
    Private cItemTotal          As Decimal
    Private lItemIsVirtual              As Integer
    Private strItemMemo         As String
    Private strItemNote         As String
    Private cItemWT             As Decimal
    ''' <summary>
    ''' Conversion timestamp. ClearData sets it to 1 January 1900, and MakeToMaterialCancel writes
    ''' the same date back in SQL when it undoes a conversion.
    ''' </summary>
    Private dtCvtDate           As DateTime
    Private strCvtPersonNo      As String
    Private lCvtFlag            As Integer
    Private strShopItemCode As String
    ''' <summary>
    ''' Gift rows made by MakeExprItemGift get 1. MakeToMaterialCancel deletes rows with 1 and
    ''' resets the conversion fields of rows with 0.
    ''' </summary>
    Private lShopItemType As Integer




    ''' <summary>
    ''' Starts as a blank New object with key -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
            SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The service is adopted only when its database is connected. Otherwise the method returns
    ''' False and the previous G_objService stays in place, so callers should check the result
    ''' before they load or save.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Setting the status directly bypasses ChangeObjStatus. A caller can use it to force an insert
    ''' or an update, or to make SaveToDB skip writing.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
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
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing only the key of a
    ''' loaded object leaves it Loaded, so SaveToDB writes nothing.
    ''' </summary>
    Public Property B2CItemID() As Integer
        Get
            B2CItemID = lB2CItemID
        End Get
        Set(ByVal Value As Integer)
            lB2CItemID = Value
        End Set
    End Property
    ''' <summary>
    ''' Every setter below follows this pattern. Assigning an equal value does nothing. A different
    ''' value is stored, and ChangeObjStatus then turns Loaded into Changed, while a New object
    ''' stays New.
    ''' </summary>
    Public Property ExpressID() As Integer
        Get
            ExpressID = lExpressID
        End Get
        Set(ByVal Value As Integer)
            If lExpressID <> Value Then
                lExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutOrderID() As Integer
        Get
            OutOrderID = lOutOrderID
        End Get
        Set(ByVal Value As Integer)
            If lOutOrderID <> Value Then
                lOutOrderID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutItemNum() As Integer
        Get
            OutItemNum = lOutItemNum
        End Get
        Set(ByVal Value As Integer)
            If lOutItemNum <> Value Then
                lOutItemNum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopOrderNo() As String
        Get
            ShopOrderNo = strShopOrderNo
        End Get
        Set(ByVal Value As String)
            ' VB string inequality treats Nothing and an empty string as equal. Assigning Nothing
            ' over an empty value therefore does not mark the object changed.
            If strShopOrderNo <> Value Then
                strShopOrderNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopLineNo() As String
        Get
            ShopLineNo = strShopLineNo
        End Get
        Set(ByVal Value As String)
            If strShopLineNo <> Value Then
                strShopLineNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopLineStatus() As String
        Get
            ShopLineStatus = strShopLineStatus
        End Get
        Set(ByVal Value As String)
            If strShopLineStatus <> Value Then
                strShopLineStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopItemName() As String
        Get
            ShopItemName = strShopItemName
        End Get
        Set(ByVal Value As String)
            If strShopItemName <> Value Then
                strShopItemName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemStatus() As Integer
        Get
            ItemStatus = lItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lItemStatus <> Value Then
                lItemStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemName() As String
        Get
            ItemName = strItemName
        End Get
        Set(ByVal Value As String)
            If strItemName <> Value Then
                strItemName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemSkuCode() As String
        Get
            ItemSkuCode = strItemSkuCode
        End Get
        Set(ByVal Value As String)
            If strItemSkuCode <> Value Then
                strItemSkuCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemSkuName() As String
        Get
            ItemSkuName = strItemSkuName
        End Get
        Set(ByVal Value As String)
            If strItemSkuName <> Value Then
                strItemSkuName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemBarCode() As String
        Get
            ItemBarCode = strItemBarCode
        End Get
        Set(ByVal Value As String)
            If strItemBarCode <> Value Then
                strItemBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemPackage() As String
        Get
            ItemPackage = strItemPackage
        End Get
        Set(ByVal Value As String)
            If strItemPackage <> Value Then
                strItemPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemUnitPrice() As Decimal
        Get
            ItemUnitPrice = cItemUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            ' For example, a loaded object priced at 9.90 becomes Changed when set to 10. Setting
            ' 9.90 again leaves it Loaded.
            If cItemUnitPrice <> Value Then
                cItemUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemQty() As Decimal
        Get
            ItemQty = cItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cItemQty <> Value Then
                cItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemDiscountFee() As Decimal
        Get
            ItemDiscountFee = cItemDiscountFee
        End Get
        Set(ByVal Value As Decimal)
            If cItemDiscountFee <> Value Then
                cItemDiscountFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemAdjustFee() As Decimal
        Get
            ItemAdjustFee = cItemAdjustFee
        End Get
        Set(ByVal Value As Decimal)
            If cItemAdjustFee <> Value Then
                cItemAdjustFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemTotal() As Decimal
        Get
            ItemTotal = cItemTotal
        End Get
        Set(ByVal Value As Decimal)
            If cItemTotal <> Value Then
                cItemTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemIsVirtual() As Integer
        Get
            ItemIsVirtual = lItemIsVirtual
        End Get
        Set(ByVal Value As Integer)
            If lItemIsVirtual <> Value Then
                lItemIsVirtual = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemMemo() As String
        Get
            ItemMemo = strItemMemo
        End Get
        Set(ByVal Value As String)
            If strItemMemo <> Value Then
                strItemMemo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemNote() As String
        Get
            ItemNote = strItemNote
        End Get
        Set(ByVal Value As String)
            If strItemNote <> Value Then
                strItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemWT() As Decimal
        Get
            ItemWT = cItemWT
        End Get
        Set(ByVal Value As Decimal)
            If cItemWT <> Value Then
                cItemWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CvtDate() As DateTime
        Get
            CvtDate = dtCvtDate
        End Get
        Set(ByVal Value As DateTime)
            ' CvtDate values are compared exactly, so two times that differ by even one second
            ' count as a change.
            If dtCvtDate <> Value Then
                dtCvtDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CvtPersonNo() As String
        Get
            CvtPersonNo = strCvtPersonNo
        End Get
        Set(ByVal Value As String)
            If strCvtPersonNo <> Value Then
                strCvtPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CvtFlag() As Integer
        Get
            CvtFlag = lCvtFlag
        End Get
        Set(ByVal Value As Integer)
            If lCvtFlag <> Value Then
                lCvtFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopItemCode() As String
        Get
            ShopItemCode = strShopItemCode
        End Get
        Set(ByVal Value As String)
            If strShopItemCode <> Value Then
                strShopItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The property is typed String but backed by an Integer field, so the read and the write both
    ''' go through implicit conversion. Assigning text that is not numeric raises a conversion error
    ''' in the setter.
    ''' </summary>
    Public Property ShopItemType() As String
        Get
            ShopItemType = lShopItemType
        End Get
        Set(ByVal Value As String)
            If lShopItemType <> Value Then
                lShopItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads one row by key, using the current B2CItemID when no key is given. On success the key
    ''' is stored and the status becomes Loaded. On any failure, including a missing row, a lost
    ''' connection or a runtime error, ClearData wipes every field, resets the key to -1 and sets
    ''' the status to New, and then the error text is appended.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        ' For a fresh object, lB2CItemID is -1. LoadFromDB() with no argument then stops on the
        ' next line and returns False, without touching the fields or the error text.
        If lKey < 0 Then lKey = lB2CItemID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                'Load成功的情况保证 ObjStatus 不=SysNewStatus
                lB2CItemID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This line is reached only on the success path. The failure path keeps the New status
        ' that ClearData sets.
        lObjStatus = SysConst.SysObjStatusConstants.SysLoadedStatus

        Exit Function
L1:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy, so the next SaveToDB inserts a new row. If the
    ''' object already holds that same row in Loaded state, no query runs: only the status flips to
    ''' New, and the old key remains until the insert replaces it. Otherwise the row is loaded, the
    ''' key is set to -1 and the status is set to New. A negative key returns False.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lB2CItemID
        If lKey < 0 Then
            Exit Function
        Else

            ' Example: an object loaded with key 42 skips the query for CopyFromDB(42) but reloads
            ' from the table for CopyFromDB(43).
            If lKey = lB2CItemID And lObjStatus = SysConst.SysObjStatusConstants.SysLoadedStatus Then
                lObjStatus = SysConst.SysObjStatusConstants.SysNewStatus
                CopyFromDB = True
            Else
                If LoadFromDB(lKey) Then
                    ' This must come after LoadFromDB, because LoadFromDB writes the key back into
                    ' lB2CItemID on success.
                    lB2CItemID = -1
                    '^_^ 翻译状态 必须 ->SysNewStatus
                    lObjStatus = SysConst.SysObjStatusConstants.SysNewStatus
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Writes the object according to its status. New runs the insert and takes the new key from
    ''' DB_GetInsertID, where a result of 0 or less counts as failure. Changed runs the update keyed
    ''' on B2CItemID, and Loaded succeeds without any SQL. Any other status, a lost connection or a
    ''' runtime error appends to the error text and returns False, and the status stays as it was.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L1

        SaveToDB = False
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysNewStatus
                    strSQL = GetInsertSQL()
                    ' The returned key replaces lB2CItemID before it is checked. After a failed
                    ' insert, the field holds that non-positive value instead of -1.
                    lB2CItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lB2CItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysLoadedStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.SysChangedStatus
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysLoadedStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so no SQL is run and the result
                ' is still True.
                Case SysConst.SysObjStatusConstants.SysLoadedStatus
                    SaveToDB = True

                ' This branch is reached with SysErrorStatus or with any other value set directly
                ' through ObjStatus.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes a row by key, using the current B2CItemID when no key is given. A negative key sets
    ''' an error and returns False without SQL. On success, ClearData blanks this object, resetting
    ''' its key to -1, even when the deleted key was a different row than the one loaded.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If lKey < 0 Then lKey = lB2CItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From B2CExprItem Where B2CItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysNewStatus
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

        ' This runs only on success. On failure the fields are kept, so the caller can inspect
        ' them or try again.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads every column of the row into the fields, but leaves lB2CItemID and the status to its
    ''' caller, LoadFromDB. An empty result closes the recordset and returns False. If a field read
    ''' fails part way, the fields are partly filled, and LoadFromDB then clears them.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rec As ADODB.Recordset

        On Error GoTo L0

        rec = G_objService.DB_ExecSelectSQL("Select * From B2CExprItem Where B2CItemID = " & lKey, False)
        If rec.EOF Then
            LoadDataFromDB = False
            rec.Close()
            Exit Function
        Else
            LoadDataFromDB = True

            ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim. This
            ' column list must stay in step with GetUpdateSQL and GetInsertSQL, or a column is
            ' read but never written, or the reverse.
            lExpressID = G_objService.SB_MyVal(rec.Fields("ExpressID").Value)
            lOutOrderID = G_objService.SB_MyVal(rec.Fields("OutOrderID").Value)
            lOutItemNum = G_objService.SB_MyVal(rec.Fields("OutItemNum").Value)
            strShopOrderNo = G_objService.SB_MyTrim(rec.Fields("ShopOrderNo").Value)
            strShopLineNo = G_objService.SB_MyTrim(rec.Fields("ShopLineNo").Value)
            strShopLineStatus = G_objService.SB_MyTrim(rec.Fields("ShopLineStatus").Value)
            strShopItemName = G_objService.SB_MyTrim(rec.Fields("ShopItemName").Value)
            lItemStatus = G_objService.SB_MyVal(rec.Fields("ItemStatus").Value)
            strItemName = G_objService.SB_MyTrim(rec.Fields("ItemName").Value)
            strItemSkuCode = G_objService.SB_MyTrim(rec.Fields("ItemSkuCode").Value)
            strItemSkuName = G_objService.SB_MyTrim(rec.Fields("ItemSkuName").Value)
            strItemBarCode = G_objService.SB_MyTrim(rec.Fields("ItemBarCode").Value)
            strItemPackage = G_objService.SB_MyTrim(rec.Fields("ItemPackage").Value)
            cItemUnitPrice = G_objService.SB_MyVal(rec.Fields("ItemUnitPrice").Value)
            cItemQty = G_objService.SB_MyVal(rec.Fields("ItemQty").Value)
            cItemDiscountFee = G_objService.SB_MyVal(rec.Fields("ItemDiscountFee").Value)
            cItemAdjustFee = G_objService.SB_MyVal(rec.Fields("ItemAdjustFee").Value)
            cItemTotal = G_objService.SB_MyVal(rec.Fields("ItemTotal").Value)
            lItemIsVirtual = G_objService.SB_MyVal(rec.Fields("ItemIsVirtual").Value)
            strItemMemo = G_objService.SB_MyTrim(rec.Fields("ItemMemo").Value)
            strItemNote = G_objService.SB_MyTrim(rec.Fields("ItemNote").Value)
            cItemWT = G_objService.SB_MyVal(rec.Fields("ItemWT").Value)
            ' The date column goes through DB_MyDate rather than the numeric or text helpers.
            dtCvtDate = G_objService.DB_MyDate(rec.Fields("CvtDate").Value)
            strCvtPersonNo = G_objService.SB_MyTrim(rec.Fields("CvtPersonNo").Value)
            lCvtFlag = G_objService.SB_MyVal(rec.Fields("CvtFlag").Value)
            strShopItemCode = G_objService.SB_MyTrim(rec.Fields("ShopItemCode").Value)
            lShopItemType = G_objService.SB_MyVal(rec.Fields("ShopItemType").Value)

        End If
        rec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that rewrites every data column from the current fields, keyed on
    ''' lB2CItemID. Numbers are joined in as text, and strings go through SB_FormatSQLString inside
    ''' single quotes. A new column must be added here, in GetInsertSQL and in LoadDataFromDB.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update B2CExprItem Set "
        strSQL = strSQL & "ExpressID=" & lExpressID & ","
        strSQL = strSQL & "OutOrderID=" & lOutOrderID & ","
        strSQL = strSQL & "OutItemNum=" & lOutItemNum & ","
        strSQL = strSQL & "ShopOrderNo='" & G_objService.SB_FormatSQLString(strShopOrderNo) & "',"
        strSQL = strSQL & "ShopLineNo='" & G_objService.SB_FormatSQLString(strShopLineNo) & "',"
        strSQL = strSQL & "ShopLineStatus='" & G_objService.SB_FormatSQLString(strShopLineStatus) & "',"
        strSQL = strSQL & "ShopItemName='" & G_objService.SB_FormatSQLString(strShopItemName) & "',"
        strSQL = strSQL & "ItemStatus=" & lItemStatus & ","
        strSQL = strSQL & "ItemName='" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "ItemSkuCode='" & G_objService.SB_FormatSQLString(strItemSkuCode) & "',"
        strSQL = strSQL & "ItemSkuName='" & G_objService.SB_FormatSQLString(strItemSkuName) & "',"
        strSQL = strSQL & "ItemBarCode='" & G_objService.SB_FormatSQLString(strItemBarCode) & "',"
        strSQL = strSQL & "ItemPackage='" & G_objService.SB_FormatSQLString(strItemPackage) & "',"
        strSQL = strSQL & "ItemUnitPrice=" & cItemUnitPrice & ","
        strSQL = strSQL & "ItemQty=" & cItemQty & ","
        strSQL = strSQL & "ItemDiscountFee=" & cItemDiscountFee & ","
        strSQL = strSQL & "ItemAdjustFee=" & cItemAdjustFee & ","
        strSQL = strSQL & "ItemTotal=" & cItemTotal & ","
        strSQL = strSQL & "ItemIsVirtual=" & lItemIsVirtual & ","
        strSQL = strSQL & "ItemMemo='" & G_objService.SB_FormatSQLString(strItemMemo) & "',"
        strSQL = strSQL & "ItemNote='" & G_objService.SB_FormatSQLString(strItemNote) & "',"
        strSQL = strSQL & "ItemWT=" & cItemWT & ","
        ' The date is written as text, for example 1900-01-01 00:00:00 for a cleared object. The
        ' HH pattern gives a 24-hour clock, so 3 pm becomes 15:00:00.
        strSQL = strSQL & "CvtDate='" & Format(dtCvtDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CvtPersonNo='" & G_objService.SB_FormatSQLString(strCvtPersonNo) & "',"
        strSQL = strSQL & "CvtFlag=" & lCvtFlag & ","
        strSQL = strSQL & "ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        ' The last column has no trailing comma, so the WHERE clause can follow directly after it.
        strSQL = strSQL & "ShopItemType=" & lShopItemType & ""
        strSQL = strSQL & " Where B2CItemID=" & lB2CItemID

        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds an INSERT that lists 27 columns followed by their values in the same order. B2CItemID
    ''' is not in the list, and SaveToDB takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into B2CExprItem ("
        strSQL = strSQL & "ExpressID,"
        strSQL = strSQL & "OutOrderID,"
        strSQL = strSQL & "OutItemNum,"
        strSQL = strSQL & "ShopOrderNo,"
        strSQL = strSQL & "ShopLineNo,"
        strSQL = strSQL & "ShopLineStatus,"
        strSQL = strSQL & "ShopItemName,"
        strSQL = strSQL & "ItemStatus,"
        strSQL = strSQL & "ItemName,"
        strSQL = strSQL & "ItemSkuCode,"
        strSQL = strSQL & "ItemSkuName,"
        strSQL = strSQL & "ItemBarCode,"
        strSQL = strSQL & "ItemPackage,"
        strSQL = strSQL & "ItemUnitPrice,"
        strSQL = strSQL & "ItemQty,"
        strSQL = strSQL & "ItemDiscountFee,"
        strSQL = strSQL & "ItemAdjustFee,"
        strSQL = strSQL & "ItemTotal,"
        strSQL = strSQL & "ItemIsVirtual,"
        strSQL = strSQL & "ItemMemo,"
        strSQL = strSQL & "ItemNote,"
        strSQL = strSQL & "ItemWT,"
        strSQL = strSQL & "CvtDate,"
        strSQL = strSQL & "CvtPersonNo,"
        strSQL = strSQL & "CvtFlag,"
        strSQL = strSQL & "ShopItemCode,"
        strSQL = strSQL & "ShopItemType"
        ' The values below must match the column order above one for one. Adding a column to one
        ' list but not the other shifts every later value into the wrong column.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "" & lExpressID & ","
        strSQL = strSQL & "" & lOutOrderID & ","
        strSQL = strSQL & "" & lOutItemNum & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopOrderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopLineNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopLineStatus) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopItemName) & "',"
        strSQL = strSQL & "" & lItemStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemSkuCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemSkuName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemPackage) & "',"
        strSQL = strSQL & "" & cItemUnitPrice & ","
        strSQL = strSQL & "" & cItemQty & ","
        strSQL = strSQL & "" & cItemDiscountFee & ","
        strSQL = strSQL & "" & cItemAdjustFee & ","
        strSQL = strSQL & "" & cItemTotal & ","
        strSQL = strSQL & "" & lItemIsVirtual & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemMemo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemNote) & "',"
        strSQL = strSQL & "" & cItemWT & ","
        strSQL = strSQL & "'" & Format(dtCvtDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCvtPersonNo) & "',"
        strSQL = strSQL & "" & lCvtFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopItemCode) & "',"
        strSQL = strSQL & "" & lShopItemType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the object to a blank New one. The key, ExpressID and OutOrderID become -1, the other
    ''' numbers 0 and the strings empty. The error text is left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.SysNewStatus
        lB2CItemID = -1
        lExpressID = -1
        lOutOrderID = -1
        lOutItemNum = 0
        strShopOrderNo = ""
        strShopLineNo = ""
        strShopLineStatus = ""
        strShopItemName = ""
        lItemStatus = 0
        strItemName = ""
        strItemSkuCode = ""
        strItemSkuName = ""
        strItemBarCode = ""
        strItemPackage = ""
        cItemUnitPrice = 0
        cItemQty = 0
        cItemDiscountFee = 0
        cItemAdjustFee = 0
        cItemTotal = 0
        lItemIsVirtual = 0
        strItemMemo = ""
        strItemNote = ""
        cItemWT = 0
        ' The string is converted implicitly to a DateTime of midnight on 1 January 1900, which
        ' serves as the empty date throughout this code.
        dtCvtDate = "1900-01-01"
        strCvtPersonNo = ""
        lCvtFlag = 0
        strShopItemCode = ""
        lShopItemType = 0
    End Sub
    Private Sub SetDefaultNew()
        ' Called from the constructor, so every new instance starts with the same values as after
        ' ClearData.
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Loaded changes, becoming Changed. New stays New so that a fresh object is still
    ''' inserted, and Changed and Error stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysNewStatus
            Case SysConst.SysObjStatusConstants.SysChangedStatus
            Case SysConst.SysObjStatusConstants.SysLoadedStatus
                lObjStatus = SysConst.SysObjStatusConstants.SysChangedStatus
            Case SysConst.SysObjStatusConstants.SysErrorStatus
        End Select
    End Sub

    ''' <summary>
    ''' Finds the material number for a shop item. It looks first by SKU code in B2CShopItemDtl and,
    ''' only if no detail row exists, by item code in B2CShopItem. A matching row with an empty
    ''' MaterialNo does not fall back to the next table; like a miss in both tables, it returns an
    ''' empty string and sets an error message. For example, a SKU row with a blank MaterialNo
    ''' returns empty even when B2CShopItem holds a value.
    ''' </summary>
    Private Function CvtToMaterialNo(ByVal strItemCode As String, ByVal strSkuCode As String) As String
        Dim recShopItemDtl As ADODB.Recordset
        Dim strMaterialNo As String
        Dim strSQL As String
        strMaterialNo = ""
        strSQL = "Select MaterialNo From B2CShopItemDtl Where ShopSkuCode='" & G_objService.SB_FormatSQLString(strSkuCode) & "'"
        recShopItemDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Only the first returned row is read when several detail rows share the SKU.
        If Not recShopItemDtl.EOF Then
            strMaterialNo = G_objService.SB_MyTrim(recShopItemDtl.Fields("MaterialNo").Value)
            If strMaterialNo.Length > 0 Then
                CvtToMaterialNo = strMaterialNo
            Else
                ' Each message in this method replaces the error text instead of appending to it.
                strErrorMsg = "此宝贝在子宝贝明细里面未设置好对应商品，请检查!"
                CvtToMaterialNo = ""
            End If
        Else
            strSQL = "Select MaterialNo From B2CShopItem Where ShopItemCode='" & G_objService.SB_FormatSQLString(strItemCode) & "'"
            recShopItemDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
            If Not recShopItemDtl.EOF Then
                strMaterialNo = G_objService.SB_MyTrim(recShopItemDtl.Fields("MaterialNo").Value)
                If strMaterialNo.Length > 0 Then
                    CvtToMaterialNo = strMaterialNo
                Else
                    strErrorMsg = "此宝贝在主宝贝信息里面未设置好对应商品，请检查!"
                    CvtToMaterialNo = ""
                End If
            Else
                strErrorMsg = "此宝贝在主宝贝表和子宝贝表中都不存在，请检查!"
                CvtToMaterialNo = ""
            End If
        End If
    End Function
    ''' <summary>
    ''' Marks the parent B2CExpress row with result type 1, the server's current time through
    ''' GetDate() and the given note. An ID of 0 or less does nothing, and the result of the update
    ''' is not checked.
    ''' </summary>
    Private Sub MakeSubSetErrFlag(ByVal lExprID As Integer, ByVal strErr As String)
        Dim strSQL As String
        If lExprID > 0 Then
            strSQL = "Update B2CExpress Set ImpResultType=1,ImpResulteDate=GetDate(),ImpResultNote='" & G_objService.SB_FormatSQLString(strErr) & "' Where ExpressID=" & lExprID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub
    ''' <summary>
    ''' For each gift linked to this item's ShopItemCode through B2CShopItem and B2CShopItemGift,
    ''' inserts a new B2CExprItem under the same ExpressID. If that insert succeeds, it also saves a
    ''' WMSOutPreItem that points to the new row through HBillID. One helper object of each type is
    ''' reused, and B2CExprItem.ClearData before each gift makes every gift row New, so it is
    ''' inserted rather than updated. Nothing happens when ShopItemCode is empty.
    ''' </summary>
    Private Function MakeExprItemGift() As Boolean
        Dim recGift As ADODB.Recordset
        Dim objB2CExprItem As New B2CExprItem
        Dim objWMSOutPreItem As New WMSOutPreItem
        Dim strSQL As String
        objB2CExprItem.SetService(G_objService)
        objWMSOutPreItem.SetService(G_objService)
        If strShopItemCode.Length > 0 Then
            strSQL = "Select B2CShopItemGift.* from B2CShopItem,B2CShopItemGift Where B2CShopItem.ShopItemID=B2CShopItemGift.ShopItemID And B2CShopItem.ShopItemCode='" & G_objService.SB_FormatSQLString(strShopItemCode) & "'"
            recGift = G_objService.DB_ExecSelectSQL(strSQL, False)

            Do While Not recGift.EOF

                objB2CExprItem.ClearData()
                objB2CExprItem.ExpressID = lExpressID
                objB2CExprItem.ShopItemName = G_objService.MT_GetFieldContent(17, G_objService.SB_MyTrim(recGift.Fields("GiftCargoNo").Value))
                objB2CExprItem.ItemStatus = 10
                ' Gift quantity is counted per unit of this item. For example, 2 gifts per unit on
                ' a line of 3 gives 6, and the warehouse row below uses the same product.
                objB2CExprItem.ItemQty = G_objService.SB_MyVal(recGift.Fields("GiftQty").Value) * cItemQty
                objB2CExprItem.ItemMemo = "赠品"
                objB2CExprItem.CvtDate = Now()
                objB2CExprItem.CvtFlag = 1
                objB2CExprItem.CvtPersonNo = G_objService.LG_GetParaStr(101)
                ' Type 1 marks the row as generated, which lets MakeToMaterialCancel delete it
                ' later.
                objB2CExprItem.ShopItemType = 1

                ' A failed save skips the warehouse row for that gift only; the loop still moves
                ' on to the next gift.
                If objB2CExprItem.SaveToDB Then
                    objWMSOutPreItem.ClearData()
                    objWMSOutPreItem.ExpressID = lExpressID
                    ' The key that SaveToDB just obtained links the warehouse row to the gift row.
                    objWMSOutPreItem.HBillID = objB2CExprItem.B2CItemID
                    objWMSOutPreItem.OutPreItemCargoNo = G_objService.SB_MyTrim(recGift.Fields("GiftCargoNo").Value)
                    objWMSOutPreItem.OutPreItemQty = G_objService.SB_MyVal(recGift.Fields("GiftQty").Value) * cItemQty
                    objWMSOutPreItem.OutPreItemCargoName = objB2CExprItem.ShopItemName
                    objWMSOutPreItem.OutPreItemNote = objB2CExprItem.ItemMemo
                    objWMSOutPreItem.SaveToDB()
                End If
                recGift.MoveNext()
            Loop
        End If
    End Function

    ''' <summary>
    ''' Undoes generation for the whole express order that contains the given item. It loads the
    ''' item to get its ExpressID, then loads that express. Only when B2CStatus is 10 or less does
    ''' it run four separate statements. These delete the generated rows, reset conversion fields on
    ''' the original rows, delete the order's WMSOutPreItem rows and reset the import result on the
    ''' express. Otherwise it sets an error and returns False.
    ''' </summary>
    Public Function MakeToMaterialCancel(ByVal lItemID As Integer) As Boolean
        Dim objExpress As New B2CExpress
        Dim objExprItem As New B2CExprItem
        Dim objWMSOutPre As New WMSOutPreItem
        Dim strSQL As String

        objExpress.SetService(G_objService)
        objExprItem.SetService(G_objService)
        objWMSOutPre.SetService(G_objService)

        objExprItem.LoadFromDB(lItemID)
        objExpress.LoadFromDB(objExprItem.ExpressID)

        If objExpress.B2CStatus <= 10 Then
            ' All four statements use the same ExpressID, so every item of the order is affected,
            ' not only lItemID. The results of the statements are not checked.
            G_objService.DB_ExecUpdateSQL("delete from B2CExprItem where ExpressID=" & objExpress.ExpressID & "and ShopItemType=1", False)
            ' Restores the values that ClearData uses for an unconverted item: the 1900-01-01
            ' date, an empty person number and a flag of 0.
            G_objService.DB_ExecUpdateSQL("update B2CExprItem set CvtDate='1900-1-1',CvtPersonNo='',CvtFlag=0 where ExpressID=" & objExpress.ExpressID & "and ShopItemType=0", False)
            G_objService.DB_ExecUpdateSQL("delete from wmsoutpreitem where wmsoutpreitem.ExpressID=" & objExpress.ExpressID, False)
            G_objService.DB_ExecUpdateSQL("update B2CExpress set ImpResultType=1,ImpResulteDate='1900-1-1',ImpResultNote='' where ExpressID=" & objExpress.ExpressID, False)
            MakeToMaterialCancel = True
        Else
            strErrorMsg = "该笔订单已经被操作了，不能取消宝贝生成商品！"
        End If

    End Function

End Class
