' Keeps one row of the FinVoucherFee table in memory as private fields, exposes each field as a
' property, and reads and writes the row through G_objService. A status value decides what saving
' does: ClearData sets it to New, LoadFromDB sets it to Load, and any property setter that changes
' a value moves Load to Modi through ChangeObjStatus. SaveToDB then issues the INSERT from
' GetInsertSQL for New, the UPDATE from GetUpdateSQL for Modi, and nothing for Load. SetService
' must be called with a connected service first, because every database method goes through
' G_objService.
Imports CalvoBex
Imports ADODB

''' <summary>
''' The constructor leaves an instance cleared and in New status, so saving an instance built only
''' through property setters inserts a row.
''' </summary>
Public Class FinVoucherFee
    Inherits SysBaseCargo

    'Value Class Variables:
    Private lObjStatus As SysConst.SysObjStatusConstants

    'Data Class Variables:
    Private strErrorMsg As String
    ''' <summary>
    ''' Holds the key used in the UPDATE and DELETE WHERE clauses. ClearData sets it to -1, and
    ''' LoadFromDB, CopyFromDB and Delete treat a negative value as no row. GetInsertSQL leaves it
    ''' out, and SaveToDB reads the inserted key back through DB_GetInsertID.
    ''' </summary>
    Private lVoucherFeeID As Int32
    ''' <summary>
    ''' ClearData sets this field to -1 rather than 0. OrderBillID, HBillID, OrderFeeID and
    ''' AccOverLogID get the same default.
    ''' </summary>
    Private lVoucherID As Int32
    ''' <summary>
    ''' ClearData sets each Date field to 1900-01-01. An unset date is therefore written to the
    ''' database as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    ''' <summary>
    ''' Both SQL builders append the Decimal fields without quotes, using Visual Basic's default
    ''' string conversion.
    ''' </summary>
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As Int32
    Private lCurrencyType As Int32
    Private strFeeNote As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strFinFeeTypeNo As String
    Private strFeeTypeName As String
    Private strFinFeeObjectNo As String
    Private strFeeOjbectName As String
    Private strRefCode As String
    Private lOrderBillID As Int32
    Private lHBillID As Int32
    Private strFentryCode As String
    Private lOrderFeeID As Int32
    Private cVouFeeAmount As Decimal
    Private lVouFeeOvrFlag As Int32
    Private dtVouFeeOverDate As Date
    Private strVouFeeOverPsnNo As String
    Private cVouCreditFee As Decimal
    Private cVouDebitFee As Decimal
    Private lAccOverLogID As Int32
    Private cVouExchRate As Decimal
    Private lVouFeeCurrType As Int32
    Private strInvoiceCode As String
    Private dtInvoiceDate As Date
    Private strSectionNo As String
    Private strVouDepartmentNo As String
    Private strVouSessionNo As String
    Private strVouUserNo As String
    Private strVouCostCenterNo As String
    Private strVouObjectNo As String
    Private lVouFromType As Int32
    Private lFinItemProjectType As Int32

#Region " BASIC FUNCTION "

    ''' <summary>
    ''' SetDefaultNew only calls ClearData, so a new instance has key -1, empty strings, zero
    ''' amounts and status New.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a service that reports itself connected is stored in G_objService. Otherwise the method
    ''' returns False and leaves any earlier service in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

#End Region

#Region " PUBLIC PROPERTY"

    ''' <summary>
    ''' The setter assigns the status directly, without ChangeObjStatus. Setting Load on an instance
    ''' with pending edits makes SaveToDB skip them, and setting New makes it insert again.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If (lObjStatus <> Value) Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read this after a False return. The text can also hold messages from earlier failed calls,
    ''' because nothing clears it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = Me.strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike every other setter, this one never calls ChangeObjStatus. Changing the key does not
    ''' mark the instance modified, but a later update or delete targets the new key.
    ''' </summary>
    Public Property VoucherFeeID() As Int32
        Get
            VoucherFeeID = lVoucherFeeID
        End Get
        Set(ByVal Value As Int32)
            lVoucherFeeID = Value
        End Set
    End Property


    ''' <summary>
    ''' Every setter below follows this pattern: it writes only when the value differs, then calls
    ''' ChangeObjStatus. Loaded instance example: setting VoucherID from 12 to 12 keeps status Load,
    ''' and setting it to 13 moves the status to Modi.
    ''' </summary>
    Public Property VoucherID() As Int32
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Int32)
            If (lVoucherID <> Value) Then
                lVoucherID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If (strFeeObjectNo <> Value) Then
                strFeeObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If (strFeeTypeNo <> Value) Then
                strFeeTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unit, UnitPrice and FeeAmount are stored independently. No setter here derives FeeAmount
    ''' from the other two.
    ''' </summary>
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            If (cUnit <> Value) Then
                cUnit = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If (cUnitPrice <> Value) Then
                cUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If (cFeeAmount <> Value) Then
                cFeeAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditDebitType() As Int32
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Int32)
            If (lCreditDebitType <> Value) Then
                lCreditDebitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Int32
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If (lCurrencyType <> Value) Then
                lCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeNote() As String
        Get
            FeeNote = strFeeNote
        End Get
        Set(ByVal Value As String)
            If (strFeeNote <> Value) Then
                strFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If (strClassNo <> Value) Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If (strDepartmentNo <> Value) Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If (dtLatestDate <> Value) Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If (strLatestPersonNo <> Value) Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinFeeTypeNo() As String
        Get
            FinFeeTypeNo = strFinFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If (strFinFeeTypeNo <> Value) Then
                strFinFeeTypeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeTypeName() As String
        Get
            FeeTypeName = strFeeTypeName
        End Get
        Set(ByVal Value As String)
            If (strFeeTypeName <> Value) Then
                strFeeTypeName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinFeeObjectNo() As String
        Get
            FinFeeObjectNo = strFinFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If (strFinFeeObjectNo <> Value) Then
                strFinFeeObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeOjbectName() As String
        Get
            FeeOjbectName = strFeeOjbectName
        End Get
        Set(ByVal Value As String)
            If (strFeeOjbectName <> Value) Then
                strFeeOjbectName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RefCode() As String
        Get
            RefCode = strRefCode
        End Get
        Set(ByVal Value As String)
            If (strRefCode <> Value) Then
                strRefCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData defaults this and the other ID-like Int32 fields to -1. A value of 0 written
    ''' through this setter is stored and saved as 0.
    ''' </summary>
    Public Property OrderBillID() As Int32
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If (lOrderBillID <> Value) Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Int32
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Int32)
            If (lHBillID <> Value) Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FentryCode() As String
        Get
            FentryCode = strFentryCode
        End Get
        Set(ByVal Value As String)
            If (strFentryCode <> Value) Then
                strFentryCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderFeeID() As Int32
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal Value As Int32)
            If (lOrderFeeID <> Value) Then
                lOrderFeeID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeAmount() As Decimal
        Get
            VouFeeAmount = cVouFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If (cVouFeeAmount <> Value) Then
                cVouFeeAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOvrFlag() As Int32
        Get
            VouFeeOvrFlag = lVouFeeOvrFlag
        End Get
        Set(ByVal Value As Int32)
            If (lVouFeeOvrFlag <> Value) Then
                lVouFeeOvrFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOverDate() As Date
        Get
            VouFeeOverDate = dtVouFeeOverDate
        End Get
        Set(ByVal Value As Date)
            If (dtVouFeeOverDate <> Value) Then
                dtVouFeeOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeOverPsnNo() As String
        Get
            VouFeeOverPsnNo = strVouFeeOverPsnNo
        End Get
        Set(ByVal Value As String)
            If (strVouFeeOverPsnNo <> Value) Then
                strVouFeeOverPsnNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouCreditFee() As Decimal
        Get
            VouCreditFee = cVouCreditFee
        End Get
        Set(ByVal Value As Decimal)
            If (cVouCreditFee <> Value) Then
                cVouCreditFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouDebitFee() As Decimal
        Get
            VouDebitFee = cVouDebitFee
        End Get
        Set(ByVal Value As Decimal)
            If (cVouDebitFee <> Value) Then
                cVouDebitFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccOverLogID() As Int32
        Get
            AccOverLogID = lAccOverLogID
        End Get
        Set(ByVal Value As Int32)
            If (lAccOverLogID <> Value) Then
                lAccOverLogID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouExchRate() As Decimal
        Get
            VouExchRate = cVouExchRate
        End Get
        Set(ByVal Value As Decimal)
            If (cVouExchRate <> Value) Then
                cVouExchRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFeeCurrType() As Int32
        Get
            VouFeeCurrType = lVouFeeCurrType
        End Get
        Set(ByVal Value As Int32)
            If (lVouFeeCurrType <> Value) Then
                lVouFeeCurrType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If (strInvoiceCode <> Value) Then
                strInvoiceCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceDate() As Date
        Get
            InvoiceDate = dtInvoiceDate
        End Get
        Set(ByVal Value As Date)
            If (dtInvoiceDate <> Value) Then
                dtInvoiceDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If (strSectionNo <> Value) Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouDepartmentNo() As String
        Get
            VouDepartmentNo = strVouDepartmentNo
        End Get
        Set(ByVal Value As String)
            If (strVouDepartmentNo <> Value) Then
                strVouDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouSessionNo() As String
        Get
            VouSessionNo = strVouSessionNo
        End Get
        Set(ByVal Value As String)
            If (strVouSessionNo <> Value) Then
                strVouSessionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouUserNo() As String
        Get
            VouUserNo = strVouUserNo
        End Get
        Set(ByVal Value As String)
            If (strVouUserNo <> Value) Then
                strVouUserNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouCostCenterNo() As String
        Get
            VouCostCenterNo = strVouCostCenterNo
        End Get
        Set(ByVal Value As String)
            If (strVouCostCenterNo <> Value) Then
                strVouCostCenterNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouObjectNo() As String
        Get
            VouObjectNo = strVouObjectNo
        End Get
        Set(ByVal Value As String)
            If (strVouObjectNo <> Value) Then
                strVouObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VouFromType() As Int32
        Get
            VouFromType = lVouFromType
        End Get
        Set(ByVal Value As Int32)
            If (lVouFromType <> Value) Then
                lVouFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinItemProjectType() As Int32
        Get
            FinItemProjectType = lFinItemProjectType
        End Get
        Set(ByVal Value As Int32)
            If (lFinItemProjectType <> Value) Then
                lFinItemProjectType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

#Region " PUBLIC FUNCTION "

    '**********************************************************
    '   DESCRIPTION: 
    '       Reset the record and load a Row from the database
    '   PARAMETER:
    '       ByVal lKey AS Int32   VoucherFeeID
    '       Key  = -1: Use VoucherFeeID Value
    '       Key <> -1: Use Key Value
    '   RETURN: TRUE : success
    '           FALSE: fail
    '**********************************************************
    Public Function LoadFromDB( _
        Optional ByVal lKey As Int32 = -1) As Boolean

        ' Any runtime error in this method jumps to ExitHandle. That path clears the instance and
        ' returns False.
        On Error GoTo ExitHandle

        Dim bResult As Boolean = False

        ' With the default argument of -1, the current key is used. A freshly cleared instance has
        ' key -1, so a call without an argument returns False at the next line. That return does
        ' not add to strErrorMsg.
        If lKey < 0 Then lKey = Me.lVoucherFeeID
        If lKey < 0 Then Return False

        ' LoadDataFromDB overwrites every data field except the key, which is copied here only
        ' after a row was found.
        If G_objService.DB_IsConnect() Then
            If Me.LoadDataFromDB(lKey) = True Then
                lVoucherFeeID = lKey
                bResult = True
            Else
                ' An empty result also ends up in ExitHandle. A missing key therefore clears the
                ' instance and resets it to New, as any other failure does.
                GoTo ExitHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ExitHandle
        End If

        ' Only a successful read reaches this line. Status Load means SaveToDB does nothing until
        ' a setter changes a value.
        lObjStatus = SysConst.SysObjStatusConstants.objsLoad
        Return bResult

ExitHandle:
        ' ClearData runs before the message is extended. A failed load therefore leaves the
        ' instance cleared and in New status, never half-filled from the failed row.
        Call Me.ClearData()
        ' On the no-row path no fixed message is assigned first. ErrorToString() output is
        ' appended to whatever strErrorMsg already held.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '**********************************************************
    '   DESCRIPTION: 
    '       Change status to New and change key to -1. So the record
    '       can be inserted as a new row if use SaveToDB() function.
    '   PARAMETER:
    '       Optional ByVal lKey AS Int32   VoucherFeeID
    '   RETURN: TRUE : success
    '           FALSE: fail
    '**********************************************************
    Public Function CopyFromDB( _
        Optional ByVal lKey As Int32 = -1) As Boolean

        ' As in LoadFromDB, a negative argument falls back to the current key, and a
        ' still-negative key returns False.
        If lKey < 0 Then lKey = Me.lVoucherFeeID
        If lKey < 0 Then Return False

        ' A record already loaded under the same key is not read again; as on the reload path, its
        ' key drops to -1 and its status flips to New. A record in Modi status with the same key
        ' is reloaded instead, so its unsaved edits are lost.
        If (lKey = Me.lVoucherFeeID) And _
                (lObjStatus = SysConst.SysObjStatusConstants.objsLoad) Then
            lVoucherFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.objsNew
            Return True
        End If

        ' If the load fails, LoadFromDB has already cleared the instance, so it is left in New
        ' status with default values.
        If LoadFromDB(lKey) = False Then Return False
        ' Dropping the key and setting New makes the next SaveToDB send GetInsertSQL. The loaded
        ' values go into a new row, and the source row is not touched.
        lVoucherFeeID = -1
        lObjStatus = SysConst.SysObjStatusConstants.objsNew
        Return True
    End Function

    '*******************************************************       
    '   DESCRIPTION: 
    '       Insert and update
    '   PARAMETER: None
    '   RETURN: TRUE : success
    '           FALSE: fail
    '*******************************************************
    Public Function SaveToDB() As Boolean

        Dim bResult As Boolean
        Dim strSQL As String

        ' Errors raised by the service calls or the SQL builders are caught and turned into a
        ' False return, with ErrorToString() output appended.
        On Error GoTo ExitHandle
        If G_objService.DB_IsConnect() Then

            ' Objects in Deleted status, or any value other than New, Modi or Load, fall to Case
            ' Else and fail without any SQL being sent.
            Select Case lObjStatus

                Case SysConst.SysObjStatusConstants.objsNew
                    ' The INSERT lists every column except VoucherFeeID.
                    strSQL = GetInsertSQL()
                    ' The returned value replaces the key before it is checked. After a failed
                    ' insert, the key holds whatever DB_GetInsertID returned, and the status stays
                    ' New.
                    lVoucherFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Any result of 0 or less counts as a failed insert.
                    If lVoucherFeeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.objsLoad
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ExitHandle
                    End If

                Case SysConst.SysObjStatusConstants.objsModi
                    ' The UPDATE's WHERE clause uses the current lVoucherFeeID. Changing
                    ' VoucherFeeID before saving redirects the update to that key.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' After a successful update, status returns to Load, so a second SaveToDB
                        ' without further edits sends nothing.
                        lObjStatus = SysConst.SysObjStatusConstants.objsLoad
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ExitHandle
                    End If

                ' An unchanged loaded record counts as saved, and no SQL is sent.
                Case SysConst.SysObjStatusConstants.objsLoad
                    bResult = True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ExitHandle

            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ExitHandle
        End If

        Return bResult

ExitHandle:
        ' Each failure path above assigns its fixed message before jumping here. ErrorToString()
        ' output is then appended to it.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '**********************************************************
    '   DESCRIPTION: 
    '       Delete data.
    '       According Input parameter lKey and Current lVoucherFeeID to
    '       delete data.
    '   PARAMETER:
    '       ByVal lKey AS Int32        VoucherFeeID
    '   RETURN: TRUE : success
    '           FALSE: fail
    '**********************************************************
    Public Function Delete( _
        Optional ByVal lKey As Int32 = -1) As Boolean

        Dim bResult As Boolean
        Dim strSQL As String

        On Error GoTo ExitHandle
        ' The key falls back to the current lVoucherFeeID. A negative result stops here with an
        ' assigned message, and nothing is read or deleted.
        If lKey < 0 Then lKey = lVoucherFeeID
        If lKey < 0 Then
            bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If

        ' This reads the row into the fields before deleting it, so in-memory edits are replaced
        ' by the stored values. lVoucherFeeID is not updated here. A key with no row returns False
        ' with its own message, and the instance is not cleared.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The connection is checked only after the read above, which already went through
        ' G_objService.
        If G_objService.DB_IsConnect() Then

            ' The key is appended as a bare number. For example, key 57 gives "Delete From
            ' FinVoucherFee Where VoucherFeeID= 57".
            strSQL = "Delete From FinVoucherFee " & _
                     "Where VoucherFeeID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The status is set to New here, and ClearData below sets it again while resetting
                ' every field and the key to -1.
                lObjStatus = SysConst.SysObjStatusConstants.objsNew
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ExitHandle
            End If

            bResult = True
        Else
            ' If the connection check fails, the fields read from the row stay in place, because
            ' the ClearData call below is skipped.
            strErrorMsg = "没有数据库联结!"
            GoTo ExitHandle
        End If

        ' Only a successful delete reaches ClearData. The instance can then be filled and saved as
        ' a new row.
        Call ClearData()
        Return bResult

ExitHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

#End Region

#Region " PRIVATE FUNCTION "

    '**********************************************************
    '   DESCRIPTION: 
    '       Load a record from table data
    '   PARAMETER:
    '       ByVal lKey AS Int32        在查询的主键Value
    '           
    '   RETURN: TRUE : success
    '           FALSE: fail
    '**********************************************************
    Private Function LoadDataFromDB( _
        ByVal lKey As Int32) As Boolean

        Dim bResult As Boolean
        Dim objRst As Recordset       '查询到的记录集

        ' Errors while reading jump to ErrorHandle. Fields assigned before the failing column keep
        ' their new values.
        On Error GoTo ErrorHandle
        ' The key is appended as a bare number. The second argument, False, is passed the same way
        ' as in the other service calls in this class.
        objRst = G_objService.DB_ExecSelectSQL( _
                "Select * From FinVoucherFee " & _
                "Where VoucherFeeID= " & lKey, False)

        ' No matching row returns False after closing the recordset. The fields keep their earlier
        ' values.
        If objRst.EOF = True Then
            bResult = False
            objRst.Close()
            Return bResult
        End If
        bResult = True

        ' Fields are read by column name from the first row, so the table must have every column
        ' named below. A missing name raises an error and ends in ErrorHandle.
        lVoucherID = G_objService.SB_MyVal(objRst.Fields("VoucherID").Value)
        ' Each column passes through a G_objService helper chosen by the field's type: SB_MyVal
        ' for numbers, DB_MyDate for dates and SB_MyTrim for strings.
        dtMakingDate = G_objService.DB_MyDate(objRst.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRst.Fields("MakingPersonNo").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(objRst.Fields("FeeObjectNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(objRst.Fields("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(objRst.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(objRst.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(objRst.Fields("FeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(objRst.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(objRst.Fields("CurrencyType").Value)
        strFeeNote = G_objService.SB_MyTrim(objRst.Fields("FeeNote").Value)
        strClassNo = G_objService.SB_MyTrim(objRst.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRst.Fields("DepartmentNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objRst.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRst.Fields("LatestPersonNo").Value)
        strFinFeeTypeNo = G_objService.SB_MyTrim(objRst.Fields("FinFeeTypeNo").Value)
        strFeeTypeName = G_objService.SB_MyTrim(objRst.Fields("FeeTypeName").Value)
        strFinFeeObjectNo = G_objService.SB_MyTrim(objRst.Fields("FinFeeObjectNo").Value)
        strFeeOjbectName = G_objService.SB_MyTrim(objRst.Fields("FeeOjbectName").Value)
        strRefCode = G_objService.SB_MyTrim(objRst.Fields("RefCode").Value)
        lOrderBillID = G_objService.SB_MyVal(objRst.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objRst.Fields("HBillID").Value)
        strFentryCode = G_objService.SB_MyTrim(objRst.Fields("FentryCode").Value)
        lOrderFeeID = G_objService.SB_MyVal(objRst.Fields("OrderFeeID").Value)
        cVouFeeAmount = G_objService.SB_MyVal(objRst.Fields("VouFeeAmount").Value)
        lVouFeeOvrFlag = G_objService.SB_MyVal(objRst.Fields("VouFeeOvrFlag").Value)
        dtVouFeeOverDate = G_objService.DB_MyDate(objRst.Fields("VouFeeOverDate").Value)
        strVouFeeOverPsnNo = G_objService.SB_MyTrim(objRst.Fields("VouFeeOverPsnNo").Value)
        cVouCreditFee = G_objService.SB_MyVal(objRst.Fields("VouCreditFee").Value)
        cVouDebitFee = G_objService.SB_MyVal(objRst.Fields("VouDebitFee").Value)
        lAccOverLogID = G_objService.SB_MyVal(objRst.Fields("AccOverLogID").Value)
        cVouExchRate = G_objService.SB_MyVal(objRst.Fields("VouExchRate").Value)
        lVouFeeCurrType = G_objService.SB_MyVal(objRst.Fields("VouFeeCurrType").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objRst.Fields("InvoiceCode").Value)
        dtInvoiceDate = G_objService.DB_MyDate(objRst.Fields("InvoiceDate").Value)
        strSectionNo = G_objService.SB_MyTrim(objRst.Fields("SectionNo").Value)
        strVouDepartmentNo = G_objService.SB_MyTrim(objRst.Fields("VouDepartmentNo").Value)
        strVouSessionNo = G_objService.SB_MyTrim(objRst.Fields("VouSessionNo").Value)
        strVouUserNo = G_objService.SB_MyTrim(objRst.Fields("VouUserNo").Value)
        strVouCostCenterNo = G_objService.SB_MyTrim(objRst.Fields("VouCostCenterNo").Value)
        strVouObjectNo = G_objService.SB_MyTrim(objRst.Fields("VouObjectNo").Value)
        lVouFromType = G_objService.SB_MyVal(objRst.Fields("VouFromType").Value)
        lFinItemProjectType = G_objService.SB_MyVal(objRst.Fields("FinItemProjectType").Value)

        ' The recordset is closed on the success path before returning. The Return keeps control
        ' from falling into ErrorHandle.
        objRst.Close()
        Return bResult
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' objRst is Nothing if DB_ExecSelectSQL itself failed. The recordset is closed only if it
        ' exists and is still open.
        If Not objRst Is Nothing Then
            If objRst.State = ObjectStateEnum.adStateOpen Then objRst.Close()
        End If
        Return False

    End Function

    '**********************************************************
    '   NAME: GetUpdateSQL
    '   DESCRIPTION: 
    '       Return a UPDATE SQL sentence
    '   PARAMETER:  void
    '   RETURN:Update SQL String
    '**********************************************************
    Public Function GetUpdateSQL() As String

        ' Builds the full UPDATE text from the current fields. Calling this method changes no
        ' state, and SaveToDB uses it for the Modi case.
        Dim strSQL As String

        strSQL = "Update FinVoucherFee Set "

        ' Every column is written back, not only the ones changed. Numeric values are appended
        ' without quotes, and each SET item ends with a comma except the last.
        strSQL = strSQL & "VoucherID =" & lVoucherID & ","

        ' Dates are quoted in yyyy-MM-dd HH:mm:ss form. A cleared date gives MakingDate
        ' ='1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & _
                        Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        ' String values pass through SB_FormatSQLString and are wrapped in single quotes. Every
        ' string column below follows this pattern.
        strSQL = strSQL & "MakingPersonNo ='" & _
                        G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & "FeeObjectNo ='" & _
                        G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"

        strSQL = strSQL & "FeeTypeNo ='" & _
                        G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"

        ' Decimal fields are appended as text with no quotes. For example, Unit 2.5 gives "Unit
        ' =2.5," under a culture whose decimal separator is a point.
        strSQL = strSQL & "Unit =" & cUnit & ","

        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","

        strSQL = strSQL & "FeeAmount =" & cFeeAmount & ","

        strSQL = strSQL & "CreditDebitType =" & lCreditDebitType & ","

        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","

        strSQL = strSQL & "FeeNote ='" & _
                        G_objService.SB_FormatSQLString(strFeeNote) & "',"

        strSQL = strSQL & "ClassNo ='" & _
                        G_objService.SB_FormatSQLString(strClassNo) & "',"

        strSQL = strSQL & "DepartmentNo ='" & _
                        G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "LatestDate ='" & _
                        Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "LatestPersonNo ='" & _
                        G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"

        strSQL = strSQL & "FinFeeTypeNo ='" & _
                        G_objService.SB_FormatSQLString(strFinFeeTypeNo) & "',"

        strSQL = strSQL & "FeeTypeName ='" & _
                        G_objService.SB_FormatSQLString(strFeeTypeName) & "',"

        strSQL = strSQL & "FinFeeObjectNo ='" & _
                        G_objService.SB_FormatSQLString(strFinFeeObjectNo) & "',"

        strSQL = strSQL & "FeeOjbectName ='" & _
                        G_objService.SB_FormatSQLString(strFeeOjbectName) & "',"

        strSQL = strSQL & "RefCode ='" & _
                        G_objService.SB_FormatSQLString(strRefCode) & "',"

        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","

        strSQL = strSQL & "HBillID =" & lHBillID & ","

        strSQL = strSQL & "FentryCode ='" & _
                        G_objService.SB_FormatSQLString(strFentryCode) & "',"

        strSQL = strSQL & "OrderFeeID =" & lOrderFeeID & ","

        strSQL = strSQL & "VouFeeAmount =" & cVouFeeAmount & ","

        strSQL = strSQL & "VouFeeOvrFlag =" & lVouFeeOvrFlag & ","

        strSQL = strSQL & "VouFeeOverDate ='" & _
                        Format(dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "VouFeeOverPsnNo ='" & _
                        G_objService.SB_FormatSQLString(strVouFeeOverPsnNo) & "',"

        strSQL = strSQL & "VouCreditFee =" & cVouCreditFee & ","

        strSQL = strSQL & "VouDebitFee =" & cVouDebitFee & ","

        strSQL = strSQL & "AccOverLogID =" & lAccOverLogID & ","

        strSQL = strSQL & "VouExchRate =" & cVouExchRate & ","

        strSQL = strSQL & "VouFeeCurrType =" & lVouFeeCurrType & ","

        strSQL = strSQL & "InvoiceCode ='" & _
                        G_objService.SB_FormatSQLString(strInvoiceCode) & "',"

        strSQL = strSQL & "InvoiceDate ='" & _
                        Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "SectionNo ='" & _
                        G_objService.SB_FormatSQLString(strSectionNo) & "',"

        strSQL = strSQL & "VouDepartmentNo ='" & _
                        G_objService.SB_FormatSQLString(strVouDepartmentNo) & "',"

        strSQL = strSQL & "VouSessionNo ='" & _
                        G_objService.SB_FormatSQLString(strVouSessionNo) & "',"

        strSQL = strSQL & "VouUserNo ='" & _
                        G_objService.SB_FormatSQLString(strVouUserNo) & "',"

        strSQL = strSQL & "VouCostCenterNo ='" & _
                        G_objService.SB_FormatSQLString(strVouCostCenterNo) & "',"

        strSQL = strSQL & "VouObjectNo ='" & _
                        G_objService.SB_FormatSQLString(strVouObjectNo) & "',"

        strSQL = strSQL & "VouFromType =" & lVouFromType & ","

        ' The last SET item has no trailing comma, so the WHERE clause can follow directly.
        strSQL = strSQL & "FinItemProjectType =" & lFinItemProjectType & ""

        ' The key is appended as a bare number. For example, key 57 gives "... FinItemProjectType
        ' =0 Where VoucherFeeID =57".
        strSQL = strSQL & " Where VoucherFeeID =" & lVoucherFeeID

        Return strSQL
    End Function

    '**********************************************************
    '   NAME: GetInsertSQL
    '   DESCRIPTION: 
    '       Return a INSERT SQL sentence
    '   PARAMETER:  void
    '   RETURN:SQL sentence in String
    '**********************************************************
    Public Function GetInsertSQL() As String

        ' Builds the INSERT text from the current fields. Calling this method changes no state,
        ' and SaveToDB uses it for the New case.
        Dim strSQL As String

        ' The column list holds 43 names, one for each data field except VoucherFeeID. The values
        ' after "Values(" follow the same order, so adding a column means adding it at the same
        ' place in both lists.
        strSQL = "Insert Into FinVoucherFee ("
        strSQL = strSQL & "VoucherID,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "FeeObjectNo,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "FeeNote,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "FinFeeTypeNo,"
        strSQL = strSQL & "FeeTypeName,"
        strSQL = strSQL & "FinFeeObjectNo,"
        strSQL = strSQL & "FeeOjbectName,"
        strSQL = strSQL & "RefCode,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "FentryCode,"
        strSQL = strSQL & "OrderFeeID,"
        strSQL = strSQL & "VouFeeAmount,"
        strSQL = strSQL & "VouFeeOvrFlag,"
        strSQL = strSQL & "VouFeeOverDate,"
        strSQL = strSQL & "VouFeeOverPsnNo,"
        strSQL = strSQL & "VouCreditFee,"
        strSQL = strSQL & "VouDebitFee,"
        strSQL = strSQL & "AccOverLogID,"
        strSQL = strSQL & "VouExchRate,"
        strSQL = strSQL & "VouFeeCurrType,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "InvoiceDate,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "VouDepartmentNo,"
        strSQL = strSQL & "VouSessionNo,"
        strSQL = strSQL & "VouUserNo,"
        strSQL = strSQL & "VouCostCenterNo,"
        strSQL = strSQL & "VouObjectNo,"
        strSQL = strSQL & "VouFromType,"
        strSQL = strSQL & "FinItemProjectType"
        ' Values follow the same quoting rules as GetUpdateSQL. Numbers are appended bare, dates
        ' are quoted in yyyy-MM-dd HH:mm:ss form, and strings go through SB_FormatSQLString inside
        ' single quotes.
        strSQL = strSQL & ") Values("

        ' A cleared VoucherID of -1 is inserted as -1 unless the caller sets it first.
        strSQL = strSQL & lVoucherID & ","

        ' An unset MakingDate is inserted as '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & _
                Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"

        ' The three Decimal values use the same bare conversion as in the UPDATE. A cleared
        ' instance inserts 0 for each of them.
        strSQL = strSQL & cUnit & ","

        strSQL = strSQL & cUnitPrice & ","

        strSQL = strSQL & cFeeAmount & ","

        strSQL = strSQL & lCreditDebitType & ","

        strSQL = strSQL & lCurrencyType & ","

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFeeNote) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strClassNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "'" & _
                Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFinFeeTypeNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFeeTypeName) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFinFeeObjectNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFeeOjbectName) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strRefCode) & "',"

        strSQL = strSQL & lOrderBillID & ","

        strSQL = strSQL & lHBillID & ","

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strFentryCode) & "',"

        strSQL = strSQL & lOrderFeeID & ","

        strSQL = strSQL & cVouFeeAmount & ","

        strSQL = strSQL & lVouFeeOvrFlag & ","

        strSQL = strSQL & "'" & _
                Format(dtVouFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouFeeOverPsnNo) & "',"

        strSQL = strSQL & cVouCreditFee & ","

        strSQL = strSQL & cVouDebitFee & ","

        strSQL = strSQL & lAccOverLogID & ","

        strSQL = strSQL & cVouExchRate & ","

        strSQL = strSQL & lVouFeeCurrType & ","

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strInvoiceCode) & "',"

        strSQL = strSQL & "'" & _
                Format(dtInvoiceDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strSectionNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouDepartmentNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouSessionNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouUserNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouCostCenterNo) & "',"

        strSQL = strSQL & "'" & _
                G_objService.SB_FormatSQLString(strVouObjectNo) & "',"

        strSQL = strSQL & lVouFromType & ","

        ' The last value has no trailing comma, so the closing parenthesis can follow directly.
        strSQL = strSQL & lFinItemProjectType & ""

        ' The finished text has the form "Insert Into FinVoucherFee
        ' (VoucherID,...,FinItemProjectType) Values(...)" with 43 values.
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    '**********************************************************
    '   DESCRIPTION: 
    '       Set all variables of current record are empty value.
    '   PARAMETER: Optional ByVal bCopy AS Boolean (not used)
    '   RETURN: void
    '**********************************************************
    Public Sub ClearData( _
        Optional ByVal bCopy As Boolean = False)


        ' Resetting to New means a later SaveToDB inserts rather than updates. LoadFromDB and
        ' Delete rely on this after a failure or a delete.
        lObjStatus = SysConst.SysObjStatusConstants.objsNew

        ' A key of -1 makes LoadFromDB, CopyFromDB and Delete refuse a call without an argument
        ' until a key is set or loaded.
        lVoucherFeeID = -1
        ' ID-like fields (VoucherID, OrderBillID, HBillID, OrderFeeID, AccOverLogID) are reset to
        ' -1. Amounts, types and flags are reset to 0.
        lVoucherID = -1
        ' The same fixed date is used for all four Date fields. It is what SaveToDB writes when no
        ' date was set.
        dtMakingDate = CDate("1900-01-01")
        ' Strings are reset to empty, not Nothing, so the SQL builders always have text to pass to
        ' SB_FormatSQLString.
        strMakingPersonNo = ""
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        lCreditDebitType = 0
        lCurrencyType = 0
        strFeeNote = ""
        strClassNo = ""
        strDepartmentNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        strFinFeeTypeNo = ""
        strFeeTypeName = ""
        strFinFeeObjectNo = ""
        strFeeOjbectName = ""
        strRefCode = ""
        lOrderBillID = -1
        lHBillID = -1
        strFentryCode = ""
        lOrderFeeID = -1
        cVouFeeAmount = 0
        lVouFeeOvrFlag = 0
        dtVouFeeOverDate = CDate("1900-01-01")
        strVouFeeOverPsnNo = ""
        cVouCreditFee = 0
        cVouDebitFee = 0
        lAccOverLogID = -1
        ' VouExchRate is reset to 0 like the other amounts. This class does not check it or use it
        ' in any calculation.
        cVouExchRate = 0
        lVouFeeCurrType = 0
        strInvoiceCode = ""
        dtInvoiceDate = CDate("1900-01-01")
        strSectionNo = ""
        strVouDepartmentNo = ""
        strVouSessionNo = ""
        strVouUserNo = ""
        strVouCostCenterNo = ""
        strVouObjectNo = ""
        lVouFromType = 0
        lFinItemProjectType = 0

    End Sub

#End Region

#Region " EVENT & PRIVATE FUNCTION "

    '*******************************************************       
    '   DESCRIPTION: 
    '       Change lObjectStatus as New status.
    '   PARAMETER:  none
    '   RETURN: none
    '*******************************************************
    Private Sub SetDefaultNew()
        ' Used only by the constructor. It sets status New and default field values through
        ' ClearData.
        Call Me.ClearData()
    End Sub

    '*******************************************************       
    '   DESCRIPTION: 
    '       Change status to Update status
    '   PARAMETER: None
    '   RETURN: none
    '*******************************************************
    Private Sub ChangeObjStatus()

        ' Called by every setter except VoucherFeeID, and only when the value actually changed.
        Select Case lObjStatus

            ' A new record stays New, so its edits are still saved by the INSERT path.
            Case SysConst.SysObjStatusConstants.objsNew
                'DO NOTHING

            Case SysConst.SysObjStatusConstants.objsModi
                'DO NOTHING

            Case SysConst.SysObjStatusConstants.objsLoad
                ' Only a loaded, unchanged record changes status here. This is what makes SaveToDB
                ' send GetUpdateSQL instead of doing nothing.
                lObjStatus = SysConst.SysObjStatusConstants.objsModi

            ' A Deleted record stays Deleted, so SaveToDB goes to its Case Else error even after
            ' edits.
            Case SysConst.SysObjStatusConstants.objsDeleted
                'DO NOTHING

        End Select

    End Sub

#End Region

End Class
