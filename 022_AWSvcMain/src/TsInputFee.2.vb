' Maps one row of the TsInputFee table to an object, with one private field per column and a
' property for each. Property setters call ChangeObjStatus on a real change, so a loaded object
' (status Data) becomes DataChanged. SaveToDB uses that status to choose an INSERT, an UPDATE or
' no write. LoadFromDB, CopyFromDB, SaveToDB and Delete all go through G_objService, which
' SetService fills once it is connected. Failures return False and leave text in ErrorMessage; a
' failed load also resets the object to blank defaults through ClearData.
Imports CalvoBex

Imports ADODB

Public Class TsInputFee
    Inherits SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does. ClearData sets it to New, a successful load or save sets it to
    ''' Data, ChangeObjStatus moves it from Data to DataChanged, and Delete sets it to Deleted just
    ''' before ClearData sets it back to New.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths assign a message and then append ErrorToString with &amp;=. No successful call
    ''' clears it, so read it only right after a method returns False.
    ''' </summary>
    Private strErrorMsg As String

    '**************************************************************
    '   定义数据

    Private lInputFeeID As Integer
    ''' <summary>
    ''' Each field from here down maps to the same-named TsInputFee column. LoadDataFromDB,
    ''' GetUpdateSQL and GetInsertSQL all list the columns by hand, so a new column must be added in
    ''' all three and in ClearData.
    ''' </summary>
    Private lDeleteFlag As Integer
    Private lInputFeeType As Integer
    Private strFeeGroupNo As String
    Private strFeeTypeNo As String
    Private lCurrencyType As Integer
    Private lCreditDebitType As Integer
    Private lAccountType As Integer
    Private lFeePayType As Integer
    Private lFeeObjectType As Integer
    Private cUnitPrice As Decimal
    Private lUnitType As Integer
    Private strNote As String
    Private strContainerTypeNo As String
    Private cDiscount As Decimal
    Private cMinFee As Decimal
    Private lUnitType1 As Integer
    Private cUnitPriceCC As Decimal
    ''' <summary>
    ''' Before every save, SaveToDB replaces this value with what CheckTaxRate returns. ClearData
    ''' sets it to 1000, not 0.
    ''' </summary>
    Private cTaxAmount As Decimal
    Private cUnitPrice1 As Decimal
    Private cUnitPrice2 As Decimal
    Private cUnitPrice3 As Decimal
    Private strDefObjectNo As String
    Private lValidFlag As Integer
    ''' <summary>
    ''' Holds 1900-01-01 after ClearData. Both SQL builders write it as quoted text in the form
    ''' yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private dtValidDate As Date
    Private lLockFlag As Integer
    Private strFeeRule As String

    Private lStkFromDayCount As Integer
    Private lStkToDayCount As Integer
    Private lCarType As Integer

    Private cMaxFee As Decimal

    '加载服务
    '   输入：objSvc     服务
    '   输出：是否设置成功
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' When the service is not connected, G_objService is left as it was and False is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub New()
        ' A new instance starts as a blank record with status New, so its first SaveToDB inserts a
        ' row.
        SetDefaultNew()
    End Sub

    '****************************************************************
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Unlike the data properties, this setter skips ChangeObjStatus. A caller can force a
            ' status directly, for example DataChanged, which makes the next SaveToDB issue an
            ' UPDATE for lInputFeeID.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Public ReadOnly Property InputFeeID() As Integer
        Get
            Return lInputFeeID
        End Get
    End Property
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this pattern: only a real change calls ChangeObjStatus.
            ' Assigning the value a loaded object already holds keeps status Data, so SaveToDB
            ' writes nothing.
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InputFeeType() As Integer
        Get
            Return lInputFeeType
        End Get
        Set(ByVal Value As Integer)
            If lInputFeeType <> Value Then
                lInputFeeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeGroupNo() As String
        Get
            Return strFeeGroupNo
        End Get
        Set(ByVal Value As String)
            ' For the String properties, VB's <> treats Nothing and "" as equal, so switching
            ' between them is not counted as a change.
            If strFeeGroupNo <> Value Then
                strFeeGroupNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountType() As Integer
        Get
            Return lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeePayType() As Integer
        Get
            Return lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lFeePayType <> Value Then
                lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeObjectType() As Integer
        Get
            Return lFeeObjectType
        End Get
        Set(ByVal Value As Integer)
            If lFeeObjectType <> Value Then
                lFeeObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerTypeNo() As String
        Get
            Return strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo <> Value Then
                strContainerTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Discount() As Decimal
        Get
            Return cDiscount
        End Get
        Set(ByVal Value As Decimal)
            If cDiscount <> Value Then
                cDiscount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MinFee() As Decimal
        Get
            Return cMinFee
        End Get
        Set(ByVal Value As Decimal)
            If cMinFee <> Value Then
                cMinFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType1() As Integer
        Get
            Return lUnitType1
        End Get
        Set(ByVal Value As Integer)
            If lUnitType1 <> Value Then
                lUnitType1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPriceCC() As Decimal
        Get
            Return cUnitPriceCC
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPriceCC <> Value Then
                cUnitPriceCC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TaxAmount() As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice1() As Decimal
        Get
            Return cUnitPrice1
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice1 <> Value Then
                cUnitPrice1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice2() As Decimal
        Get
            Return cUnitPrice2
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice2 <> Value Then
                cUnitPrice2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice3() As Decimal
        Get
            Return cUnitPrice3
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice3 <> Value Then
                cUnitPrice3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefObjectNo() As String
        Get
            Return strDefObjectNo
        End Get
        Set(ByVal Value As String)
            If strDefObjectNo <> Value Then
                strDefObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidDate() As Date
        Get
            Return dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LockFlag() As Integer
        Get
            Return lLockFlag
        End Get
        Set(ByVal Value As Integer)
            If lLockFlag <> Value Then
                lLockFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeRule() As String
        Get
            Return strFeeRule
        End Get
        Set(ByVal Value As String)
            If strFeeRule <> Value Then
                strFeeRule = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkFromDayCount() As Integer
        Get
            Return lStkFromDayCount
        End Get
        Set(ByVal Value As Integer)
            If lStkFromDayCount <> Value Then
                lStkFromDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StkToDayCount() As Integer
        Get
            Return lStkToDayCount
        End Get
        Set(ByVal Value As Integer)
            If lStkToDayCount <> Value Then
                lStkToDayCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarType() As Integer
        Get
            Return lCarType
        End Get
        Set(ByVal Value As Integer)
            If lCarType <> Value Then
                lCarType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MaxFee() As Decimal
        Get
            Return cMaxFee
        End Get
        Set(ByVal Value As Decimal)
            If cMaxFee <> Value Then
                cMaxFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '   装载数据    将数据及状态装载入对象
    '   输出：布尔值    是否成功
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error from here on jumps to L1, which wipes the object and appends the error
        ' text.
        On Error GoTo L1

        ' With the default -1, the object reloads its own key. If that is also -1, the method
        ' returns False at once and sets no message.
        If lKey < 0 Then lKey = lInputFeeID
        If lKey < 0 Then Return False

        Dim bSucceed As Boolean = False

        If G_objService.DB_IsConnect Then
            ' Only a found row sets the key and status. The status is set after the If so that
            ' every successful path ends as Data.
            If LoadDataFromDB(lKey) Then
                lInputFeeID = lKey
                bSucceed = True
            Else
                ' A missing row jumps to L1, and ClearData then wipes whatever the object held.
                ' For example, an object holding row 5 that calls LoadFromDB(9) with no row 9 ends
                ' with ID -1 and status New.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.STS_Data

        Return bSucceed

L1:
        ClearData()
        ' When L1 is reached by GoTo instead of an error, Err is 0 and ErrorToString adds an empty
        ' string. A missing row therefore adds no text at all.
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy, so the next SaveToDB inserts a new row with the
    ''' same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInputFeeID
        If lKey < 0 Then Return False
        ' If the row is already loaded, no database trip is needed. Dropping the key to -1 and
        ' marking New is enough. For example, ID 12 in status Data becomes ID -1 in status New.
        If lKey = lInputFeeID And lObjStatus = SysConst.SysObjStatusConstants.STS_Data Then
            lInputFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.STS_New
            Return True
        End If

        ' When a different row is loaded, lInputFeeID keeps that row's key while the status is
        ' New. GetInsertSQL leaves the key out, and SaveToDB overwrites it with the new key.
        If LoadFromDB(lKey) Then
            lObjStatus = SysConst.SysObjStatusConstants.STS_New
            Return True
        Else
            Return False
        End If
    End Function

    '   保存数据    将对象中的数据存入数据库
    '   输出：布尔值    是否成功
    Public Function SaveToDB() As Boolean

        On Error GoTo L1

        Dim bSucceed As Boolean
        Dim strSQLCurr As String

        If G_objService.DB_IsConnect Then

            ' This runs before the status check, so it also changes the field when the status is
            ' Data and nothing is written. The assignment does not go through ChangeObjStatus.
            cTaxAmount = CheckTaxRate(cTaxAmount)

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.STS_New 'New
                    strSQLCurr = GetInsertSQL()
                    ' Only a key above 0 counts as success. On failure lInputFeeID keeps the
                    ' returned value and the status stays New, so a retry tries the insert again.
                    lInputFeeID = G_objService.DB_GetInsertID(strSQLCurr, False)
                    If lInputFeeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.STS_Data 'Data
                        bSucceed = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.STS_DataChanged 'DataChanged
                    strSQLCurr = GetUpdateSQL()
                    ' The UPDATE targets lInputFeeID, so the key must still be the row's key from
                    ' the last load or insert.
                    If G_objService.DB_ExecUpdateSQL(strSQLCurr, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.STS_Data 'Data
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing has changed since the last load or save, so the method returns True
                ' without touching the database.
                Case SysConst.SysObjStatusConstants.STS_Data 'Data
                    '不操作
                    Return True

                ' Only Deleted falls here among the statuses used in this class, so an object
                ' marked Deleted cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bSucceed

L1:
        strErrorMsg &= ErrorToString()
        Return False

    End Function

    '   删除数据    将数据从库中删除
    '   输出：布尔值    是否成功
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' The key may be another row's key. This object is still cleared at the end whichever row
        ' is deleted.
        If lKey < 0 Then lKey = lInputFeeID

        If lKey < 0 Then
            Dim bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If

        Dim bSucceed As Boolean = False

        Dim strSQLCurr As String

        If G_objService.DB_IsConnect Then
            ' The key goes straight into the text; it is an Integer, so only digits and a sign can
            ' appear.
            strSQLCurr = "Delete TsInputFee Where InputFeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQLCurr, False) Then
                ' This status lasts only until ClearData below resets it to New. After a
                ' successful Delete the object therefore looks like a blank new record, and a
                ' later SaveToDB would insert defaults.
                lObjStatus = SysConst.SysObjStatusConstants.STS_Deleted 'Deleted
                bSucceed = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bSucceed = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This point is reached only after the delete succeeds; failure paths jumped to L1 and
        ' kept the object's data.
        ClearData()

        Return bSucceed

L1:

        strErrorMsg &= ErrorToString()
        Return False

    End Function

    '   装载数据    将数据库按主键读入对象
    '   输出：布尔值    是否成功
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        ' Reads one row by key into the fields without touching the status or lInputFeeID;
        ' LoadFromDB sets both. Returns False with no message when no row matches.
        On Error GoTo L0

        Dim bSucceed As Boolean
        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From TsInputFee Where InputFeeID = " & lKey, False)

        ' An empty result ends the method here with bSucceed False, before any field is touched.
        If rsTemp.EOF Then
            rsTemp.Close()
            bSucceed = False
            Exit Function
        Else
            bSucceed = True
        End If
        ' Each column is converted by a service helper: SB_MyVal for numbers, including the
        ' Decimal fields, SB_MyTrim for text and DB_MyDate for the date. A column missing from the
        ' table raises an error and goes to L0.
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        lInputFeeType = G_objService.SB_MyVal(rsTemp.Fields("InputFeeType").Value)
        strFeeGroupNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeGroupNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rsTemp.Fields("FeeTypeNo").Value)
        lCurrencyType = G_objService.SB_MyVal(rsTemp.Fields("CurrencyType").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsTemp.Fields("CreditDebitType").Value)
        lAccountType = G_objService.SB_MyVal(rsTemp.Fields("AccountType").Value)
        lFeePayType = G_objService.SB_MyVal(rsTemp.Fields("FeePayType").Value)
        lFeeObjectType = G_objService.SB_MyVal(rsTemp.Fields("FeeObjectType").Value)
        cUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice").Value)
        lUnitType = G_objService.SB_MyVal(rsTemp.Fields("UnitType").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rsTemp.Fields("ContainerTypeNo").Value)
        cDiscount = G_objService.SB_MyVal(rsTemp.Fields("Discount").Value)
        cMinFee = G_objService.SB_MyVal(rsTemp.Fields("MinFee").Value)
        lUnitType1 = G_objService.SB_MyVal(rsTemp.Fields("UnitType1").Value)
        cUnitPriceCC = G_objService.SB_MyVal(rsTemp.Fields("UnitPriceCC").Value)
        cTaxAmount = G_objService.SB_MyVal(rsTemp.Fields("TaxAmount").Value)
        cUnitPrice1 = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice1").Value)
        cUnitPrice2 = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice2").Value)
        cUnitPrice3 = G_objService.SB_MyVal(rsTemp.Fields("UnitPrice3").Value)
        strDefObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("DefObjectNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        dtValidDate = G_objService.DB_MyDate(rsTemp.Fields("ValidDate").Value)
        lLockFlag = G_objService.SB_MyVal(rsTemp.Fields("LockFlag").Value)
        strFeeRule = G_objService.SB_MyTrim(rsTemp.Fields("FeeRule").Value)
        lStkFromDayCount = G_objService.SB_MyVal(rsTemp.Fields("StkFromDayCount").Value)
        lStkToDayCount = G_objService.SB_MyVal(rsTemp.Fields("StkToDayCount").Value)
        lStkToDayCount = G_objService.SB_MyVal(rsTemp.Fields("StkToDayCount").Value)
        lCarType = G_objService.SB_MyVal(rsTemp.Fields("CarType").Value)
        cMaxFee = G_objService.SB_MyVal(rsTemp.Fields("MaxFee").Value)
        rsTemp.Close()

        Return bSucceed

L0:

        strErrorMsg &= ErrorToString()
        ' The recordset is closed only if it was opened and is still open. Fields assigned before
        ' the error keep their values here, but LoadFromDB's L1 then clears them all.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Return False

    End Function

    '   更新SQL语句，设置参数
    '   输出：更新语句
    Private Function GetUpdateSQL() As String

        Dim strSQLStr As String

        strSQLStr = "Update TsInputFee Set "
        strSQLStr = strSQLStr & "DeleteFlag=" & lDeleteFlag & ","
        strSQLStr = strSQLStr & "InputFeeType=" & lInputFeeType & ","
        strSQLStr = strSQLStr & "FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQLStr = strSQLStr & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQLStr = strSQLStr & "CurrencyType=" & lCurrencyType & ","
        strSQLStr = strSQLStr & "CreditDebitType=" & lCreditDebitType & ","
        strSQLStr = strSQLStr & "AccountType=" & lAccountType & ","
        strSQLStr = strSQLStr & "FeePayType=" & lFeePayType & ","
        strSQLStr = strSQLStr & "FeeObjectType=" & lFeeObjectType & ","
        strSQLStr = strSQLStr & "UnitPrice=" & cUnitPrice & ","
        strSQLStr = strSQLStr & "UnitType=" & lUnitType & ","
        strSQLStr = strSQLStr & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQLStr = strSQLStr & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQLStr = strSQLStr & "Discount=" & cDiscount & ","
        strSQLStr = strSQLStr & "MinFee=" & cMinFee & ","
        strSQLStr = strSQLStr & "UnitType1=" & lUnitType1 & ","
        strSQLStr = strSQLStr & "UnitPriceCC=" & cUnitPriceCC & ","
        strSQLStr = strSQLStr & "TaxAmount=" & cTaxAmount & ","
        strSQLStr = strSQLStr & "UnitPrice1=" & cUnitPrice1 & ","
        strSQLStr = strSQLStr & "UnitPrice2=" & cUnitPrice2 & ","
        strSQLStr = strSQLStr & "UnitPrice3=" & cUnitPrice3 & ","
        strSQLStr = strSQLStr & "DefObjectNo='" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        strSQLStr = strSQLStr & "ValidFlag=" & lValidFlag & ","
        ' For example, the default date from ClearData becomes '1900-01-01 00:00:00'.
        strSQLStr = strSQLStr & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLStr = strSQLStr & "LockFlag=" & lLockFlag & ","
        strSQLStr = strSQLStr & "FeeRule='" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        strSQLStr = strSQLStr & "StkFromDayCount=" & lStkFromDayCount & ","
        strSQLStr = strSQLStr & "StkToDayCount=" & lStkToDayCount & ","
        strSQLStr = strSQLStr & "CarType=" & lCarType & ","
        ' The last column has no trailing comma, so the Where clause follows directly.
        strSQLStr = strSQLStr & "MaxFee=" & cMaxFee & ""
        strSQLStr = strSQLStr & " Where InputFeeID=" & lInputFeeID

        Return strSQLStr

    End Function

    '   插入SQL语句，设置参数
    '   输出：插入语句
    Private Function GetInsertSQL() As String

        Dim strSQLStr As String

        strSQLStr = "Insert Into TsInputFee ("

        strSQLStr = strSQLStr & "DeleteFlag,"
        strSQLStr = strSQLStr & "InputFeeType,"
        strSQLStr = strSQLStr & "FeeGroupNo,"
        strSQLStr = strSQLStr & "FeeTypeNo,"
        strSQLStr = strSQLStr & "CurrencyType,"
        strSQLStr = strSQLStr & "CreditDebitType,"
        strSQLStr = strSQLStr & "AccountType,"
        strSQLStr = strSQLStr & "FeePayType,"
        strSQLStr = strSQLStr & "FeeObjectType,"
        strSQLStr = strSQLStr & "UnitPrice,"
        strSQLStr = strSQLStr & "UnitType,"
        strSQLStr = strSQLStr & "Note,"
        strSQLStr = strSQLStr & "ContainerTypeNo,"
        strSQLStr = strSQLStr & "Discount,"
        strSQLStr = strSQLStr & "MinFee,"
        strSQLStr = strSQLStr & "UnitType1,"
        strSQLStr = strSQLStr & "UnitPriceCC,"
        strSQLStr = strSQLStr & "TaxAmount,"
        strSQLStr = strSQLStr & "UnitPrice1,"
        strSQLStr = strSQLStr & "UnitPrice2,"
        strSQLStr = strSQLStr & "UnitPrice3,"
        strSQLStr = strSQLStr & "DefObjectNo,"
        strSQLStr = strSQLStr & "ValidFlag,"
        strSQLStr = strSQLStr & "ValidDate,"
        strSQLStr = strSQLStr & "LockFlag,"
        strSQLStr = strSQLStr & "FeeRule,"
        strSQLStr = strSQLStr & "StkFromDayCount,"
        strSQLStr = strSQLStr & "StkToDayCount,"
        strSQLStr = strSQLStr & "CarType,"
        strSQLStr = strSQLStr & "MaxFee"

        ' Values are matched to the column list by position, so both lists must keep the same
        ' order and the same count (30 here).
        strSQLStr = strSQLStr & ") Values("
        strSQLStr = strSQLStr & lDeleteFlag & ","
        strSQLStr = strSQLStr & lInputFeeType & ","
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strFeeGroupNo) & "',"
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQLStr = strSQLStr & lCurrencyType & ","
        strSQLStr = strSQLStr & lCreditDebitType & ","
        strSQLStr = strSQLStr & lAccountType & ","
        strSQLStr = strSQLStr & lFeePayType & ","
        strSQLStr = strSQLStr & lFeeObjectType & ","
        strSQLStr = strSQLStr & cUnitPrice & ","
        strSQLStr = strSQLStr & lUnitType & ","
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQLStr = strSQLStr & cDiscount & ","
        strSQLStr = strSQLStr & cMinFee & ","
        strSQLStr = strSQLStr & lUnitType1 & ","
        strSQLStr = strSQLStr & cUnitPriceCC & ","
        strSQLStr = strSQLStr & cTaxAmount & ","
        strSQLStr = strSQLStr & cUnitPrice1 & ","
        strSQLStr = strSQLStr & cUnitPrice2 & ","
        strSQLStr = strSQLStr & cUnitPrice3 & ","
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strDefObjectNo) & "',"
        strSQLStr = strSQLStr & lValidFlag & ","
        strSQLStr = strSQLStr & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQLStr = strSQLStr & lLockFlag & ","
        strSQLStr = strSQLStr & "'" & G_objService.SB_FormatSQLString(strFeeRule) & "',"
        strSQLStr = strSQLStr & lStkFromDayCount & ","
        strSQLStr = strSQLStr & lStkToDayCount & ","
        strSQLStr = strSQLStr & lCarType & ","
        strSQLStr = strSQLStr & cMaxFee & ""
        strSQLStr = strSQLStr & ")"

        Return strSQLStr

    End Function

    '   清空数据
    '   输出：无
    Public Sub ClearData()

        lObjStatus = SysConst.SysObjStatusConstants.STS_New 'New

        lInputFeeID = -1
        ' The defaults are not all zero: DeleteFlag starts at 1, UnitType at 3 and TaxAmount at
        ' 1000.
        lDeleteFlag = 1 '1
        lInputFeeType = 0 '0
        strFeeGroupNo = "" '''
        strFeeTypeNo = "" '''
        lCurrencyType = 0 '0
        lCreditDebitType = 0 '0
        lAccountType = 0 '0
        lFeePayType = 0 '0
        lFeeObjectType = 0 '0
        cUnitPrice = 0 '0
        lUnitType = 3
        strNote = "" '''
        strContainerTypeNo = "" '''
        cDiscount = 0 '0
        cMinFee = 0 '0
        lUnitType1 = 0 '0
        cUnitPriceCC = 0 '0
        cTaxAmount = 1000
        cUnitPrice1 = 0 '0
        cUnitPrice2 = 0 '0
        cUnitPrice3 = 0 '0
        strDefObjectNo = "" '''
        lValidFlag = 0 '0
        ' VB turns this string into a Date at midnight.
        dtValidDate = "1900-01-01"
        lLockFlag = 0 '0
        strFeeRule = "" '''
        lStkFromDayCount = 0
        lStkToDayCount = 0

        lCarType = 0

        cMaxFee = 0

    End Sub

    '   按缺省值清空
    '   输出：无
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    '   状态变化：由数据变成数据改变，其余不变
    '   输出：无
    Private Sub ChangeObjStatus()

        ' Only Data becomes DataChanged. New stays New, so edits before the first save still
        ' produce an INSERT. For example, a loaded row with UnitPrice set to 5 becomes
        ' DataChanged, SaveToDB runs the UPDATE, and the status returns to Data.
        Select Case lObjStatus

            Case SysConst.SysObjStatusConstants.STS_New 'New
                '不变

            Case SysConst.SysObjStatusConstants.STS_DataChanged 'DataChanged
                '不变

            Case SysConst.SysObjStatusConstants.STS_Data 'Data
                lObjStatus = SysConst.SysObjStatusConstants.STS_DataChanged 'DataChanged

            Case SysConst.SysObjStatusConstants.STS_Deleted 'Deleted
                '不变

        End Select

    End Sub


    Public Function InsertOrderFee(ByVal lKey As Integer, ByVal lNewOrderBillID As Integer, ByVal lNewHBillID As Integer, ByVal strNewFeeOjbectNo As String, _
                                   ByVal cNewUnit As Decimal, ByVal cNewUnitPrice As Decimal, ByVal cNewFeeAmount As Decimal, ByVal strNewMakingPersonNo As String) As Boolean


    End Function


End Class
