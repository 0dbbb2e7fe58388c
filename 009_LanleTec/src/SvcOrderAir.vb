''' <summary>
''' Holds one row of the SvcOrderAir table in memory, keyed by OrderAirID, and moves it to and from
''' the database through the CalvoBex.SysServer that SetService stores in G_objService, which must
''' be set before any load, save or delete. The lObjStatus field drives persistence. A new or
''' cleared object is SysObjNew with ID -1, and SaveToDB inserts it. A loaded object is
''' SysObjModify, and SaveToDB updates it. SysObjUnmodify makes SaveToDB a no-op. Every data
''' property setter except OrderAirID calls ChangeObjStatus when its value really changes. SaveToDB
''' and Delete report failure by returning False and filling ErrorMessage, and all SQL text is built
''' by string concatenation.
''' </summary>
Public Class SvcOrderAir
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Persistence state that SaveToDB switches on; it is changed by loads, saves, deletes,
    ''' ClearData, ChangeObjStatus and the ObjStatus setter.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Last failure text from SaveToDB or Delete; nothing here ever clears it, so it is only
    ''' meaningful right after one of those calls returned False.
    ''' </summary>
    Private strErrorMsg As String
#Region "Field Properties"
    ''' <summary>
    ''' Primary key of the row; -1 means the object has no stored row, and changes to it are not
    ''' tracked by ChangeObjStatus.
    ''' </summary>
    Private lOrderAirID As Integer
    Private lCurrencyType As Integer
    Private cMBLWeightCount As Decimal
    Private cFeeUnitPrice As Decimal
    Private strOtherFeeNote As String
    Private cOtherFeeTotal As Decimal
    Private lFreightPayType As Integer
    Private lOtherPayType As Integer
    Private strIATACode As String
    Private strAirAccCode As String
    Private strRateClass As String
    Private strPPWT As String
    Private strCCWT As String
    Private strPPValue As String
    Private strCCValue As String
    Private strPPTax As String
    Private strCCTax As String
    Private strPPAgent As String
    Private strCCAgent As String
    Private strPPCarrier As String
    Private strCCCarrier As String
    Private strPPTotal As String
    Private strCCTotal As String
    Private strValueCarr As String
    Private strValueCust As String
    Private strValueInsu As String
    Private strTo1 As String
    Private strBy1 As String
    Private strTo2 As String
    Private strBy2 As String
    Private lOtherCurrencyType As Integer
    Private cFreightFeeTotal As Decimal
#End Region
    ''' <summary>
    ''' Every instance starts as an empty SysObjNew record with OrderAirID -1, so its first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The server is kept only if its connection is open; on False G_objService keeps its previous
    ''' value, which for a new instance may still be Nothing.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            Me.G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#Region "Property method"
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus, so a caller can force SaveToDB into
            ' insert (SysObjNew), update (SysObjModify) or skip (SysObjUnmodify) whatever fields
            ' changed.
            If Not lObjStatus = Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property OrderAirID() As Integer
        Get
            OrderAirID = lOrderAirID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not mark the object modified; changing the ID of
            ' a loaded object only changes which row the Where clause of the next update names.
            lOrderAirID = Value
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            ' The equality guard means reassigning the current value leaves the status alone, so a
            ' saved object stays SysObjUnmodify and SaveToDB skips the database.
            If Not lCurrencyType = Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MBLWeightCount() As Decimal
        Get
            MBLWeightCount = cMBLWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If Not cMBLWeightCount = Value Then
                cMBLWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeUnitPrice() As Decimal
        Get
            FeeUnitPrice = cFeeUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If Not cFeeUnitPrice = Value Then
                cFeeUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherFeeNote() As String
        Get
            OtherFeeNote = strOtherFeeNote
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning Nothing to a field
            ' that holds "" is ignored and the field stays "".
            If Not strOtherFeeNote = Value Then
                strOtherFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherFeeTotal() As Decimal
        Get
            OtherFeeTotal = cOtherFeeTotal
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality is by value, so replacing 1.0 with 1.00 counts as no change and
            ' does not mark the object modified.
            If Not cOtherFeeTotal = Value Then
                cOtherFeeTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FreightPayType() As Integer
        Get
            FreightPayType = lFreightPayType
        End Get
        Set(ByVal Value As Integer)
            If Not lFreightPayType = Value Then
                lFreightPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherPayType() As Integer
        Get
            OtherPayType = lOtherPayType
        End Get
        Set(ByVal Value As Integer)
            If Not lOtherPayType = Value Then
                lOtherPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IATACode() As String
        Get
            IATACode = strIATACode
        End Get
        Set(ByVal Value As String)
            If Not strIATACode = Value Then
                strIATACode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirAccCode() As String
        Get
            AirAccCode = strAirAccCode
        End Get
        Set(ByVal Value As String)
            If Not strAirAccCode = Value Then
                strAirAccCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RateClass() As String
        Get
            RateClass = strRateClass
        End Get
        Set(ByVal Value As String)
            If Not strRateClass = Value Then
                strRateClass = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPWT() As String
        Get
            PPWT = strPPWT
        End Get
        Set(ByVal Value As String)
            If Not strPPWT = Value Then
                strPPWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCWT() As String
        Get
            CCWT = strCCWT
        End Get
        Set(ByVal Value As String)
            If Not strCCWT = Value Then
                strCCWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPValue() As String
        Get
            PPValue = strPPValue
        End Get
        Set(ByVal Value As String)
            If Not strPPValue = Value Then
                strPPValue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCValue() As String
        Get
            CCValue = strCCValue
        End Get
        Set(ByVal Value As String)
            If Not strCCValue = Value Then
                strCCValue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTax() As String
        Get
            PPTax = strPPTax
        End Get
        Set(ByVal Value As String)
            If Not strPPTax = Value Then
                strPPTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTax() As String
        Get
            CCTax = strCCTax
        End Get
        Set(ByVal Value As String)
            If Not strCCTax = Value Then
                strCCTax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPAgent() As String
        Get
            PPAgent = strPPAgent
        End Get
        Set(ByVal Value As String)
            If Not strPPAgent = Value Then
                strPPAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCAgent() As String
        Get
            CCAgent = strCCAgent
        End Get
        Set(ByVal Value As String)
            If Not strCCAgent = Value Then
                strCCAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPCarrier() As String
        Get
            PPCarrier = strPPCarrier
        End Get
        Set(ByVal Value As String)
            If Not strPPCarrier = Value Then
                strPPCarrier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCCarrier() As String
        Get
            CCCarrier = strCCCarrier
        End Get
        Set(ByVal Value As String)
            If Not strCCCarrier = Value Then
                strCCCarrier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PPTotal() As String
        Get
            PPTotal = strPPTotal
        End Get
        Set(ByVal Value As String)
            If Not strPPTotal = Value Then
                strPPTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CCTotal() As String
        Get
            CCTotal = strCCTotal
        End Get
        Set(ByVal Value As String)
            If Not strCCTotal = Value Then
                strCCTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCarr() As String
        Get
            ValueCarr = strValueCarr
        End Get
        Set(ByVal Value As String)
            If Not strValueCarr = Value Then
                strValueCarr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueCust() As String
        Get
            ValueCust = strValueCust
        End Get
        Set(ByVal Value As String)
            If Not strValueCust = Value Then
                strValueCust = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValueInsu() As String
        Get
            ValueInsu = strValueInsu
        End Get
        Set(ByVal Value As String)
            If Not strValueInsu = Value Then
                strValueInsu = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To1() As String
        Get
            To1 = strTo1
        End Get
        Set(ByVal Value As String)
            If Not strTo1 = Value Then
                strTo1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By1() As String
        Get
            By1 = strBy1
        End Get
        Set(ByVal Value As String)
            If Not strBy1 = Value Then
                strBy1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property To2() As String
        Get
            To2 = strTo2
        End Get
        Set(ByVal Value As String)
            If Not strTo2 = Value Then
                strTo2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property By2() As String
        Get
            By2 = strBy2
        End Get
        Set(ByVal Value As String)
            If Not strBy2 = Value Then
                strBy2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherCurrencyType() As Integer
        Get
            OtherCurrencyType = lOtherCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If Not lOtherCurrencyType = Value Then
                lOtherCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FreightFeeTotal() As Decimal
        Get
            FreightFeeTotal = cFreightFeeTotal
        End Get
        Set(ByVal Value As Decimal)
            If Not cFreightFeeTotal = Value Then
                cFreightFeeTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Reloads all fields from the row with key lKey; a negative or omitted key means the current
    ''' OrderAirID.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderAirID
        ' With both keys negative, as for a fresh object with ID -1 called without arguments, it
        ' returns False without touching any state.
        If lKey < 0 Then Return False

        ' LoadDataFromDB fills the fields but not the ID, so the key is copied only after a
        ' successful read.
        If LoadDataFromDB(lKey) Then
            Me.lOrderAirID = lKey
            ' The status becomes SysObjModify, not SysObjUnmodify, so a SaveToDB straight after a
            ' load always runs an UPDATE even when nothing was edited.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjModify
            LoadFromDB = True
        Else
            ' A missing row or a read error wipes every field, resets the ID to -1 and the status
            ' to SysObjNew, so unsaved edits are lost and a later SaveToDB would insert.
            ClearData(False)
            LoadFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Loads the row with key lKey as a template for a new record: after success the fields hold
    ''' that row's values, OrderAirID is -1 and the status is SysObjNew, so the next SaveToDB
    ''' inserts a copy under a fresh key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderAirID
        If lKey < 0 Then Return False

        ' The in-memory values already match this row unchanged, so the database read is skipped.
        ' As on the reload path, the ID is detached from the source row.
        If lKey = lOrderAirID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjUnmodify Then
            Me.lOrderAirID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
            Return True
        End If

        ' The key here is never negative, so a False from LoadFromDB means it already cleared the
        ' object and the caller is left with an empty SysObjNew record.
        If LoadFromDB(lKey) = False Then Return False

        ' LoadFromDB left the source key and SysObjModify in place; both are overwritten so that
        ' saving the copy cannot update the source row.
        Me.lOrderAirID = -1
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
        CopyFromDB = True
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and on success leaves it SysObjUnmodify; on any
    ''' failure the status is left as it was, so the same call can be retried.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and its result becomes the key; a result of 0
                    ' or less counts as failure, yet lOrderAirID still takes that result while the
                    ' status stays SysObjNew.
                    Me.lOrderAirID = Me.G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lOrderAirID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjUnmodify
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        SaveToDB = False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjModify
                    ' The Where clause uses the current lOrderAirID, so the row written is
                    ' whichever one that ID names.
                    strSQL = Me.GetUpdateSQL
                    If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjUnmodify
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        SaveToDB = False
                    End If
                ' Nothing changed since the last save, so success is reported without touching the
                ' database.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjUnmodify
                    SaveToDB = True
                ' Any other status, such as SysObjDeleted, cannot be saved and is reported as an
                ' error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    SaveToDB = False
            End Select
        Catch ex As Exception
            ' Exceptions from building the SQL or from the server call surface only as
            ' ErrorMessage text.
            strErrorMsg = ex.Message
            SaveToDB = False
        End Try
    End Function

    ''' <summary>
    ''' Deletes the row with key lKey; a negative or omitted key means the object's own OrderAirID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = Me.lOrderAirID
        ' A fresh object with ID -1 called without a key stops here with an error message and no
        ' database access.
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Delete = False
            Exit Function
        End If
        ' The row is read first as an existence check; this overwrites the object's fields with
        ' that row's values even when lKey names a different row than OrderAirID, and a missing
        ' row stops the delete.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        ' lKey is a non-negative Integer here, so only digits are appended; key 15 gives "Delete
        ' From SvcOrderAir Where OrderAirID= 15".
        strSQL = "Delete From SvcOrderAir Where OrderAirID= " & lKey
        Try
            If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
                ' Whichever key was deleted, the object ends empty with ID -1 and SysObjNew, so
                ' saving it afterwards inserts a new row.
                ClearData(False)
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                Delete = False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Delete = False
        End Try
    End Function

    ''' <summary>
    ''' Reads the first row matching lKey into the data fields but never sets lOrderAirID or
    ''' lObjStatus; LoadFromDB and Delete each decide what a successful or failed read means for the
    ''' object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSQL As String
        strSQL = "Select * From SvcOrderAir " & _
                "Where OrderAirID= " & lKey
        Dim tmpTable As DataTable
        Try
            tmpTable = Me.G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' A Nothing table and an empty result are both treated as a missing row, returning
            ' False with the fields untouched.
            If tmpTable Is Nothing Then
                LoadDataFromDB = False
                Exit Function
            End If
            If tmpTable.Rows.Count = 0 Then
                LoadDataFromDB = False
                Exit Function
            End If
            ' Numeric columns pass through SB_MyVal and text columns through SB_MyTrim, and the
            ' results reach the Integer, Decimal and String fields by implicit conversion; the
            ' column names here must match those used in GetInsertSQL and GetUpdateSQL.
            lCurrencyType = G_objService.SB_MyVal(tmpTable.Rows(0)("CurrencyType"))
            cMBLWeightCount = G_objService.SB_MyVal(tmpTable.Rows(0)("MBLWeightCount"))
            cFeeUnitPrice = G_objService.SB_MyVal(tmpTable.Rows(0)("FeeUnitPrice"))
            strOtherFeeNote = G_objService.SB_MyTrim(tmpTable.Rows(0)("OtherFeeNote"))
            cOtherFeeTotal = G_objService.SB_MyVal(tmpTable.Rows(0)("OtherFeeTotal"))
            lFreightPayType = G_objService.SB_MyVal(tmpTable.Rows(0)("FreightPayType"))
            lOtherPayType = G_objService.SB_MyVal(tmpTable.Rows(0)("OtherPayType"))
            strIATACode = G_objService.SB_MyTrim(tmpTable.Rows(0)("IATACode"))
            strAirAccCode = G_objService.SB_MyTrim(tmpTable.Rows(0)("AirAccCode"))
            strRateClass = G_objService.SB_MyTrim(tmpTable.Rows(0)("RateClass"))
            strPPWT = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPWT"))
            strCCWT = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCWT"))
            strPPValue = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPValue"))
            strCCValue = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCValue"))
            strPPTax = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPTax"))
            strCCTax = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCTax"))
            strPPAgent = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPAgent"))
            strCCAgent = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCAgent"))
            strPPCarrier = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPCarrier"))
            strCCCarrier = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCCarrier"))
            strPPTotal = G_objService.SB_MyTrim(tmpTable.Rows(0)("PPTotal"))
            strCCTotal = G_objService.SB_MyTrim(tmpTable.Rows(0)("CCTotal"))
            strValueCarr = G_objService.SB_MyTrim(tmpTable.Rows(0)("ValueCarr"))
            strValueCust = G_objService.SB_MyTrim(tmpTable.Rows(0)("ValueCust"))
            strValueInsu = G_objService.SB_MyTrim(tmpTable.Rows(0)("ValueInsu"))
            strTo1 = G_objService.SB_MyTrim(tmpTable.Rows(0)("To1"))
            strBy1 = G_objService.SB_MyTrim(tmpTable.Rows(0)("By1"))
            strTo2 = G_objService.SB_MyTrim(tmpTable.Rows(0)("To2"))
            strBy2 = G_objService.SB_MyTrim(tmpTable.Rows(0)("By2"))
            lOtherCurrencyType = G_objService.SB_MyVal(tmpTable.Rows(0)("OtherCurrencyType"))
            cFreightFeeTotal = G_objService.SB_MyVal(tmpTable.Rows(0)("FreightFeeTotal"))
            LoadDataFromDB = True
        Catch ex As Exception
            ' An exception partway through, for example a column name the row lacks, leaves the
            ' fields assigned so far holding the new row's values and the rest their old ones;
            ' LoadFromDB then clears them all, but Delete returns without clearing.
            G_objService.Sys_WriteDebug("SvcOrderAir.LoadDataFromDB", ex.Message)
            LoadDataFromDB = False
        End Try
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes all 31 data columns from the fields to the row named by
    ''' lOrderAirID; it only reads fields and changes no state.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String = "Update SvcOrderAir Set "
        ' Numeric fields are concatenated bare, so lCurrencyType 2 gives "CurrencyType =2,", and a
        ' cleared Decimal prints as 0.
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "MBLWeightCount =" & cMBLWeightCount & ","
        strSQL = strSQL & "FeeUnitPrice =" & cFeeUnitPrice & ","
        ' Text fields pass through SB_FormatSQLString and are then wrapped in single quotes.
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
        ' The last column has no trailing comma; adding a column after it means moving the comma,
        ' and the same column must be added to GetInsertSQL and LoadDataFromDB.
        strSQL = strSQL & "FreightFeeTotal =" & cFreightFeeTotal & ""
        ' For key 15 and a zero freight total the statement ends in "FreightFeeTotal =0 Where
        ' OrderAirID =15".
        strSQL = strSQL & " Where OrderAirID =" & lOrderAirID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT for the same 31 columns; OrderAirID is left out, and SaveToDB takes the new
    ''' key from DB_GetInsertID instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String = "Insert Into SvcOrderAir ("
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
        ' The Values list must keep the exact order and count of the column list above; swapping
        ' two entries of compatible type would write each value into the other column without an
        ' error.
        strSQL = strSQL & ") Values("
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
        ' As in GetUpdateSQL, the last value has no trailing comma.
        strSQL = strSQL & cFreightFeeTotal & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value, the ID to -1 and the status to SysObjNew, so a
    ''' following SaveToDB inserts and a LoadFromDB without a key returns False.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
        lOrderAirID = -1
        lCurrencyType = 0
        ' Assigning Nothing to a Decimal stores 0, so cleared amounts are written to the database
        ' as 0.
        cMBLWeightCount = Nothing
        cFeeUnitPrice = Nothing
        ' Strings are reset to "" rather than Nothing, so after a clear the SQL builders pass
        ' empty text to SB_FormatSQLString.
        strOtherFeeNote = ""
        cOtherFeeTotal = Nothing
        lFreightPayType = 0
        lOtherPayType = 0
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
        lOtherCurrencyType = 0
        cFreightFeeTotal = Nothing
    End Sub

    ''' <summary>
    ''' Constructor helper; a new object's defaults are exactly those of ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub


    ''' <summary>
    ''' Called by the data setters only after a real change; of the four states only SysObjUnmodify
    ''' moves, to SysObjModify.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' A new object stays SysObjNew, so its edits are still saved by the insert.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjUnmodify
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjModify
            ' A deleted object stays SysObjDeleted, which SaveToDB rejects as an invalid status.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjDeleted
        End Select
    End Sub

End Class
