' Holds one SvcPreCusDetail row in memory and moves it to and from the database through
' G_objService. Each data setter that changes a value calls ChangeObjStatus, and the resulting
' lObjStatus decides what SaveToDB does: New_Data inserts, Changed updates, and Saved skips the
' database. LoadFromDB and Delete read the row by PreCusDetailID through LoadDataFromDB, while
' GetInsertSQL and GetUpdateSQL build the SQL text from the fields. ClearData resets every field
' and the status to New_Data, and a PreCusDetailID of -1 marks an object with no row key. These
' methods depend on G_objService, which SetService assigns only when the given service reports a
' connection.
Imports System.Data

Imports CalvoBex.SysConst

'售后-电话回访明细
Public Class SvcPreCusDetail
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides the SaveToDB branch. The ObjStatus setter writes it directly, without
    ''' ChangeObjStatus, so a caller can set Saved to make the next SaveToDB a no-op, or set Changed
    ''' to force an UPDATE.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only the failure branches of SaveToDB and Delete write this. Success branches and ClearData
    ''' leave it untouched, so read ErrorMessage right after a False return.
    ''' </summary>
    Dim strErrorMsg As String '错误相关信息
    ''' <summary>
    ''' Row key; -1 means no row yet. SaveToDB sets it from the insert ID and LoadFromDB sets it to
    ''' the loaded key. ClearData and CopyFromDB reset it to -1. LoadFromDB, CopyFromDB and Delete
    ''' use it as their default key and treat any negative value as absent.
    ''' </summary>
    Dim lPreCusDetailID As Int32
    Dim lPreCusBillID As Int32
    Dim lOMSLSOrderItemID As Int32
    Dim lOMSLSOrderItemFlag As Int32
    Dim strMakingPersonNo As String
    ''' <summary>
    ''' The three DateTime fields start at 1900-01-01 after ClearData and are written to SQL as
    ''' quoted 'yyyy-MM-dd HH:mm:ss' text.
    ''' </summary>
    Dim dtMakingDate As DateTime
    Dim strLastPersonNo As String
    Dim dtLastDate As DateTime
    Dim strMaterialNo As String
    Dim strMaterialCode As String
    Dim strMaterialNameC As String
    Dim strMaterialNameE As String
    ''' <summary>
    ''' ClearData resets the Decimal fields to Nothing, which is 0 for a Decimal, and both SQL
    ''' builders append them unquoted.
    ''' </summary>
    Dim cOrderQty As Decimal
    Dim cOrderGrossWT As Decimal
    Dim cOrderNetWT As Decimal
    Dim cOrderVol As Decimal
    Dim cQty As Decimal
    Dim cGrossWT As Decimal
    Dim cNetWT As Decimal
    Dim cVol As Decimal
    Dim strPackageNo As String
    Dim cUnitPrice As Decimal
    Dim lUnitType As Int32
    Dim cAmount As Decimal
    Dim cTotalAmount As Decimal
    Dim lCurrencyType As Int32
    Dim strCountryOfOrigin As String
    Dim strInvoiceCode As String
    Dim dtInvoiceDate As DateTime
    Dim strAttDocument As String
    Dim strFactoryPickUp As String
    Dim strNote As String

    ''' <summary>
    ''' The constructor runs ClearData, so a new object starts with PreCusDetailID -1 and status
    ''' New_Data, and its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Assigns G_objService only when DB_IsConnect is True. On False the previously held service is
    ''' kept and the caller gets False. Every load, save and delete in this class goes through
    ''' G_objService.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '设置数据服务
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Unlike the data setters, this one does not call ChangeObjStatus. The caller's value replaces
    ''' the status as is, whatever it was before.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants '记录状态
        Get
            Return lObjStatus
        End Get
        Set(value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String '错误相关信息
        Get
            Return strErrorMsg
        End Get
    End Property

    '购货清单编号
    Public Property PreCusDetailID() As Int32         '编号
        Get
            Return lPreCusDetailID
        End Get
        Set(ByVal value As Int32)
            ' This setter does not call ChangeObjStatus, so pointing the object at another key
            ' leaves the status alone. A LoadFromDB call with no argument then reads that key.
            lPreCusDetailID = value
        End Set
    End Property

    Public Property PreCusBillID() As Int32         '售后-电话回访编号
        Get
            Return lPreCusBillID
        End Get
        Set(ByVal value As Int32)
            ' Every data setter follows this pattern: it writes the field and calls
            ' ChangeObjStatus only when the value differs. Assigning an equal value therefore
            ' keeps a Saved object Saved, and SaveToDB then sends no UPDATE.
            If lPreCusBillID <> value Then
                lPreCusBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OMSLSOrderItemID() As Int32         '销售订单明细ID
        Get
            Return lOMSLSOrderItemID
        End Get
        Set(ByVal value As Int32)
            If lOMSLSOrderItemID <> value Then
                lOMSLSOrderItemID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OMSLSOrderItemFlag() As Int32         '操作标志（0未处理，1发货，2退货）
        Get
            Return lOMSLSOrderItemFlag
        End Get
        Set(ByVal value As Int32)
            If lOMSLSOrderItemFlag <> value Then
                lOMSLSOrderItemFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String         '制单人工号
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            ' VB's <> treats Nothing and "" as equal, so assigning Nothing to a field that holds
            ' "" counts as no change and the field keeps "".
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime         '制单时间
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As DateTime)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastPersonNo() As String         '最后修改人工号
        Get
            Return strLastPersonNo
        End Get
        Set(ByVal value As String)
            If strLastPersonNo <> value Then
                strLastPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastDate() As DateTime         '最后修改时间
        Get
            Return dtLastDate
        End Get
        Set(ByVal value As DateTime)
            If dtLastDate <> value Then
                dtLastDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNo() As String         '产品编号
        Get
            Return strMaterialNo
        End Get
        Set(ByVal value As String)
            If strMaterialNo <> value Then
                strMaterialNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialCode() As String         '物料号
        Get
            Return strMaterialCode
        End Get
        Set(ByVal value As String)
            If strMaterialCode <> value Then
                strMaterialCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNameC() As String         '产品名称
        Get
            Return strMaterialNameC
        End Get
        Set(ByVal value As String)
            If strMaterialNameC <> value Then
                strMaterialNameC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNameE() As String         '描述
        Get
            Return strMaterialNameE
        End Get
        Set(ByVal value As String)
            If strMaterialNameE <> value Then
                strMaterialNameE = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderQty() As Decimal         '订单数量
        Get
            Return cOrderQty
        End Get
        Set(ByVal value As Decimal)
            If cOrderQty <> value Then
                cOrderQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderGrossWT() As Decimal         '订单毛重
        Get
            Return cOrderGrossWT
        End Get
        Set(ByVal value As Decimal)
            If cOrderGrossWT <> value Then
                cOrderGrossWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderNetWT() As Decimal         '订单净重
        Get
            Return cOrderNetWT
        End Get
        Set(ByVal value As Decimal)
            If cOrderNetWT <> value Then
                cOrderNetWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderVol() As Decimal         '订单体积
        Get
            Return cOrderVol
        End Get
        Set(ByVal value As Decimal)
            If cOrderVol <> value Then
                cOrderVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Qty() As Decimal         '数量（未退货）
        Get
            Return cQty
        End Get
        Set(ByVal value As Decimal)
            If cQty <> value Then
                cQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GrossWT() As Decimal         '毛量（未退货）
        Get
            Return cGrossWT
        End Get
        Set(ByVal value As Decimal)
            If cGrossWT <> value Then
                cGrossWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetWT() As Decimal         '净重（未退货）
        Get
            Return cNetWT
        End Get
        Set(ByVal value As Decimal)
            If cNetWT <> value Then
                cNetWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Vol() As Decimal         '体积（未退货）
        Get
            Return cVol
        End Get
        Set(ByVal value As Decimal)
            If cVol <> value Then
                cVol = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageNo() As String         '封装
        Get
            Return strPackageNo
        End Get
        Set(ByVal value As String)
            If strPackageNo <> value Then
                strPackageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal         '单价
        Get
            Return cUnitPrice
        End Get
        Set(ByVal value As Decimal)
            If cUnitPrice <> value Then
                cUnitPrice = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Int32         '价格单位
        Get
            Return lUnitType
        End Get
        Set(ByVal value As Int32)
            If lUnitType <> value Then
                lUnitType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Amount() As Decimal         '成交金额
        Get
            Return cAmount
        End Get
        Set(ByVal value As Decimal)
            If cAmount <> value Then
                cAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalAmount() As Decimal         '总金额 - 成交金额 + 其他费用
        Get
            Return cTotalAmount
        End Get
        Set(ByVal value As Decimal)
            If cTotalAmount <> value Then
                cTotalAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Int32         '币种
        Get
            Return lCurrencyType
        End Get
        Set(ByVal value As Int32)
            If lCurrencyType <> value Then
                lCurrencyType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CountryOfOrigin() As String         '原产地
        Get
            Return strCountryOfOrigin
        End Get
        Set(ByVal value As String)
            If strCountryOfOrigin <> value Then
                strCountryOfOrigin = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String         '发票号
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal value As String)
            If strInvoiceCode <> value Then
                strInvoiceCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceDate() As DateTime         '发票日期
        Get
            Return dtInvoiceDate
        End Get
        Set(ByVal value As DateTime)
            If dtInvoiceDate <> value Then
                dtInvoiceDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AttDocument() As String         '附件
        Get
            Return strAttDocument
        End Get
        Set(ByVal value As String)
            If strAttDocument <> value Then
                strAttDocument = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FactoryPickUp() As String         '工厂提货
        Get
            Return strFactoryPickUp
        End Get
        Set(ByVal value As String)
            If strFactoryPickUp <> value Then
                strFactoryPickUp = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String         '备注
        Get
            Return strNote
        End Get
        Set(ByVal value As String)
            If strNote <> value Then
                strNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Reads row lKey into the fields. With no argument, or any negative one, it uses the current
    ''' PreCusDetailID. If that is -1, as after ClearData, it returns False without querying the
    ''' database.
    ''' </summary>
    Public Function LoadFromDB(Optional lKey As Int32 = -1) As Boolean
        '装载数据
        If lKey < 0 Then lKey = lPreCusDetailID

        If lKey < 0 Then Return False '没有键值，退出

        ' On success it stores the key and sets Changed, not Saved. A SaveToDB right after a load
        ' therefore sends an UPDATE of all columns, even if nothing was edited.
        If LoadDataFromDB(lKey) Then
            lPreCusDetailID = lKey
            lObjStatus = SysObjStatusConstants.Changed
            LoadFromDB = True
        Else
            ' On failure the object is wiped, including any edits and its old key. For example,
            ' LoadFromDB(42) with no row 42 leaves PreCusDetailID -1 and status New_Data.
            ClearData()
            LoadFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of row lKey. The fields hold that row's values, but
    ''' PreCusDetailID is -1 and the status is New_Data, so the next SaveToDB inserts a new row
    ''' instead of updating lKey.
    ''' </summary>
    Public Function CopyFromDB(Optional lKey As Int32 = -1) As Boolean
        '拷贝数据
        If lKey < 0 Then lKey = lPreCusDetailID

        If lKey < 0 Then Return False '没有键值，退出

        ' Shortcut for copying the record that was just saved: the fields already match the
        ' row, so nothing is read again. As on the reload path, PreCusDetailID is dropped and the
        ' status flips to New_Data.
        If lKey = lPreCusDetailID And lObjStatus = SysObjStatusConstants.Saved Then
            lPreCusDetailID = -1
            lObjStatus = SysObjStatusConstants.New_Data
            CopyFromDB = True
        Else
            ' A Changed or New_Data object takes this path even when the key matches. Any unsaved
            ' edits are then replaced by the stored row before the object becomes a copy.
            If LoadFromDB(lKey) Then
                lPreCusDetailID = -1
                lObjStatus = SysObjStatusConstants.New_Data
                CopyFromDB = True
            Else
                ' A failed load has already run ClearData inside LoadFromDB, so at this point the
                ' object is empty with key -1.
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses INSERT or UPDATE from lObjStatus. It returns True when the database accepted the
    ''' statement or nothing needed writing. Exceptions from the service are caught, and their
    ''' message is kept in strErrorMsg.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '保存数据
        Dim strSQL As String = String.Empty
        Dim objException As Exception
        Try
            Select Case lObjStatus
                Case SysObjStatusConstants.New_Data
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves PreCusDetailID out of its column list, so the new key
                    ' comes back from DB_GetInsertID. Any result not above 0 counts as failure;
                    ' that value stays in lPreCusDetailID while the status stays New_Data, so a
                    ' retry inserts again.
                    lPreCusDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPreCusDetailID > 0 Then
                        lObjStatus = SysObjStatusConstants.Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case SysObjStatusConstants.Changed
                    ' The UPDATE targets the current lPreCusDetailID and rewrites every data
                    ' column, not only the ones whose setters ran.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                ' Nothing is pending, so no SQL runs. Calling SaveToDB twice in a row sends one
                ' statement at most.
                Case SysObjStatusConstants.Saved
                    SaveToDB = True
                ' This branch handles Deleted and any other status. Delete itself leaves the
                ' object in New_Data, so after a delete the object can be filled and saved as a
                ' new row.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch objException
            strErrorMsg = objException.Message
            SaveToDB = False
        End Try
    End Function

    ''' <summary>
    ''' Removes row lKey, or the current key when lKey is omitted, and on success clears the object
    ''' to New_Data with key -1. It first loads the row through LoadDataFromDB, which overwrites the
    ''' in-memory fields. A missing row is reported as an error, and no DELETE is sent.
    ''' </summary>
    Public Function Delete(Optional lKey As Int32 = -1) As Boolean
        '删除数据
        Dim strSQL As String = String.Empty
        Dim objException As Exception

        If lKey < 0 Then lKey = lPreCusDetailID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Return Delete
        End If
        ' LoadDataFromDB sets neither lPreCusDetailID nor the status. If the DELETE below returns
        ' False, the fields hold row lKey while the key and status keep their earlier values.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Return Delete
        End If

        ' lKey is an Int32, so the key is appended as plain digits, for example "...
        ' PreCusDetailID= 15".
        strSQL = "Delete From SvcPreCusDetail Where PreCusDetailID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.New_Data
                '删除后置对象状态为“新增”，对象数据一旦存盘，将再次可用
                'NEW_DATA 对象
                ClearData()
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch objException
            strErrorMsg = objException.Message
            Delete = False
        End Try
    End Function

    ''' <summary>
    ''' Copies the first row found for lKey into every field except lPreCusDetailID and lObjStatus,
    ''' which the callers set. It returns False for a null table, zero rows or any exception, and it
    ''' reports the exception through Sys_WriteDebug rather than strErrorMsg.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim objTable As DataTable
        Dim objException As Exception

        Try
            objTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcPreCusDetail Where PreCusDetailID= " & lKey, False)
            If objTable Is Nothing Then Return False
            If objTable.Rows.Count = 0 Then Return False
            ' Fields are assigned one at a time. An exception part way through leaves the earlier
            ' fields holding the new row and the later ones unchanged; LoadFromDB follows any
            ' False return with ClearData.
            lPreCusBillID = CInt(G_objService.SB_MyVal(objTable.Rows(0)("PreCusBillID")))
            lOMSLSOrderItemID = CInt(G_objService.SB_MyVal(objTable.Rows(0)("OMSLSOrderItemID")))
            lOMSLSOrderItemFlag = CInt(G_objService.SB_MyVal(objTable.Rows(0)("OMSLSOrderItemFlag")))
            strMakingPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("MakingPersonNo"))
            dtMakingDate = G_objService.DB_MyDate(objTable.Rows(0)("MakingDate"))
            strLastPersonNo = G_objService.SB_MyTrim(objTable.Rows(0)("LastPersonNo"))
            dtLastDate = G_objService.DB_MyDate(objTable.Rows(0)("LastDate"))
            strMaterialNo = G_objService.SB_MyTrim(objTable.Rows(0)("MaterialNo"))
            strMaterialCode = G_objService.SB_MyTrim(objTable.Rows(0)("MaterialCode"))
            strMaterialNameC = G_objService.SB_MyTrim(objTable.Rows(0)("MaterialNameC"))
            strMaterialNameE = G_objService.SB_MyTrim(objTable.Rows(0)("MaterialNameE"))
            cOrderQty = CDec(G_objService.SB_MyVal(objTable.Rows(0)("OrderQty")))
            cOrderGrossWT = CDec(G_objService.SB_MyVal(objTable.Rows(0)("OrderGrossWT")))
            cOrderNetWT = CDec(G_objService.SB_MyVal(objTable.Rows(0)("OrderNetWT")))
            cOrderVol = CDec(G_objService.SB_MyVal(objTable.Rows(0)("OrderVol")))
            cQty = CDec(G_objService.SB_MyVal(objTable.Rows(0)("Qty")))
            cGrossWT = CDec(G_objService.SB_MyVal(objTable.Rows(0)("GrossWT")))
            cNetWT = CDec(G_objService.SB_MyVal(objTable.Rows(0)("NetWT")))
            cVol = CDec(G_objService.SB_MyVal(objTable.Rows(0)("Vol")))
            strPackageNo = G_objService.SB_MyTrim(objTable.Rows(0)("PackageNo"))
            cUnitPrice = CDec(G_objService.SB_MyVal(objTable.Rows(0)("UnitPrice")))
            lUnitType = CInt(G_objService.SB_MyVal(objTable.Rows(0)("UnitType")))
            cAmount = CDec(G_objService.SB_MyVal(objTable.Rows(0)("Amount")))
            cTotalAmount = CDec(G_objService.SB_MyVal(objTable.Rows(0)("TotalAmount")))
            lCurrencyType = CInt(G_objService.SB_MyVal(objTable.Rows(0)("CurrencyType")))
            strCountryOfOrigin = G_objService.SB_MyTrim(objTable.Rows(0)("CountryOfOrigin"))
            strInvoiceCode = G_objService.SB_MyTrim(objTable.Rows(0)("InvoiceCode"))
            dtInvoiceDate = G_objService.DB_MyDate(objTable.Rows(0)("InvoiceDate"))
            strAttDocument = G_objService.SB_MyTrim(objTable.Rows(0)("AttDocument"))
            strFactoryPickUp = G_objService.SB_MyTrim(objTable.Rows(0)("FactoryPickUp"))
            strNote = G_objService.SB_MyTrim(objTable.Rows(0)("Note"))
            Return True
        Catch objException
            G_objService.Sys_WriteDebug("SvcPreCusDetail.LoadDataFromDB", objException.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets all 31 data columns from the fields, keyed on lPreCusDetailID.
    ''' It only returns the text; SaveToDB executes it.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String = "Update SvcPreCusDetail Set "
        strSQL = strSQL & "PreCusBillID =" & lPreCusBillID & ","
        strSQL = strSQL & "OMSLSOrderItemID =" & lOMSLSOrderItemID & ","
        strSQL = strSQL & "OMSLSOrderItemFlag =" & lOMSLSOrderItemFlag & ","
        ' String fields pass through SB_FormatSQLString and are wrapped in single quotes. Integers
        ' and decimals are appended bare, so lPreCusBillID 7 yields "PreCusBillID =7,".
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates use a fixed pattern, so the ClearData default becomes '1900-01-01 00:00:00' in the
        ' statement.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastPersonNo ='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "LastDate ='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MaterialNo ='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "MaterialCode ='" & G_objService.SB_FormatSQLString(strMaterialCode) & "',"
        strSQL = strSQL & "MaterialNameC ='" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
        strSQL = strSQL & "MaterialNameE ='" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
        strSQL = strSQL & "OrderQty =" & cOrderQty & ","
        strSQL = strSQL & "OrderGrossWT =" & cOrderGrossWT & ","
        strSQL = strSQL & "OrderNetWT =" & cOrderNetWT & ","
        strSQL = strSQL & "OrderVol =" & cOrderVol & ","
        strSQL = strSQL & "Qty =" & cQty & ","
        strSQL = strSQL & "GrossWT =" & cGrossWT & ","
        strSQL = strSQL & "NetWT =" & cNetWT & ","
        strSQL = strSQL & "Vol =" & cVol & ","
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "UnitType =" & lUnitType & ","
        strSQL = strSQL & "Amount =" & cAmount & ","
        strSQL = strSQL & "TotalAmount =" & cTotalAmount & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "CountryOfOrigin ='" & G_objService.SB_FormatSQLString(strCountryOfOrigin) & "',"
        strSQL = strSQL & "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "InvoiceDate ='" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AttDocument ='" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "FactoryPickUp ='" & G_objService.SB_FormatSQLString(strFactoryPickUp) & "',"
        ' The last assignment has no trailing comma before the WHERE clause. Keep it that way when
        ' adding a column after Note.
        strSQL = strSQL & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "'"
        strSQL = strSQL & " Where PreCusDetailID =" & lPreCusDetailID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for the same 31 data columns, without PreCusDetailID. The column list and
    ''' the Values list match only by position, so a new column needs an entry at the same place in
    ''' both.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into SvcPreCusDetail ("
        strSQL = strSQL & "PreCusBillID,"
        strSQL = strSQL & "OMSLSOrderItemID,"
        strSQL = strSQL & "OMSLSOrderItemFlag,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "MaterialCode,"
        strSQL = strSQL & "MaterialNameC,"
        strSQL = strSQL & "MaterialNameE,"
        strSQL = strSQL & "OrderQty,"
        strSQL = strSQL & "OrderGrossWT,"
        strSQL = strSQL & "OrderNetWT,"
        strSQL = strSQL & "OrderVol,"
        strSQL = strSQL & "Qty,"
        strSQL = strSQL & "GrossWT,"
        strSQL = strSQL & "NetWT,"
        strSQL = strSQL & "Vol,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "Amount,"
        strSQL = strSQL & "TotalAmount,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "CountryOfOrigin,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "InvoiceDate,"
        strSQL = strSQL & "AttDocument,"
        strSQL = strSQL & "FactoryPickUp,"
        strSQL = strSQL & "Note"
        strSQL = strSQL & ") Values("
        ' Values start here in the same order as the columns above: three integers, then the
        ' person and date pairs, the material texts, and the eight quantities.
        strSQL = strSQL & lPreCusBillID & ","
        strSQL = strSQL & lOMSLSOrderItemID & ","
        strSQL = strSQL & lOMSLSOrderItemFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
        strSQL = strSQL & cOrderQty & ","
        strSQL = strSQL & cOrderGrossWT & ","
        strSQL = strSQL & cOrderNetWT & ","
        strSQL = strSQL & cOrderVol & ","
        strSQL = strSQL & cQty & ","
        strSQL = strSQL & cGrossWT & ","
        strSQL = strSQL & cNetWT & ","
        strSQL = strSQL & cVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & cAmount & ","
        strSQL = strSQL & cTotalAmount & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountryOfOrigin) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttDocument) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFactoryPickUp) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field and the status to New_Data, so the next SaveToDB inserts. The key and the
    ''' two foreign IDs become -1, the flag, unit type and currency type become 0, and strings
    ''' become "".
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除数据
        lObjStatus = SysObjStatusConstants.New_Data
        lPreCusDetailID = -1
        lPreCusBillID = -1
        lOMSLSOrderItemID = -1
        lOMSLSOrderItemFlag = 0
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        strMaterialNo = ""
        strMaterialCode = ""
        strMaterialNameC = ""
        strMaterialNameE = ""
        ' Nothing assigned to a Decimal is 0, so after a reset these quantities go into SQL as 0.
        cOrderQty = Nothing
        cOrderGrossWT = Nothing
        cOrderNetWT = Nothing
        cOrderVol = Nothing
        cQty = Nothing
        cGrossWT = Nothing
        cNetWT = Nothing
        cVol = Nothing
        strPackageNo = ""
        cUnitPrice = Nothing
        lUnitType = 0
        cAmount = Nothing
        cTotalAmount = Nothing
        lCurrencyType = 0
        strCountryOfOrigin = ""
        strInvoiceCode = ""
        dtInvoiceDate = CDate("1900-01-01")
        strAttDocument = ""
        strFactoryPickUp = ""
        strNote = ""
    End Sub

    ''' <summary>
    ''' The constructor calls this, so the defaults of a new object are exactly the ClearData
    ''' values.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设置新增默认值
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved moves to Changed. New_Data stays New_Data, so an edited object that was never
    ''' saved is still inserted, and Changed and Deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变对象状态为已修改'
        Select Case lObjStatus
            Case SysObjStatusConstants.New_Data

            Case SysObjStatusConstants.Changed

            Case SysObjStatusConstants.Saved
                lObjStatus = SysObjStatusConstants.Changed

            Case SysObjStatusConstants.Deleted

        End Select
    End Sub

End Class
