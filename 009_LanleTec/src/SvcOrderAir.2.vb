' Holds one row of the SvcOrderAir table in memory and moves it to and from the database through
' the shared G_objService server object. The property setters mark the object dirty through
' ChangeObjStatus. LoadFromDB reads a row and leaves the object in INIT. SaveToDB then uses the
' status to pick an INSERT for NEW, an UPDATE for UPDATE, or no database call for INIT. SetService
' must first supply a connected server, because every load, save and delete goes through
' G_objService. CopyFromDB loads a row but detaches it as NEW, so the next save inserts a
' duplicate under a fresh key.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderAir
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, UPDATE rewrites the row keyed by lOrderAirID, INIT skips the
    ''' database, and any other value is an error. LoadFromDB, SaveToDB, Delete and ClearData set it
    ''' directly; the setters only move it through ChangeObjStatus.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Specific failure messages replace this text, while every ErrHandler appends ErrorToString()
    ''' to it. No method clears it on success, so a message from an earlier failure can still be
    ''' read after a later call succeeds.
    ''' </summary>
    Dim strErrorMsg As String

    'Prop Fields
    Dim lOrderAirID As Integer
    ''' <summary>
    ''' Integer code fields use -1 for "not set" after ClearData, and 0 is a legal value here.
    ''' </summary>
    Dim lCurrencyType As Integer
    ''' <summary>
    ''' The Decimal amounts reset to 0. They are written into SQL unquoted, while every String field
    ''' is quoted.
    ''' </summary>
    Dim cMBLWeightCount As Decimal
    Dim cFeeUnitPrice As Decimal
    Dim strOtherFeeNote As String
    Dim cOtherFeeTotal As Decimal
    Dim lFreightPayType As Integer
    Dim lOtherPayType As Integer
    Dim strIATACode As String
    Dim strAirAccCode As String
    Dim strRateClass As String
    Dim strPPWT As String
    Dim strCCWT As String
    Dim strPPValue As String
    Dim strCCValue As String
    Dim strPPTax As String
    Dim strCCTax As String
    Dim strPPAgent As String
    Dim strCCAgent As String
    Dim strPPCarrier As String
    Dim strCCCarrier As String
    Dim strPPTotal As String
    Dim strCCTotal As String
    Dim strValueCarr As String
    Dim strValueCust As String
    Dim strValueInsu As String
    Dim strTo1 As String
    Dim strBy1 As String
    Dim strTo2 As String
    Dim strBy2 As String
    Dim lOtherCurrencyType As Integer
    ''' <summary>
    ''' Stored as given; nothing in this class derives it from MBLWeightCount and FeeUnitPrice.
    ''' </summary>
    Dim cFreightFeeTotal As Decimal


    ''' <summary>
    ''' ClearData leaves a fresh object in NEW with OrderAirID -1, so its first SaveToDB performs an
    ''' INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' The server is stored only if it reports a live connection. On False the previously stored
    ''' G_objService, if any, stays in use. objSvc is passed ByRef but never reassigned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Lets callers force a status without validation, for example setting UPDATE to make SaveToDB
    ''' rewrite an unchanged row. Setting DELETE or an unknown value makes SaveToDB fail with the
    ''' state error.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property


    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters this one does not call ChangeObjStatus. Assigning a key only
    ''' chooses the row that LoadFromDB(), Delete() and the UPDATE's WHERE clause target; it does
    ''' not mark the object dirty.
    ''' </summary>
    Public Property OrderAirID() As Integer
        Get
            Return lOrderAirID
        End Get
        Set(ByVal value As Integer)
            lOrderAirID = value
        End Set
    End Property


    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal value As Integer)
            ' The inequality guard keeps an unchanged assignment from flipping INIT to UPDATE.
            ' Re-entering the loaded value therefore still lets SaveToDB skip the database.
            If lCurrencyType <> value Then
                lCurrencyType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MBLWeightCount() As Decimal
        Get
            Return cMBLWeightCount
        End Get
        Set(ByVal value As Decimal)
            If cMBLWeightCount <> value Then
                cMBLWeightCount = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FeeUnitPrice() As Decimal
        Get
            Return cFeeUnitPrice
        End Get
        Set(ByVal value As Decimal)
            If cFeeUnitPrice <> value Then
                cFeeUnitPrice = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OtherFeeNote() As String
        Get
            Return strOtherFeeNote
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over an
            ' empty note does not mark the object dirty or change the field.
            If strOtherFeeNote <> value Then
                strOtherFeeNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OtherFeeTotal() As Decimal
        Get
            Return cOtherFeeTotal
        End Get
        Set(ByVal value As Decimal)
            If cOtherFeeTotal <> value Then
                cOtherFeeTotal = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FreightPayType() As Integer
        Get
            Return lFreightPayType
        End Get
        Set(ByVal value As Integer)
            If lFreightPayType <> value Then
                lFreightPayType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OtherPayType() As Integer
        Get
            Return lOtherPayType
        End Get
        Set(ByVal value As Integer)
            If lOtherPayType <> value Then
                lOtherPayType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property IATACode() As String
        Get
            Return strIATACode
        End Get
        Set(ByVal value As String)
            If strIATACode <> value Then
                strIATACode = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property AirAccCode() As String
        Get
            Return strAirAccCode
        End Get
        Set(ByVal value As String)
            If strAirAccCode <> value Then
                strAirAccCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property RateClass() As String
        Get
            Return strRateClass
        End Get
        Set(ByVal value As String)
            If strRateClass <> value Then
                strRateClass = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPWT() As String
        Get
            Return strPPWT
        End Get
        Set(ByVal value As String)
            If strPPWT <> value Then
                strPPWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCWT() As String
        Get
            Return strCCWT
        End Get
        Set(ByVal value As String)
            If strCCWT <> value Then
                strCCWT = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPValue() As String
        Get
            Return strPPValue
        End Get
        Set(ByVal value As String)
            If strPPValue <> value Then
                strPPValue = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCValue() As String
        Get
            Return strCCValue
        End Get
        Set(ByVal value As String)
            If strCCValue <> value Then
                strCCValue = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPTax() As String
        Get
            Return strPPTax
        End Get
        Set(ByVal value As String)
            If strPPTax <> value Then
                strPPTax = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCTax() As String
        Get
            Return strCCTax
        End Get
        Set(ByVal value As String)
            If strCCTax <> value Then
                strCCTax = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPAgent() As String
        Get
            Return strPPAgent
        End Get
        Set(ByVal value As String)
            If strPPAgent <> value Then
                strPPAgent = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCAgent() As String
        Get
            Return strCCAgent
        End Get
        Set(ByVal value As String)
            If strCCAgent <> value Then
                strCCAgent = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPCarrier() As String
        Get
            Return strPPCarrier
        End Get
        Set(ByVal value As String)
            If strPPCarrier <> value Then
                strPPCarrier = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCCarrier() As String
        Get
            Return strCCCarrier
        End Get
        Set(ByVal value As String)
            If strCCCarrier <> value Then
                strCCCarrier = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property PPTotal() As String
        Get
            Return strPPTotal
        End Get
        Set(ByVal value As String)
            If strPPTotal <> value Then
                strPPTotal = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CCTotal() As String
        Get
            Return strCCTotal
        End Get
        Set(ByVal value As String)
            If strCCTotal <> value Then
                strCCTotal = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ValueCarr() As String
        Get
            Return strValueCarr
        End Get
        Set(ByVal value As String)
            If strValueCarr <> value Then
                strValueCarr = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ValueCust() As String
        Get
            Return strValueCust
        End Get
        Set(ByVal value As String)
            If strValueCust <> value Then
                strValueCust = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ValueInsu() As String
        Get
            Return strValueInsu
        End Get
        Set(ByVal value As String)
            If strValueInsu <> value Then
                strValueInsu = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property To1() As String
        Get
            Return strTo1
        End Get
        Set(ByVal value As String)
            If strTo1 <> value Then
                strTo1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property By1() As String
        Get
            Return strBy1
        End Get
        Set(ByVal value As String)
            If strBy1 <> value Then
                strBy1 = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property To2() As String
        Get
            Return strTo2
        End Get
        Set(ByVal value As String)
            If strTo2 <> value Then
                strTo2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property By2() As String
        Get
            Return strBy2
        End Get
        Set(ByVal value As String)
            If strBy2 <> value Then
                strBy2 = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OtherCurrencyType() As Integer
        Get
            Return lOtherCurrencyType
        End Get
        Set(ByVal value As Integer)
            If lOtherCurrencyType <> value Then
                lOtherCurrencyType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property FreightFeeTotal() As Decimal
        Get
            Return cFreightFeeTotal
        End Get
        Set(ByVal value As Decimal)
            If cFreightFeeTotal <> value Then
                cFreightFeeTotal = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Omitting lKey (default -1) reloads the row for the current OrderAirID. On success every
    ''' field is overwritten from the database and any unsaved edits are lost.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        Dim bSuccess As Boolean

        On Error GoTo ErrHandler
        ' A brand-new object has OrderAirID -1, so LoadFromDB() with no argument returns False at
        ' once, without clearing data or setting a message.
        If lKey < 0 Then lKey = lOrderAirID
        If lKey < 0 Then Return False

        bSuccess = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB writes the fields directly, bypassing the setters, so the status is
            ' left alone until it is set to INIT below.
            If LoadDataFromDB(lKey) Then
                lOrderAirID = lKey
                bSuccess = True
            Else
                ' A missing row reaches the handler, which wipes the object. A failed load never
                ' leaves the previous row's values behind.
                GoTo ErrHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If

        ' INIT marks the object as an exact image of the stored row. Later setter calls turn it
        ' into UPDATE.
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_INIT
        Return bSuccess

' ClearData runs here so that fields partly filled before an exception do not survive. The object
' comes back as NEW with key -1.
ErrHandler:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False
    End Function


    ''' <summary>
    ''' Produces an unsaved copy of an existing row. After success the key is -1 and the status is
    ''' NEW, so SaveToDB inserts a new row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = (-1)) As Boolean
        Dim bSuccess As Boolean

        If lKey < 0 Then lKey = lOrderAirID
        If lKey < 0 Then Return False

        ' The object already holds that row unchanged, so the in-memory fields are reused without
        ' a second read. As on the reload path, OrderAirID is detached from the source row.
        If lKey = lOrderAirID And lObjStatus = SysObjStatusConstants.OBJ_STATUS_INIT Then
            lOrderAirID = (-1)
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
            Return True
        End If

        ' Any other case, including the same key in UPDATE state, rereads the row. For example, if
        ' the object holds row 12 with unsaved edits, CopyFromDB(12) discards those edits before
        ' detaching. On failure LoadFromDB has already cleared the object and set the message.
        bSuccess = LoadFromDB(lKey)
        If bSuccess Then
            lOrderAirID = (-1)
            lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns True when nothing needed saving (INIT). Status changes happen only after the
    ''' database call reports success.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bSuccess As Boolean
        Dim lNewID As Integer
        Dim strSQL As String

        On Error GoTo ErrHandler

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                'Add New Record
                Case SysObjStatusConstants.OBJ_STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key. A result of 0 or
                    ' less counts as failure and the status stays NEW, so a retry inserts again
                    ' rather than updating.
                    lNewID = G_objService.DB_GetInsertID(strSQL)
                    If lNewID > 0 Then
                        ' Storing the generated key makes later UPDATEs and Deletes target the row
                        ' just created.
                        lOrderAirID = lNewID
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_INIT
                        bSuccess = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandler
                    End If

                    'Update Record
                Case SysObjStatusConstants.OBJ_STATUS_UPDATE
                    strSQL = GetUpdateSQL()
                    ' The UPDATE rewrites all 31 data columns, not only the changed ones, keyed by
                    ' the current lOrderAirID.
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.OBJ_STATUS_INIT
                        bSuccess = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandler
                    End If

                    'No need to save
                Case SysObjStatusConstants.OBJ_STATUS_INIT
                    ' An unchanged object makes no database round trip and reports success.
                    bSuccess = True

                    'Error status
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandler

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If

        Return bSuccess

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Deletes by lKey, or by the current key when lKey is omitted. On success the object is
    ''' cleared to NEW defaults. On failure it keeps whatever row LoadDataFromDB read.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = (-1)) As Boolean
        Dim bSuccess As Boolean
        Dim strSQL As String

        On Error GoTo ErrHandler
        If lKey < 0 Then lKey = lOrderAirID

        ' This message replaces earlier text rather than appending to it. No database call is made
        ' for a negative key.
        If lKey < 0 Then
            bSuccess = False
            strErrorMsg = "请输入编号!"
            Return bSuccess
        End If

        ' Confirms the row exists and loads it into this object, key included. A missing row
        ' returns False before any delete is run.
        If Not LoadDataFromDB(lKey) Then
            ' This assignment overwrites any exception text LoadDataFromDB appended. When the row
            ' is simply missing, the object's fields are untouched.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' At this point the object reflects the stored row, whatever values it held before. The
        ' status is still whatever it was.
        lOrderAirID = lKey


        '----Add delete record
        If G_objService.DB_IsConnect() Then
            ' Str() gives a non-negative integer a leading space, so key 42 yields "OrderAirID=
            ' 42", which SQL accepts.
            strSQL = "Delete From SvcOrderAir Where OrderAirID= " & Str(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
                bSuccess = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandler
            End If
            bSuccess = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        ' ClearData resets the key to -1 and the status to NEW, so saving this object afterwards
        ' inserts a brand-new row.
        ClearData()

        Return bSuccess

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    'True : Load Data Success , False : No Data On DB
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills all 31 data fields from the row with the given key. It does not change lOrderAirID
        ' or lObjStatus; LoadFromDB and Delete set those.
        Dim bSuccess As Boolean
        Dim RS As ADODB.Recordset

        On Error GoTo ErrHandler
        RS = G_objService.DB_ExecSelectSQL("Select * From SvcOrderAir Where OrderAirID= " & Str(lKey))
        ' EOF straight after the query means no row matched. The function returns False with
        ' fields and error text untouched, so each caller writes its own message.
        If RS.EOF Then
            RS.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        bSuccess = True

        ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim. If a column
        ' name is missing from the result, the error jumps to the handler after the earlier fields
        ' have already been overwritten.
        lCurrencyType = G_objService.SB_MyVal(RS.Fields("CurrencyType").Value)
        cMBLWeightCount = G_objService.SB_MyVal(RS.Fields("MBLWeightCount").Value)
        cFeeUnitPrice = G_objService.SB_MyVal(RS.Fields("FeeUnitPrice").Value)
        strOtherFeeNote = G_objService.SB_MyTrim(RS.Fields("OtherFeeNote").Value)
        cOtherFeeTotal = G_objService.SB_MyVal(RS.Fields("OtherFeeTotal").Value)
        lFreightPayType = G_objService.SB_MyVal(RS.Fields("FreightPayType").Value)
        lOtherPayType = G_objService.SB_MyVal(RS.Fields("OtherPayType").Value)
        strIATACode = G_objService.SB_MyTrim(RS.Fields("IATACode").Value)
        strAirAccCode = G_objService.SB_MyTrim(RS.Fields("AirAccCode").Value)
        strRateClass = G_objService.SB_MyTrim(RS.Fields("RateClass").Value)
        strPPWT = G_objService.SB_MyTrim(RS.Fields("PPWT").Value)
        strCCWT = G_objService.SB_MyTrim(RS.Fields("CCWT").Value)
        strPPValue = G_objService.SB_MyTrim(RS.Fields("PPValue").Value)
        strCCValue = G_objService.SB_MyTrim(RS.Fields("CCValue").Value)
        strPPTax = G_objService.SB_MyTrim(RS.Fields("PPTax").Value)
        strCCTax = G_objService.SB_MyTrim(RS.Fields("CCTax").Value)
        strPPAgent = G_objService.SB_MyTrim(RS.Fields("PPAgent").Value)
        strCCAgent = G_objService.SB_MyTrim(RS.Fields("CCAgent").Value)
        strPPCarrier = G_objService.SB_MyTrim(RS.Fields("PPCarrier").Value)
        strCCCarrier = G_objService.SB_MyTrim(RS.Fields("CCCarrier").Value)
        strPPTotal = G_objService.SB_MyTrim(RS.Fields("PPTotal").Value)
        strCCTotal = G_objService.SB_MyTrim(RS.Fields("CCTotal").Value)
        strValueCarr = G_objService.SB_MyTrim(RS.Fields("ValueCarr").Value)
        strValueCust = G_objService.SB_MyTrim(RS.Fields("ValueCust").Value)
        strValueInsu = G_objService.SB_MyTrim(RS.Fields("ValueInsu").Value)
        strTo1 = G_objService.SB_MyTrim(RS.Fields("To1").Value)
        strBy1 = G_objService.SB_MyTrim(RS.Fields("By1").Value)
        strTo2 = G_objService.SB_MyTrim(RS.Fields("To2").Value)
        strBy2 = G_objService.SB_MyTrim(RS.Fields("By2").Value)
        lOtherCurrencyType = G_objService.SB_MyVal(RS.Fields("OtherCurrencyType").Value)
        cFreightFeeTotal = G_objService.SB_MyVal(RS.Fields("FreightFeeTotal").Value)

        RS.Close()
        Return bSuccess

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' RS is still Nothing if DB_ExecSelectSQL itself raised. The recordset is closed only if
        ' it was opened, so the handler does not raise a second error.
        If Not RS Is Nothing AndAlso RS.State <> ADODB.ObjectStateEnum.adStateClosed Then RS.Close()

        Return False
    End Function


    ''' <summary>
    ''' Builds one SET entry per field. Integers and Decimals are concatenated unquoted, and strings
    ''' are wrapped in quotes after SB_FormatSQLString. With CurrencyType 2 the text starts "Update
    ''' SvcOrderAir Set CurrencyType =2,".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderAir Set "

        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "MBLWeightCount =" & cMBLWeightCount & ","
        strSQL = strSQL & "FeeUnitPrice =" & cFeeUnitPrice & ","
        strSQL = strSQL & "OtherFeeNote ='" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"
        strSQL = strSQL & "OtherFeeTotal =" & cOtherFeeTotal & ","
        strSQL = strSQL & "FreightPayType =" & lFreightPayType & ","
        strSQL = strSQL & "OtherPayType =" & lOtherPayType & ","
        strSQL = strSQL & "IATACode ='" & G_objService.SB_FormatSQLString(strIATACode) & "',"
        strSQL = strSQL & "AirAccCode ='" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"
        strSQL = strSQL & "RateClass ='" & G_objService.SB_FormatSQLString(strRateClass) & "',"
        strSQL = strSQL & "PPWT ='" & G_objService.SB_FormatSQLString(strPPWT) & "',"
        strSQL = strSQL & "CCWT ='" & G_objService.SB_FormatSQLString(strCCWT) & "',"
        strSQL = strSQL & "PPValue ='" & G_objService.SB_FormatSQLString(strPPValue) & "',"
        strSQL = strSQL & "CCValue ='" & G_objService.SB_FormatSQLString(strCCValue) & "',"
        strSQL = strSQL & "PPTax ='" & G_objService.SB_FormatSQLString(strPPTax) & "',"
        strSQL = strSQL & "CCTax ='" & G_objService.SB_FormatSQLString(strCCTax) & "',"
        strSQL = strSQL & "PPAgent ='" & G_objService.SB_FormatSQLString(strPPAgent) & "',"
        strSQL = strSQL & "CCAgent ='" & G_objService.SB_FormatSQLString(strCCAgent) & "',"
        strSQL = strSQL & "PPCarrier ='" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"
        strSQL = strSQL & "CCCarrier ='" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"
        strSQL = strSQL & "PPTotal ='" & G_objService.SB_FormatSQLString(strPPTotal) & "',"
        strSQL = strSQL & "CCTotal ='" & G_objService.SB_FormatSQLString(strCCTotal) & "',"
        strSQL = strSQL & "ValueCarr ='" & G_objService.SB_FormatSQLString(strValueCarr) & "',"
        strSQL = strSQL & "ValueCust ='" & G_objService.SB_FormatSQLString(strValueCust) & "',"
        strSQL = strSQL & "ValueInsu ='" & G_objService.SB_FormatSQLString(strValueInsu) & "',"
        strSQL = strSQL & "To1 ='" & G_objService.SB_FormatSQLString(strTo1) & "',"
        strSQL = strSQL & "By1 ='" & G_objService.SB_FormatSQLString(strBy1) & "',"
        strSQL = strSQL & "To2 ='" & G_objService.SB_FormatSQLString(strTo2) & "',"
        strSQL = strSQL & "By2 ='" & G_objService.SB_FormatSQLString(strBy2) & "',"
        strSQL = strSQL & "OtherCurrencyType =" & lOtherCurrencyType & ","
        ' The last column carries no trailing comma. A column added after it needs a comma on this
        ' line.
        strSQL = strSQL & "FreightFeeTotal =" & cFreightFeeTotal & ""

        ' The key is concatenated without Str(), so no leading space. This relies on lOrderAirID
        ' holding the row's real key, as set by LoadFromDB or an earlier INSERT.
        strSQL = strSQL & " Where OrderAirID =" & lOrderAirID

        Return strSQL
    End Function


    ''' <summary>
    ''' OrderAirID is left out of the column list because the database assigns it and SaveToDB reads
    ''' it back through DB_GetInsertID. The 31 entries in Values must stay in the same order as the
    ''' 31 column names.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderAir ("
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "MBLWeightCount,"
        strSQL = strSQL & "FeeUnitPrice,"
        strSQL = strSQL & "OtherFeeNote,"
        strSQL = strSQL & "OtherFeeTotal,"
        strSQL = strSQL & "FreightPayType,"
        strSQL = strSQL & "OtherPayType,"
        strSQL = strSQL & "IATACode,"
        strSQL = strSQL & "AirAccCode,"
        strSQL = strSQL & "RateClass,"
        strSQL = strSQL & "PPWT,"
        strSQL = strSQL & "CCWT,"
        strSQL = strSQL & "PPValue,"
        strSQL = strSQL & "CCValue,"
        strSQL = strSQL & "PPTax,"
        strSQL = strSQL & "CCTax,"
        strSQL = strSQL & "PPAgent,"
        strSQL = strSQL & "CCAgent,"
        strSQL = strSQL & "PPCarrier,"
        strSQL = strSQL & "CCCarrier,"
        strSQL = strSQL & "PPTotal,"
        strSQL = strSQL & "CCTotal,"
        strSQL = strSQL & "ValueCarr,"
        strSQL = strSQL & "ValueCust,"
        strSQL = strSQL & "ValueInsu,"
        strSQL = strSQL & "To1,"
        strSQL = strSQL & "By1,"
        strSQL = strSQL & "To2,"
        strSQL = strSQL & "By2,"
        strSQL = strSQL & "OtherCurrencyType,"
        strSQL = strSQL & "FreightFeeTotal"
        strSQL = strSQL & ") Values("

        ' Values follow the column list line for line, so a column added above needs a matching
        ' value at the same position here.
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & cMBLWeightCount & ","
        strSQL = strSQL & cFeeUnitPrice & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOtherFeeNote) & "',"
        strSQL = strSQL & cOtherFeeTotal & ","
        strSQL = strSQL & lFreightPayType & ","
        strSQL = strSQL & lOtherPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIATACode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirAccCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRateClass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPWT) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCWT) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPValue) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCValue) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCTax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCAgent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPCarrier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCCarrier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPPTotal) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCCTotal) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueCarr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueCust) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strValueInsu) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTo1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBy1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTo2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBy2) & "',"
        strSQL = strSQL & lOtherCurrencyType & ","
        strSQL = strSQL & cFreightFeeTotal & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function


    ''' <summary>
    ''' Resets the object to an unsaved blank: status NEW, key -1, code fields -1, amounts 0,
    ''' strings "". It does not touch strErrorMsg. LoadFromDB's error path and a successful Delete
    ''' both rely on it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.OBJ_STATUS_NEW
        lOrderAirID = (-1)
        lCurrencyType = (-1)
        cMBLWeightCount = 0
        cFeeUnitPrice = 0
        strOtherFeeNote = ""
        cOtherFeeTotal = 0
        lFreightPayType = (-1)
        lOtherPayType = (-1)
        strIATACode = ""
        strAirAccCode = ""
        strRateClass = ""
        strPPWT = ""
        strCCWT = ""
        strPPValue = ""
        strCCValue = ""
        strPPTax = ""
        strCCTax = ""
        strPPAgent = ""
        strCCAgent = ""
        strPPCarrier = ""
        strCCCarrier = ""
        strPPTotal = ""
        strCCTotal = ""
        strValueCarr = ""
        strValueCust = ""
        strValueInsu = ""
        strTo1 = ""
        strBy1 = ""
        strTo2 = ""
        strBy2 = ""
        lOtherCurrencyType = (-1)
        cFreightFeeTotal = 0
    End Sub


    ''' <summary>
    ''' Runs only from the constructor. It gives a new instance the same defaults as ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub


    ''' <summary>
    ''' Only INIT moves, to UPDATE. A NEW object stays NEW so its first save still inserts, and
    ''' DELETE is left as is. Any unlisted value stays unchanged. Example: after LoadFromDB(5),
    ''' setting IATACode makes SaveToDB issue an UPDATE with "Where OrderAirID =5".
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.OBJ_STATUS_NEW : Exit Select
            Case SysObjStatusConstants.OBJ_STATUS_UPDATE : Exit Select
            Case SysObjStatusConstants.OBJ_STATUS_INIT : lObjStatus = SysObjStatusConstants.OBJ_STATUS_UPDATE
            Case SysObjStatusConstants.OBJ_STATUS_DELETE : Exit Select
        End Select
    End Sub

End Class
