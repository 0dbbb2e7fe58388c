''' <summary>
''' Keeps one TsInputFee database row in memory as typed fields and moves it between the object and
''' the table through the server object in G_objService, which SetService installs only when that
''' server reports an open connection. A record starts blank with status OBJ_NEW and key -1;
''' LoadFromDB fills the fields from the row and marks it OBJ_READONLY, and property setters that
''' receive a different value call ChangeObjStatus to turn OBJ_READONLY into OBJ_MODIFIED. SaveToDB
''' reads that status to choose an INSERT, an UPDATE or no write, while CopyFromDB and Delete reuse
''' the load path and failures report their text through strErrorMsg.
''' </summary>
Public Class TsInputFee
    Inherits CalvoBex.SysBaseCargo
    '-------------------------------------------------------------
    '---------
    '---------
    Public Sub New()
        ' MyBase.New runs first so the base part exists before SetDefaultNew blanks every field;
        ' the new object therefore starts as OBJ_NEW with InputFeeID -1, which makes its first
        ' SaveToDB an INSERT.
        MyBase.New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when DB_IsConnect is true; on False the previously held G_objService
    ''' stays in place, so later calls keep using whatever server was set before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '------------------------------------------------------------------------------------------------
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    '对象的状态,联结了数据库后自动设置

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The setter writes the field directly and does not go through ChangeObjStatus, so a
            ' caller can force any status, for example OBJ_MODIFIED to make SaveToDB issue an
            ' UPDATE for the current InputFeeID, or OBJ_NEW to make it insert the fields as a new
            ' row.
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
        Get
            Return Me.lObjStatus
        End Get
    End Property
    '----------------------------------------------------------------------------------------------

    '--------------------------------------------------------------------------------------------
    Private strErrorMsg As String
    '最后错误信息

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' The failure paths build this text: a fixed message is assigned first where one
            ' applies, then the error label appends ErrorToString(); LoadDataFromDB only appends,
            ' and ClearData leaves this field untouched, so a message survives the clearing that
            ' follows a failed load.
            Return Me.strErrorMsg
        End Get
    End Property
    '---------------------------------------------------------------------------------------------

    '-------备注---------------------------------------------------------------------
    'OBJECT NAME:
    '------------------------------------
    Private lInputFeeID As Integer

    Public Property InputFeeID() As Integer
        Get
            Return Me.lInputFeeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this one does not call ChangeObjStatus, so changing only
            ' the key leaves the status as it is; the key still decides which row GetUpdateSQL
            ' targets and is the default for LoadFromDB, CopyFromDB and Delete.
            Me.lInputFeeID = Value
        End Set
    End Property
    '--------------------------------------------

    Private lDeleteFlag As Integer

    Public Property DeleteFlag() As Integer
        Get
            Return Me.lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change reaches ChangeObjStatus, so assigning a value equal to the loaded
            ' one keeps the record OBJ_READONLY and SaveToDB then writes nothing; every setter
            ' below uses the same guard.
            If Me.lDeleteFlag <> Value Then
                Me.lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lInputFeeType As Integer

    Public Property InputFeeType() As Integer
        Get
            Return Me.lInputFeeType
        End Get
        Set(ByVal Value As Integer)
            If Me.lInputFeeType <> Value Then
                Me.lInputFeeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strFeeGroupNo As String

    Public Property FeeGroupNo() As String
        Get
            Return Me.strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so replacing one with the other
            ' is not counted as a change; ClearData starts these text fields at "".
            If Me.strFeeGroupNo <> Value Then
                Me.strFeeGroupNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strFeeTypeNo As String

    Public Property FeeTypeNo() As String
        Get
            Return Me.strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If Me.strFeeTypeNo <> Value Then
                Me.strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lCurrencyType As Integer

    Public Property CurrencyType() As Integer
        Get
            Return Me.lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCurrencyType <> Value Then
                Me.lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lCreditDebitType As Integer

    Public Property CreditDebitType() As Integer
        Get
            Return Me.lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCreditDebitType <> Value Then
                Me.lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lAccountType As Integer

    Public Property AccountType() As Integer
        Get
            Return Me.lAccountType
        End Get
        Set(ByVal Value As Integer)
            If Me.lAccountType <> Value Then
                Me.lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lFeePayType As Integer

    Public Property FeePayType() As Integer
        Get
            Return Me.lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If Me.lFeePayType <> Value Then
                Me.lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lFeeObjectType As Integer

    Public Property FeeObjectType() As Integer
        Get
            Return Me.lFeeObjectType
        End Get
        Set(ByVal Value As Integer)
            If Me.lFeeObjectType <> Value Then
                Me.lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cUnitPrice As Decimal

    Public Property UnitPrice() As Decimal
        Get
            Return Me.cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is numeric, so assigning 5.00 where 5.0 is stored is not a change
            ' and the stored value keeps its old form.
            If Me.cUnitPrice <> Value Then
                Me.cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lUnitType As Integer

    Public Property UnitType() As Integer
        Get
            Return Me.lUnitType
        End Get
        Set(ByVal Value As Integer)
            If Me.lUnitType <> Value Then
                Me.lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strNote As String

    Public Property Note() As String
        Get
            Return Me.strNote
        End Get
        Set(ByVal Value As String)
            If Me.strNote <> Value Then
                Me.strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strContainerTypeNo As String

    Public Property ContainerTypeNo() As String
        Get
            Return Me.strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If Me.strContainerTypeNo <> Value Then
                Me.strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cDiscount As Decimal

    Public Property Discount() As Decimal
        Get
            Return Me.cDiscount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cDiscount <> Value Then
                Me.cDiscount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cMinFee As Decimal

    Public Property MinFee() As Decimal
        Get
            Return Me.cMinFee
        End Get
        Set(ByVal Value As Decimal)
            ' The value is stored as given; this class checks no relation between MinFee and
            ' MaxFee, nor between StkFromDayCount and StkToDayCount.
            If Me.cMinFee <> Value Then
                Me.cMinFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lUnitType1 As Integer

    Public Property UnitType1() As Integer
        Get
            Return Me.lUnitType1
        End Get
        Set(ByVal Value As Integer)
            If Me.lUnitType1 <> Value Then
                Me.lUnitType1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cUnitPriceCC As Decimal

    Public Property UnitPriceCC() As Decimal
        Get
            Return Me.cUnitPriceCC
        End Get
        Set(ByVal Value As Decimal)
            If Me.cUnitPriceCC <> Value Then
                Me.cUnitPriceCC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cTaxAmount As Decimal

    Public Property TaxAmount() As Decimal
        Get
            Return Me.cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cTaxAmount <> Value Then
                Me.cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cUnitPrice1 As Decimal

    Public Property UnitPrice1() As Decimal
        Get
            Return Me.cUnitPrice1
        End Get
        Set(ByVal Value As Decimal)
            If Me.cUnitPrice1 <> Value Then
                Me.cUnitPrice1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cUnitPrice2 As Decimal

    Public Property UnitPrice2() As Decimal
        Get
            Return Me.cUnitPrice2
        End Get
        Set(ByVal Value As Decimal)
            If Me.cUnitPrice2 <> Value Then
                Me.cUnitPrice2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cUnitPrice3 As Decimal

    Public Property UnitPrice3() As Decimal
        Get
            Return Me.cUnitPrice3
        End Get
        Set(ByVal Value As Decimal)
            If Me.cUnitPrice3 <> Value Then
                Me.cUnitPrice3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strDefObjectNo As String

    Public Property DefObjectNo() As String
        Get
            Return Me.strDefObjectNo
        End Get
        Set(ByVal Value As String)
            If Me.strDefObjectNo <> Value Then
                Me.strDefObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lValidFlag As Integer

    Public Property ValidFlag() As Integer
        Get
            Return Me.lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lValidFlag <> Value Then
                Me.lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private dtValidDate As Date

    Public Property ValidDate() As Date
        Get
            Return Me.dtValidDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by value; a cleared record holds 1900-01-01 00:00:00, so setting that
            ' exact moment on a blank record does not mark it as changed.
            If Me.dtValidDate <> Value Then
                Me.dtValidDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lLockFlag As Integer

    Public Property LockFlag() As Integer
        Get
            Return Me.lLockFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lLockFlag <> Value Then
                Me.lLockFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strFeeRule As String

    Public Property FeeRule() As String
        Get
            Return Me.strFeeRule
        End Get
        Set(ByVal Value As String)
            If Me.strFeeRule <> Value Then
                Me.strFeeRule = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lStkFromDayCount As Integer

    Public Property StkFromDayCount() As Integer
        Get
            Return Me.lStkFromDayCount
        End Get
        Set(ByVal Value As Integer)
            If Me.lStkFromDayCount <> Value Then
                Me.lStkFromDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lStkToDayCount As Integer

    Public Property StkToDayCount() As Integer
        Get
            Return Me.lStkToDayCount
        End Get
        Set(ByVal Value As Integer)
            If Me.lStkToDayCount <> Value Then
                Me.lStkToDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private cMaxFee As Decimal

    Public Property MaxFee() As Decimal
        Get
            Return Me.cMaxFee
        End Get
        Set(ByVal Value As Decimal)
            If Me.cMaxFee <> Value Then
                Me.cMaxFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lCarType As Integer

    Public Property CarType() As Integer
        Get
            Return Me.lCarType
        End Get
        Set(ByVal Value As Integer)
            If Me.lCarType <> Value Then
                Me.lCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lTsFeePayWay As Integer

    Public Property TsFeePayWay() As Integer
        Get
            Return Me.lTsFeePayWay
        End Get
        Set(ByVal Value As Integer)
            If Me.lTsFeePayWay <> Value Then
                Me.lTsFeePayWay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strTsCarTypeNo As String

    Public Property TsCarTypeNo() As String
        Get
            Return Me.strTsCarTypeNo
        End Get
        Set(ByVal Value As String)
            If Me.strTsCarTypeNo <> Value Then
                Me.strTsCarTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strProfitCenterNo As String

    Public Property ProfitCenterNo() As String
        Get
            Return Me.strProfitCenterNo
        End Get
        Set(ByVal Value As String)
            If Me.strProfitCenterNo <> Value Then
                Me.strProfitCenterNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strDepartmentNo As String

    Public Property DepartmentNo() As String
        Get
            Return Me.strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNo <> Value Then
                Me.strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lBusinessType As Integer

    Public Property BusinessType() As Integer
        Get
            Return Me.lBusinessType
        End Get
        Set(ByVal Value As Integer)
            If Me.lBusinessType <> Value Then
                Me.lBusinessType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private strCountryNames As String

    Public Property CountryNames() As String
        Get
            Return Me.strCountryNames
        End Get
        Set(ByVal Value As String)
            If Me.strCountryNames <> Value Then
                Me.strCountryNames = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lDangerType As Integer

    Public Property DangerType() As Integer
        Get
            Return Me.lDangerType
        End Get
        Set(ByVal Value As Integer)
            If Me.lDangerType <> Value Then
                Me.lDangerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    Private lFCLFlag As Integer

    Public Property FCLFlag() As Integer
        Get
            Return Me.lFCLFlag
        End Get
        Set(ByVal Value As Integer)
            If Me.lFCLFlag <> Value Then
                Me.lFCLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------------

    '07,从数据库中读取数据到对象中   由用户调用完成数据的读入
    '------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in the body, including one raised inside the service calls, jumps to
        ' L1, so the caller gets False and a cleared object rather than an exception.
        On Error GoTo L1

        ' -1 means no key was given, so the current InputFeeID is used instead. On a blank object
        ' that is also -1, so LoadFromDB() with no argument returns False at once, without
        ' clearing the fields or setting a message.
        If lKey < 0 Then
            lKey = Me.lInputFeeID
        End If
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False
        ' The connection is checked before any read; without one, the fixed message is stored and
        ' L1 clears the object.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes straight into the backing fields; when no row matches it
            ' returns False and the jump to L1 clears the object, so after this failure the object
            ' is blank rather than holding the previous record's values.
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the row was read, since LoadDataFromDB sets no key
                ' of its own.
                Me.lInputFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes OBJ_READONLY once fields and key are in place; because the load
        ' bypassed the setters, no field change was recorded on the way, so the object now reads
        ' as unchanged.
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY
        Exit Function
L1:
        ' ClearData returns the object to OBJ_NEW with key -1 but leaves strErrorMsg alone, so the
        ' message built before the jump and the appended ErrorToString() text remain readable.
        ClearData()
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Return False
    End Function
    '-------------------------------------------

    '---------------------------------------------------------
    '复制一个对象 选择显示的字段
    '--------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Keys follow the same rule as LoadFromDB: -1 means the current InputFeeID, and a key
        ' still below zero returns False with the object untouched.
        If lKey < 0 Then
            lKey = Me.lInputFeeID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' This is a shortcut for a record that was loaded and not edited since. There is no
        ' database read; the current values become the copy. As on the reload path, lInputFeeID
        ' drops to -1.
        If lKey = Me.lInputFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY Then
            lInputFeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) Then
            ' Dropping the key to -1 and the status to OBJ_NEW detaches the values from their row,
            ' so the next SaveToDB inserts them as a new row with its own key; for example copying
            ' row 42 and saving leaves row 42 untouched and adds a second row with the same field
            ' values.
            lInputFeeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            CopyFromDB = True
            Exit Function
        Else
            Return False
        End If

    End Function

    '--------------------------------------------

    '08,把对象的内容存入数据库
    '--------------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        '----------------------------------------------------------------
        Dim sSQL As String
        If G_objService.DB_IsConnect Then
            ' The status alone picks the action: OBJ_NEW inserts, OBJ_MODIFIED updates the row
            ' named by InputFeeID, OBJ_READONLY succeeds without a write, and any other value,
            ' such as OBJ_NONE, fails with a message.
            Select Case Me.lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    sSQL = Me.GetInsertSQL
                    ' The key returned by DB_GetInsertID is written to lInputFeeID before it is
                    ' checked; a value of zero or less counts as a failed insert, the status stays
                    ' OBJ_NEW, and that returned value stays in lInputFeeID.
                    Me.lInputFeeID = G_objService.DB_GetInsertID(sSQL, False)
                    If Me.lInputFeeID > 0 Then
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
                    sSQL = Me.GetUpdateSQL
                    ' The UPDATE names the row by the current lInputFeeID and sets all 38 columns,
                    ' not only the changed ones; the status returns to OBJ_READONLY only on
                    ' success, so after a failure the record stays OBJ_MODIFIED and another
                    ' SaveToDB tries again.
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY
                    ' Nothing changed since the last load or save, so the call reports success
                    ' without touching the database.
                    SaveToDB = True 'Do nothing
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '-----------------------------------------------------------------------

        Exit Function
L1:
        ' A fixed message assigned before the jump is kept, and the ErrorToString() text is
        ' appended to it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '09,删除数据库中的数据,根据传入的关键字,如果没有则根据当前的对象ID
    '----------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = Me.lInputFeeID
        End If
        ' A missing key fails here with its own message and returns directly, skipping the L1
        ' handler.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The row is read before deleting, both to confirm that it exists and to place its values
        ' in the object; when no row matches, the fields stay as they were, and the message
        ' assigned here replaces any text LoadDataFromDB appended.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        '--------------------------------------------------------
        Dim sSQL As String
        If G_objService.DB_IsConnect Then
            sSQL = "Delete From TsInputFee Where InputFeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                ' The deleted row no longer backs the object, so the status goes to OBJ_NEW; the
                ' ClearData call after this block then blanks the fields and sets the key to -1,
                ' so a successful Delete(42) leaves an empty new record whatever the object held
                ' before.
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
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
        '--------------------------------------------------------

        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads the row with the given key and copies each column into its private backing field,
    ''' bypassing the setters so ChangeObjStatus does not run during a load; it sets neither the key
    ''' nor the status, leaving both to the caller. Numeric columns pass through SB_MyVal, text
    ''' columns through SB_MyTrim and ValidDate through DB_MyDate.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsData As ADODB.Recordset

        ' Only the first row of the result is read; the key is an Integer, so the WHERE clause
        ' carries a plain number.
        rsData = G_objService.DB_ExecSelectSQL("Select * From TsInputFee Where InputFeeID= " & lKey, False)
        ' EOF on the freshly opened recordset means no row has this key; the function then returns
        ' False with the fields unchanged.
        If rsData.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        ' The result is set to True before the column reads; if any read raises, for example
        ' because a column is missing, L0 turns it into False, and the fields assigned before that
        ' column keep their new values.
        LoadDataFromDB = True
        '这里可以直接赋值,不需要取行集了
        lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)
        lInputFeeType = G_objService.SB_MyVal(rsData.Fields("InputFeeType").Value)
        strFeeGroupNo = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("FeeTypeNo").Value)
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsData.Fields("CreditDebitType").Value)
        lAccountType = G_objService.SB_MyVal(rsData.Fields("AccountType").Value)
        lFeePayType = G_objService.SB_MyVal(rsData.Fields("FeePayType").Value)
        lFeeObjectType = G_objService.SB_MyVal(rsData.Fields("FeeObjectType").Value)
        cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)
        lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
        strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)
        cDiscount = G_objService.SB_MyVal(rsData.Fields("Discount").Value)
        cMinFee = G_objService.SB_MyVal(rsData.Fields("MinFee").Value)
        lUnitType1 = G_objService.SB_MyVal(rsData.Fields("UnitType1").Value)
        cUnitPriceCC = G_objService.SB_MyVal(rsData.Fields("UnitPriceCC").Value)
        cTaxAmount = G_objService.SB_MyVal(rsData.Fields("TaxAmount").Value)
        cUnitPrice1 = G_objService.SB_MyVal(rsData.Fields("UnitPrice1").Value)
        cUnitPrice2 = G_objService.SB_MyVal(rsData.Fields("UnitPrice2").Value)
        cUnitPrice3 = G_objService.SB_MyVal(rsData.Fields("UnitPrice3").Value)
        strDefObjectNo = G_objService.SB_MyTrim(rsData.Fields("DefObjectNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
        dtValidDate = G_objService.DB_MyDate(rsData.Fields("ValidDate").Value)
        lLockFlag = G_objService.SB_MyVal(rsData.Fields("LockFlag").Value)
        strFeeRule = G_objService.SB_MyTrim(rsData.Fields("FeeRule").Value)
        lStkFromDayCount = G_objService.SB_MyVal(rsData.Fields("StkFromDayCount").Value)
        lStkToDayCount = G_objService.SB_MyVal(rsData.Fields("StkToDayCount").Value)
        cMaxFee = G_objService.SB_MyVal(rsData.Fields("MaxFee").Value)
        lCarType = G_objService.SB_MyVal(rsData.Fields("CarType").Value)
        lTsFeePayWay = G_objService.SB_MyVal(rsData.Fields("TsFeePayWay").Value)
        strTsCarTypeNo = G_objService.SB_MyTrim(rsData.Fields("TsCarTypeNo").Value)
        strProfitCenterNo = G_objService.SB_MyTrim(rsData.Fields("ProfitCenterNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        lBusinessType = G_objService.SB_MyVal(rsData.Fields("BusinessType").Value)
        strCountryNames = G_objService.SB_MyTrim(rsData.Fields("CountryNames").Value)
        lDangerType = G_objService.SB_MyVal(rsData.Fields("DangerType").Value)
        lFCLFlag = G_objService.SB_MyVal(rsData.Fields("FCLFlag").Value)

        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '10,获取更新的SQL命令
    '----------------------------
    Public Function GetUpdateSQL() As String
        ' Builds one UPDATE that writes every stored field, changed or not, to the row named by
        ' lInputFeeID; text fields pass through SB_FormatSQLString and are wrapped in single
        ' quotes, while numbers are concatenated as they are.
        Dim sSQL As String

        sSQL = "Update TsInputFee Set "
        sSQL = sSQL & "DeleteFlag =" & lDeleteFlag & ","
        sSQL = sSQL & "InputFeeType =" & lInputFeeType & ","
        sSQL = sSQL & "FeeGroupNo ='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        sSQL = sSQL & "FeeTypeNo ='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        sSQL = sSQL & "CurrencyType =" & lCurrencyType & ","
        sSQL = sSQL & "CreditDebitType =" & lCreditDebitType & ","
        sSQL = sSQL & "AccountType =" & lAccountType & ","
        sSQL = sSQL & "FeePayType =" & lFeePayType & ","
        sSQL = sSQL & "FeeObjectType =" & lFeeObjectType & ","
        sSQL = sSQL & "UnitPrice =" & cUnitPrice & ","
        sSQL = sSQL & "UnitType =" & lUnitType & ","
        sSQL = sSQL & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        sSQL = sSQL & "ContainerTypeNo ='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        sSQL = sSQL & "Discount =" & cDiscount & ","
        sSQL = sSQL & "MinFee =" & cMinFee & ","
        sSQL = sSQL & "UnitType1 =" & lUnitType1 & ","
        sSQL = sSQL & "UnitPriceCC =" & cUnitPriceCC & ","
        sSQL = sSQL & "TaxAmount =" & cTaxAmount & ","
        sSQL = sSQL & "UnitPrice1 =" & cUnitPrice1 & ","
        sSQL = sSQL & "UnitPrice2 =" & cUnitPrice2 & ","
        sSQL = sSQL & "UnitPrice3 =" & cUnitPrice3 & ","
        sSQL = sSQL & "DefObjectNo ='" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        sSQL = sSQL & "ValidFlag =" & lValidFlag & ","
        ' ValidDate is written as quoted 24-hour date text, so a cleared record sends '1900-01-01
        ' 00:00:00'.
        sSQL = sSQL & "ValidDate ='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "LockFlag =" & lLockFlag & ","
        sSQL = sSQL & "FeeRule ='" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        sSQL = sSQL & "StkFromDayCount =" & lStkFromDayCount & ","
        sSQL = sSQL & "StkToDayCount =" & lStkToDayCount & ","
        sSQL = sSQL & "MaxFee =" & cMaxFee & ","
        sSQL = sSQL & "CarType =" & lCarType & ","
        sSQL = sSQL & "TsFeePayWay =" & lTsFeePayWay & ","
        sSQL = sSQL & "TsCarTypeNo ='" & G_objService.SB_FormatSQLString(strTsCarTypeNo) & "',"
        sSQL = sSQL & "ProfitCenterNo ='" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        sSQL = sSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sSQL = sSQL & "BusinessType =" & lBusinessType & ","
        sSQL = sSQL & "CountryNames ='" & G_objService.SB_FormatSQLString(strCountryNames) & "',"
        sSQL = sSQL & "DangerType =" & lDangerType & ","
        ' The last assignment carries no trailing comma; a column added after it needs a comma
        ' here, or the statement will not parse.
        sSQL = sSQL & "FCLFlag =" & lFCLFlag & ""

        ' The leading space keeps WHERE apart from the last value; the row chosen is whatever
        ' lInputFeeID holds at the moment of the call.
        sSQL = sSQL & " Where InputFeeID =" & lInputFeeID

        GetUpdateSQL = sSQL
    End Function

    '11,获取插入的SQL命令
    '----------------------------
    Public Function GetInsertSQL() As String
        ' Builds the INSERT from the same 38 fields as GetUpdateSQL; InputFeeID is not listed, and
        ' SaveToDB takes the new key from DB_GetInsertID instead.
        Dim sSQL As String

        sSQL = "Insert Into TsInputFee ("
        sSQL = sSQL & "DeleteFlag,"
        sSQL = sSQL & "InputFeeType,"
        sSQL = sSQL & "FeeGroupNo,"
        sSQL = sSQL & "FeeTypeNo,"
        sSQL = sSQL & "CurrencyType,"
        sSQL = sSQL & "CreditDebitType,"
        sSQL = sSQL & "AccountType,"
        sSQL = sSQL & "FeePayType,"
        sSQL = sSQL & "FeeObjectType,"
        sSQL = sSQL & "UnitPrice,"
        sSQL = sSQL & "UnitType,"
        sSQL = sSQL & "Note,"
        sSQL = sSQL & "ContainerTypeNo,"
        sSQL = sSQL & "Discount,"
        sSQL = sSQL & "MinFee,"
        sSQL = sSQL & "UnitType1,"
        sSQL = sSQL & "UnitPriceCC,"
        sSQL = sSQL & "TaxAmount,"
        sSQL = sSQL & "UnitPrice1,"
        sSQL = sSQL & "UnitPrice2,"
        sSQL = sSQL & "UnitPrice3,"
        sSQL = sSQL & "DefObjectNo,"
        sSQL = sSQL & "ValidFlag,"
        sSQL = sSQL & "ValidDate,"
        sSQL = sSQL & "LockFlag,"
        sSQL = sSQL & "FeeRule,"
        sSQL = sSQL & "StkFromDayCount,"
        sSQL = sSQL & "StkToDayCount,"
        sSQL = sSQL & "MaxFee,"
        sSQL = sSQL & "CarType,"
        sSQL = sSQL & "TsFeePayWay,"
        sSQL = sSQL & "TsCarTypeNo,"
        sSQL = sSQL & "ProfitCenterNo,"
        sSQL = sSQL & "DepartmentNo,"
        sSQL = sSQL & "BusinessType,"
        sSQL = sSQL & "CountryNames,"
        sSQL = sSQL & "DangerType,"
        sSQL = sSQL & "FCLFlag"
        ' The values that follow must keep exactly the order of the column names above, one value
        ' per name; adding, removing or reordering a column means making the same change in both
        ' lists.
        sSQL = sSQL & ") Values("
        sSQL = sSQL & "" & lDeleteFlag & ","
        sSQL = sSQL & "" & lInputFeeType & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        sSQL = sSQL & "" & lCurrencyType & ","
        sSQL = sSQL & "" & lCreditDebitType & ","
        sSQL = sSQL & "" & lAccountType & ","
        sSQL = sSQL & "" & lFeePayType & ","
        sSQL = sSQL & "" & lFeeObjectType & ","
        sSQL = sSQL & "" & cUnitPrice & ","
        sSQL = sSQL & "" & lUnitType & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        sSQL = sSQL & "" & cDiscount & ","
        sSQL = sSQL & "" & cMinFee & ","
        sSQL = sSQL & "" & lUnitType1 & ","
        sSQL = sSQL & "" & cUnitPriceCC & ","
        sSQL = sSQL & "" & cTaxAmount & ","
        sSQL = sSQL & "" & cUnitPrice1 & ","
        sSQL = sSQL & "" & cUnitPrice2 & ","
        sSQL = sSQL & "" & cUnitPrice3 & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        sSQL = sSQL & "" & lValidFlag & ","
        ' Same quoted date text as in GetUpdateSQL, so both statements store ValidDate the same
        ' way.
        sSQL = sSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "" & lLockFlag & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        sSQL = sSQL & "" & lStkFromDayCount & ","
        sSQL = sSQL & "" & lStkToDayCount & ","
        sSQL = sSQL & "" & cMaxFee & ","
        sSQL = sSQL & "" & lCarType & ","
        sSQL = sSQL & "" & lTsFeePayWay & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strTsCarTypeNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        sSQL = sSQL & "" & lBusinessType & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strCountryNames) & "',"
        sSQL = sSQL & "" & lDangerType & ","
        sSQL = sSQL & "" & lFCLFlag & ""
        sSQL = sSQL & ")"

        GetInsertSQL = sSQL
    End Function

    ''' <summary>
    ''' Writes the blank state straight into the backing fields: status OBJ_NEW, key -1, numbers 0,
    ''' text "" and ValidDate 1900-01-01; since the setters are bypassed, ChangeObjStatus does not
    ''' run, and strErrorMsg is not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
        lInputFeeID = -1
        lDeleteFlag = 0
        lInputFeeType = 0
        strFeeGroupNo = ""
        strFeeTypeNo = ""
        lCurrencyType = 0
        lCreditDebitType = 0
        lAccountType = 0
        lFeePayType = 0
        lFeeObjectType = 0
        cUnitPrice = 0.0#
        lUnitType = 0
        strNote = ""
        strContainerTypeNo = ""
        cDiscount = 0.0#
        cMinFee = 0.0#
        lUnitType1 = 0
        cUnitPriceCC = 0.0#
        cTaxAmount = 0.0#
        cUnitPrice1 = 0.0#
        cUnitPrice2 = 0.0#
        cUnitPrice3 = 0.0#
        strDefObjectNo = ""
        lValidFlag = 0
        ' The text is converted to a Date implicitly, giving midnight at the start of that day.
        dtValidDate = "1900-01-01"
        lLockFlag = 0
        strFeeRule = ""
        lStkFromDayCount = 0
        lStkToDayCount = 0
        cMaxFee = 0.0#
        lCarType = 0
        lTsFeePayWay = 0
        strTsCarTypeNo = ""
        strProfitCenterNo = ""
        strDepartmentNo = ""
        lBusinessType = 0
        strCountryNames = ""
        lDangerType = 0
        lFCLFlag = 0

    End Sub

    ''' <summary>
    ''' Used by the constructor; the blank state is the same one ClearData gives after a failed load
    ''' or a delete.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call Me.ClearData()
    End Sub

    ''' <summary>
    ''' The only transition here is OBJ_READONLY to OBJ_MODIFIED; a new record stays OBJ_NEW so it
    ''' still inserts, and OBJ_NONE stays as is, which SaveToDB then rejects. Example: row 42 is
    ''' loaded (OBJ_READONLY), UnitPrice is set from 10 to 12, giving OBJ_MODIFIED, then SaveToDB
    ''' runs "Update ... Where InputFeeID =42" and returns the status to OBJ_READONLY.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case Me.lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                'Do nothing

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED
                'Do nothing

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_READONLY
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_MODIFIED

            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NONE
                'Do nothing

        End Select
    End Sub

End Class
