' Keeps one row of the SvcOrderQuantity table in memory as private fields and moves it to and from
' the database through the G_objService member. A caller first hands over a connected service with
' SetService, then either fills the properties and calls SaveToDB, or calls LoadFromDB, CopyFromDB
' or Delete with a row key. The lObjStatus field ties these together: property setters move it
' from DBData to Change, and SaveToDB uses it to choose insert, update or no action. Failures come
' back as a False return, with the text in ErrorMessage for saves and deletes.
Imports System.Data
Imports System.Data.SqlClient

Imports CalvoBex
Imports CalvoBex.SysServer
Imports CalvoBex.ControlService
Imports CalvoBex.SysConst

'***********************************************************************************************************************************
'功能描述：SvcOrderQuantity对象定义，主要处理SvcOrderQuantity的实例化，加载，修改，添加，保存，删除等操作
'***********************************************************************************************************************************
Public Class SvcOrderQuantity
    Inherits SysBaseCargo

    ''' <summary>
    ''' State of the in-memory row compared with the database: Init means not yet stored, DBData
    ''' means it matches a stored row, and Change means it was stored and then edited. SaveToDB
    ''' decides what to do from this value.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Text of the last failure from SaveToDB or Delete. No method here clears it on success, so it
    ''' can still hold a message from an earlier call.
    ''' </summary>
    Private strErrorMsg As String
    '-成员属性-----------------------------------------------------------------------------------------------------------------------
    Private lOrderQuantityID As Integer               '- 委托单计量单位ID-唯一标识
    Private lQuantityCount As Integer                 '- Quantity
    Private lConQtyCount As Integer                   '- ConQtyCount
    Private cWeightCount As Decimal                   '- 重量
    Private cVolumnCount As Decimal                   '- 体积
    Private strPackage As String                      '- Package
    Private strCargoNameC As String                   '- 货物名称(中文)
    Private strCargoNameNo As String                  '- 货物名称编号
    Private cFeeWeightCount As Decimal                '- 计费重量
    Private strPackageNo As String                    '- 包装编号
    Private cNewWtCount As Decimal                    '- 重量2
    Private lCargoType As Integer                     '- 货物类型（普通、危险）
    Private cUnitPrice As Decimal                     '- 单价
    Private cAmountOf As Decimal                      '- 金额
    Private lCurrencyType As Integer                  '- 币别

    ''' <summary>
    ''' A new object starts through ClearData, so its ID is -1 and its status is Init, and a
    ''' SaveToDB without any load inserts a new row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' The service is stored only when DB_IsConnect reports a connection. Otherwise False is
    ''' returned and the service held before stays in place. Every load, save and delete here goes
    ''' through the held service, so this must be called first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' The new value is not checked, so a caller can force a state. For example, setting
            ' SOS_Change on a loaded row makes the next SaveToDB run an update even though no
            ' field changed.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '-属性访问接口--------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 委托单计量单位ID-唯一标识
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OrderQuantityID() As Integer
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal value As Integer)
            ' Setting the ID does not call ChangeObjStatus, so on its own it never causes a save.
            ' It does decide which row GetUpdateSQL targets, and which key LoadFromDB, CopyFromDB
            ' and Delete use by default.
            lOrderQuantityID = value
        End Set
    End Property

    ''' <summary>
    ''' Quantity
    ''' </summary>
    ''' <remarks></remarks>
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal value As Integer)
            ' Each setter below follows this pattern: the status is touched only when the value
            ' really differs. Assigning the same value to a loaded row keeps it DBData, so
            ' SaveToDB skips the database.
            If lQuantityCount <> value Then
                lQuantityCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ConQtyCount
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ConQtyCount() As Integer
        Get
            Return lConQtyCount
        End Get
        Set(ByVal value As Integer)
            If lConQtyCount <> value Then
                lConQtyCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 重量
    ''' </summary>
    ''' <remarks></remarks>
    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cWeightCount <> value Then
                cWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 体积
    ''' </summary>
    ''' <remarks></remarks>
    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal value As Decimal)
            If cVolumnCount <> value Then
                cVolumnCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Package
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal value As String)
            ' Under VB string comparison Nothing and "" compare equal, so setting Nothing on an
            ' empty string field does not mark the object changed.
            If strPackage <> value Then
                strPackage = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 货物名称(中文)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal value As String)
            If strCargoNameC <> value Then
                strCargoNameC = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 货物名称编号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CargoNameNo() As String
        Get
            Return strCargoNameNo
        End Get
        Set(ByVal value As String)
            If strCargoNameNo <> value Then
                strCargoNameNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 计费重量
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FeeWeightCount() As Decimal
        Get
            Return cFeeWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cFeeWeightCount <> value Then
                cFeeWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 包装编号
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PackageNo() As String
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

    ''' <summary>
    ''' 重量2
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NewWtCount() As Decimal
        Get
            Return cNewWtCount
        End Get
        Set(ByVal value As Decimal)
            If cNewWtCount <> value Then
                cNewWtCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 货物类型（普通、危险）
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CargoType() As Integer
        Get
            Return lCargoType
        End Get
        Set(ByVal value As Integer)
            If lCargoType <> value Then
                lCargoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 单价
    ''' </summary>
    ''' <remarks></remarks>
    Public Property UnitPrice() As Decimal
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

    ''' <summary>
    ''' 金额
    ''' </summary>
    ''' <remarks></remarks>
    Public Property AmountOf() As Decimal
        Get
            Return cAmountOf
        End Get
        Set(ByVal value As Decimal)
            If cAmountOf <> value Then
                cAmountOf = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 币别
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal value As Integer)
            If lCurrencyType <> value Then
                lCurrencyType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '-方法定义-----------------------------------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 根据标识加载数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A key of -1, the default, means "use the held ID". If that is also negative, as on a
        ' fresh object, False is returned before any query and the fields stay as they were. A key
        ' of 0 passes this check and is queried.
        If lKey < 0 Then lKey = lOrderQuantityID

        If lKey < 0 Then Return False

        If LoadDataFromDB(lKey) Then
            lOrderQuantityID = lKey
            ' After a successful load the status is SOS_DBData, so a following SaveToDB with no
            ' change returns True without touching the database.
            lObjStatus = SysObjStatusConstants.SOS_DBData
            Return True
        Else
            ' A failed load wipes every field, so the ID becomes -1 and the status Init. A later
            ' SaveToDB would then insert the blank values as a new row.
            ClearData(False)
            Return False
        End If

    End Function

    ''' <summary>
    ''' 复制数据
    ''' </summary>
    ''' <remarks></remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lOrderQuantityID

        If lKey < 0 Then Return False

        ' The fields already match this row, so the status turns Init and the ID is cleared. The
        ' next SaveToDB inserts a new row and sets the new ID.
        If lKey = lOrderQuantityID And lObjStatus = SysObjStatusConstants.SOS_DBData Then
            lOrderQuantityID = -1
            lObjStatus = SysObjStatusConstants.SOS_Init
            Return True
        End If

        ' Here the key differs or the object was edited, so the row is read again. On failure
        ' LoadFromDB has already cleared the fields.
        If LoadFromDB(lKey) Then
            lOrderQuantityID = -1
            lObjStatus = SysObjStatusConstants.SOS_Init
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 保存
    ''' </summary>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String = String.Empty

        Try
            ' Example: a fresh object with QuantityCount set is still Init, so it is inserted. The
            ' same object after a load and a change to UnitPrice is Change, so it is updated by
            ' its ID.
            Select Case lObjStatus
                Case SysObjStatusConstants.SOS_Init           '-新增
                    strSQL = GetInsertSQL()
                    ' The returned value is stored as the ID before it is checked. After a failed
                    ' insert the ID holds that value while the status stays Init, so a retry
                    ' inserts again.
                    lOrderQuantityID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderQuantityID > 0 Then
                        lObjStatus = SysObjStatusConstants.SOS_DBData
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.SOS_Change         '-修改
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SOS_DBData
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.SOS_DBData         '-数据库已有数据
                    Return True

                ' This case covers SOS_Delete and any other status, and nothing is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As System.Exception
            ' Exceptions from the service calls become a False return carrying the exception text,
            ' so callers check the result and ErrorMessage instead of catching.
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 删除
    ''' </summary>
    ''' <remarks></remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String = String.Empty

        ' The key rule is the same as in LoadFromDB: -1 means the held ID, and a negative result
        ' stops with a message.
        If lKey < 0 Then lKey = lOrderQuantityID

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' The row is read into a second object first, so a key with no row returns False before
        ' any delete runs, and the field values in memory stay.
        Dim objChk As New SvcOrderQuantity
        ' The check object needs the same service because its LoadFromDB queries through it. Its
        ' fields are only used for this existence test.
        objChk.SetService(G_objService)
        If objChk.LoadFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        strSQL = "Delete From SvcOrderQuantity Where OrderQuantityID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData sets the ID to -1 and the status to Init, so after deleting its own row
                ' the object is a blank new line and a later SaveToDB inserts it again.
                If lKey = lOrderQuantityID Then
                    lObjStatus = SysObjStatusConstants.SOS_Init
                    ClearData(False)
                End If
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As System.Exception
            strErrorMsg = ex.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 从数据库加载数据
    ''' </summary>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim tabData As DataTable
        ' Only the first row of the result is read. Fields are filled one by one, so an exception
        ' part-way, such as from a missing column name, leaves earlier fields overwritten before
        ' False is returned. LoadFromDB then clears them all.
        Dim strSQL As String = "Select * From SvcOrderQuantity Where OrderQuantityID= " & lKey

        Try
            tabData = G_objService.DB_ExecSelectSQLTable(strSQL, False)

            If tabData Is Nothing Then Return False
            If tabData.Rows.Count = 0 Then Return False

            ' OrderQuantityID is not read from the row; LoadFromDB sets it from the key after this
            ' returns True.
            lQuantityCount = G_objService.SB_MyVal(tabData.Rows(0)("QuantityCount"))
            lConQtyCount = G_objService.SB_MyVal(tabData.Rows(0)("ConQtyCount"))
            cWeightCount = G_objService.SB_MyVal(tabData.Rows(0)("WeightCount"))
            cVolumnCount = G_objService.SB_MyVal(tabData.Rows(0)("VolumnCount"))
            strPackage = G_objService.SB_MyTrim(tabData.Rows(0)("Package"))
            strCargoNameC = G_objService.SB_MyTrim(tabData.Rows(0)("CargoNameC"))
            strCargoNameNo = G_objService.SB_MyTrim(tabData.Rows(0)("CargoNameNo"))
            cFeeWeightCount = G_objService.SB_MyVal(tabData.Rows(0)("FeeWeightCount"))
            strPackageNo = G_objService.SB_MyTrim(tabData.Rows(0)("PackageNo"))
            cNewWtCount = G_objService.SB_MyVal(tabData.Rows(0)("NewWtCount"))
            lCargoType = G_objService.SB_MyVal(tabData.Rows(0)("CargoType"))
            cUnitPrice = G_objService.SB_MyVal(tabData.Rows(0)("UnitPrice"))
            cAmountOf = G_objService.SB_MyVal(tabData.Rows(0)("AmountOf"))
            lCurrencyType = G_objService.SB_MyVal(tabData.Rows(0)("CurrencyType"))

            Return True

        Catch ex As System.Exception
            ' Errors are logged through Sys_WriteDebug instead of being put in ErrorMessage, so a
            ' failed LoadFromDB leaves strErrorMsg unchanged.
            G_objService.Sys_WriteDebug("SvcOrderQuantity.LoadDataFromDB", ex.Message)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' 获取修改语句
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetUpdateSQL() As String
        ' Numeric fields are appended bare, and the four string fields are quoted after
        ' SB_FormatSQLString. The last column has no trailing comma, so the Where clause follows
        ' it directly. Example: QuantityCount 5 and ID 7 give text starting "Update
        ' SvcOrderQuantity Set QuantityCount =5," and ending " Where OrderQuantityID =7".
        Dim strReturn As String = "Update SvcOrderQuantity Set "

        strReturn = strReturn & "QuantityCount =" & lQuantityCount & ","
        strReturn = strReturn & "ConQtyCount =" & lConQtyCount & ","
        strReturn = strReturn & "WeightCount =" & cWeightCount & ","
        strReturn = strReturn & "VolumnCount =" & cVolumnCount & ","
        strReturn = strReturn & "Package ='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strReturn = strReturn & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strReturn = strReturn & "CargoNameNo ='" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strReturn = strReturn & "FeeWeightCount =" & cFeeWeightCount & ","
        strReturn = strReturn & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strReturn = strReturn & "NewWtCount =" & cNewWtCount & ","
        strReturn = strReturn & "CargoType =" & lCargoType & ","
        strReturn = strReturn & "UnitPrice =" & cUnitPrice & ","
        strReturn = strReturn & "AmountOf =" & cAmountOf & ","
        strReturn = strReturn & "CurrencyType =" & lCurrencyType & ""

        ' The Where clause uses the held ID, so this targets a real row only after a load or
        ' insert has set a positive ID.
        strReturn = strReturn & " Where OrderQuantityID =" & lOrderQuantityID

        Return strReturn
    End Function

    ''' <summary>
    ''' 获取插入语句
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetInsertSQL() As String
        ' The fourteen column names and the fourteen values below must stay in the same order.
        ' OrderQuantityID is left out, and SaveToDB takes the new ID from DB_GetInsertID.
        Dim strReturn As String = "Insert Into SvcOrderQuantity ("

        strReturn += "QuantityCount,"
        strReturn += "ConQtyCount,"
        strReturn += "WeightCount,"
        strReturn += "VolumnCount,"
        strReturn += "Package,"
        strReturn += "CargoNameC,"
        strReturn += "CargoNameNo,"
        strReturn += "FeeWeightCount,"
        strReturn += "PackageNo,"
        strReturn += "NewWtCount,"
        strReturn += "CargoType,"
        strReturn += "UnitPrice,"
        strReturn += "AmountOf,"
        strReturn += "CurrencyType"
        strReturn += ") Values("

        strReturn = strReturn & lQuantityCount & ","
        strReturn = strReturn & lConQtyCount & ","
        strReturn = strReturn & cWeightCount & ","
        strReturn = strReturn & cVolumnCount & ","
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strReturn = strReturn & cFeeWeightCount & ","
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strReturn = strReturn & cNewWtCount & ","
        strReturn = strReturn & lCargoType & ","
        strReturn = strReturn & cUnitPrice & ","
        strReturn = strReturn & cAmountOf & ","
        strReturn = strReturn & lCurrencyType & ""
        strReturn += ")"

        Return strReturn

    End Function

    ''' <summary>
    ''' 清空数据
    ''' </summary>
    ''' <param name="bCopy">bCopy:是否复制</param>
    ''' <remarks></remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status Init and ID -1 are what SaveToDB and the key checks read as "not stored yet", so
        ' a cleared object is treated exactly like a new one.
        lObjStatus = SysObjStatusConstants.SOS_Init
        lOrderQuantityID = -1
        lQuantityCount = 0
        lConQtyCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        strPackage = ""
        strCargoNameC = ""
        strCargoNameNo = ""
        cFeeWeightCount = 0
        strPackageNo = ""
        cNewWtCount = 0
        lCargoType = 0
        cUnitPrice = 0
        cAmountOf = 0
        lCurrencyType = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    ''' <summary>
    ''' Only DBData moves to Change. An Init object must stay Init so it is still inserted, Change
    ''' is already pending, and Delete is left as it is, so SaveToDB still refuses it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SOS_Init
                '-don't change

            Case SysObjStatusConstants.SOS_Change
                '-don't change

            Case SysObjStatusConstants.SOS_DBData
                lObjStatus = SysObjStatusConstants.SOS_Change

            Case SysObjStatusConstants.SOS_Delete
                '-don't change

        End Select
    End Sub

End Class
