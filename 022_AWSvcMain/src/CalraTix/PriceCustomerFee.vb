' Keeps one row of the PriCustomerFee table in memory and moves it to and from the database
' through the G_objService connection that SetService stores. A status field tracks the row's
' persistence state. ClearData starts it as OBJ_NEW, LoadFromDB marks it OBJ_CLEAN, and any
' property setter that really changes a value turns OBJ_CLEAN into OBJ_DIRTY. SaveToDB then picks
' an INSERT, an UPDATE or no statement from that status. CopyFromDB loads an existing row but
' marks it new, so the next save writes it as another row. The database methods report failure by
' returning False and leaving text in ErrorMessage.
Option Strict Off
Option Explicit On
Imports AWSvcMain
Namespace Global.CalraTix
Public Class PriceCustomerFee
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state that decides what SaveToDB does; it is changed by ChangeObjStatus, by the
    ''' load, save, delete and clear methods, and directly through the ObjStatus property.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text for callers. Known failures set a literal message and then append ErrorToString()
    ''' output. ClearData does not reset it, so failure paths without their own literal append to
    ''' whatever text is already there.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row. It is -1 after ClearData, takes the loaded key in LoadFromDB and the
    ''' database-generated ID on insert in SaveToDB, and is the WHERE key of updates.
    ''' </summary>
    Private lPriCustomerFeeID As Integer
    Private lPriCustomerID As Integer
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    ''' <summary>
    ''' Unit, unit price and fee amount are stored and saved independently; nothing here computes
    ''' the fee amount from the other two.
    ''' </summary>
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private lCurrencyType As Integer
    Private lAccountType As Integer
    Private strFeeNote As String
    Private lFeePayType As Integer
    Private cPrintAmount As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' LatestDate and LatestPersonNo are read back on load, but both save statements write the
    ''' service clock and a service parameter instead of these two fields.
    ''' </summary>
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private lDistributeType As Integer
    Private cTaxAmount As Decimal
    Private lUnitType As Integer
    '自身状态处理部分

    Private Sub Class_Initialize_Renamed()
        ' Puts a fresh object into the cleared OBJ_NEW state with key -1.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Runs the base constructor first, then resets every field, so a new instance is ready to be
    ''' filled and inserted.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '==========================================================================================
    '	函数名称:	SetService=True/False
    '   输入参数:   objSvc As SysServer:数据库联接对象
    '	功能说明:	设置数据库联结
    '	参数说明:	objSvc
    '	返回值:		<TRUE>		设置成功
    '				<FALSE>		设置失败
    '==========================================================================================
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '检查服务是否是同一个数据库
        If objSvc.DB_IsConnect Then
            ' Only a connected service replaces the one used by every database method. A
            ' disconnected one leaves the previous connection in place and returns False.
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function
    '==========================================================================================
    '	函数名称:	ObjStatus = Status:
    '				Status = ObjStatus:
    '   输入参数:
    '     Status:   CalvoBex.SysConst.SysObjStatusConstants:对象运行状态
    '	功能说明:	对象属性：对象处于的内存状态
    '				设置Status时，如果Status值有效，则根据Status设置内存状态
    '	参数说明:	Status：值范围
    '		  OBJ_NEW：新增对象；OBJ_CLEAN:对象已被装载；
    '		  OBJ_DIRTY:对象已被修改；OBJ_DELETE:对象被删除
    '	返回值:	Status：对象运行状态
    '==========================================================================================
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus

        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            ' The guard only skips a redundant write. Unlike the data setters it does not call
            ' ChangeObjStatus, so any state can be set directly, for example OBJ_DIRTY to force an
            ' UPDATE on the next save.
            If Not (lObjStatus = Value) Then

                lObjStatus = Value

            End If

        End Set
    End Property
    '对象的函数和属性

    '==========================================================================================
    '	函数名称:	ErrorMessage = String:
    '   输入参数:   
    '     String:   返回错误信息
    '	功能说明:	获取错误信息
    '	返回值:	
    '	String:
    '		<字符串>	返回错误信息
    '==========================================================================================
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    '返回最近一次操作错误信息
    '==========================================================================================
    '	函数名称:	PriCustomerFeeID = Integer
    '   输入参数:   
    '     Integer:  对象编号
    '	功能说明:	此对象的编号
    '	返回值:	
    '	Integer:
    '		<编号>	对象编号
    '==========================================================================================
    Public ReadOnly Property PriCustomerFeeID() As Integer
        Get
            ' Read-only: callers choose a record by passing a key to LoadFromDB, CopyFromDB or
            ' Delete, not by setting this.
            Return lPriCustomerFeeID
        End Get
    End Property
    '
    '==========================================================================================
    '	函数名称:	PriCustomerID = Integer:
    '				PriCustomerID = Integer:
    '	输入参数:
    '    Integer:   番号
    '	功能说明:	顾客基本料金对象属性:编号(第3属性
    '	参数说明:	Integer：范围0< 2147483647
    '==========================================================================================
    Public Property PriCustomerID() As Integer
        Get
            Return lPriCustomerID
        End Get
        Set(ByVal Value As Integer)

            ' Comparing first means that assigning the current value leaves the status alone, so a
            ' loaded object stays OBJ_CLEAN and SaveToDB issues no UPDATE. Every data setter below
            ' follows this pattern.
            If Not (lPriCustomerID = Value) Then

                lPriCustomerID = Value

                ' A loaded object becomes OBJ_DIRTY here; a new object stays OBJ_NEW so it is
                ' still inserted.
                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property FeeObjectNo() As String
        Get
            Return strFeeObjectNo
        End Get
        Set(ByVal Value As String)

            ' VB string equality treats Nothing and an empty string as equal, so assigning Nothing
            ' to an empty field does not mark the object dirty.
            If Not (strFeeObjectNo = Value) Then

                strFeeObjectNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)

            If Not (strFeeTypeNo = Value) Then

                strFeeTypeNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Return cUnit
        End Get
        Set(ByVal Value As Decimal)

            If Not (cUnit = Value) Then

                cUnit = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)

            If Not (cUnitPrice = Value) Then

                cUnitPrice = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property FeeAmount() As Decimal
        Get
            Return cFeeAmount
        End Get
        Set(ByVal Value As Decimal)

            If Not (cFeeAmount = Value) Then

                cFeeAmount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Integer)

            If Not (lCreditDebitType = Value) Then

                lCreditDebitType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)

            If Not (lCurrencyType = Value) Then

                lCurrencyType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property AccountType() As Integer
        Get
            Return lAccountType
        End Get
        Set(ByVal Value As Integer)

            If Not (lAccountType = Value) Then

                lAccountType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property FeeNote() As String
        Get
            Return strFeeNote
        End Get
        Set(ByVal Value As String)

            If Not (strFeeNote = Value) Then

                strFeeNote = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property FeePayType() As Integer
        Get
            Return lFeePayType
        End Get
        Set(ByVal Value As Integer)

            If Not (lFeePayType = Value) Then

                lFeePayType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property PrintAmount() As Decimal
        Get
            Return cPrintAmount
        End Get
        Set(ByVal Value As Decimal)

            If Not (cPrintAmount = Value) Then

                cPrintAmount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    ''' <summary>
    ''' Saved through Format with yyyy-MM-dd HH:mm:ss, so fractions of a second set here do not
    ''' reach the database.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)

            If Not (dtMakingDate = Value) Then

                dtMakingDate = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)

            If Not (strMakingPersonNo = Value) Then

                strMakingPersonNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    ''' <summary>
    ''' Setting this marks the object dirty, but the value is never written. Both save statements
    ''' use SB_GetTimeNow from the service instead.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)

            If Not (dtLatestDate = Value) Then

                dtLatestDate = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    ''' <summary>
    ''' Like LatestDate, changing this marks the object dirty, but SaveToDB writes
    ''' LG_GetParaStr(101) from the service rather than this value.
    ''' </summary>
    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)

            If Not (strLatestPersonNo = Value) Then

                strLatestPersonNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)

            If Not (strClassNo = Value) Then

                strClassNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)

            If Not (strDepartmentNo = Value) Then

                strDepartmentNo = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    ''' <summary>
    ''' ClearData sets this to 1, not 0.
    ''' </summary>
    Public Property DistributeType() As Integer
        Get
            Return lDistributeType
        End Get
        Set(ByVal Value As Integer)

            If Not (lDistributeType = Value) Then

                lDistributeType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    ''' <summary>
    ''' ClearData sets this to 1000, not 0, so a new record is inserted with that amount unless the
    ''' caller changes it.
    ''' </summary>
    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal Value As Decimal)

            If Not (cTaxAmount = Value) Then

                cTaxAmount = Value

                ChangeObjStatus()

            End If

        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)

            If Not (lUnitType = Value) Then

                lUnitType = Value

                ChangeObjStatus()

            End If

        End Set
    End Property


    '==========================================================================================
    '	函数名称:	LoadFromDB=True/False
    '   输入参数:   lKey As Integer:数据库中对象主键，对象标识
    '	功能说明:	从数据库中获取对象数据
    '	参数说明:	lKey
    '	返回值:		<TRUE>		装载成功
    '				<FALSE>		装载失败
    '==========================================================================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error below jumps to L1, which clears the object and returns False.
        On Error GoTo L1

        '数据完整性(键值大于零)检查
        If lKey < 0 Then lKey = lPriCustomerFeeID
        ' A negative or omitted key falls back to the object's own key. After ClearData that is
        ' -1, so a new object called with no key returns False without touching the database or
        ' the error message.
        If lKey < 0 Then Return False

        Dim blnRes As Boolean = False

        ' Requires SetService to have stored a connected service. Otherwise the message is set and
        ' the object is cleared.
        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB fills the fields but not the key, so the key is stored here only
            ' after a row is found. A missing row also goes to L1 and clears everything.
            If LoadDataFromDB(lKey) Then

                lPriCustomerFeeID = lKey

                blnRes = True

            Else

                GoTo L1
            End If

        Else

            strErrorMsg = "没有数据库联结!"

            GoTo L1
        End If

        '设置自身状态
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN

        ' Reached only on success with status OBJ_CLEAN, so the next SaveToDB does nothing until a
        ' setter changes a value.
        Return blnRes

' On failure the object is left in the cleared OBJ_NEW state with key -1, so a failed reload
' discards values loaded earlier.
L1:

        '恢复对象状态
        ClearData()

        ' Appends the current Err text to any literal message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '==========================================================================================
    '	函数名称:	CopyFromDB=True/False
    '   输入参数:   lKey As Integer:对象的唯一数字开关
    '	功能说明:	从数据库向对象复制数据
    '	参数说明:	lKey
    '	返回值:		<TRUE>		装载成功
    '				<FALSE>		装载失败
    '==========================================================================================
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '数据完整性(键值大于零)检查
        If lKey < 0 Then lKey = Me.lPriCustomerFeeID
        ' Uses the same key fallback as LoadFromDB; with no usable key it returns False without
        ' setting a message.
        If lKey < 0 Then Return False


        '数据查询
        If lKey = Me.lPriCustomerFeeID And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN Then

            '设置自身状态
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

            ' The requested row is already loaded and unmodified, so its fields are reused without
            ' a query. Switching to OBJ_NEW makes the next SaveToDB insert them as a new row. For
            ' example, after LoadFromDB(42), CopyFromDB(42) only flips the status, and the save
            ' then replaces key 42 with the new row's ID.
            Return True

        Else

            ' Covers a different key, or the same key with unsaved changes (OBJ_DIRTY). The row is
            ' reloaded, which discards those changes, and is then marked OBJ_NEW. A failed load
            ' leaves the object cleared by LoadFromDB.
            If Me.LoadFromDB(lKey) Then

                '设置自身状态
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

                Return True

            Else

                Return False

            End If


        End If

    End Function

    '==========================================================================================
    '	函数名称:	SaveToDB=True/False
    '   输入参数:   
    '	功能说明:	把对象数据存入数据库
    '	参数说明:	
    '	返回值:		<TRUE>		存入成功
    '				<FALSE>		存入失败
    '==========================================================================================
    Public Function SaveToDB() As Boolean
        ' Errors jump to L1, which appends the Err text and returns False without changing the
        ' status, so the same save can be attempted again.
        On Error GoTo L1

        Dim strSQL As String
        Dim blnRes As Boolean

        If G_objService.DB_IsConnect Then

            ' The status decides the statement. OBJ_NEW inserts, OBJ_DIRTY updates by key and
            ' OBJ_CLEAN writes nothing. Any other status, such as OBJ_DELETE set through
            ' ObjStatus, fails with a message.
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

                    strSQL = GetInsertSQL()

                    ' The key is replaced by whatever ID the service returns for the insert. A
                    ' value of 0 or less counts as failure, and that value stays in the key.
                    lPriCustomerFeeID = G_objService.DB_GetInsertID(strSQL, False)

                    If lPriCustomerFeeID > 0 Then
                        '数据库中自动获得了lPriCustomerFeeID

                        '设置自身状态
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN
                        blnRes = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DIRTY

                    ' The UPDATE targets the current key, so it relies on lPriCustomerFeeID still
                    ' holding the loaded row's ID.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN
                        blnRes = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN

                    ' Nothing has changed since the last load or save, so it succeeds without a
                    ' database call.
                    blnRes = True

                Case Else

                    strErrorMsg = "当前对象状态错误!"

                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"

            GoTo L1
        End If

        Return blnRes

L1:

        strErrorMsg = strErrorMsg & ErrorToString()

        Return False
    End Function

    '==========================================================================================
    '	函数名称:	Delete=True/False
    '   输入参数:   lKey As Integer:需要删除的唯一数字开关，默认值是-1
    '	功能说明:	删除数据库中的数据，同时清除对象中的所有数据
    '	参数说明: lKey < 0 时，删除数据库中 lKey
    '	          lKey >= 0 时，删除数据库中，清除对象中所有数据
    '               默认值:-1
    '	返回值:		<TRUE>		删除成功
    '				<FALSE>		删除失败
    '==========================================================================================
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' On the L1 path the object's fields are kept; they are cleared only after a successful
        ' delete.
        On Error GoTo L1

        '数据完整性(键值大于零)检查
        If lKey < 0 Then lKey = lPriCustomerFeeID
        ' When there is neither an explicit key nor a loaded key (-1 after ClearData), it fails
        ' with a prompt message before any database call.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim strSQL As String

        Delete = False

        If G_objService.DB_IsConnect Then

            ' Removes the row with the given key, which may differ from the row this object
            ' currently holds.
            strSQL = "Delete PriCustomerFee Where PriCustomerFeeID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status is set to OBJ_NEW here, and ClearData below resets it again along
                ' with every field. This happens whatever key was passed, so deleting another row
                ' by key still blanks this object.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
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

        '设置自身状态
        ClearData()

        Exit Function
L1:

        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '==========================================================================================
    '	函数名称:	LoadDataFromDB(ByVal lKey As Integer) = True/False
    '   输入参数:   lKey As Integer:数据库中对象主键，对象标识
    '	功能说明:	从数据库中获取对象数据
    '	参数说明:	lKey
    '	返回值:		<TRUE>		装载成功
    '				<FALSE>		装载失败
    '==========================================================================================
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Errors jump to L0, which closes the recordset if one was opened and returns False.
        On Error GoTo L0

        Dim rdoData As ADODB.Recordset = Nothing

        ' Reads every column of the matching row; only the first row returned is used.
        rdoData = G_objService.DB_ExecSelectSQL("Select * From PriCustomerFee Where PriCustomerFeeID = " & lKey, False)

        ' No matching row returns False with no message and leaves the fields untouched.
        If rdoData.EOF Then
            LoadDataFromDB = False
        Else

            LoadDataFromDB = True

            ' Each column passes through a service helper chosen by type: SB_MyVal for numbers,
            ' SB_MyTrim for text and DB_MyDate for dates. Any narrowing to the field types is
            ' allowed implicitly under Option Strict Off. The key field itself is not set here.
            lPriCustomerID = G_objService.SB_MyVal(rdoData.Fields("PriCustomerID").Value)
            strFeeObjectNo = G_objService.SB_MyTrim(rdoData.Fields("FeeObjectNo").Value)
            strFeeTypeNo = G_objService.SB_MyTrim(rdoData.Fields("FeeTypeNo").Value)
            cUnit = G_objService.SB_MyVal(rdoData.Fields("Unit").Value)
            cUnitPrice = G_objService.SB_MyVal(rdoData.Fields("UnitPrice").Value)
            cFeeAmount = G_objService.SB_MyVal(rdoData.Fields("FeeAmount").Value)
            lCreditDebitType = G_objService.SB_MyVal(rdoData.Fields("CreditDebitType").Value)
            lCurrencyType = G_objService.SB_MyVal(rdoData.Fields("CurrencyType").Value)
            lAccountType = G_objService.SB_MyVal(rdoData.Fields("AccountType").Value)
            strFeeNote = G_objService.SB_MyTrim(rdoData.Fields("FeeNote").Value)
            lFeePayType = G_objService.SB_MyVal(rdoData.Fields("FeePayType").Value)
            cPrintAmount = G_objService.SB_MyVal(rdoData.Fields("PrintAmount").Value)
            dtMakingDate = G_objService.DB_MyDate(rdoData.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(rdoData.Fields("MakingPersonNo").Value)
            dtLatestDate = G_objService.DB_MyDate(rdoData.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(rdoData.Fields("LatestPersonNo").Value)
            strClassNo = G_objService.SB_MyTrim(rdoData.Fields("ClassNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rdoData.Fields("DepartmentNo").Value)
            lDistributeType = G_objService.SB_MyVal(rdoData.Fields("DistributeType").Value)
            cTaxAmount = G_objService.SB_MyVal(rdoData.Fields("TaxAmount").Value)
            lUnitType = G_objService.SB_MyVal(rdoData.Fields("UnitType").Value)

        End If

        ' Closes the recordset on the normal path; L0 does the same after checking that it was
        ' assigned.
        If rdoData.State <> ADODB.ObjectStateEnum.adStateClosed Then rdoData.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rdoData is still Nothing when the select call itself failed.
        If Not rdoData Is Nothing Then
            If rdoData.State <> ADODB.ObjectStateEnum.adStateClosed Then rdoData.Close()
        End If
        LoadDataFromDB = False
    End Function

    '==========================================================================================
    '	函数名称:	GetUpdateSQL = String
    '   输入参数:   
    '	功能说明:	生成更新数据库的SQL语句
    '	参数说明:	
    '	返回值:		<数据库更新SQL语句>
    '				<NULL>
    '==========================================================================================
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        ' Builds one UPDATE covering every column except the key, in the same column order as
        ' GetInsertSQL. Text fields go through SB_FormatSQLString and are quoted; numbers are
        ' concatenated unquoted.
        strSQL = "Update PriCustomerFee Set "
        strSQL = strSQL & "PriCustomerID=" & lPriCustomerID & ","
        strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "AccountType=" & lAccountType & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & "FeePayType=" & lFeePayType & ","
        strSQL = strSQL & "PrintAmount=" & cPrintAmount & ","
        ' MakingDate keeps the object's own value, formatted to whole seconds.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo ignore the fields and take the service's current time and
        ' LG_GetParaStr(101), so every save restamps them.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "DistributeType=" & lDistributeType & ","
        strSQL = strSQL & "TaxAmount=" & cTaxAmount & ","
        ' The last column has no trailing comma. Adding a column means moving the comma and
        ' keeping GetInsertSQL in step.
        strSQL = strSQL & "UnitType=" & lUnitType & ""
        strSQL = strSQL & " Where PriCustomerFeeID=" & lPriCustomerFeeID

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT for SaveToDB's OBJ_NEW case. The key column is left out, and SaveToDB
    ''' takes the new key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String


        strSQL = "Insert Into PriCustomerFee ("
        strSQL = strSQL & "PriCustomerID,"
        strSQL = strSQL & "FeeObjectNo,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "AccountType,"
        strSQL = strSQL & "FeeNote,"
        strSQL = strSQL & "FeePayType,"
        strSQL = strSQL & "PrintAmount,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "DistributeType,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "UnitType"
        ' Values follow the column list one to one, so both lists must change together.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriCustomerID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & lFeePayType & ","
        strSQL = strSQL & cPrintAmount & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in the update, the stamp columns come from the service, not from the LatestDate and
        ' LatestPersonNo fields.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lDistributeType & ","
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & lUnitType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    '==========================================================================================
    '	函数名称:	ClearData =True/False
    '   输入参数:   
    '	功能说明:	清除对象中的所有数据
    '	参数说明:	
    '	返回值:		<TRUE>		操作成功
    '				<NULL>
    '==========================================================================================
    Public Sub ClearData()

        ' Resets to the state of a fresh object. OBJ_NEW means a later SaveToDB inserts, and key
        ' -1 is what LoadFromDB, CopyFromDB and Delete treat as having no key.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        lPriCustomerFeeID = -1
        ' The customer reference also starts at -1 rather than 0.
        lPriCustomerID = -1
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        lCreditDebitType = 0
        lCurrencyType = 0
        lAccountType = 0
        strFeeNote = ""
        lFeePayType = 0
        cPrintAmount = 0
        ' The date fields are assigned from a string literal, which is converted implicitly under
        ' Option Strict Off.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        strClassNo = ""
        strDepartmentNo = ""
        lDistributeType = 1
        cTaxAmount = 1000
        lUnitType = 0


    End Sub

    '==========================================================================================
    '	函数名称:	SetDefaultNew
    '   输入参数:   
    '	功能说明:	设置对象为初始状态
    '	参数说明:	
    '	返回值:		
    '==========================================================================================
    Private Sub SetDefaultNew()
        ' The constructor resets the object through this single path.
        ClearData()
    End Sub

    '==========================================================================================
    '	函数名称:      ChangeObjStatus
    '   输入参数:      
    '	功能说明:	   设置对象状态
    '	参数说明:	   
    '	返回值:		   
    '==========================================================================================
    Private Sub ChangeObjStatus()

        ' Only OBJ_CLEAN changes: a loaded row becomes OBJ_DIRTY so SaveToDB updates it. OBJ_NEW
        ' stays new so it is still inserted, and OBJ_DIRTY and OBJ_DELETE are left unchanged.
        Select Case lObjStatus

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DIRTY

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_CLEAN

                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_DIRTY

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETE
        End Select

    End Sub

End Class
End Namespace
