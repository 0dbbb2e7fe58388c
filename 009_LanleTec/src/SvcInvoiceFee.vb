' Keeps one row of the SvcInvoiceFee table in memory as fields with properties, and moves it to
' and from the database through G_objService, which SetService must supply before any load, save
' or delete. A status value ties the methods together: ClearData and CopyFromDB leave the object
' N_New, while LoadFromDB and a successful SaveToDB leave it N_Load. Any property setter that
' actually changes a value turns N_Load into N_Change. SaveToDB reads that status to choose
' between an INSERT built by GetInsertSQL, an UPDATE built by GetUpdateSQL, or writing nothing.
' Failures come back as False, and saves and deletes also put the reason in ErrorMessage.
Imports CalvoBex.SysConst

Public Class SvcInvoiceFee
    Inherits CalvoBex.SysBaseCargo
    '作业发票管理信息

    Public Sub New()
        ' A fresh instance starts through ClearData, so it is N_New with InvoiceFeeID -1, and its
        ' first SaveToDB inserts a new row.
        SetDefaultNew()
    End Sub

#Region "服务器接口变量与设定"
    '处理对象所使用的对象
    '****************************************************************************************************
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '设定相关服务器
        '在系统中，应用上需要使用Public  G_objService的变量引入相关服务器设定
        '设定结果
        If objSvc.DB_IsConnect() Then
            ' The service is kept only when its database reports connected; on False any service
            ' assigned earlier stays in place, and every database method below goes through that
            ' field.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "私有变量及其属性的定义"
    '对象实例的自身状态标志
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only SaveToDB and Delete set this. Load failures leave it unchanged, so after a failed
    ''' LoadFromDB it may still hold an older message.
    ''' </summary>
    Dim strErrorMsg As String

    '新增数据库字段变量定义
    Dim lInvoiceFeeID As Integer
    ''' <summary>
    ''' lInvoiceFeeID, just above, is the row key, and -1 means no row yet; the fields from here on
    ''' are the other columns, in the same order that GetInsertSQL writes them.
    ''' </summary>
    Dim lInvoiceID As Integer
    Dim strFeeTypeNo As String
    Dim cUnit As Decimal
    Dim cUnitPrice As Decimal
    Dim cFeeAmount As Decimal
    Dim lCreditDebitType As Integer
    Dim strFeeNote As String
    Dim cPrintAmount As Decimal
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim dtLatestDate As Date
    Dim strLatestPersonNo As String
    Dim cTaxAmount As Decimal
    Dim strPrintFeeName As String
    Dim strBLCode As String
    Dim lUnitType As Integer
    Dim lTaxName As Integer
    Dim lAccountId As Integer
    Dim strUnitTypeName As String

    '定义属性过程
    '****************************************************************************************************
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '存取对象自身状态（提供给外部判定对象的状态）
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Any status is accepted without checks, so a caller can, for example, set N_Change to
            ' force an UPDATE on the next SaveToDB even when no property changed.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        '最近的错误内容
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property InvoiceFeeID() As Integer
        Get
            Return lInvoiceFeeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this one does not call ChangeObjStatus, so pointing a
            ' loaded object at another key leaves it N_Load, and SaveToDB then writes nothing.
            lInvoiceFeeID = Value
        End Set
    End Property

    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            ' Every setter below follows this pattern: only a real change calls ChangeObjStatus,
            ' so assigning the current value again keeps a loaded object N_Load and SaveToDB skips
            ' it.
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing to a field holding "" counts as no change and the field keeps "".
            If strFeeTypeNo <> value Then
                strFeeTypeNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal value As Decimal)
            If cUnit <> value Then
                cUnit = value
                ChangeObjStatus()
            End If
        End Set
    End Property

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
    ''' The amount is stored exactly as given; nothing here derives it from Unit and UnitPrice or
    ''' checks the three against each other.
    ''' </summary>
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal value As Decimal)
            If cFeeAmount <> value Then
                cFeeAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal value As Integer)
            If lCreditDebitType <> value Then
                lCreditDebitType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeNote() As String
        Get
            Return strFeeNote
        End Get
        Set(ByVal value As String)
            If strFeeNote <> value Then
                strFeeNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrintAmount() As Decimal
        Get
            Return cPrintAmount
        End Get
        Set(ByVal value As Decimal)
            If cPrintAmount <> value Then
                cPrintAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal value As Decimal)
            If cTaxAmount <> value Then
                cTaxAmount = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrintFeeName() As String
        Get
            Return strPrintFeeName
        End Get
        Set(ByVal value As String)
            If strPrintFeeName <> value Then
                strPrintFeeName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLCode() As String
        Get
            Return strBLCode
        End Get
        Set(ByVal value As String)
            If strBLCode <> value Then
                strBLCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal value As Integer)
            If lUnitType <> value Then
                lUnitType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxName() As Integer
        Get
            Return lTaxName
        End Get
        Set(ByVal value As Integer)
            If lTaxName <> value Then
                lTaxName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountId() As Integer
        Get
            Return lAccountId
        End Get
        Set(ByVal value As Integer)
            If lAccountId <> value Then
                lAccountId = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitTypeName() As String
        Get
            Return strUnitTypeName
        End Get
        Set(ByVal value As String)
            If strUnitTypeName <> value Then
                strUnitTypeName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "对象方法：LoadFromDB,CopyFromDB,SaveToDB,ClearData及其它辅助函数或过程"
    '对象操作函数或过程
    '****************************************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '根据ID读入数据库，并设置各属性值
        '检查输入，当没有输入参数时，采用当前主键的属性
        If lKey < 0 Then lKey = Me.lInvoiceFeeID
        ' Without an argument the current key is used; after ClearData that key is -1, so the call
        ' returns False without touching the database or the fields.
        If lKey < 0 Then Return False
        ' On success the key and N_Load are set here, because LoadDataFromDB fills only the
        ' non-key fields and never sets the status. On failure ClearData wipes every field, the
        ' key included, so whatever the object held before the call is lost.
        If LoadDataFromDB(lKey) Then
            '处理对象实例主键等
            Me.lInvoiceFeeID = lKey
            '设置对象实例实例状态
            Me.lObjStatus = SysObjStatusConstants.N_Load
            Return True
        Else
            '初始化变量值
            Call ClearData(False)
            Return False
        End If
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '根据ID读入数据库，但只是复制一份在内存中,设置为新增状态
        '检查输入，当没有输入参数时，采用当前对象的主键的属性
        If lKey < 0 Then lKey = Me.lInvoiceFeeID
        ' Example: CopyFromDB(42) on an object just loaded from row 42 takes the shortcut below
        ' without a read, while the same call on a new object rereads row 42 through LoadFromDB.
        If lKey < 0 Then Return False
        ' After a load or a save the object is N_Load and already holds this row, so nothing is
        ' reread. The key is reset, so the copy no longer points at the source row.
        If lKey = Me.lInvoiceFeeID And Me.lObjStatus = SysObjStatusConstants.N_Load Then
            Me.lInvoiceFeeID = -1
            Me.lObjStatus = SysObjStatusConstants.N_New
            Return True
        End If
        ' LoadFromDB marks the object N_Load, and it is then forced back to N_New with key -1. The
        ' next SaveToDB therefore inserts a second row instead of updating row lKey. A failed read
        ' has already cleared all fields inside LoadFromDB.
        If LoadFromDB(lKey) Then
            '处理对象实例主键等
            Me.lInvoiceFeeID = -1
            '设置对象实例实例状态
            Me.lObjStatus = SysObjStatusConstants.N_New
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        '新增或是更新时，主键一定要传入
        Dim strSQL As String = String.Empty
        Try
            ' The status decides the statement: N_New inserts, N_Change updates, and N_Load has
            ' nothing to write. Anything else, such as N_Delete, is refused with an error message.
            Select Case lObjStatus
                Case SysObjStatusConstants.N_New        'New
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the new row's key, and only a value above zero counts
                    ' as success. Otherwise the returned value stays in the key while the status
                    ' remains N_New, so the next call tries the insert again.
                    Me.lInvoiceFeeID = Me.G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lInvoiceFeeID > 0 Then
                        Me.lObjStatus = SysObjStatusConstants.N_Load
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.N_Change   'Change
                    strSQL = GetUpdateSQL()
                    ' GetUpdateSQL rewrites every column of the row that matches the current key,
                    ' not only the columns that changed.
                    If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.lObjStatus = SysObjStatusConstants.N_Load
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.N_Load        'Original
                    Return True
                Case Else    '已经删除，此处不用处理
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' An exception becomes False, with its text in ErrorMessage. The status is not
            ' advanced, so the next call runs the same branch again.
            strErrorMsg = ex.Message()
            Return False
        End Try
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除主数据库中的当前记录
        Dim strSQL As String = String.Empty

        '检查输入，当没有输入参数时，采用当前主键的属性
        If lKey < 0 Then lKey = Me.lInvoiceFeeID
        ' Without an argument the current key is used, so a cleared object with key -1 is refused
        ' here before any database call.
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        '检查传入编号对象存在情况
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The row was read above to confirm it exists. That read also overwrote the in-memory
        ' fields with the row's values, and they stay overwritten even if the delete below fails.
        ' The key is set to match them.
        Me.lInvoiceFeeID = lKey

        ' The key is a non-negative Integer here, so plain concatenation is enough; Delete(42)
        ' sends Delete From SvcInvoiceFee Where InvoiceFeeID= 42.
        strSQL = "Delete From SvcInvoiceFee Where InvoiceFeeID= " & lKey
        Try
            If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '初始化变量值
                Me.lObjStatus = SysObjStatusConstants.N_New
                ' After a successful delete the object holds defaults with key -1 and N_New, so a
                ' later SaveToDB would insert those cleared values as a new row.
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

    '内含对象操作过程或函数
    '**************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsTemp As DataTable
        Try
            ' Only the first returned row is read, and both a Nothing result and an empty table
            ' are treated as not found.
            rsTemp = G_objService.DB_ExecSelectSQLTable("Select * From SvcInvoiceFee Where InvoiceFeeID= " & lKey, False)
            If rsTemp Is Nothing Then
                Return False
            ElseIf rsTemp.Rows.Count = 0 Then
                Return False
            Else
                ' Fields are overwritten one at a time, so an exception partway through leaves a
                ' mix of old and new values. The key and status are left for the callers to set.
                lInvoiceID = G_objService.SB_MyVal(rsTemp.Rows(0)("InvoiceID"))
                strFeeTypeNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("FeeTypeNo"))
                cUnit = G_objService.SB_MyVal(rsTemp.Rows(0)("Unit"))
                cUnitPrice = G_objService.SB_MyVal(rsTemp.Rows(0)("UnitPrice"))
                cFeeAmount = G_objService.SB_MyVal(rsTemp.Rows(0)("FeeAmount"))
                lCreditDebitType = G_objService.SB_MyVal(rsTemp.Rows(0)("CreditDebitType"))
                strFeeNote = G_objService.SB_MyTrim(rsTemp.Rows(0)("FeeNote"))
                cPrintAmount = G_objService.SB_MyVal(rsTemp.Rows(0)("PrintAmount"))
                dtMakingDate = G_objService.DB_MyDate(rsTemp.Rows(0)("MakingDate"))
                strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("MakingPersonNo"))
                dtLatestDate = G_objService.DB_MyDate(rsTemp.Rows(0)("LatestDate"))
                strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Rows(0)("LatestPersonNo"))
                cTaxAmount = G_objService.SB_MyVal(rsTemp.Rows(0)("TaxAmount"))
                strPrintFeeName = G_objService.SB_MyTrim(rsTemp.Rows(0)("PrintFeeName"))
                strBLCode = G_objService.SB_MyTrim(rsTemp.Rows(0)("BLCode"))
                lUnitType = G_objService.SB_MyVal(rsTemp.Rows(0)("UnitType"))
                lTaxName = G_objService.SB_MyVal(rsTemp.Rows(0)("TaxName"))
                lAccountId = G_objService.SB_MyVal(rsTemp.Rows(0)("AccountId"))
                strUnitTypeName = G_objService.SB_MyTrim(rsTemp.Rows(0)("UnitTypeName"))
                Return True
            End If
        Catch ex As Exception
            ' Errors here go only to the service's debug log, not to ErrorMessage; the caller just
            ' sees False.
            G_objService.Sys_WriteDebug("SvcInvoiceFee.LoadDataFromDB", ex.Message())
            Return False
        End Try
    End Function

    Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Numbers are concatenated unquoted, and strings pass through SB_FormatSQLString inside
        ' single quotes. The Where clause uses the current key, so that key must be the row the
        ' fields came from.
        strSQL = "Update SvcInvoiceFee Set "
        strSQL &= "InvoiceID =" & lInvoiceID & ","
        strSQL &= "FeeTypeNo ='" & Me.G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL &= "Unit =" & cUnit & ","
        strSQL &= "UnitPrice =" & cUnitPrice & ","
        strSQL &= "FeeAmount =" & cFeeAmount & ","
        strSQL &= "CreditDebitType =" & lCreditDebitType & ","
        strSQL &= "FeeNote ='" & Me.G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL &= "PrintAmount =" & cPrintAmount & ","
        ' Dates go in as text in this fixed pattern; the ClearData default, for instance, becomes
        ' '1900-01-01 00:00:00'.
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MakingPersonNo ='" & Me.G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "LatestPersonNo ='" & Me.G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= "TaxAmount =" & cTaxAmount & ","
        strSQL &= "PrintFeeName ='" & Me.G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL &= "BLCode ='" & Me.G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL &= "UnitType =" & lUnitType & ","
        strSQL &= "TaxName =" & lTaxName & ","
        strSQL &= "AccountId =" & lAccountId & ","
        strSQL &= "UnitTypeName ='" & Me.G_objService.SB_FormatSQLString(strUnitTypeName) & "'"
        strSQL &= " Where InvoiceFeeID =" & Me.lInvoiceFeeID

        GetUpdateSQL = strSQL
    End Function

    Function GetInsertSQL() As String
        Dim strSQL As String
        ' InvoiceFeeID is left out of the column list; SaveToDB takes the new key from
        ' DB_GetInsertID instead. The 19 columns named here and the 19 values built below must
        ' stay in the same order.
        strSQL = "Insert Into SvcInvoiceFee ("
        strSQL &= "InvoiceID,"
        strSQL &= "FeeTypeNo,"
        strSQL &= "Unit,"
        strSQL &= "UnitPrice,"
        strSQL &= "FeeAmount,"
        strSQL &= "CreditDebitType,"
        strSQL &= "FeeNote,"
        strSQL &= "PrintAmount,"
        strSQL &= "MakingDate,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "LatestDate,"
        strSQL &= "LatestPersonNo,"
        strSQL &= "TaxAmount,"
        strSQL &= "PrintFeeName,"
        strSQL &= "BLCode,"
        strSQL &= "UnitType,"
        strSQL &= "TaxName,"
        strSQL &= "AccountId,"
        strSQL &= "UnitTypeName"
        strSQL &= ") Values("
        ' Values follow the column order above, and they are quoted the same way as in
        ' GetUpdateSQL.
        strSQL &= lInvoiceID & ","
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL &= cUnit & ","
        strSQL &= cUnitPrice & ","
        strSQL &= cFeeAmount & ","
        strSQL &= lCreditDebitType & ","
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL &= cPrintAmount & ","
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL &= cTaxAmount & ","
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL &= lUnitType & ","
        strSQL &= lTaxName & ","
        strSQL &= lAccountId & ","
        strSQL &= "'" & Me.G_objService.SB_FormatSQLString(strUnitTypeName) & "'"
        strSQL &= ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field, the key included, to its default and sets N_New; the constructor, a
    ''' failed LoadFromDB and a successful Delete all depend on this full reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置缺省值
        Me.lObjStatus = SysObjStatusConstants.N_New
        lInvoiceFeeID = -1
        lInvoiceID = -1
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        lCreditDebitType = 0
        strFeeNote = ""
        cPrintAmount = 0
        ' Unset dates default to 1900-01-01, so unless a caller assigns a date, both SQL builders
        ' write that day for it.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        cTaxAmount = 0
        strPrintFeeName = ""
        strBLCode = ""
        lUnitType = 0
        lTaxName = 0
        lAccountId = 0
        strUnitTypeName = ""
    End Sub
#End Region

#Region "私有处理函数"
    '辅助功能的私有过程函数
    '****************************************************************************************************
    Private Sub SetDefaultNew()
        '设置缺省初始默认值
        Call ClearData(False)
    End Sub

    Private Sub ChangeObjStatus()
        ' Only N_Load moves, to N_Change. N_New stays so that the row still gets inserted, and
        ' N_Change is already marked for update. N_Delete is left as it is, so SaveToDB keeps
        ' refusing it.
        Select Case lObjStatus
            Case SysObjStatusConstants.N_New       'New
                'new不变
            Case SysObjStatusConstants.N_Change  'Change
                'Change不变
            Case SysObjStatusConstants.N_Load       '数据正常状态
                lObjStatus = SysObjStatusConstants.N_Change
            Case SysObjStatusConstants.N_Delete   '已经删除
                '已经删除不能再操作
        End Select
    End Sub
#End Region
End Class
