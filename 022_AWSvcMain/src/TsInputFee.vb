' Maps one row of the TsInputFee table, keyed by InputFeeID, onto an object with 39 numbered
' fields and a status that decides what saving does. LoadFromDB reads the row through
' LoadDataFromDB and marks the object Read. A change to any data property other than InputFeeID
' then moves it to Modify through ChangeObjStatus. SaveToDB runs GetInsertSQL for a New object or
' GetUpdateSQL for a Modify one, and the object returns to Read. CopyFromDB and Delete reuse the
' same loader, ClearData puts every field back to its empty default with status New and key -1,
' and all database work goes through G_objService. Failures return False and leave text in
' ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB
''' <summary>
''' Fields 2 to 39 are the data columns. They appear in the same order in LoadDataFromDB,
''' GetUpdateSQL, GetInsertSQL and ClearData, so a new column must be added to all four and given a
''' property whose setter calls ChangeObjStatus.
''' </summary>
Public Class TsInputFee
    Inherits SysBaseCargo
    '对象状态
    Private lObjStatus As SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
    '属性(按字段顺序)变量
    '1:InputFeeID
    Private lInputFeeID As Integer
    '2:DeleteFlag
    Private lDeleteFlag As Integer
    '3:InputFeeType
    Private lInputFeeType As Integer
    '4:FeeGroupNo
    Private strFeeGroupNo As String
    '5:FeeTypeNo
    Private strFeeTypeNo As String
    '6:CurrencyType
    Private lCurrencyType As Integer
    '7:CreditDebitType
    Private lCreditDebitType As Integer
    '8:AccountType
    Private lAccountType As Integer
    '9:FeePayType
    Private lFeePayType As Integer
    '10:FeeObjectType
    Private lFeeObjectType As Integer
    '11:UnitPrice
    Private cUnitPrice As Decimal
    '12:UnitType
    Private lUnitType As Integer
    '13:Note
    Private strNote As String
    '14:ContainerTypeNo
    Private strContainerTypeNo As String
    '15:Discount
    Private cDiscount As Decimal
    '16:MinFee
    Private cMinFee As Decimal
    '17:UnitType1
    Private lUnitType1 As Integer
    '18:UnitPriceCC
    Private cUnitPriceCC As Decimal
    '19:TaxAmount
    Private cTaxAmount As Decimal
    '20:UnitPrice1
    Private cUnitPrice1 As Decimal
    '21:UnitPrice2
    Private cUnitPrice2 As Decimal
    '22:UnitPrice3
    Private cUnitPrice3 As Decimal
    '23:DefObjectNo
    Private strDefObjectNo As String
    '24:ValidFlag
    Private lValidFlag As Integer
    '25:ValidDate
    Private dtValidDate As Date
    '26:LockFlag
    Private lLockFlag As Integer
    '27:FeeRule
    Private strFeeRule As String
    '28:StkFromDayCount
    Private lStkFromDayCount As Integer
    '29:StkToDayCount
    Private lStkToDayCount As Integer
    '30:MaxFee
    Private cMaxFee As Decimal
    '31:CarType
    Private lCarType As Integer
    '32:TsFeePayWay
    Private lTsFeePayWay As Integer
    '33:TsCarTypeNo
    Private strTsCarTypeNo As String
    '34:ProfitCenterNo
    Private strProfitCenterNo As String
    '35:DepartmentNo
    Private strDepartmentNo As String
    '36:BusinessType
    Private lBusinessType As Integer
    '37:CountryNames
    Private strCountryNames As String
    '38:DangerType
    Private lDangerType As Integer
    '39:FCLFlag
    Private lFCLFlag As Integer

    '初始化
    Public Sub New()
        ' The base constructor runs first, then SetDefaultNew calls ClearData. Every new instance
        ' therefore starts as New with InputFeeID -1 and ValidDate 1900-01-01, and a SaveToDB on
        ' it inserts rather than updates.
        MyBase.New()
        '新建
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the given service is not connected, this returns False and keeps the previous
    ''' G_objService. A Nothing argument raises here because the method has no error handler. objSvc
    ''' is only read, so passing it ByRef never reassigns the caller's variable.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The setter stores any different value directly and skips the rules in
            ' ChangeObjStatus. Setting S900 ReadOnly, for example, stops later property changes
            ' from moving the object to Modify and makes SaveToDB fail with the state error.
            ' Setting S600 Read makes SaveToDB skip any pending edits.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '返回错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Failure paths either set or append to strErrorMsg, and nothing in this class empties
            ' it. Text from an earlier failure can therefore still be present, so read this right
            ' after a call returns False.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '属性(按字段顺序)变量取值
    '1:InputFeeID
    Public Property InputFeeID() As Integer
        Get
            ' The setter below writes the key without calling ChangeObjStatus. On a Read object,
            ' changing InputFeeID keeps it Read, so SaveToDB does nothing. On a Modify object,
            ' GetUpdateSQL targets the new key in its Where clause.
            InputFeeID = lInputFeeID
        End Get
        Set(ByVal Value As Integer)
            'Private变量赋值
            lInputFeeID = Value
        End Set
    End Property

    '2:DeleteFlag
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            ' Like every setter from DeleteFlag to FCLFlag, this one compares first and calls
            ' ChangeObjStatus only on a real change. Assigning back the value just loaded keeps a
            ' Read object Read, and SaveToDB then sends no update.
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '3:InputFeeType
    Public Property InputFeeType() As Integer
        Get
            InputFeeType = lInputFeeType
        End Get
        Set(ByVal Value As Integer)
            If lInputFeeType <> Value Then
                lInputFeeType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '4:FeeGroupNo
    Public Property FeeGroupNo() As String
        Get
            FeeGroupNo = strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            ' The VB <> operator treats Nothing and an empty string as equal. Assigning Nothing to
            ' a blank FeeGroupNo therefore neither stores Nothing nor changes the status, and the
            ' field keeps the empty string. The same holds for every String property here.
            If strFeeGroupNo <> Value Then
                strFeeGroupNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '5:FeeTypeNo
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '6:CurrencyType
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '7:CreditDebitType
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '8:AccountType
    Public Property AccountType() As Integer
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '9:FeePayType
    Public Property FeePayType() As Integer
        Get
            FeePayType = lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lFeePayType <> Value Then
                lFeePayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '10:FeeObjectType
    Public Property FeeObjectType() As Integer
        Get
            FeeObjectType = lFeeObjectType
        End Get
        Set(ByVal Value As Integer)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '11:UnitPrice
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            ' Suppose an object was loaded with UnitPrice 12.5. Assigning 12.50 compares equal as
            ' Decimal and leaves the status Read. Assigning 13 moves the object to Modify, and
            ' GetUpdateSQL then writes UnitPrice =13.
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '12:UnitType
    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '13:Note
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '14:ContainerTypeNo
    Public Property ContainerTypeNo() As String
        Get
            ContainerTypeNo = strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '15:Discount
    Public Property Discount() As Decimal
        Get
            Discount = cDiscount
        End Get
        Set(ByVal Value As Decimal)
            If cDiscount <> Value Then
                cDiscount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '16:MinFee
    Public Property MinFee() As Decimal
        Get
            MinFee = cMinFee
        End Get
        Set(ByVal Value As Decimal)
            If cMinFee <> Value Then
                cMinFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '17:UnitType1
    Public Property UnitType1() As Integer
        Get
            UnitType1 = lUnitType1
        End Get
        Set(ByVal Value As Integer)
            If lUnitType1 <> Value Then
                lUnitType1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '18:UnitPriceCC
    Public Property UnitPriceCC() As Decimal
        Get
            UnitPriceCC = cUnitPriceCC
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriceCC <> Value Then
                cUnitPriceCC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '19:TaxAmount
    Public Property TaxAmount() As Decimal
        Get
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '20:UnitPrice1
    Public Property UnitPrice1() As Decimal
        Get
            UnitPrice1 = cUnitPrice1
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice1 <> Value Then
                cUnitPrice1 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '21:UnitPrice2
    Public Property UnitPrice2() As Decimal
        Get
            UnitPrice2 = cUnitPrice2
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice2 <> Value Then
                cUnitPrice2 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '22:UnitPrice3
    Public Property UnitPrice3() As Decimal
        Get
            UnitPrice3 = cUnitPrice3
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice3 <> Value Then
                cUnitPrice3 = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '23:DefObjectNo
    Public Property DefObjectNo() As String
        Get
            DefObjectNo = strDefObjectNo
        End Get
        Set(ByVal Value As String)
            If strDefObjectNo <> Value Then
                strDefObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '24:ValidFlag
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '25:ValidDate
    Public Property ValidDate() As Date
        Get
            ValidDate = dtValidDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare down to the tick, so a value that differs only in its time part still
            ' counts as a change. The SQL builders format with yyyy-MM-dd HH:mm:ss, so only whole
            ' seconds reach the database.
            If dtValidDate <> Value Then
                dtValidDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '26:LockFlag
    Public Property LockFlag() As Integer
        Get
            LockFlag = lLockFlag
        End Get
        Set(ByVal Value As Integer)
            If lLockFlag <> Value Then
                lLockFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '27:FeeRule
    Public Property FeeRule() As String
        Get
            FeeRule = strFeeRule
        End Get
        Set(ByVal Value As String)
            If strFeeRule <> Value Then
                strFeeRule = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '28:StkFromDayCount
    Public Property StkFromDayCount() As Integer
        Get
            StkFromDayCount = lStkFromDayCount
        End Get
        Set(ByVal Value As Integer)
            If lStkFromDayCount <> Value Then
                lStkFromDayCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '29:StkToDayCount
    Public Property StkToDayCount() As Integer
        Get
            StkToDayCount = lStkToDayCount
        End Get
        Set(ByVal Value As Integer)
            ' Neither day-count setter checks StkFromDayCount against StkToDayCount. Any pair of
            ' integers is stored and saved exactly as given.
            If lStkToDayCount <> Value Then
                lStkToDayCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '30:MaxFee
    Public Property MaxFee() As Decimal
        Get
            MaxFee = cMaxFee
        End Get
        Set(ByVal Value As Decimal)
            If cMaxFee <> Value Then
                cMaxFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '31:CarType
    Public Property CarType() As Integer
        Get
            CarType = lCarType
        End Get
        Set(ByVal Value As Integer)
            If lCarType <> Value Then
                lCarType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '32:TsFeePayWay
    Public Property TsFeePayWay() As Integer
        Get
            TsFeePayWay = lTsFeePayWay
        End Get
        Set(ByVal Value As Integer)
            If lTsFeePayWay <> Value Then
                lTsFeePayWay = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '33:TsCarTypeNo
    Public Property TsCarTypeNo() As String
        Get
            TsCarTypeNo = strTsCarTypeNo
        End Get
        Set(ByVal Value As String)
            If strTsCarTypeNo <> Value Then
                strTsCarTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '34:ProfitCenterNo
    Public Property ProfitCenterNo() As String
        Get
            ProfitCenterNo = strProfitCenterNo
        End Get
        Set(ByVal Value As String)
            If strProfitCenterNo <> Value Then
                strProfitCenterNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '35:DepartmentNo
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '36:BusinessType
    Public Property BusinessType() As Integer
        Get
            BusinessType = lBusinessType
        End Get
        Set(ByVal Value As Integer)
            If lBusinessType <> Value Then
                lBusinessType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '37:CountryNames
    Public Property CountryNames() As String
        Get
            CountryNames = strCountryNames
        End Get
        Set(ByVal Value As String)
            If strCountryNames <> Value Then
                strCountryNames = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '38:DangerType
    Public Property DangerType() As Integer
        Get
            DangerType = lDangerType
        End Get
        Set(ByVal Value As Integer)
            If lDangerType <> Value Then
                lDangerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '39:FCLFlag
    Public Property FCLFlag() As Integer
        Get
            FCLFlag = lFCLFlag
        End Get
        Set(ByVal Value As Integer)
            ' FCLFlag is the last column in both SQL builders, so it is the one written without a
            ' trailing comma. A column added after it must move that comma.
            If lFCLFlag <> Value Then
                lFCLFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrExit
        ' With no argument, the current InputFeeID is used. A fresh object holds -1, so
        ' LoadFromDB() returns False at once with no message and leaves the fields untouched.
        If lKey < 0 Then
            lKey = lInputFeeID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        Dim bolRet As Boolean = False
        ' The connection is checked here because LoadDataFromDB does not check it itself.
        If G_objService.DB_IsConnect Then
            If Me.LoadDataFromDB(lKey) Then
                ' LoadDataFromDB never reads the key column, so the key is copied here, and only
                ' after a row was found. For example, LoadFromDB(57) that finds its row leaves
                ' InputFeeID at 57.
                lInputFeeID = lKey
                bolRet = True
            Else
                ' A missing row jumps to ErrExit just as a raised error does. The object loses its
                ' previous data and key even though nothing was thrown.
                GoTo ErrExit
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If
        ' Only the success path reaches this line, so an object becomes Read only after all data
        ' columns were copied without error.
        lObjStatus = SysObjStatusConstants.S600_ObjStatus_Read
        Return bolRet
ErrExit:
        ' Clearing here means a failed load never leaves another row's values behind. The object
        ' ends as New with key -1, and a later SaveToDB would insert.
        Call ClearData(False)   '清空数据
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '拷贝数据到另一实例
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The key defaults to the current InputFeeID, as in LoadFromDB.
        If lKey < 0 Then
            lKey = lInputFeeID
        End If
        If lKey < 0 Then
            ' A -1 key, such as from a call with no argument on a fresh object, fails without
            ' setting any message.
            CopyFromDB = False
        ElseIf lKey = lInputFeeID And lObjStatus = SysObjStatusConstants.S600_ObjStatus_Read Then
            '拷贝数据
            lInputFeeID = -1
            ' This branch needs both the same key and the Read status. In that case the in-memory
            ' values already match the stored row, so they are kept as the copy without any
            ' database round trip.
            lObjStatus = SysObjStatusConstants.S400_ObjStatus_New
            ' In this branch nothing is reloaded and InputFeeID becomes -1 as below.
            ' SaveToDB in the New state sets it to the ID the insert returns, so the source
            ' row is not updated.
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Any other case reloads the row first. For example, an object loaded as 57 and then
            ' edited is in Modify, so CopyFromDB() rereads row 57 and discards the edits. Only
            ' then does it become a New copy with key -1.
            lInputFeeID = -1
            lObjStatus = SysObjStatusConstants.S400_ObjStatus_New
            CopyFromDB = True
        Else
            ' LoadFromDB has already cleared the object when it fails, so a failed copy leaves an
            ' empty New instance rather than the old data.
            CopyFromDB = False
        End If

    End Function

    '保存数据
    Public Function SaveToDB() As Boolean
        ' The result depends on the status. New inserts, Modify updates, Read succeeds without
        ' touching the database, and any other status fails with the state message.
        On Error GoTo ErrExit
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.S400_ObjStatus_New
                    strSQL = GetInsertSQL()
                    '增加数据
                    lInputFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    ' The returned ID is stored before it is checked. If it is 0 or less, the
                    ' status stays New, so calling SaveToDB again repeats the insert rather than
                    ' updating.
                    If lInputFeeID > 0 Then
                        ' After the insert the object matches the new row. A later setter change
                        ' therefore leads to an UPDATE of that row, not a second insert.
                        lObjStatus = SysObjStatusConstants.S600_ObjStatus_Read
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrExit
                    End If
                Case SysObjStatusConstants.S800_ObjStatus_Modify
                    ' GetUpdateSQL writes all data columns, not only the changed ones, and keys
                    ' the update on the current InputFeeID.
                    strSQL = GetUpdateSQL()
                    '更新数据
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.S600_ObjStatus_Read
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrExit
                    End If
                ' Nothing is pending, so this counts as success without running any SQL.
                Case SysObjStatusConstants.S600_ObjStatus_Read
                    SaveToDB = True
                ' This case covers S900 ReadOnly, which ChangeObjStatus never leaves, and any
                ' value set through the ObjStatus property that is not New, Modify or Read.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrExit
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If
        ' Without this exit, the success path would fall through into ErrExit and return False.
        Exit Function
ErrExit:
        ' The status is not changed on failure. A failed update stays Modify and a failed insert
        ' stays New, so a retry sends the same kind of statement.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除 lKey值如果没有的话,就用此实例的已经装载的类容
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrExit
        ' The given key is used, or the loaded InputFeeID when none is given. The row must exist,
        ' because LoadDataFromDB is run first as a presence check.
        If (lKey < 0) Then
            lKey = lInputFeeID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If
        ' LoadDataFromDB copies the found row's columns into this instance without changing
        ' InputFeeID or the status. Deleting another key therefore overwrites the current data
        ' even before the delete runs. If the row is missing, the fields stay as they were.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            '删除数据
            strSQL = "Delete From TsInputFee Where InputFeeID= " & lKey
            ' lKey is an Integer, so the WHERE clause built above holds a plain number. For
            ' example, Delete(57) sends Delete From TsInputFee Where InputFeeID= 57.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' On success the object is set back to New, and ClearData below also resets every
                ' field and the key to -1. A SaveToDB after a delete therefore inserts empty
                ' defaults.
                lObjStatus = SysObjStatusConstants.S400_ObjStatus_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' A failed delete skips ClearData. The values loaded from the row stay in the
                ' fields, and the status is left as it was before the call.
                GoTo ErrExit
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If
        '清空数据
        ClearData()
        ' The success path ends here, after the instance was cleared.
        Exit Function
ErrExit:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库装载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Copies columns 2 to 39 of the row straight into the private fields. No setter runs and
        ' the status is not touched, so callers must set the key and status themselves.
        On Error GoTo ErrExit
        Dim rsData As Recordset
        Dim strSQL As String

        ' The integer key is placed straight into the text. Exactly one row is expected, because
        ' only the first record is read.
        strSQL = "Select * From TsInputFee Where InputFeeID= " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' When there is no row, this returns False and leaves every field as it was.
        If rsData.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True
            '2:DeleteFlag
            'Private变量赋值
            lDeleteFlag = G_objService.SB_MyVal(rsData.Fields("DeleteFlag").Value)

            '3:InputFeeType
            'Private变量赋值
            lInputFeeType = G_objService.SB_MyVal(rsData.Fields("InputFeeType").Value)

            '4:FeeGroupNo
            'Private变量赋值
            strFeeGroupNo = G_objService.SB_MyTrim(rsData.Fields("FeeGroupNo").Value)

            '5:FeeTypeNo
            'Private变量赋值
            strFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("FeeTypeNo").Value)

            '6:CurrencyType
            'Private变量赋值
            lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)

            '7:CreditDebitType
            'Private变量赋值
            lCreditDebitType = G_objService.SB_MyVal(rsData.Fields("CreditDebitType").Value)

            '8:AccountType
            'Private变量赋值
            lAccountType = G_objService.SB_MyVal(rsData.Fields("AccountType").Value)

            '9:FeePayType
            'Private变量赋值
            lFeePayType = G_objService.SB_MyVal(rsData.Fields("FeePayType").Value)

            '10:FeeObjectType
            'Private变量赋值
            lFeeObjectType = G_objService.SB_MyVal(rsData.Fields("FeeObjectType").Value)

            '11:UnitPrice
            'Private变量赋值
            cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)

            '12:UnitType
            'Private变量赋值
            lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)

            '13:Note
            'Private变量赋值
            strNote = G_objService.SB_MyTrim(rsData.Fields("Note").Value)

            '14:ContainerTypeNo
            'Private变量赋值
            strContainerTypeNo = G_objService.SB_MyTrim(rsData.Fields("ContainerTypeNo").Value)

            '15:Discount
            'Private变量赋值
            cDiscount = G_objService.SB_MyVal(rsData.Fields("Discount").Value)

            '16:MinFee
            'Private变量赋值
            cMinFee = G_objService.SB_MyVal(rsData.Fields("MinFee").Value)

            '17:UnitType1
            'Private变量赋值
            lUnitType1 = G_objService.SB_MyVal(rsData.Fields("UnitType1").Value)

            '18:UnitPriceCC
            'Private变量赋值
            cUnitPriceCC = G_objService.SB_MyVal(rsData.Fields("UnitPriceCC").Value)

            '19:TaxAmount
            'Private变量赋值
            cTaxAmount = G_objService.SB_MyVal(rsData.Fields("TaxAmount").Value)

            '20:UnitPrice1
            'Private变量赋值
            cUnitPrice1 = G_objService.SB_MyVal(rsData.Fields("UnitPrice1").Value)

            '21:UnitPrice2
            'Private变量赋值
            cUnitPrice2 = G_objService.SB_MyVal(rsData.Fields("UnitPrice2").Value)

            '22:UnitPrice3
            'Private变量赋值
            cUnitPrice3 = G_objService.SB_MyVal(rsData.Fields("UnitPrice3").Value)

            '23:DefObjectNo
            'Private变量赋值
            strDefObjectNo = G_objService.SB_MyTrim(rsData.Fields("DefObjectNo").Value)

            '24:ValidFlag
            'Private变量赋值
            lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)

            '25:ValidDate
            'Private变量赋值
            dtValidDate = G_objService.DB_MyDate(rsData.Fields("ValidDate").Value)

            '26:LockFlag
            'Private变量赋值
            lLockFlag = G_objService.SB_MyVal(rsData.Fields("LockFlag").Value)

            '27:FeeRule
            'Private变量赋值
            strFeeRule = G_objService.SB_MyTrim(rsData.Fields("FeeRule").Value)

            '28:StkFromDayCount
            'Private变量赋值
            lStkFromDayCount = G_objService.SB_MyVal(rsData.Fields("StkFromDayCount").Value)

            '29:StkToDayCount
            'Private变量赋值
            lStkToDayCount = G_objService.SB_MyVal(rsData.Fields("StkToDayCount").Value)

            '30:MaxFee
            'Private变量赋值
            cMaxFee = G_objService.SB_MyVal(rsData.Fields("MaxFee").Value)

            '31:CarType
            'Private变量赋值
            lCarType = G_objService.SB_MyVal(rsData.Fields("CarType").Value)

            '32:TsFeePayWay
            'Private变量赋值
            lTsFeePayWay = G_objService.SB_MyVal(rsData.Fields("TsFeePayWay").Value)

            '33:TsCarTypeNo
            'Private变量赋值
            strTsCarTypeNo = G_objService.SB_MyTrim(rsData.Fields("TsCarTypeNo").Value)

            '34:ProfitCenterNo
            'Private变量赋值
            strProfitCenterNo = G_objService.SB_MyTrim(rsData.Fields("ProfitCenterNo").Value)

            '35:DepartmentNo
            'Private变量赋值
            strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)

            '36:BusinessType
            'Private变量赋值
            lBusinessType = G_objService.SB_MyVal(rsData.Fields("BusinessType").Value)

            '37:CountryNames
            'Private变量赋值
            strCountryNames = G_objService.SB_MyTrim(rsData.Fields("CountryNames").Value)

            '38:DangerType
            'Private变量赋值
            lDangerType = G_objService.SB_MyVal(rsData.Fields("DangerType").Value)

            '39:FCLFlag
            'Private变量赋值
            lFCLFlag = G_objService.SB_MyVal(rsData.Fields("FCLFlag").Value)

        End If
        ' The recordset is closed on both the found and not-found paths before the normal exit.
        rsData.Close()
        Exit Function
ErrExit:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' If the select itself raised, rsData is still Nothing, hence the check before Close. An
        ' error part way through the copy leaves the earlier fields already overwritten while the
        ' key and status stay unchanged.
        If Not rsData Is Nothing AndAlso rsData.State <> ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
    End Function

    '更新数据
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds one UPDATE that sets every data column from the fields. Numbers are written
        ' through CStr without quotes, strings go through SB_FormatSQLString and are quoted, and
        ' ValidDate is quoted as formatted text.
        strSQL = "Update TsInputFee Set "
        '2:DeleteFlag
        strSQL = strSQL & "DeleteFlag =" & CStr(lDeleteFlag) & ","
        '3:InputFeeType
        strSQL = strSQL & "InputFeeType =" & CStr(lInputFeeType) & ","
        '4:FeeGroupNo
        strSQL = strSQL & "FeeGroupNo ='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        '5:FeeTypeNo
        strSQL = strSQL & "FeeTypeNo ='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        '6:CurrencyType
        strSQL = strSQL & "CurrencyType =" & CStr(lCurrencyType) & ","
        '7:CreditDebitType
        strSQL = strSQL & "CreditDebitType =" & CStr(lCreditDebitType) & ","
        '8:AccountType
        strSQL = strSQL & "AccountType =" & CStr(lAccountType) & ","
        '9:FeePayType
        strSQL = strSQL & "FeePayType =" & CStr(lFeePayType) & ","
        '10:FeeObjectType
        strSQL = strSQL & "FeeObjectType =" & CStr(lFeeObjectType) & ","
        '11:UnitPrice
        strSQL = strSQL & "UnitPrice =" & CStr(cUnitPrice) & ","
        '12:UnitType
        strSQL = strSQL & "UnitType =" & CStr(lUnitType) & ","
        '13:Note
        strSQL = strSQL & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        '14:ContainerTypeNo
        strSQL = strSQL & "ContainerTypeNo ='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        '15:Discount
        strSQL = strSQL & "Discount =" & CStr(cDiscount) & ","
        '16:MinFee
        strSQL = strSQL & "MinFee =" & CStr(cMinFee) & ","
        '17:UnitType1
        strSQL = strSQL & "UnitType1 =" & CStr(lUnitType1) & ","
        '18:UnitPriceCC
        strSQL = strSQL & "UnitPriceCC =" & CStr(cUnitPriceCC) & ","
        '19:TaxAmount
        strSQL = strSQL & "TaxAmount =" & CStr(cTaxAmount) & ","
        '20:UnitPrice1
        strSQL = strSQL & "UnitPrice1 =" & CStr(cUnitPrice1) & ","
        '21:UnitPrice2
        strSQL = strSQL & "UnitPrice2 =" & CStr(cUnitPrice2) & ","
        '22:UnitPrice3
        strSQL = strSQL & "UnitPrice3 =" & CStr(cUnitPrice3) & ","
        '23:DefObjectNo
        strSQL = strSQL & "DefObjectNo ='" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        '24:ValidFlag
        strSQL = strSQL & "ValidFlag =" & CStr(lValidFlag) & ","
        '25:ValidDate
        strSQL = strSQL & "ValidDate ='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '26:LockFlag
        strSQL = strSQL & "LockFlag =" & CStr(lLockFlag) & ","
        '27:FeeRule
        strSQL = strSQL & "FeeRule ='" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        '28:StkFromDayCount
        strSQL = strSQL & "StkFromDayCount =" & CStr(lStkFromDayCount) & ","
        '29:StkToDayCount
        strSQL = strSQL & "StkToDayCount =" & CStr(lStkToDayCount) & ","
        '30:MaxFee
        strSQL = strSQL & "MaxFee =" & CStr(cMaxFee) & ","
        '31:CarType
        strSQL = strSQL & "CarType =" & CStr(lCarType) & ","
        '32:TsFeePayWay
        strSQL = strSQL & "TsFeePayWay =" & CStr(lTsFeePayWay) & ","
        '33:TsCarTypeNo
        strSQL = strSQL & "TsCarTypeNo ='" & G_objService.SB_FormatSQLString(strTsCarTypeNo) & "',"
        '34:ProfitCenterNo
        strSQL = strSQL & "ProfitCenterNo ='" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        '35:DepartmentNo
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        '36:BusinessType
        strSQL = strSQL & "BusinessType =" & CStr(lBusinessType) & ","
        '37:CountryNames
        strSQL = strSQL & "CountryNames ='" & G_objService.SB_FormatSQLString(strCountryNames) & "',"
        '38:DangerType
        strSQL = strSQL & "DangerType =" & CStr(lDangerType) & ","
        '39:FCLFlag
        strSQL = strSQL & "FCLFlag =" & CStr(lFCLFlag) & ""
        ' With a loaded key of 57, the statement ends with FCLFlag =0 Where InputFeeID =57 when
        ' FCLFlag is 0. On a cleared object the key is -1.
        strSQL = strSQL & " Where InputFeeID =" & CStr(lInputFeeID)
        ' Only the text is returned; SaveToDB is the caller that executes it.
        GetUpdateSQL = strSQL
    End Function

    '增加数据
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' InputFeeID is left out of the column list. SaveToDB takes the new key from
        ' DB_GetInsertID after running this statement.
        strSQL = "Insert Into TsInputFee ("
        '2:DeleteFlag
        strSQL = strSQL & "DeleteFlag,"
        '3:InputFeeType
        strSQL = strSQL & "InputFeeType,"
        '4:FeeGroupNo
        strSQL = strSQL & "FeeGroupNo,"
        '5:FeeTypeNo
        strSQL = strSQL & "FeeTypeNo,"
        '6:CurrencyType
        strSQL = strSQL & "CurrencyType,"
        '7:CreditDebitType
        strSQL = strSQL & "CreditDebitType,"
        '8:AccountType
        strSQL = strSQL & "AccountType,"
        '9:FeePayType
        strSQL = strSQL & "FeePayType,"
        '10:FeeObjectType
        strSQL = strSQL & "FeeObjectType,"
        '11:UnitPrice
        strSQL = strSQL & "UnitPrice,"
        '12:UnitType
        strSQL = strSQL & "UnitType,"
        '13:Note
        strSQL = strSQL & "Note,"
        '14:ContainerTypeNo
        strSQL = strSQL & "ContainerTypeNo,"
        '15:Discount
        strSQL = strSQL & "Discount,"
        '16:MinFee
        strSQL = strSQL & "MinFee,"
        '17:UnitType1
        strSQL = strSQL & "UnitType1,"
        '18:UnitPriceCC
        strSQL = strSQL & "UnitPriceCC,"
        '19:TaxAmount
        strSQL = strSQL & "TaxAmount,"
        '20:UnitPrice1
        strSQL = strSQL & "UnitPrice1,"
        '21:UnitPrice2
        strSQL = strSQL & "UnitPrice2,"
        '22:UnitPrice3
        strSQL = strSQL & "UnitPrice3,"
        '23:DefObjectNo
        strSQL = strSQL & "DefObjectNo,"
        '24:ValidFlag
        strSQL = strSQL & "ValidFlag,"
        '25:ValidDate
        strSQL = strSQL & "ValidDate,"
        '26:LockFlag
        strSQL = strSQL & "LockFlag,"
        '27:FeeRule
        strSQL = strSQL & "FeeRule,"
        '28:StkFromDayCount
        strSQL = strSQL & "StkFromDayCount,"
        '29:StkToDayCount
        strSQL = strSQL & "StkToDayCount,"
        '30:MaxFee
        strSQL = strSQL & "MaxFee,"
        '31:CarType
        strSQL = strSQL & "CarType,"
        '32:TsFeePayWay
        strSQL = strSQL & "TsFeePayWay,"
        '33:TsCarTypeNo
        strSQL = strSQL & "TsCarTypeNo,"
        '34:ProfitCenterNo
        strSQL = strSQL & "ProfitCenterNo,"
        '35:DepartmentNo
        strSQL = strSQL & "DepartmentNo,"
        '36:BusinessType
        strSQL = strSQL & "BusinessType,"
        '37:CountryNames
        strSQL = strSQL & "CountryNames,"
        '38:DangerType
        strSQL = strSQL & "DangerType,"
        '39:FCLFlag
        strSQL = strSQL & "FCLFlag"
        ' The values below must follow the column order above exactly. On a freshly cleared
        ' object, the numbers come out as 0 and ValidDate as '1900-01-01 00:00:00'.
        strSQL = strSQL & ") Values("
        '2:DeleteFlag
        strSQL = strSQL & CStr(lDeleteFlag) & ","
        '3:InputFeeType
        strSQL = strSQL & CStr(lInputFeeType) & ","
        '4:FeeGroupNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        '5:FeeTypeNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        '6:CurrencyType
        strSQL = strSQL & CStr(lCurrencyType) & ","
        '7:CreditDebitType
        strSQL = strSQL & CStr(lCreditDebitType) & ","
        '8:AccountType
        strSQL = strSQL & CStr(lAccountType) & ","
        '9:FeePayType
        strSQL = strSQL & CStr(lFeePayType) & ","
        '10:FeeObjectType
        strSQL = strSQL & CStr(lFeeObjectType) & ","
        '11:UnitPrice
        strSQL = strSQL & CStr(cUnitPrice) & ","
        '12:UnitType
        strSQL = strSQL & CStr(lUnitType) & ","
        '13:Note
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        '14:ContainerTypeNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        '15:Discount
        strSQL = strSQL & CStr(cDiscount) & ","
        '16:MinFee
        strSQL = strSQL & CStr(cMinFee) & ","
        '17:UnitType1
        strSQL = strSQL & CStr(lUnitType1) & ","
        '18:UnitPriceCC
        strSQL = strSQL & CStr(cUnitPriceCC) & ","
        '19:TaxAmount
        strSQL = strSQL & CStr(cTaxAmount) & ","
        '20:UnitPrice1
        strSQL = strSQL & CStr(cUnitPrice1) & ","
        '21:UnitPrice2
        strSQL = strSQL & CStr(cUnitPrice2) & ","
        '22:UnitPrice3
        strSQL = strSQL & CStr(cUnitPrice3) & ","
        '23:DefObjectNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        '24:ValidFlag
        strSQL = strSQL & CStr(lValidFlag) & ","
        '25:ValidDate
        strSQL = strSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '26:LockFlag
        strSQL = strSQL & CStr(lLockFlag) & ","
        '27:FeeRule
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        '28:StkFromDayCount
        strSQL = strSQL & CStr(lStkFromDayCount) & ","
        '29:StkToDayCount
        strSQL = strSQL & CStr(lStkToDayCount) & ","
        '30:MaxFee
        strSQL = strSQL & CStr(cMaxFee) & ","
        '31:CarType
        strSQL = strSQL & CStr(lCarType) & ","
        '32:TsFeePayWay
        strSQL = strSQL & CStr(lTsFeePayWay) & ","
        '33:TsCarTypeNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTsCarTypeNo) & "',"
        '34:ProfitCenterNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        '35:DepartmentNo
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        '36:BusinessType
        strSQL = strSQL & CStr(lBusinessType) & ","
        '37:CountryNames
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountryNames) & "',"
        '38:DangerType
        strSQL = strSQL & CStr(lDangerType) & ","
        '39:FCLFlag
        strSQL = strSQL & CStr(lFCLFlag) & ""
        ' Only the text is returned. This method changes neither the key nor the status.
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '设置为新建状态
        lObjStatus = SysObjStatusConstants.S400_ObjStatus_New
        '1:InputFeeID
        lInputFeeID = -1
        '2:DeleteFlag
        lDeleteFlag = 0
        '3:InputFeeType
        lInputFeeType = 0
        '4:FeeGroupNo
        strFeeGroupNo = ""
        '5:FeeTypeNo
        strFeeTypeNo = ""
        '6:CurrencyType
        lCurrencyType = 0
        '7:CreditDebitType
        lCreditDebitType = 0
        '8:AccountType
        lAccountType = 0
        '9:FeePayType
        lFeePayType = 0
        '10:FeeObjectType
        lFeeObjectType = 0
        '11:UnitPrice
        cUnitPrice = 0.0
        '12:UnitType
        lUnitType = 0
        '13:Note
        strNote = ""
        '14:ContainerTypeNo
        strContainerTypeNo = ""
        '15:Discount
        cDiscount = 0.0
        '16:MinFee
        cMinFee = 0.0
        '17:UnitType1
        lUnitType1 = 0
        '18:UnitPriceCC
        cUnitPriceCC = 0.0
        '19:TaxAmount
        cTaxAmount = 0.0
        '20:UnitPrice1
        cUnitPrice1 = 0.0
        '21:UnitPrice2
        cUnitPrice2 = 0.0
        '22:UnitPrice3
        cUnitPrice3 = 0.0
        '23:DefObjectNo
        strDefObjectNo = ""
        '24:ValidFlag
        lValidFlag = 0
        '25:ValidDate
        dtValidDate = "1900-01-01"
        '26:LockFlag
        lLockFlag = 0
        '27:FeeRule
        strFeeRule = ""
        '28:StkFromDayCount
        lStkFromDayCount = 0
        '29:StkToDayCount
        lStkToDayCount = 0
        '30:MaxFee
        cMaxFee = 0.0
        '31:CarType
        lCarType = 0
        '32:TsFeePayWay
        lTsFeePayWay = 0
        '33:TsCarTypeNo
        strTsCarTypeNo = ""
        '34:ProfitCenterNo
        strProfitCenterNo = ""
        '35:DepartmentNo
        strDepartmentNo = ""
        '36:BusinessType
        lBusinessType = 0
        '37:CountryNames
        strCountryNames = ""
        '38:DangerType
        lDangerType = 0
        '39:FCLFlag
        lFCLFlag = 0
    End Sub

    ''' <summary>
    ''' Only the constructor calls this. It gives a new object the same state as ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        '清空数据
        Call ClearData()
    End Sub

    '改变数据状态
    Private Sub ChangeObjStatus()
        ' Only Read becomes Modify. New stays New so an unsaved object still inserts, Modify stays
        ' Modify, and ReadOnly stays ReadOnly, which makes SaveToDB fail. Any other status value
        ' is left as it is.
        Select Case lObjStatus
            Case SysObjStatusConstants.S400_ObjStatus_New

            Case SysObjStatusConstants.S800_ObjStatus_Modify

            Case SysObjStatusConstants.S600_ObjStatus_Read
                lObjStatus = SysObjStatusConstants.S800_ObjStatus_Modify

            Case SysObjStatusConstants.S900_ObjStatus_ReadOnly

        End Select
    End Sub

End Class
