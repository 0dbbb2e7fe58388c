' Represents one row of the WMSOPMortgage table as an object: each column has a field and a
' property, and the row moves to and from the database through G_objService, which SetService must
' first set to a connected service. A status field decides what SaveToDB does. LoadFromDB sets it
' to MODE_EDIT, the first setter that receives a different value moves it to MODE_CHANGE, and
' SaveToDB then issues an INSERT for MODE_NEW, an UPDATE for MODE_CHANGE, or nothing for
' MODE_EDIT. The Make... methods change other records: pallet detail rows, customs entries and
' item records. They attach goods to a mortgage or release them, splitting or merging pallet
' detail quantities and writing a customs entry for each move, and they set or clear the row's
' close flag and add a log entry. Failures leave their text in ErrorMessage.
Imports Fennoza.CalvoBex

Public Class WMSOPMortgage
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice of statement. It starts as MODE_NEW, and the constructor sets it
    ''' again through ClearData.
    ''' </summary>
    Dim lObjStatus As SysConst.SysObjStatusConstants = SysConst.SysObjStatusConstants.MODE_NEW
    ''' <summary>
    ''' Several failure paths append ErrorToString to this value instead of replacing it, and
    ''' nothing in this class empties it before a new call. Text from an earlier failure can
    ''' therefore still be present after a later one.
    ''' </summary>
    Dim strErrorMsg As String = ""

    ''' <summary>
    ''' Key of the row. -1 means the object is not bound to a row; ClearData and CopyFromDB set that
    ''' value. LoadFromDB, Delete and CopyFromDB fall back to this value when they are called
    ''' without a key.
    ''' </summary>
    Dim lMortgageID As Int32
    Dim strMortgageFlowNo As String
    Dim lMortgageType As Int32
    Dim strCustomerNo As String
    Dim strWareHouseNo As String
    Dim strBankNo As String
    Dim strMortgageCode As String
    Dim lMortgageLevel As Int32
    ''' <summary>
    ''' ClearData sets every date field to 1900-01-01. The SQL builders write the date fields as
    ''' 'yyyy-MM-dd HH:mm:ss' text.
    ''' </summary>
    Dim dtMortgageDate As DateTime
    Dim strMortgageNote As String
    Dim lMortgageStatus As Int32
    Dim strMortgageCargoNo As String
    Dim dMortgageQty As Double
    Dim dMortgageUnitPrice As Double
    Dim dMortgageAmount As Double
    Dim dMortgageRate As Double
    Dim strMakingPersonNo As String
    Dim dtMakingDate As DateTime
    Dim dtCloseDate As DateTime
    Dim strClosePersonNo As String
    Dim lCloseFlag As Int32
    Dim dtReleaseDate As DateTime
    Dim strReleasePersonNo As String
    Dim lReleaseFlag As Int32
    Dim strOutCustomerCode As String
    Dim strCustomCode As String

    ''' <summary>
    ''' ClearData runs here, so a new object holds empty strings, zeros, 1900-01-01 dates, ID -1 and
    ''' MODE_NEW. No service is attached until SetService is called.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a connection. Otherwise it returns False
    ''' and leaves G_objService as it was.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc

            Return True
        End If

        Return False
    End Function


    ''' <summary>
    ''' The setter writes the status directly and does not go through ChangeObjStatus. A caller can
    ''' therefore force any mode, for example MODE_CHANGE so that SaveToDB issues an UPDATE although
    ''' no field setter ran.
    ''' </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            If lObjStatus = value Then
                Exit Property
            End If

            lObjStatus = value

        End Set
    End Property

    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Assigning a key alone
    ''' leaves the status unchanged, and SaveToDB on a MODE_EDIT object still does nothing.
    ''' </summary>
    Public Property MortgageID As Int32
        Get
            Return lMortgageID
        End Get
        Set(ByVal value As Int32)
            lMortgageID = value

        End Set
    End Property


    ''' <summary>
    ''' This setter and every one after it return early when the value is equal, so reassigning the
    ''' same value does not mark the record changed. Under VB string comparison, Nothing and ""
    ''' count as equal here. A different value goes through ChangeObjStatus.
    ''' </summary>
    Public Property MortgageFlowNo As String
        Get
            Return strMortgageFlowNo
        End Get
        Set(value As String)
            If strMortgageFlowNo = value Then
                Exit Property
            End If

            strMortgageFlowNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageType As Int32
        Get
            Return lMortgageType
        End Get
        Set(value As Int32)
            If lMortgageType = value Then
                Exit Property
            End If

            lMortgageType = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerNo As String
        Get
            Return strCustomerNo
        End Get
        Set(value As String)
            If strCustomerNo = value Then
                Exit Property
            End If

            strCustomerNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WareHouseNo As String
        Get
            Return strWareHouseNo
        End Get
        Set(value As String)
            If strWareHouseNo = value Then
                Exit Property
            End If

            strWareHouseNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property BankNo As String
        Get
            Return strBankNo
        End Get
        Set(value As String)
            If strBankNo = value Then
                Exit Property
            End If

            strBankNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageCode As String
        Get
            Return strMortgageCode
        End Get
        Set(value As String)
            If strMortgageCode = value Then
                Exit Property
            End If

            strMortgageCode = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageLevel As Int32
        Get
            Return lMortgageLevel
        End Get
        Set(value As Int32)
            If lMortgageLevel = value Then
                Exit Property
            End If

            lMortgageLevel = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' DateTime equality includes the time part. A date with a different time of day counts as a
    ''' change.
    ''' </summary>
    Public Property MortgageDate As DateTime
        Get
            Return dtMortgageDate
        End Get
        Set(value As DateTime)
            If dtMortgageDate = value Then
                Exit Property
            End If

            dtMortgageDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageNote As String
        Get
            Return strMortgageNote
        End Get
        Set(value As String)
            If strMortgageNote = value Then
                Exit Property
            End If

            strMortgageNote = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageStatus As Int32
        Get
            Return lMortgageStatus
        End Get
        Set(value As Int32)
            If lMortgageStatus = value Then
                Exit Property
            End If

            lMortgageStatus = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageCargoNo As String
        Get
            Return strMortgageCargoNo
        End Get
        Set(value As String)
            If strMortgageCargoNo = value Then
                Exit Property
            End If

            strMortgageCargoNo = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Double values are compared exactly. A value that differs only in its last bits, such as
    ''' 0.1+0.2 against 0.3, counts as a change and marks the record.
    ''' </summary>
    Public Property MortgageQty As Double
        Get
            Return dMortgageQty
        End Get
        Set(value As Double)
            If dMortgageQty = value Then
                Exit Property
            End If

            dMortgageQty = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageUnitPrice As Double
        Get
            Return dMortgageUnitPrice
        End Get
        Set(value As Double)
            If dMortgageUnitPrice = value Then
                Exit Property
            End If

            dMortgageUnitPrice = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageAmount As Double
        Get
            Return dMortgageAmount
        End Get
        Set(value As Double)
            If dMortgageAmount = value Then
                Exit Property
            End If

            dMortgageAmount = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MortgageRate As Double
        Get
            Return dMortgageRate
        End Get
        Set(value As Double)
            If dMortgageRate = value Then
                Exit Property
            End If

            dMortgageRate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo = value Then
                Exit Property
            End If

            strMakingPersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(value As DateTime)
            If dtMakingDate = value Then
                Exit Property
            End If

            dtMakingDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CloseDate As DateTime
        Get
            Return dtCloseDate
        End Get
        Set(value As DateTime)
            If dtCloseDate = value Then
                Exit Property
            End If

            dtCloseDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ClosePersonNo As String
        Get
            Return strClosePersonNo
        End Get
        Set(value As String)
            If strClosePersonNo = value Then
                Exit Property
            End If

            strClosePersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CloseFlag As Int32
        Get
            Return lCloseFlag
        End Get
        Set(value As Int32)
            If lCloseFlag = value Then
                Exit Property
            End If

            lCloseFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ReleaseDate As DateTime
        Get
            Return dtReleaseDate
        End Get
        Set(value As DateTime)
            If dtReleaseDate = value Then
                Exit Property
            End If

            dtReleaseDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ReleasePersonNo As String
        Get
            Return strReleasePersonNo
        End Get
        Set(value As String)
            If strReleasePersonNo = value Then
                Exit Property
            End If

            strReleasePersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ReleaseFlag As Int32
        Get
            Return lReleaseFlag
        End Get
        Set(value As Int32)
            If lReleaseFlag = value Then
                Exit Property
            End If

            lReleaseFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OutCustomerCode As String
        Get
            Return strOutCustomerCode
        End Get
        Set(value As String)
            If strOutCustomerCode = value Then
                Exit Property
            End If

            strOutCustomerCode = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CustomCode As String
        Get
            Return strCustomCode
        End Get
        Set(value As String)
            If strCustomCode = value Then
                Exit Property
            End If

            strCustomCode = value
            ChangeObjStatus()
        End Set
    End Property




    ''' <summary>
    ''' Loads one row into this object. A key of -1 (the default) means the current MortgageID.
    ''' After a successful load the object is in MODE_EDIT.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ' Example: on a fresh object, lMortgageID is -1, so the call returns False at the next
        ' line without touching strErrorMsg or the fields. A key of 0 passes both tests and
        ' queries MortgageID = 0.
        If lKey < 0 Then lKey = lMortgageID
        If lKey < 0 Then Return False

        ' Sets the function result before the first database call, so the error handler at L1
        ' returns False.
        LoadFromDB = False

        ' Requires a service set through SetService. If the service is missing or not connected,
        ' control reaches L1, which clears the object.
        If Not G_objService.DB_IsConnect() Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB returns False when no row has this key. L1 then resets every field, so a
        ' failed load leaves a blank MODE_NEW object and does not keep the earlier data.
        If Not LoadDataFromDB(lKey) Then GoTo L1

        lMortgageID = lKey
        LoadFromDB = True

        ' The status is set only after the fields are filled. LoadDataFromDB assigns the fields
        ' directly, so the assignments do not go through ChangeObjStatus.
        lObjStatus = SysConst.SysObjStatusConstants.MODE_EDIT
        Exit Function
L1:
        ' ClearData also sets the status to MODE_NEW and the ID to -1.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the row with the given key into an unsaved copy. The next SaveToDB inserts a new row
    ''' with the same column values. MortgageFlowNo is kept, so SaveToDB does not generate a new
    ''' flow number for the copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

        If lKey < 0 Then lKey = lMortgageID
        If lKey < 0 Then Return False


        ' When this object already holds the unchanged row, it becomes a new record in place
        ' without reloading; as on the reload path, MortgageID is dropped to -1. In MODE_CHANGE
        ' the row is reloaded, which drops the edits.
        If lKey = lMortgageID Then
            If lObjStatus = SysConst.SysObjStatusConstants.MODE_EDIT Then
                lMortgageID = -1
                lObjStatus = SysConst.SysObjStatusConstants.MODE_NEW '改状态为新增
                Return True
            End If
        End If


        ' When the load fails, LoadFromDB has already cleared this object, so the caller gets a
        ' blank object and False.
        If Not LoadFromDB(lKey) Then
            Return False
        End If

        ' Dropping the key and setting MODE_NEW makes the loaded values the content of a future
        ' INSERT rather than an UPDATE of the source row.
        lMortgageID = -1
        lObjStatus = SysConst.SysObjStatusConstants.MODE_NEW '改状态为新增

        Return True


    End Function


    ''' <summary>
    ''' Persists the object according to lObjStatus. On success the status is MODE_EDIT in every
    ''' branch, so calling it twice in a row writes only once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If Not G_objService.DB_IsConnect() Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.MODE_NEW
                ' A new record without a flow number gets one from FL_GenerateFlowNo before the
                ' INSERT is built. A flow number assigned by the caller is kept.
                If strMortgageFlowNo.Length = 0 Then
                    strMortgageFlowNo = G_objService.FL_GenerateFlowNo(1024, "")
                End If
                strSQL = GetInsertSQL()
                ' DB_GetInsertID runs the INSERT and returns the new key. A result of 0 or below
                ' counts as failure, and the status stays MODE_NEW, so a retry inserts again.
                lMortgageID = G_objService.DB_GetInsertID(strSQL, False)
                If lMortgageID <= 0 Then
                    strErrorMsg = "新增数据错误!"
                    GoTo L1
                End If

                lObjStatus = SysConst.SysObjStatusConstants.MODE_EDIT
                SaveToDB = True

            ' The UPDATE rewrites every column of the row at lMortgageID, including fields that
            ' were not touched, with the values now held in memory.
            Case SysConst.SysObjStatusConstants.MODE_CHANGE
                strSQL = GetUpdateSQL()
                If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If

                lObjStatus = SysConst.SysObjStatusConstants.MODE_EDIT
                SaveToDB = True

            ' An unchanged loaded record needs no write, so this branch reports success without
            ' running any SQL.
            Case SysConst.SysObjStatusConstants.MODE_EDIT
                SaveToDB = True

            ' Any other status, such as MODE_NONE, is rejected.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select

        Exit Function

L1:

        ' The status is left as it was on failure. A failed UPDATE stays MODE_CHANGE and can be
        ' retried with the same data.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes a row by key, or by the current MortgageID when no key is given. DataCheckDelete may
    ''' first load the target row into this object, which replaces fields the caller had edited.
    ''' After success the object is cleared.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lMortgageID
        End If

        ' A negative key is rejected here. Key 0 passes this test, but DataCheckDelete rejects it.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' When a check fails, its message is in strErrorMsg. Depending on the branch taken,
            ' this object may already hold the row loaded for the checks.
            If Not DataCheckDelete(lKey) Then
                Return False
            End If

            ' The key is formatted with CStr into the statement. Rows in other tables that refer
            ' to it are not touched here; DataCheckDelete refuses the delete while any of the
            ' checked references exist.
            strSQL = "Delete From WMSOPMortgage Where MortgageID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.MODE_NEW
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

        ' Resets every field, the ID to -1 and the status to MODE_NEW, so the object no longer
        ' refers to the deleted row.
        ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Runs the checks that must pass before Delete removes a row. The first failing check sets its
    ''' message and returns False.
    ''' </summary>
    Private Function DataCheckDelete(ByVal lKey As Int32) As Boolean
        If lKey <= 0 Then
            strErrorMsg = "MortgageID错误!"
            Return False
        End If
        ' The row is loaded unless this object already holds that key unchanged in MODE_EDIT. A
        ' MODE_CHANGE object with the same key is reloaded, which discards its edits.
        If Not (lObjStatus = SysConst.SysObjStatusConstants.MODE_EDIT And lKey = lMortgageID) Then
            If Not LoadFromDB(lKey) Then
                ' This assignment replaces whatever LoadFromDB appended, so the caller sees only
                ' this message.
                strErrorMsg = "MortgageID装载数据错误!"
                Return False
            End If

        End If

        Dim strMySQL As String
        Dim recTmp As ADODB.Recordset

        ' CloseFlag is read from the table, not from lCloseFlag. An unsaved in-memory change to
        ' the flag has no effect on this check. MakeConfirm sets the flag to 1, and
        ' MakeConfirmCancel sets it back to 0.
        strMySQL = "select * from  WMSOPMortgage where CloseFlag=1 and  MortgageID=" + CStr(lKey)
        recTmp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If Not recTmp.EOF Then
            strErrorMsg = "已经审核，不能删除!"
            recTmp.Close()
            Return False
        End If
        ' Each recordset is closed before recTmp is reused for the next query.
        recTmp.Close()

        ' Any pallet detail row that still points at this mortgage blocks the delete.
        ' MakeAddPalletDtl creates such links.
        strMySQL = "select * from  WMSPalletDtl where  MortgageID=" + CStr(lKey)
        recTmp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If Not recTmp.EOF Then
            strErrorMsg = "有质押货物，不能删除!"
            recTmp.Close()
            Return False
        End If
        recTmp.Close()

        ' Any row in WMSOPMORTRELEASE with this MortgageID blocks the delete.
        strMySQL = "select * from  WMSOPMORTRELEASE where  MortgageID=" + CStr(lKey)
        recTmp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If Not recTmp.EOF Then
            strErrorMsg = "有解压记录，不能删除!"
            recTmp.Close()
            Return False
        End If
        recTmp.Close()

        ' Any customs entry carrying this MortgageID blocks the delete. MakeAddPalletDtl and
        ' MakeRemovePalletDtl write entries with this field set.
        strMySQL = "select * from  WMSINITEMCUSTOM where  MortgageID=" + CStr(lKey)
        recTmp = G_objService.DB_ExecSelectSQL(strMySQL, False)
        If Not recTmp.EOF Then
            strErrorMsg = "有换单明细，不能删除!"
            recTmp.Close()
            Return False
        End If
        recTmp.Close()
        Return True
    End Function

    ''' <summary>
    ''' Fills every field from the row with the given key. It does not set lObjStatus; LoadFromDB
    ''' does that after this returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim recTmp As ADODB.Recordset
        Dim strSQL As String

        On Error GoTo L0

        strSQL = "Select * From WMSOPMortgage Where MortgageID = " + CStr(lKey)

        ' The query returns at most the row for one key, and only the first record is read.
        recTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No row for the key: the function returns False and leaves the fields unchanged.
        If recTmp.EOF Then
            LoadDataFromDB = False
            recTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True
        ' Integer and Double fields go through SB_MyVal, string fields through SB_MyTrim and date
        ' fields through DB_MyDate.
        lMortgageID = G_objService.SB_MyVal(recTmp("MortgageID").Value)
        strMortgageFlowNo = G_objService.SB_MyTrim(recTmp("MortgageFlowNo").Value)
        lMortgageType = G_objService.SB_MyVal(recTmp("MortgageType").Value)
        strCustomerNo = G_objService.SB_MyTrim(recTmp("CustomerNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(recTmp("WareHouseNo").Value)
        strBankNo = G_objService.SB_MyTrim(recTmp("BankNo").Value)
        strMortgageCode = G_objService.SB_MyTrim(recTmp("MortgageCode").Value)
        lMortgageLevel = G_objService.SB_MyVal(recTmp("MortgageLevel").Value)
        dtMortgageDate = G_objService.DB_MyDate(recTmp("MortgageDate").Value)
        strMortgageNote = G_objService.SB_MyTrim(recTmp("MortgageNote").Value)
        lMortgageStatus = G_objService.SB_MyVal(recTmp("MortgageStatus").Value)
        strMortgageCargoNo = G_objService.SB_MyTrim(recTmp("MortgageCargoNo").Value)
        ' The four Double columns are converted with SB_MyVal, the same helper used for the
        ' integer columns.
        dMortgageQty = G_objService.SB_MyVal(recTmp("MortgageQty").Value)
        dMortgageUnitPrice = G_objService.SB_MyVal(recTmp("MortgageUnitPrice").Value)
        dMortgageAmount = G_objService.SB_MyVal(recTmp("MortgageAmount").Value)
        dMortgageRate = G_objService.SB_MyVal(recTmp("MortgageRate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(recTmp("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(recTmp("MakingDate").Value)
        dtCloseDate = G_objService.DB_MyDate(recTmp("CloseDate").Value)
        strClosePersonNo = G_objService.SB_MyTrim(recTmp("ClosePersonNo").Value)
        lCloseFlag = G_objService.SB_MyVal(recTmp("CloseFlag").Value)
        dtReleaseDate = G_objService.DB_MyDate(recTmp("ReleaseDate").Value)
        strReleasePersonNo = G_objService.SB_MyTrim(recTmp("ReleasePersonNo").Value)
        lReleaseFlag = G_objService.SB_MyVal(recTmp("ReleaseFlag").Value)
        strOutCustomerCode = G_objService.SB_MyTrim(recTmp("OutCustomerCode").Value)
        strCustomCode = G_objService.SB_MyTrim(recTmp("CustomCode").Value)
        recTmp.Close()
        Return LoadDataFromDB
' If an error occurs partway through, the fields assigned so far keep their new values.
' LoadFromDB's handler then clears them all.
L0:
        LoadDataFromDB = False
        ' The recordset is closed only when it exists and is still open, so the handler works
        ' whether the error came before or after the query.
        If Not recTmp Is Nothing AndAlso recTmp.State = ADODB.ObjectStateEnum.adStateOpen Then recTmp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes all 25 non-key columns from the current fields. String values
    ''' pass through SB_FormatSQLString inside single quotes, numbers through CStr, and dates
    ''' through Format.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSOPMortgage Set "
        strSQL = strSQL + "MortgageFlowNo='" + G_objService.SB_FormatSQLString(strMortgageFlowNo) + "',"
        strSQL = strSQL + "MortgageType=" + CStr(lMortgageType) + ","
        strSQL = strSQL + "CustomerNo='" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "WareHouseNo='" + G_objService.SB_FormatSQLString(strWareHouseNo) + "',"
        strSQL = strSQL + "BankNo='" + G_objService.SB_FormatSQLString(strBankNo) + "',"
        strSQL = strSQL + "MortgageCode='" + G_objService.SB_FormatSQLString(strMortgageCode) + "',"
        strSQL = strSQL + "MortgageLevel=" + CStr(lMortgageLevel) + ","
        ' Example: the 1900-01-01 default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL + "MortgageDate='" + Format(dtMortgageDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "MortgageNote='" + G_objService.SB_FormatSQLString(strMortgageNote) + "',"
        strSQL = strSQL + "MortgageStatus=" + CStr(lMortgageStatus) + ","
        strSQL = strSQL + "MortgageCargoNo='" + G_objService.SB_FormatSQLString(strMortgageCargoNo) + "',"
        strSQL = strSQL + "MortgageQty=" + CStr(dMortgageQty) + ","
        strSQL = strSQL + "MortgageUnitPrice=" + CStr(dMortgageUnitPrice) + ","
        strSQL = strSQL + "MortgageAmount=" + CStr(dMortgageAmount) + ","
        strSQL = strSQL + "MortgageRate=" + CStr(dMortgageRate) + ","
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "CloseDate='" + Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ClosePersonNo='" + G_objService.SB_FormatSQLString(strClosePersonNo) + "',"
        strSQL = strSQL + "CloseFlag=" + CStr(lCloseFlag) + ","
        strSQL = strSQL + "ReleaseDate='" + Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ReleasePersonNo='" + G_objService.SB_FormatSQLString(strReleasePersonNo) + "',"
        strSQL = strSQL + "ReleaseFlag=" + CStr(lReleaseFlag) + ","
        strSQL = strSQL + "OutCustomerCode='" + G_objService.SB_FormatSQLString(strOutCustomerCode) + "',"
        ' This is the last column, so it has no trailing comma before the WHERE clause.
        strSQL = strSQL + "CustomCode='" + G_objService.SB_FormatSQLString(strCustomCode) + "'"
        ' The row is chosen by lMortgageID. With the -1 of an unsaved object the statement matches
        ' no row.
        strSQL = strSQL + " Where MortgageID=" + CStr(lMortgageID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for SaveToDB. MortgageID is left out of the column list because
    ''' DB_GetInsertID supplies the new key. The column list and the values list each have 25
    ''' entries, in the same order, and must stay aligned when a column is added.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSOPMortgage ("
        strSQL = strSQL & "MortgageFlowNo,"
        strSQL = strSQL & "MortgageType,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "BankNo,"
        strSQL = strSQL & "MortgageCode,"
        strSQL = strSQL & "MortgageLevel,"
        strSQL = strSQL & "MortgageDate,"
        strSQL = strSQL & "MortgageNote,"
        strSQL = strSQL & "MortgageStatus,"
        strSQL = strSQL & "MortgageCargoNo,"
        strSQL = strSQL & "MortgageQty,"
        strSQL = strSQL & "MortgageUnitPrice,"
        strSQL = strSQL & "MortgageAmount,"
        strSQL = strSQL & "MortgageRate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "CloseDate,"
        strSQL = strSQL & "ClosePersonNo,"
        strSQL = strSQL & "CloseFlag,"
        strSQL = strSQL & "ReleaseDate,"
        strSQL = strSQL & "ReleasePersonNo,"
        strSQL = strSQL & "ReleaseFlag,"
        strSQL = strSQL & "OutCustomerCode,"
        strSQL = strSQL & "CustomCode"
        ' The values are formatted the same way as in GetUpdateSQL, so a field reads back alike
        ' whichever statement wrote it.
        strSQL = strSQL & ") Values("
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMortgageFlowNo) + "',"
        strSQL = strSQL + CStr(lMortgageType) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomerNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strWareHouseNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strBankNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMortgageCode) + "',"
        strSQL = strSQL + CStr(lMortgageLevel) + ","
        strSQL = strSQL + "'" + Format(dtMortgageDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMortgageNote) + "',"
        strSQL = strSQL + CStr(lMortgageStatus) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMortgageCargoNo) + "',"
        strSQL = strSQL + CStr(dMortgageQty) + ","
        strSQL = strSQL + CStr(dMortgageUnitPrice) + ","
        strSQL = strSQL + CStr(dMortgageAmount) + ","
        strSQL = strSQL + CStr(dMortgageRate) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strClosePersonNo) + "',"
        strSQL = strSQL + CStr(lCloseFlag) + ","
        strSQL = strSQL + "'" + Format(dtReleaseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strReleasePersonNo) + "',"
        strSQL = strSQL + CStr(lReleaseFlag) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOutCustomerCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCustomCode) + "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a new, empty record. It writes the fields directly, so no setter runs
    ''' and the status ends as MODE_NEW rather than MODE_CHANGE.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.MODE_NEW

        lMortgageID = -1

        strMortgageFlowNo = ""
        lMortgageType = 0
        strCustomerNo = ""
        strWareHouseNo = ""
        strBankNo = ""
        strMortgageCode = ""
        lMortgageLevel = 0
        ' The string literal is converted to a DateTime when assigned. The same value is used for
        ' every date field.
        dtMortgageDate = "1900-01-01"
        strMortgageNote = ""
        lMortgageStatus = 0
        strMortgageCargoNo = ""
        dMortgageQty = 0
        dMortgageUnitPrice = 0
        dMortgageAmount = 0
        dMortgageRate = 0
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        dtCloseDate = "1900-01-01"
        strClosePersonNo = ""
        lCloseFlag = 0
        dtReleaseDate = "1900-01-01"
        strReleasePersonNo = ""
        lReleaseFlag = 0
        strOutCustomerCode = ""
        strCustomCode = ""
    End Sub

    ''' <summary>
    ''' Called only from the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData(False)

    End Sub

    ''' <summary>
    ''' Only MODE_EDIT moves, and it moves to MODE_CHANGE. A MODE_NEW object stays new, so edits
    ''' before the first save still end in an INSERT. MODE_CHANGE and MODE_NONE are left as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.MODE_NEW
            Case SysConst.SysObjStatusConstants.MODE_CHANGE
            Case SysConst.SysObjStatusConstants.MODE_EDIT
                lObjStatus = SysConst.SysObjStatusConstants.MODE_CHANGE
            Case SysConst.SysObjStatusConstants.MODE_NONE
        End Select
    End Sub

    ''' <summary>
    ''' 添加抵押单品。将PalletDtl拆为两部分。
    ''' </summary>
    ''' <param name="lMyMortgageID">抵押单id</param>
    ''' <param name="lPalletDtlID">拆出货物id</param>
    ''' <param name="lQty">拆出数量</param>
    ''' <param name="lPkgQty">拆出件数</param>
    ''' <returns></returns>
    ''' <remarks>此方法从Pallet.vb中移过来的。</remarks>
    Public Function MakeAddPalletDtl(ByVal lMyMortgageID As Int32, ByVal lPalletDtlID As Int32, ByVal lQty As Decimal, ByVal lPkgQty As Decimal) As Boolean
        ' Works on separate objects, not on this instance. Only strErrorMsg of this object is
        ' written.
        Dim objPalletDtl As WMSPalletDtl = New WMSPalletDtl
        Dim objMortgage As WMSOPMortgage = New WMSOPMortgage
        Dim objCustom As WMSInItemCustom = New WMSInItemCustom
        objPalletDtl.SetService(G_objService)
        objMortgage.SetService(G_objService)
        objCustom.SetService(G_objService)

        ' CheckTotal runs on the pallet detail key before the row is loaded.
        objPalletDtl.CheckTotal(lPalletDtlID)

        ' Both loads always run because And does not short-circuit. The mortgage object is loaded
        ' only to confirm that the mortgage row exists.
        If objPalletDtl.LoadFromDB(lPalletDtlID) = True And objMortgage.LoadFromDB(lMyMortgageID) = True Then
            ' A detail row already attached to a mortgage, or frozen, cannot be added.
            If objPalletDtl.MortgageID > 0 Then
                strErrorMsg = "此货物已经抵押，不可操作"
                Return False
            End If
            If objPalletDtl.FreezeFlag > 0 Then
                strErrorMsg = "此货物已经冻结，不可操作"
                Return False
            End If
            ' Allocated but not yet shipped pieces (AllocateQty - OutPcsQty) must be zero before
            ' the row can be mortgaged.
            If objPalletDtl.AllocateQty - objPalletDtl.OutPcsQty <> 0 Then
                strErrorMsg = "此货物有已配未出数量，不可操作"
                Return False
            End If

            ' Available pieces are PalletInCount - OutPcsQty. Example: with 100 in and 30 out, 70
            ' are available. A request for 71 is rejected, and a request of 0 takes all 70 along
            ' with PackageQty - OutPkgQty packages.
            If lQty > (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) Then
                strErrorMsg = "拆分数量" & CStr(lQty) & "不能大于库存数量" & CStr(objPalletDtl.PalletInCount - objPalletDtl.AllocateQty)
                Return False
            ElseIf lQty = 0 Then
                lQty = objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty
                lPkgQty = objPalletDtl.PackageQty - objPalletDtl.OutPkgQty
                If lQty <= 0 Then
                    strErrorMsg = "抵押数量不能为零!"
                    Return False
                End If

            End If

            ' When the request equals everything available, the row is not split. Its own
            ' MortgageID is set, and the customs entry refers to the same row.
            If (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) = lQty Then
                objCustom.PalletDtlID = lPalletDtlID
                objCustom.MortgageID = lMyMortgageID
                objCustom.CustomQty = lQty
                ' ClearanceNo carries the package count as text, for example "5" for 5 packages.
                objCustom.ClearanceNo = CStr(lPkgQty)
                objCustom.ClearanceType = 10 '抵押
                objCustom.CustomFlag = 1
                objCustom.CustomDate = Now()
                ' The person recorded is the same LG_GetParaStr(101) value that MakeConfirm writes
                ' as ClosePersonNo.
                objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                If objCustom.SaveToDB() = False Then
                    strErrorMsg = "InItemCustom新增失败！"
                    Return False
                End If
                '直接add到Mortage中。
                Dim strSql As String = "Update WMSPalletDtl Set MortgageID=" + CStr(lMyMortgageID) + " " +
                    "Where PalletDtlID=" + CStr(lPalletDtlID)
                ' The result of this UPDATE is the return value of the whole call.
                Return G_objService.DB_ExecUpdateSQL(strSql, False)
            Else
                ' Split case. The original row keeps the remainder and stays unmortgaged. Example:
                ' 100 in, 30 out and a request of 20 leave 80 in on the original and put 20 on a
                ' new row.
                objPalletDtl.PalletInCount = objPalletDtl.PalletInCount - lQty
                objPalletDtl.PackageQty = objPalletDtl.PackageQty - lPkgQty
                If objPalletDtl.SaveToDB(-1) = True Then
                    '新建一个待抵押的Pallet
                    Dim objPalletDtlNew As WMSPalletDtl = New WMSPalletDtl '新建拆分PalletDtl
                    '拆分新增一条Pallet

                    objPalletDtlNew.SetService(G_objService)

                    ' The new row copies the pallet, item, freeze fields, status and codes from
                    ' the original. It starts with no shipped quantity and is linked to the
                    ' mortgage.
                    objPalletDtlNew.ClearData(False)
                    objPalletDtlNew.PalletID = objPalletDtl.PalletID
                    objPalletDtlNew.InItemID = objPalletDtl.InItemID
                    objPalletDtlNew.PalletInCount = lQty
                    objPalletDtlNew.FreezeFlag = objPalletDtl.FreezeFlag
                    objPalletDtlNew.FreezeDate = objPalletDtl.FreezeDate
                    objPalletDtlNew.FreezePersonNo = objPalletDtl.FreezePersonNo
                    objPalletDtlNew.OutPcsQty = 0
                    objPalletDtlNew.OutPkgQty = 0
                    objPalletDtlNew.PackageQty = lPkgQty
                    objPalletDtlNew.PalletDtlStatus = objPalletDtl.PalletDtlStatus
                    objPalletDtlNew.PalletDtlCode = objPalletDtl.PalletDtlCode
                    objPalletDtlNew.PalletDtlSubCode = objPalletDtl.PalletDtlSubCode
                    objPalletDtlNew.MortgageID = lMyMortgageID
                    ' PalletDtlFromID points back to the original row. MakeRemovePalletDtl uses
                    ' this link to merge the quantity back on release.
                    objPalletDtlNew.PalletDtlFromID = objPalletDtl.PalletDtlID

                    ' The customs entry is attached to the new row's key, which exists only after
                    ' this save.
                    If objPalletDtlNew.SaveToDB(-1) = True Then
                        '拆分InItemCustom
                        objCustom.PalletDtlID = objPalletDtlNew.PalletDtlID
                        objCustom.MortgageID = lMyMortgageID
                        objCustom.CustomQty = lQty
                        objCustom.ClearanceNo = CStr(lPkgQty)
                        objCustom.ClearanceType = 10 '抵押
                        objCustom.CustomFlag = 1
                        objCustom.CustomDate = Now()
                        objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                        objCustom.ClearanceNote = "货物拆分为2个PalletDtl!"
                        ' The call returns True once the new row is saved. The result of saving
                        ' the customs entry does not change the return value.
                        objCustom.SaveToDB()
                        Return True
                    Else
                        strErrorMsg = "PalletDtl新增保存错误！" & objPalletDtlNew.ErrorMessage
                        ' The new row could not be saved, so the quantities taken from the
                        ' original row are added back and saved again.
                        objPalletDtl.PalletInCount = objPalletDtl.PalletInCount + lQty
                        objPalletDtl.PackageQty = objPalletDtl.PackageQty + lPkgQty
                        objPalletDtl.SaveToDB(-1)
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Else
            ' Reached when either the detail row or the mortgage row fails to load.
            strErrorMsg = "PalletDtl或者Mortgage装载错误!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' 解除抵押的vb方法。
    ''' </summary>
    ''' <param name="lMyMortgageID"></param>
    ''' <param name="lMyMortReleaseID"></param>
    ''' <param name="lPalletDtlID"></param>
    ''' <param name="lQty"></param>
    ''' <param name="lPkgQty"></param>
    ''' <returns></returns>
    Public Function MakeRemovePalletDtl(ByVal lMyMortgageID As Int32, ByVal lMyMortReleaseID As Int32, ByVal lPalletDtlID As Int32,
                                        ByVal lQty As Decimal, ByVal lPkgQty As Decimal) As Boolean

        ' Releases some or all of a mortgaged pallet detail row. If the row was split off an
        ' origin on the same pallet, the released quantity returns to that origin. Otherwise the
        ' row, or a part of it, loses its mortgage link. Every path writes a customs entry of type
        ' 11 that carries lMyMortReleaseID.
        Dim objPalletDtl As WMSPalletDtl = New WMSPalletDtl
        Dim objMortgage As WMSOPMortgage = New WMSOPMortgage
        Dim objCustom As WMSInItemCustom = New WMSInItemCustom
        Dim objPalletDtlFrom As WMSPalletDtl = New WMSPalletDtl
        objPalletDtl.SetService(G_objService)
        objMortgage.SetService(G_objService)
        objCustom.SetService(G_objService)
        objPalletDtlFrom.SetService(G_objService)

        Dim strSQL As String
        Dim bPalletMerge As Boolean

        ' CheckTotal runs on the detail key before the row is loaded, as in MakeAddPalletDtl.
        objPalletDtl.CheckTotal(lPalletDtlID)

        If objPalletDtl.LoadFromDB(lPalletDtlID) = True Then
            ' The row must belong to the mortgage given by the caller. The next test then also
            ' rejects mortgage IDs below 1.
            If objPalletDtl.MortgageID <> lMyMortgageID Then
                strErrorMsg = "MortgageID不一致!"
                Return False
            End If

            If objPalletDtl.MortgageID < 1 Then
                strErrorMsg = "未抵押，不可移除!"
                Return False
            End If

            ' A quantity of 0 means release everything still available: PalletInCount - OutPcsQty
            ' pieces and PackageQty - OutPkgQty packages.
            If lQty = 0 Then
                lQty = CDec(objPalletDtl.PalletInCount) - objPalletDtl.OutPcsQty
                lPkgQty = CDec(objPalletDtl.PackageQty) - objPalletDtl.OutPkgQty
                If lQty <= 0 Then
                    strErrorMsg = "取消抵押数量不能为零!"
                    Return False
                End If
            End If

            ' The merge path is chosen only when nothing is allocated on this row, its origin row
            ' (PalletDtlFromID) loads, and both rows lie on the same pallet.
            bPalletMerge = False
            If CDec(objPalletDtl.AllocateQty) = 0 And objPalletDtlFrom.LoadFromDB(objPalletDtl.PalletDtlFromID) Then
                If objPalletDtl.PalletID = objPalletDtlFrom.PalletID Then
                    bPalletMerge = True
                End If
            End If

            If Not bPalletMerge Then
                ' Full release without merging: only the MortgageID column is cleared to -1, and
                ' the quantities stay on the row.
                If (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) = lQty Then
                    strSQL = "Update WMSPalletDtl Set MortgageID=-1 Where PalletDtlID=" + CStr(lPalletDtlID)
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        strErrorMsg = G_objService.ErrorMessage
                        Return False
                    End If

                    objCustom.PalletDtlID = lPalletDtlID
                    objCustom.MortgageID = lMyMortgageID
                    objCustom.CustomQty = lQty
                    objCustom.ClearanceNo = CStr(lPkgQty)
                    objCustom.ClearanceType = 11 '解除抵押
                    objCustom.CustomFlag = 1
                    objCustom.MortReleaseID = lMyMortReleaseID
                    objCustom.CustomDate = Now()
                    objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                    objCustom.SaveToDB()
                    Return True
                Else
                    ' A partial release without merging refuses rows that have allocated but
                    ' unshipped pieces.
                    If (objPalletDtl.AllocateQty - objPalletDtl.OutPcsQty) <> 0 Then
                        strErrorMsg = "此货物有已配未出数量，不可操作"
                        Return False
                    End If
                    If lQty > (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) Then
                        strErrorMsg = "解除抵押数量" & CStr(lQty) & "不能大于库存数量" & CStr(objPalletDtl.PalletInCount - objPalletDtl.AllocateQty)
                        Return False
                    Else

                        '新建一份已抵押的。
                        objPalletDtlFrom.ClearData(False)
                        ' Example: 100 in, 30 out, releasing 20. The new mortgaged row gets
                        ' 100-20-30 = 50. The existing row keeps 20+30 = 50 with its mortgage
                        ' link, price and rate removed. The shipped count stays on the existing
                        ' row.
                        objPalletDtlFrom.PalletInCount = objPalletDtl.PalletInCount - lQty - objPalletDtl.OutPcsQty
                        objPalletDtlFrom.PackageQty = objPalletDtl.PackageQty - lPkgQty - objPalletDtl.OutPkgQty
                        ' The mortgage unit price and rate move to the new row because the
                        ' existing row is no longer mortgaged.
                        objPalletDtlFrom.MortRate = objPalletDtl.MortRate
                        objPalletDtlFrom.MortUnitPrice = objPalletDtl.MortUnitPrice

                        objPalletDtl.PalletInCount = lQty + objPalletDtl.OutPcsQty
                        objPalletDtl.PackageQty = lPkgQty + objPalletDtl.OutPkgQty
                        objPalletDtl.MortUnitPrice = 0
                        objPalletDtl.MortRate = 0
                        objPalletDtl.MortgageID = -1

                        ' If this save fails, control falls through the If blocks to the final
                        ' Return False in this branch.
                        If objPalletDtl.SaveToDB(-1) = True Then
                            '新建抵押的PalletDtl
                            objPalletDtlFrom.PalletID = objPalletDtl.PalletID
                            objPalletDtlFrom.InItemID = objPalletDtl.InItemID
                            objPalletDtlFrom.FreezeFlag = objPalletDtl.FreezeFlag
                            objPalletDtlFrom.FreezeDate = objPalletDtl.FreezeDate
                            objPalletDtlFrom.FreezePersonNo = objPalletDtl.FreezePersonNo
                            objPalletDtlFrom.PalletDtlStatus = objPalletDtl.PalletDtlStatus
                            objPalletDtlFrom.PalletDtlCode = objPalletDtl.PalletDtlCode
                            objPalletDtlFrom.PalletDtlSubCode = objPalletDtl.PalletDtlSubCode
                            objPalletDtlFrom.MortgageID = lMyMortgageID
                            ' The new mortgaged row points back to the row that was released, so a
                            ' later release of the new row can take the merge path back to it.
                            objPalletDtlFrom.PalletDtlFromID = objPalletDtl.PalletDtlID

                            If objPalletDtlFrom.SaveToDB(-1) = True Then
                                objCustom.PalletDtlID = objPalletDtlFrom.PalletDtlID
                                objCustom.MortgageID = lMyMortgageID
                                objCustom.CustomQty = lQty
                                objCustom.ClearanceNo = CStr(lPkgQty)
                                objCustom.ClearanceType = 11 '解除抵押
                                objCustom.CustomFlag = 1
                                objCustom.MortReleaseID = lMyMortReleaseID
                                objCustom.CustomDate = Now()
                                objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                                objCustom.ClearanceNote = "货物拆分为2个PalletDtl!"
                                objCustom.SaveToDB()
                                Return True
                            Else
                                strErrorMsg = "PalletDtl新增保存错误！" & objPalletDtlFrom.ErrorMessage
                                Return False
                            End If

                        End If

                    End If

                End If

                ' Reached when saving the released row fails.
                Return False
            Else '将抵押的PalletDtl从质押Pallet中移除

                ' Full release with merge: the quantity is added back to the origin row, and this
                ' row is then deleted. Example: origin 80 and this row 20 give an origin of 100
                ' and no second row.
                If (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) = lQty Then
                    ' Existing customs entries are moved from this row to the origin row before
                    ' the row is deleted. The new release entry is also attached to the origin
                    ' row.
                    If objPalletDtl.PalletDtlFromID > 0 Then
                        strSQL = "Update WMSInItemCustom Set PalletDtlID=" + CStr(objPalletDtl.PalletDtlFromID) +
                            " Where PalletDtlID=" + CStr(lPalletDtlID)
                        G_objService.DB_ExecUpdateSQL(strSQL, False)

                        objCustom.PalletDtlID = objPalletDtl.PalletDtlFromID '关联到原来的PalletDtlID
                        objCustom.MortgageID = lMyMortgageID
                        objCustom.CustomQty = lQty
                        objCustom.ClearanceNo = CStr(lPkgQty)
                        objCustom.ClearanceType = 11 '解除抵押
                        objCustom.CustomFlag = 1
                        objCustom.MortReleaseID = lMyMortReleaseID
                        objCustom.CustomDate = Now()
                        objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                        objCustom.SaveToDB()
                    End If
                    objPalletDtlFrom.PalletInCount = objPalletDtlFrom.PalletInCount + lQty
                    objPalletDtlFrom.PackageQty = objPalletDtlFrom.PackageQty + lPkgQty
                    If objPalletDtlFrom.SaveToDB(-1) = False Then
                        strErrorMsg = "PalletDtl保存错误！" & objPalletDtlFrom.ErrorMessage
                        Return False
                    End If

                    ' When the delete fails, the added quantity is taken back off the origin row
                    ' and that row is saved again.
                    If objPalletDtl.Delete(lPalletDtlID) = False Then
                        strErrorMsg = "PalletDtl删除错误！" & objPalletDtl.ErrorMessage
                        objPalletDtlFrom.PalletInCount = objPalletDtlFrom.PalletInCount - lQty
                        objPalletDtlFrom.PackageQty = objPalletDtlFrom.PackageQty - lPkgQty
                        objPalletDtlFrom.SaveToDB(-1)
                        Return False
                    End If

                Else
                    ' Partial release with merge: the quantity moves from this row to the origin
                    ' row. Example: releasing 5 of 20 leaves 15 here and raises an origin of 80 to
                    ' 85.
                    If lQty > (objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty) Then
                        strErrorMsg = "解除抵押数量" & CStr(lQty) & "不能大于库存数量" & CStr(objPalletDtl.PalletInCount - objPalletDtl.OutPcsQty)
                        Return False
                    End If
                    objPalletDtl.PalletInCount = objPalletDtl.PalletInCount - lQty
                    objPalletDtl.PackageQty = objPalletDtl.PackageQty - lPkgQty
                    If objPalletDtl.SaveToDB(-1) = False Then
                        strErrorMsg = "PalletDtl保存错误！" & objPalletDtl.ErrorMessage
                        Return False
                    End If

                    objPalletDtlFrom.PalletInCount = objPalletDtlFrom.PalletInCount + lQty
                    objPalletDtlFrom.PackageQty = objPalletDtlFrom.PackageQty + lPkgQty
                    ' If the origin row cannot be saved, this row's quantities are restored and
                    ' saved again.
                    If objPalletDtlFrom.SaveToDB(-1) = False Then
                        strErrorMsg = "PalletDtl保存错误！" & objPalletDtlFrom.ErrorMessage
                        objPalletDtl.PalletInCount = objPalletDtl.PalletInCount + lQty
                        objPalletDtl.PackageQty = objPalletDtl.PackageQty + lPkgQty
                        objPalletDtl.SaveToDB(-1)
                        Return False
                    End If

                    objCustom.PalletDtlID = objPalletDtl.PalletDtlFromID '关联到原来的PalletDtlID
                    objCustom.MortgageID = lMyMortgageID
                    objCustom.CustomQty = lQty
                    objCustom.ClearanceNo = CStr(lPkgQty)
                    objCustom.ClearanceType = 11 '解除抵押
                    objCustom.CustomFlag = 1
                    objCustom.MortReleaseID = lMyMortReleaseID
                    objCustom.CustomDate = Now()
                    objCustom.CustomPsn = G_objService.LG_GetParaStr(101)
                    objCustom.SaveToDB()
                End If

                ' Both merge paths end here with True once their saves succeed.
                Return True
            End If
        End If
        ' Reached when the detail row cannot be loaded. No message is set for that case.
        Return False

    End Function

    ''' <summary>
    ''' The parameter lMortgageID shadows the class field of the same name, so inside this method it
    ''' always means the argument. The value is stored in CusOut1ID of a new customs entry, together
    ''' with the item and the quantity.
    ''' </summary>
    Public Function MakeAddItemCustom(ByVal lMortgageID As Int32, ByVal lInItemID As Int32, cAddQty As Decimal) As Boolean

        Dim objItemCustom As New WMSInItemCustom
        Dim objInItem As New WMSInItem
        objItemCustom.SetService(G_objService)
        objInItem.SetService(G_objService)

        If objInItem.LoadFromDB(lInItemID) = False Then
            strErrorMsg = "InItemID装载错误！"
            Return False
        End If
        ' An item whose InItemMatch1Type is 0 is rejected. Any other value is accepted.
        If objInItem.InItemMatch1Type = 0 Then
            strErrorMsg = "添加货物必须是保税货物！"
            Return False
        End If

        objItemCustom.ClearData(False)
        objItemCustom.CusOut1ID = lMortgageID
        objItemCustom.InItemID = lInItemID
        objItemCustom.CustomQty = cAddQty

        If objItemCustom.SaveToDB() = False Then
            strErrorMsg = "InItemCustom新增失败！"
            Return False
        End If

        Return True
    End Function

    '从抵押单移除货物
    Public Function MakeRemoveItemCustom(ByVal lItemCustomID As Int32) As Boolean

        Dim objItemCustom As New WMSInItemCustom
        Dim objInItem As New WMSInItem
        objItemCustom.SetService(G_objService)
        objInItem.SetService(G_objService)

        If objItemCustom.LoadFromDB(lItemCustomID) = False Then
            strErrorMsg = "InItemCustomID装载错误！"
            Return False
        End If

        If objInItem.LoadFromDB(objItemCustom.InItemID) = False Then
            strErrorMsg = "InItemID装载错误！"
            Return False
        End If
        If objInItem.InItemMatch1Type <> 1 Then
            strErrorMsg = "移除货物必须是保税货物！"
            Return False
        End If

        If objItemCustom.Delete(lItemCustomID) = False Then
            strErrorMsg = "InItemCustom移除失败！"
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the first InItemCustomID with ClearanceFlag = 0 for the given pallet detail row, or
    ''' -1 when there is none.
    ''' </summary>
    Private Function SubMakeGetItemCustom(ByVal lPalletDtlID As Int32) As Int32
        Dim strSQL As String
        Dim recTemp As ADODB.Recordset

        strSQL = "Select InItemCustomID from WMSInItemCustom Where ClearanceFlag=0 And PalletDtlID=" + CStr(lPalletDtlID)
        recTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        If recTemp.EOF = False Then
            Return recTemp.Fields("InItemCustomID").Value
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Marks a mortgage as closed. The row is read into a separate object, so the fields of this
    ''' instance are not refreshed by the call.
    ''' </summary>
    Public Function MakeConfirm(ByVal lKeyID As Int32) As Boolean
        Dim bOK As Boolean = False
        Dim objMortgage As New WMSOPMortgage
        Dim strSQL As String

        objMortgage.SetService(G_objService)

        If objMortgage.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If

        ' A row that is already closed is refused, so confirming twice fails on the second call.
        If objMortgage.CloseFlag > 0 Then
            strErrorMsg = "已完成，不可重复操作！"
            Return False
        End If

        ' One statement sets MortgageStatus to 3, CloseFlag to 1, CloseDate to the database
        ' server's GetDate() and ClosePersonNo to LG_GetParaStr(101). After this, DataCheckDelete
        ' refuses to delete the row.
        strSQL = "Update WMSOPMortgage Set MortgageStatus=3,CloseFlag=1,CloseDate=GetDate(),ClosePersonNo='" + G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) + "' Where MortgageID=" + CStr(objMortgage.MortgageID)

        If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

            ' The log code depends on the type: 1800 for type 5, 1700 for every other type. The
            ' result of the log write does not change the return value.
            If objMortgage.MortgageType = 5 Then '类型5：添加移除货物，否则为质押
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1800, "换单审核标志:N->Y", "", "", "", "", 0D, 0, "", ""), False)
            Else
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:N->Y", "", "", "", "", 0D, 0, "", ""), False)
            End If
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Reverses MakeConfirm on a closed row. A row with CloseFlag = 0 is refused.
    ''' </summary>
    Public Function MakeConfirmCancel(ByVal lKeyID As Int32) As Boolean
        Dim bOK As Boolean = False
        Dim objMortgage As New WMSOPMortgage
        Dim strSQL As String

        objMortgage.SetService(G_objService)

        If objMortgage.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "ID装载数据错误!"
            Return False
        End If

        If objMortgage.CloseFlag = 0 Then
            strErrorMsg = "未审核，不可操作！"
            Return False
        End If

        ' CloseFlag, CloseDate and ClosePersonNo are reset, but MortgageStatus keeps the value
        ' MakeConfirm wrote. With CloseFlag at 0, Delete is no longer blocked by the close check.
        strSQL = "Update WMSOPMortgage Set CloseFlag=0,CloseDate='1900-01-01',ClosePersonNo='' Where MortgageID=" + CStr(objMortgage.MortgageID)

        If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then

            ' Log codes mirror MakeConfirm: 1800 for type 5, 1700 otherwise.
            If objMortgage.MortgageType = 5 Then '类型5：添加移除货物，否则为质押
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1800, "换单审核标志:Y->N", "", "", "", "", 0D, 0, "", ""), False)
            Else
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lKeyID, 1700, "抵押审核标志:Y->N", "", "", "", "", 0D, 0, "", ""), False)
            End If
            Return True
        Else
            strErrorMsg = G_objService.ErrorMessage
            Return False
        End If
    End Function


End Class
