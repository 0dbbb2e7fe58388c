' Maps one row of the SvcInvoiceFee table to an object with typed properties, and loads, inserts,
' updates and deletes that row through the G_objService database service. lObjStatus is the shared
' state. Property setters move it from Ready to Modified. LoadFromDB sets it to Ready. SaveToDB
' reads it to choose between an INSERT built by GetInsertSQL and an UPDATE built by GetUpdateSQL.
' Every successful save or delete then calls UpdateInvo, which has SvcInvoice run
' CheckAccountTotalFee for the parent invoice. SetService must have stored a connected service
' before any database method runs.
Imports CalvoBex
Public Class SvcInvoiceFee
    Inherits SysBaseCargo

#Region "定义本类全局变量"

    ''' <summary>
    ''' SaveToDB acts on this status: Add inserts, Modified updates, Ready does nothing, and any
    ''' other value fails. Setters only ever change Ready to Modified.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failures append to this text. Neither ClearData nor the start of each method resets it, so
    ''' it can still hold messages from earlier failures.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A value of -1 means no database row. LoadFromDB, CopyFromDB and Delete fall back to this key
    ''' when they get no argument, and an insert sets it to the new identity.
    ''' </summary>
    Private lInvoiceFeeID As Integer
    Private lInvoiceID As Integer
    Private strFeeTypeNo As String
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private strFeeNote As String
    Private cPrintAmount As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private cTaxAmount As Decimal
    Private strPrintFeeName As String
    Private strBLCode As String
    Private lUnitType As Integer

#End Region
    Sub New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' Stores the service only when its connection is open. On False the previous G_objService is
    ''' kept and the database methods keep using it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '透明属性

#Region "外部属性"
    ''' <summary>
    ''' The setter writes the status directly and does not go through ChangeObjStatus. A new object
    ''' stays NewObject through every property assignment, so the caller must set Add here before
    ''' SaveToDB will insert it.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If Not lObjStatus = Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get

    End Property
    Public Property InvoiceFeeID() As Integer
        Get
            Return lInvoiceFeeID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not mark the object Modified. Changing only
            ' the key never makes SaveToDB write anything.
            lInvoiceFeeID = Value
        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value leaves the status alone. A Ready object stays Ready, and
            ' SaveToDB skips the database.
            If Not lInvoiceID = Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            Return strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            ' The VB string <> operator treats Nothing and "" as equal, so assigning Nothing over
            ' an empty field does not mark a change.
            If strFeeTypeNo <> Value Then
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
            If cUnit <> Value Then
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
            If cUnitPrice <> Value Then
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
            If cFeeAmount <> Value Then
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
            If Not lCreditDebitType = Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeNote() As String
        Get
            Return strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote <> Value Then
                strFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintAmount() As Decimal
        Get
            Return cPrintAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPrintAmount <> Value Then
                cPrintAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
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
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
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
    Public Property PrintFeeName() As String
        Get
            Return strPrintFeeName
        End Get
        Set(ByVal Value As String)
            If strPrintFeeName <> Value Then
                strPrintFeeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BLCode() As String
        Get
            Return strBLCode
        End Get
        Set(ByVal Value As String)
            If strBLCode <> Value Then
                strBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If Not lUnitType = Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region


#Region "外部数据交换函数"
    ''' <summary>
    ''' With the default -1 the current InvoiceFeeID is reloaded. On success the fields hold the row
    ''' and the status is Ready.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lInvoiceFeeID
        End If

        ' A negative key returns False here, before the error path, so the existing field values
        ' are kept.
        If lKey < 0 Then
            Return False
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the row has been read, so a failed load never
                ' leaves a mismatched ID.
                lInvoiceFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.Ready
        Exit Function
' Any failure resets every field through ClearData, leaving NewObject with ID -1, so partly read
' data is discarded.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    '******************************************************************************
    ' Purpose: Copy数据库数据到本地对象,只有数据库连结正常的情况下，此函数不改变本地对象。
    ' Accepts:lKey :数据主键,正数.如果未输入键值,使用当前的编号.
    ' Returns: 成功: True; 失败: False
    '******************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lInvoiceFeeID
        If lKey < 0 Then Return False

        ' If the object already holds this row in Ready state, it is detached without a second
        ' query.
        If lKey = lInvoiceFeeID And lObjStatus = SysConst.SysObjStatusConstants.Ready Then
            ' Setting the ID to -1 and the status to RS_VOID keeps the loaded values but cuts the
            ' link to the source row. SaveToDB rejects RS_VOID, so the caller sets ObjStatus to
            ' Add to save the copy as a new row.
            lInvoiceFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.RS_VOID
            Return True
        End If

        If LoadFromDB(lKey) Then
            lInvoiceFeeID = -1
            lObjStatus = SysConst.SysObjStatusConstants.RS_VOID
            Return True
        Else
            Return False
        End If
    End Function
    '******************************************************************************
    ' Purpose: 当本地对象状态为新增时调用Insert函数,状态为Modified时调用Update函数
    ' Accepts:
    ' Returns: 成功: True; 失败: False
    ' Calls: GetInsertSQL; GetUpdateSQL
    '******************************************************************************
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' The tax value passes through CheckTaxRate before either SQL string is built, so both
            ' insert and update write the checked value.
            cTaxAmount = CheckTaxRate(cTaxAmount)
            ' Example: LoadFromDB gives Ready. Setting Unit from 0 to 2 gives Modified, which
            ' selects the UPDATE branch and returns to Ready on success.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.Add
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the new row's ID. Only a positive value counts as
                    ' success, and the object then stays bound to that row.
                    lInvoiceFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInvoiceFeeID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.Ready
                        SaveToDB = True
                        ' This runs only after the write has succeeded, so the parent invoice is
                        ' checked against data already stored.
                        UpdateInvo()
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.Ready
                        SaveToDB = True
                        UpdateInvo()
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.Ready
                    SaveToDB = True
                ' NewObject, Deleted and RS_VOID all end up here. Example: ClearData followed by
                ' property sets is still NewObject, and this branch fails.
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

    '******************************************************************************
    ' Purpose: 删除对象数据，包括数据库记录和本地对象.可继续使用.
    ' Inputs: 如果未输入键值,可使用lInvoiceFeeID键值
    ' Returns: 成功: True; 失败: False,strErrorMessage包含错误信息
    ' Calls:
    '******************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lInvoiceFeeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The load fills lInvoiceID, so UpdateInvo after the delete can reach the parent invoice.
        ' Its return value is not used.
        LoadFromDB(lKey)

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is numeric, so it is concatenated straight into the statement.
            strSQL = "Delete SvcInvoiceFee Where InvoiceFeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.Deleted
                Delete = True
                UpdateInvo()
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the fields are cleared and the status goes back to NewObject,
        ' so the object can be reused for another fee.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

#Region "内部函数"
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset

        ' The key is the primary key, so at most the first row of the result is read.
        rs = G_objService.DB_ExecSelectSQL("Select * From SvcInvoiceFee Where InvoiceFeeID = " & lKey, False)

        ' An empty result returns False. The caller, LoadFromDB, then clears the object.
        If rs.EOF Then
            LoadDataFromDB = False
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Each column passes through the service's conversion helpers before it is assigned to the
        ' matching field. The fields are written directly, so lObjStatus is left unchanged.
        lInvoiceID = G_objService.SB_MyVal(rs.Fields.Item("InvoiceID").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rs.Fields.Item("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(rs.Fields.Item("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(rs.Fields.Item("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(rs.Fields.Item("FeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rs.Fields.Item("CreditDebitType").Value)
        strFeeNote = G_objService.SB_MyTrim(rs.Fields.Item("FeeNote").Value)
        cPrintAmount = G_objService.SB_MyVal(rs.Fields.Item("PrintAmount").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields.Item("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields.Item("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rs.Fields.Item("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rs.Fields.Item("LatestPersonNo").Value)
        cTaxAmount = G_objService.SB_MyVal(rs.Fields.Item("TaxAmount").Value)
        strPrintFeeName = G_objService.SB_MyTrim(rs.Fields.Item("PrintFeeName").Value)
        strBLCode = G_objService.SB_MyTrim(rs.Fields.Item("BLCode").Value)
        lUnitType = G_objService.SB_MyVal(rs.Fields.Item("UnitType").Value)
        rs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, because the error may
        ' have come before or after the query.
        If Not rs Is Nothing AndAlso rs.State <> ADODB.ObjectStateEnum.adStateClosed Then rs.Close()
        Return False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcInvoiceFee Set "
        strSQL = strSQL & "InvoiceID=" & lInvoiceID & ","
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & "PrintAmount=" & cPrintAmount & ","
        ' Dates are written as fixed-format text, so the string does not depend on the regional
        ' date settings.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate is stamped with the service's current time, not dtLatestDate. The LatestDate
        ' property therefore has no effect on the stored value.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "TaxAmount=" & cTaxAmount & ","
        strSQL = strSQL & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "'"
        ' This relies on lInvoiceFeeID holding the loaded row's ID. With -1 the statement matches
        ' no row.
        strSQL = strSQL & " Where InvoiceFeeID=" & lInvoiceFeeID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list leaves out InvoiceFeeID so the database assigns it, and SaveToDB reads it
    ''' back through DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcInvoiceFee ("
        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "FeeNote,"
        strSQL = strSQL & "PrintAmount,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "PrintFeeName,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "BLCode"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cFeeAmount & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & cPrintAmount & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' On insert LatestDate gets the service time, the same as on update.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        ' On insert LatestPersonNo comes from the service parameter LG_GetParaStr(101), not from
        ' the LatestPersonNo property. The property value is written only by later updates.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "',"
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its defaults and the status to NewObject. The constructor, failed
    ''' loads and deletes all use it. The bCopy argument is not read.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.NewObject
        lInvoiceFeeID = -1
        lInvoiceID = -1
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        ' CreditDebitType starts at 1 and TaxAmount at 1000, not 0, so a new object saved without
        ' setting them stores these values.
        lCreditDebitType = 1
        strFeeNote = ""
        cPrintAmount = 0
        ' The string literal is converted to a Date, which serves as the unset date marker.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        cTaxAmount = 1000
        strPrintFeeName = ""
        strBLCode = ""
        lUnitType = 0
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Ready changes, to Modified. NewObject, Modified, Deleted, and states not listed such as
    ''' Add and RS_VOID, are left as they are, so a pending insert stays an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NewObject
                'Continue
            Case SysConst.SysObjStatusConstants.Modified
                'Continue
            Case SysConst.SysObjStatusConstants.Ready
                lObjStatus = SysConst.SysObjStatusConstants.Modified
            Case SysConst.SysObjStatusConstants.Deleted
                'Continue
        End Select
    End Sub
    ''' <summary>
    ''' Opens a fresh SvcInvoice on the same service and asks it to run CheckAccountTotalFee for
    ''' this fee's invoice. Fees with no invoice (lInvoiceID of -1 after ClearData) are skipped.
    ''' </summary>
    Private Sub UpdateInvo()
        Dim objInvo As New SvcInvoice
        objInvo.SetService(G_objService)
        If lInvoiceID > 0 Then
            objInvo.CheckAccountTotalFee(lInvoiceID)
        End If
    End Sub
#End Region

End Class
