''' <summary>
''' Holds one row of the SvcOrderCustomDocDetial table in private fields and exposes them as
''' properties. It reads, inserts, updates or deletes that row through the server held in
''' G_objService. A status value drives saving: the constructor and ClearData start a record as New,
''' and SaveToDB inserts a New record or updates an Editing one, then marks it Active. Any data
''' setter that really changes a value moves an Active record to Editing. LoadFromDB fills the
''' fields by key and marks the record Editing, while CopyFromDB loads a row and then detaches it so
''' the next save inserts a copy. Every query goes through G_objService, which must hold a connected
''' server such as the one SetService stores.
''' </summary>
Public Class SvcOrderCustomDocDetial : Inherits CalvoBex.SysBaseCargo

#Region "公有方法"
    Public Sub New()
        ' Every new instance starts in the cleared state, with status New and key -1, so its first
        ' SaveToDB inserts rather than updates.
        Call SetDefaultNew() '設定初值
    End Sub

    ''' <summary>
    ''' Stores the server only when DB_IsConnect is True. On False it returns False and leaves
    ''' G_objService as it was, so any server set earlier stays in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region "成員屬性"
    '對象狀態
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing the status does not go through ChangeObjStatus, so a caller can force a
            ' state directly. For example, setting New makes the next SaveToDB insert, and setting
            ' Active makes it return True without writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '錯誤訊息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Holds the text from the last failed SaveToDB or Delete. Nothing in this class clears
            ' it on success, so check the Boolean result before reading it.
            Return strErrorMsg
        End Get
    End Property
    '預審單序號
    Public Property CustomDocDetialID() As Integer
        Get
            Return lCustomDocDetialID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, assigning the key leaves the status untouched. LoadFromDB,
            ' CopyFromDB and Delete use this value when given no argument, and GetUpdateSQL puts
            ' it into the WHERE clause.
            lCustomDocDetialID = Value
        End Set
    End Property
    '海关编号
    Public Property Id() As String
        Get
            Return strId
        End Get
        Set(ByVal Value As String)
            ' The comparison protects the status: re-assigning an equal value keeps an Active
            ' record Active. VB string comparison treats Nothing and an empty string as equal, so
            ' assigning Nothing to an empty field changes nothing.
            If strId <> Value Then
                strId = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '关联编号
    Public Property PreEntryId() As String
        Get
            Return strPreEntryId
        End Get
        Set(ByVal Value As String)
            If strPreEntryId <> Value Then
                strPreEntryId = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '商品序号
    Public Property GNo() As String
        Get
            Return strGNo
        End Get
        Set(ByVal Value As String)
            If strGNo <> Value Then
                strGNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '商品编码
    Public Property CodeT() As String
        Get
            Return strCodeT
        End Get
        Set(ByVal Value As String)
            If strCodeT <> Value Then
                strCodeT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '商品编号
    Public Property CodeS() As String
        Get
            Return strCodeS
        End Get
        Set(ByVal Value As String)
            If strCodeS <> Value Then
                strCodeS = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '商品名称
    Public Property GName() As String
        Get
            Return strGName
        End Get
        Set(ByVal Value As String)
            If strGName <> Value Then
                strGName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '规格型号
    Public Property GModel() As String
        Get
            Return strGModel
        End Get
        Set(ByVal Value As String)
            If strGModel <> Value Then
                strGModel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '成交数量
    Public Property Qty1() As String
        Get
            ' The quantity is kept as text. It is quoted in both SQL builders and is never checked
            ' as a number in this class.
            Return strQty1
        End Get
        Set(ByVal Value As String)
            If strQty1 <> Value Then
                strQty1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '成交计量单位
    Public Property GUnit() As String
        Get
            Return strGUnit
        End Get
        Set(ByVal Value As String)
            If strGUnit <> Value Then
                strGUnit = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '单价
    Public Property DeclPrice() As Decimal
        Get
            Return cDeclPrice
        End Get
        Set(ByVal Value As Decimal)
            ' DeclPrice is a Decimal, unlike the quantities and the total, which are strings. Both
            ' SQL builders write it as a bare, unquoted value.
            If cDeclPrice <> Value Then
                cDeclPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '总价
    Public Property TradeTotal() As String
        Get
            ' The total is stored as the caller sets it. Nothing here computes it from DeclPrice
            ' and a quantity.
            Return strTradeTotal
        End Get
        Set(ByVal Value As String)
            If strTradeTotal <> Value Then
                strTradeTotal = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '币制
    Public Property TradeCurr() As Integer
        Get
            Return lTradeCurr
        End Get
        Set(ByVal Value As Integer)
            ' This is an Integer code written unquoted in SQL. Its name is held separately in
            ' TradeCurrName, and no code in this class keeps the two in step.
            If lTradeCurr <> Value Then
                lTradeCurr = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '法定数量
    Public Property QtyConv() As String
        Get
            Return strQtyConv
        End Get
        Set(ByVal Value As String)
            If strQtyConv <> Value Then
                strQtyConv = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '法定单位
    Public Property Unit1() As String
        Get
            Return strUnit1
        End Get
        Set(ByVal Value As String)
            If strUnit1 <> Value Then
                strUnit1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '版本
    Public Property VerNo() As String
        Get
            Return strVerNo
        End Get
        Set(ByVal Value As String)
            If strVerNo <> Value Then
                strVerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '产品批号
    Public Property PrdtNo() As String
        Get
            Return strPrdtNo
        End Get
        Set(ByVal Value As String)
            If strPrdtNo <> Value Then
                strPrdtNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '用途
    Public Property UseTo() As String
        Get
            Return strUseTo
        End Get
        Set(ByVal Value As String)
            If strUseTo <> Value Then
                strUseTo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '原产国
    Public Property OriginCountry() As String
        Get
            Return strOriginCountry
        End Get
        Set(ByVal Value As String)
            If strOriginCountry <> Value Then
                strOriginCountry = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '合同序号
    Public Property ContrItem() As String
        Get
            Return strContrItem
        End Get
        Set(ByVal Value As String)
            If strContrItem <> Value Then
                strContrItem = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '第二数量
    Public Property Qty2() As String
        Get
            Return strQty2
        End Get
        Set(ByVal Value As String)
            If strQty2 <> Value Then
                strQty2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '第二计量單位
    Public Property Unit2() As String
        Get
            Return strUnit2
        End Get
        Set(ByVal Value As String)
            If strUnit2 <> Value Then
                strUnit2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '征免方式
    Public Property DutyMode() As String
        Get
            Return strDutyMode
        End Get
        Set(ByVal Value As String)
            If strDutyMode <> Value Then
                strDutyMode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '备注
    Public Property WorkUsd() As String
        Get
            Return strWorkUsd
        End Get
        Set(ByVal Value As String)
            If strWorkUsd <> Value Then
                strWorkUsd = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '建立時間
    Public Property CreateDate() As Date
        Get
            Return dtCreateDate
        End Get
        Set(ByVal Value As Date)
            ' A cleared record carries 1900-01-01 here, and that is the date an insert writes if
            ' no caller sets one.
            If dtCreateDate <> Value Then
                dtCreateDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EntryGroup() As String
        Get
            Return strEntryGroup
        End Get
        Set(ByVal Value As String)
            If strEntryGroup <> Value Then
                strEntryGroup = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DestinationCountry() As String
        Get
            Return strDestinationCountry
        End Get
        Set(ByVal Value As String)
            If strDestinationCountry <> Value Then
                strDestinationCountry = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DESTIName() As String
        Get
            Return strDESTIName
        End Get
        Set(ByVal Value As String)
            If strDESTIName <> Value Then
                strDESTIName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '币制名称
    Public Property TradeCurrName() As String
        Get
            Return strTradeCurrName
        End Get
        Set(ByVal Value As String)
            ' This is a plain stored column, loaded and saved like the others. The same holds for
            ' Unit1Name, OriginCountryName, Unit2Name and DutyModeName.
            If strTradeCurrName <> Value Then
                strTradeCurrName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '法定单位
    Public Property Unit1Name() As String
        Get
            Return strUnit1Name
        End Get
        Set(ByVal Value As String)
            If strUnit1Name <> Value Then
                strUnit1Name = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OriginCountryName() As String
        Get
            Return strOriginCountryName
        End Get
        Set(ByVal Value As String)
            If strOriginCountryName <> Value Then
                strOriginCountryName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '第二计量單位
    Public Property Unit2Name() As String
        Get
            Return strUnit2Name
        End Get
        Set(ByVal Value As String)
            If strUnit2Name <> Value Then
                strUnit2Name = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    '征免方式
    Public Property DutyModeName() As String
        Get
            Return strDutyModeName
        End Get
        Set(ByVal Value As String)
            If strDutyModeName <> Value Then
                strDutyModeName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region "成員方法"
    ''' <summary>
    ''' With no argument or any negative one, the method falls back to the current key. If that key
    ''' is also negative, as the -1 left by ClearData is, it fails without querying. On success it
    ''' stores the key and sets the status to Editing rather than Active, so a following SaveToDB
    ''' runs an UPDATE even when no property changed.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCustomDocDetialID
        If lKey < 0 Then Return False
        If LoadDataFromDB(lKey) = True Then
            lCustomDocDetialID = lKey
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEditing
            Return True
        Else
            ' LoadDataFromDB may have filled some fields before it failed, so the whole record is
            ' reset to New with key -1. A failed load therefore discards whatever this object
            ' held.
            Call ClearData()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Loads a row and then detaches it. The key becomes -1 and the status New, so the next
    ''' SaveToDB inserts the loaded values as another row with its own key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lCustomDocDetialID
        If lKey < 0 Then Return False
        ' When the current key is already saved and unchanged, no reload happens: the field values
        ' stay; as on the reload path, the id drops to -1 and the status flips to New, and the next
        ' SaveToDB inserts them as a second row.
        If lKey = lCustomDocDetialID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusActive Then
            lCustomDocDetialID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If
        ' LoadFromDB applies the negative-key fallback again and clears the object when it fails,
        ' so a failed copy leaves a blank New record.
        If LoadFromDB(lKey) = True Then
            lCustomDocDetialID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement by status. New runs GetInsertSQL through DB_GetInsertID and takes the
    ''' returned value as the key; Editing runs GetUpdateSQL; Active needs no write and returns
    ''' True; any other status is an error. Both write paths mark the record Active on success.
    ''' Exceptions raised during the write are caught, and their message goes into ErrorMessage.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The key is overwritten with the returned value even when that value is not
                    ' positive. The status then stays New, so calling SaveToDB again attempts
                    ' another insert.
                    lCustomDocDetialID = G_objService.DB_GetInsertID(strSQL, False) 'Insert數據
                    ' Only a positive returned value counts as success; zero or a negative value
                    ' is reported as an insert failure.
                    If lCustomDocDetialID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusActive
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEditing
                    strSQL = GetUpdateSQL()
                    ' A False result leaves the status Editing, so calling SaveToDB again retries
                    ' the same update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusActive
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusActive
                    Return True
                ' Reached only for status values other than New, Editing and Active.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes by key, falling back to the current key when the argument is negative. A negative
    ''' key fails with a message before any query runs.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = lCustomDocDetialID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read first, so a key with no row fails before any DELETE runs. This read
        ' overwrites the data fields, but not the key or status, with that row's values, even when
        ' lKey names a different row than the one held.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key is a non-negative Integer at this point, so the clause holds only digits. For
        ' example, key 42 gives "Where CustomDocDetialID= 42".
        strSQL = "Delete From SvcOrderCustomDocDetial Where CustomDocDetialID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                ' After a successful delete the object becomes a blank New record with key -1. A
                ' later SaveToDB would therefore insert an empty row rather than touch the deleted
                ' one.
                Call ClearData(False)
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads the row with the given key into the data fields, using only the first returned row. A
    ''' Nothing table or zero rows returns False and leaves the fields untouched. The method never
    ''' sets the key or the status; its callers do that. Any exception is logged through
    ''' Sys_WriteDebug and returned as False, and fields assigned before the failing column keep
    ''' their new values.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        Dim objTable As DataTable
        Try
            strSQL = "Select * From SvcOrderCustomDocDetial Where CustomDocDetialID= " & lKey
            objTable = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            If objTable Is Nothing Then Return False
            If objTable.Rows.Count = 0 Then Return False
            '數據讀取
            strId = G_objService.SB_MyTrim(objTable.Rows(0)("Id")) '海关编号
            strPreEntryId = G_objService.SB_MyTrim(objTable.Rows(0)("PreEntryId")) '关联编号
            strGNo = G_objService.SB_MyTrim(objTable.Rows(0)("GNo")) '商品序号
            strCodeT = G_objService.SB_MyTrim(objTable.Rows(0)("CodeT")) '商品编码
            strCodeS = G_objService.SB_MyTrim(objTable.Rows(0)("CodeS")) '商品编号
            strGName = G_objService.SB_MyTrim(objTable.Rows(0)("GName")) '商品名称
            strGModel = G_objService.SB_MyTrim(objTable.Rows(0)("GModel")) '规格型号
            strQty1 = G_objService.SB_MyTrim(objTable.Rows(0)("Qty1")) '成交数量
            strGUnit = G_objService.SB_MyTrim(objTable.Rows(0)("GUnit")) '成交计量单位
            ' Numeric columns are read through SB_MyVal, the date through DB_MyDate, and every
            ' text column through SB_MyTrim.
            cDeclPrice = G_objService.SB_MyVal(objTable.Rows(0)("DeclPrice")) '单价
            strTradeTotal = G_objService.SB_MyTrim(objTable.Rows(0)("TradeTotal")) '总价
            lTradeCurr = G_objService.SB_MyVal(objTable.Rows(0)("TradeCurr")) '币制
            strQtyConv = G_objService.SB_MyTrim(objTable.Rows(0)("QtyConv")) '法定数量
            strUnit1 = G_objService.SB_MyTrim(objTable.Rows(0)("Unit1")) '法定单位
            strVerNo = G_objService.SB_MyTrim(objTable.Rows(0)("VerNo")) '版本
            strPrdtNo = G_objService.SB_MyTrim(objTable.Rows(0)("PrdtNo")) '产品批号
            strUseTo = G_objService.SB_MyTrim(objTable.Rows(0)("UseTo")) '用途
            strOriginCountry = G_objService.SB_MyTrim(objTable.Rows(0)("OriginCountry")) '原产国
            strContrItem = G_objService.SB_MyTrim(objTable.Rows(0)("ContrItem")) '合同序号
            strQty2 = G_objService.SB_MyTrim(objTable.Rows(0)("Qty2")) '第二数量
            strUnit2 = G_objService.SB_MyTrim(objTable.Rows(0)("Unit2")) '第二计量單位
            strDutyMode = G_objService.SB_MyTrim(objTable.Rows(0)("DutyMode")) '征免方式
            strWorkUsd = G_objService.SB_MyTrim(objTable.Rows(0)("WorkUsd")) '备注
            dtCreateDate = G_objService.DB_MyDate(objTable.Rows(0)("CreateDate")) '建立時間
            strEntryGroup = G_objService.SB_MyTrim(objTable.Rows(0)("EntryGroup"))
            strDestinationCountry = G_objService.SB_MyTrim(objTable.Rows(0)("DestinationCountry"))
            strDESTIName = G_objService.SB_MyTrim(objTable.Rows(0)("DESTIName"))
            ' Every column named here must exist in the SELECT * result. Indexing a DataRow by a
            ' missing column name throws, and the load then returns False.
            strTradeCurrName = G_objService.SB_MyTrim(objTable.Rows(0)("TradeCurrName")) '币制名称
            strUnit1Name = G_objService.SB_MyTrim(objTable.Rows(0)("Unit1Name")) '法定单位
            strOriginCountryName = G_objService.SB_MyTrim(objTable.Rows(0)("OriginCountryName"))
            strUnit2Name = G_objService.SB_MyTrim(objTable.Rows(0)("Unit2Name")) '第二计量單位
            strDutyModeName = G_objService.SB_MyTrim(objTable.Rows(0)("DutyModeName")) '征免方式
            Return True
        Catch ex As Exception
            Call G_objService.Sys_WriteDebug("SvcOrderCustomDocDetial.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every data column from the current fields, keyed on the held
    ''' CustomDocDetialID; the key column itself is never set. Text values pass through
    ''' SB_FormatSQLString and are wrapped in single quotes, while DeclPrice and TradeCurr are
    ''' written bare.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderCustomDocDetial Set "
        strSQL = strSQL & "Id ='" & G_objService.SB_FormatSQLString(strId) & "'," '海关编号
        strSQL = strSQL & "PreEntryId ='" & G_objService.SB_FormatSQLString(strPreEntryId) & "'," '关联编号
        strSQL = strSQL & "GNo ='" & G_objService.SB_FormatSQLString(strGNo) & "'," '商品序号
        strSQL = strSQL & "CodeT ='" & G_objService.SB_FormatSQLString(strCodeT) & "'," '商品编码
        strSQL = strSQL & "CodeS ='" & G_objService.SB_FormatSQLString(strCodeS) & "'," '商品编号
        strSQL = strSQL & "GName ='" & G_objService.SB_FormatSQLString(strGName) & "'," '商品名称
        strSQL = strSQL & "GModel ='" & G_objService.SB_FormatSQLString(strGModel) & "'," '规格型号
        strSQL = strSQL & "Qty1 ='" & G_objService.SB_FormatSQLString(strQty1) & "'," '成交数量
        strSQL = strSQL & "GUnit ='" & G_objService.SB_FormatSQLString(strGUnit) & "'," '成交计量单位
        ' The Decimal is concatenated as its string form without quotes. For example, a cDeclPrice
        ' of 12.5 gives "DeclPrice =12.5,".
        strSQL = strSQL & "DeclPrice =" & cDeclPrice & "," '单价
        strSQL = strSQL & "TradeTotal ='" & G_objService.SB_FormatSQLString(strTradeTotal) & "'," '总价
        strSQL = strSQL & "TradeCurr =" & lTradeCurr & "," '币制
        strSQL = strSQL & "QtyConv ='" & G_objService.SB_FormatSQLString(strQtyConv) & "'," '法定数量
        strSQL = strSQL & "Unit1 ='" & G_objService.SB_FormatSQLString(strUnit1) & "'," '法定单位
        strSQL = strSQL & "VerNo ='" & G_objService.SB_FormatSQLString(strVerNo) & "'," '版本
        strSQL = strSQL & "PrdtNo ='" & G_objService.SB_FormatSQLString(strPrdtNo) & "'," '产品批号
        strSQL = strSQL & "UseTo ='" & G_objService.SB_FormatSQLString(strUseTo) & "'," '用途
        strSQL = strSQL & "OriginCountry ='" & G_objService.SB_FormatSQLString(strOriginCountry) & "'," '原产国
        strSQL = strSQL & "ContrItem ='" & G_objService.SB_FormatSQLString(strContrItem) & "'," '合同序号
        strSQL = strSQL & "Qty2 ='" & G_objService.SB_FormatSQLString(strQty2) & "'," '第二数量
        strSQL = strSQL & "Unit2 ='" & G_objService.SB_FormatSQLString(strUnit2) & "'," '第二计量單位
        strSQL = strSQL & "DutyMode ='" & G_objService.SB_FormatSQLString(strDutyMode) & "'," '征免方式
        strSQL = strSQL & "WorkUsd ='" & G_objService.SB_FormatSQLString(strWorkUsd) & "'," '备注
        ' The date is written with an explicit pattern. For example, the cleared value gives
        ' "CreateDate ='1900-01-01 00:00:00',".
        strSQL = strSQL & "CreateDate ='" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "'," '建立時間
        strSQL = strSQL & "EntryGroup ='" & G_objService.SB_FormatSQLString(strEntryGroup) & "',"
        strSQL = strSQL & "DestinationCountry ='" & G_objService.SB_FormatSQLString(strDestinationCountry) & "',"
        strSQL = strSQL & "DESTIName ='" & G_objService.SB_FormatSQLString(strDESTIName) & "',"
        strSQL = strSQL & "TradeCurrName ='" & G_objService.SB_FormatSQLString(strTradeCurrName) & "'," '币制名称
        strSQL = strSQL & "Unit1Name ='" & G_objService.SB_FormatSQLString(strUnit1Name) & "'," '法定单位
        strSQL = strSQL & "OriginCountryName ='" & G_objService.SB_FormatSQLString(strOriginCountryName) & "',"
        strSQL = strSQL & "Unit2Name ='" & G_objService.SB_FormatSQLString(strUnit2Name) & "'," '第二计量單位
        ' The last assignment ends without a comma, so adding a column after it means adding a
        ' comma to this line as well.
        strSQL = strSQL & "DutyModeName ='" & G_objService.SB_FormatSQLString(strDutyModeName) & "'" '征免方式
        ' The WHERE clause uses the key exactly as held, which comes from LoadFromDB or from an
        ' earlier insert.
        strSQL = strSQL & " Where CustomDocDetialID =" & lCustomDocDetialID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds one INSERT covering the same 32 data columns that GetUpdateSQL sets.
    ''' CustomDocDetialID is left out because SaveToDB takes it from DB_GetInsertID. The column list
    ''' and the value list are matched by position only, so a column added or moved in one must be
    ''' added or moved at the same place in the other.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderCustomDocDetial ("
        strSQL = strSQL & "Id,"
        strSQL = strSQL & "PreEntryId,"
        strSQL = strSQL & "GNo,"
        strSQL = strSQL & "CodeT,"
        strSQL = strSQL & "CodeS,"
        strSQL = strSQL & "GName,"
        strSQL = strSQL & "GModel,"
        strSQL = strSQL & "Qty1,"
        strSQL = strSQL & "GUnit,"
        strSQL = strSQL & "DeclPrice,"
        strSQL = strSQL & "TradeTotal,"
        strSQL = strSQL & "TradeCurr,"
        strSQL = strSQL & "QtyConv,"
        strSQL = strSQL & "Unit1,"
        strSQL = strSQL & "VerNo,"
        strSQL = strSQL & "PrdtNo,"
        strSQL = strSQL & "UseTo,"
        strSQL = strSQL & "OriginCountry,"
        strSQL = strSQL & "ContrItem,"
        strSQL = strSQL & "Qty2,"
        strSQL = strSQL & "Unit2,"
        strSQL = strSQL & "DutyMode,"
        strSQL = strSQL & "WorkUsd,"
        strSQL = strSQL & "CreateDate,"
        strSQL = strSQL & "EntryGroup,"
        strSQL = strSQL & "DestinationCountry,"
        strSQL = strSQL & "DESTIName,"
        strSQL = strSQL & "TradeCurrName,"
        strSQL = strSQL & "Unit1Name,"
        strSQL = strSQL & "OriginCountryName,"
        strSQL = strSQL & "Unit2Name,"
        strSQL = strSQL & "DutyModeName"
        ' Values follow in exactly the column order above, with text again passed through
        ' SB_FormatSQLString inside single quotes.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strId) & "'," '海关编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreEntryId) & "'," '关联编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGNo) & "'," '商品序号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeT) & "'," '商品编码
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCodeS) & "'," '商品编号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGName) & "'," '商品名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGModel) & "'," '规格型号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQty1) & "'," '成交数量
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGUnit) & "'," '成交计量单位
        ' These are bare numeric literals, as in GetUpdateSQL. A cleared record inserts 0 for both
        ' DeclPrice and TradeCurr.
        strSQL = strSQL & cDeclPrice & "," '单价
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeTotal) & "'," '总价
        strSQL = strSQL & lTradeCurr & "," '币制
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQtyConv) & "'," '法定数量
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnit1) & "'," '法定单位
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVerNo) & "'," '版本
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrdtNo) & "'," '产品批号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUseTo) & "'," '用途
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOriginCountry) & "'," '原产国
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContrItem) & "'," '合同序号
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQty2) & "'," '第二数量
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnit2) & "'," '第二计量單位
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyMode) & "'," '征免方式
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWorkUsd) & "'," '备注
        strSQL = strSQL & "'" & Format(dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "'," '建立時間
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEntryGroup) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestinationCountry) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDESTIName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeCurrName) & "'," '币制名称
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnit1Name) & "'," '法定单位
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOriginCountryName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnit2Name) & "'," '第二计量單位
        ' The last value has no trailing comma, matching the column list that ends at
        ' DutyModeName.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyModeName) & "'" '征免方式
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every data field to its empty value, the key to -1 and the status to New, so the
    ''' object acts as a fresh record for SaveToDB. ErrorMessage keeps its last text.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        lCustomDocDetialID = -1 '預審單序號
        strId = "" '海关编号
        strPreEntryId = "" '关联编号
        strGNo = "" '商品序号
        strCodeT = "" '商品编码
        strCodeS = "" '商品编号
        strGName = "" '商品名称
        strGModel = "" '规格型号
        strQty1 = "" '成交数量
        strGUnit = "" '成交计量单位
        cDeclPrice = 0 '单价
        strTradeTotal = "" '总价
        lTradeCurr = 0 '币制
        strQtyConv = "" '法定数量
        strUnit1 = "" '法定单位
        strVerNo = "" '版本
        strPrdtNo = "" '产品批号
        strUseTo = "" '用途
        strOriginCountry = "" '原产国
        strContrItem = "" '合同序号
        strQty2 = "" '第二数量
        strUnit2 = "" '第二计量單位
        strDutyMode = "" '征免方式
        strWorkUsd = "" '备注
        ' VB converts this string to a Date, so a cleared record holds midnight on 1900-01-01.
        dtCreateDate = "1900-01-01" '建立時間
        strEntryGroup = ""
        strDestinationCountry = ""
        strDESTIName = ""
        strTradeCurrName = "" '币制名称
        strUnit1Name = "" '法定单位
        strOriginCountryName = ""
        strUnit2Name = "" '第二计量單位
        strDutyModeName = "" '征免方式
    End Sub

    ''' <summary>
    ''' The constructor calls this to start each instance in the cleared state.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Called by each data-property setter after a real change. An Active record becomes Editing so
    ''' that SaveToDB updates it; a New record stays New so it is still inserted; an Editing record
    ''' stays Editing. Any other status is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEditing
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusActive
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEditing
        End Select
    End Sub
#End Region

#Region "成員變數"
    ''' <summary>
    ''' Drives SaveToDB: New inserts, Editing updates and Active skips the write. ClearData,
    ''' LoadFromDB, CopyFromDB, SaveToDB, Delete, ChangeObjStatus and the ObjStatus property all set
    ''' it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String '錯誤訊息
    ''' <summary>
    ''' -1 marks a record with no row yet. Other values come from DB_GetInsertID or from a key given
    ''' to LoadFromDB.
    ''' </summary>
    Private lCustomDocDetialID As Integer '預審單序號
    Private strId As String '海关编号
    Private strPreEntryId As String '关联编号
    Private strGNo As String '商品序号
    Private strCodeT As String '商品编码
    Private strCodeS As String '商品编号
    Private strGName As String '商品名称
    Private strGModel As String '规格型号
    Private strQty1 As String '成交数量
    Private strGUnit As String '成交计量单位
    Private cDeclPrice As Decimal '单价
    Private strTradeTotal As String '总价
    ''' <summary>
    ''' This is a numeric code, written bare in SQL, unlike the string fields around it.
    ''' </summary>
    Private lTradeCurr As Integer '币制
    Private strQtyConv As String '法定数量
    Private strUnit1 As String '法定单位
    Private strVerNo As String '版本
    Private strPrdtNo As String '产品批号
    Private strUseTo As String '用途
    Private strOriginCountry As String '原产国
    Private strContrItem As String '合同序号
    Private strQty2 As String '第二数量
    Private strUnit2 As String '第二计量單位
    Private strDutyMode As String '征免方式
    Private strWorkUsd As String '备注
    ''' <summary>
    ''' ClearData resets this to 1900-01-01.
    ''' </summary>
    Private dtCreateDate As Date '建立時間
    Private strEntryGroup As String
    Private strDestinationCountry As String
    Private strDESTIName As String
    Private strTradeCurrName As String '币制名称
    Private strUnit1Name As String '法定单位
    Private strOriginCountryName As String
    Private strUnit2Name As String '第二计量單位
    Private strDutyModeName As String '征免方式

#End Region

End Class
