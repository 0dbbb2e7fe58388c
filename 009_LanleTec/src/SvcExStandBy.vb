' Holds one row of the SvcExStandBy table in private fields, exposes each column as a property,
' and moves the row to and from the database through the service object in G_objService. The
' status in lObjStatus decides what SaveToDB does: a Born object is inserted, a Dirty one is
' updated by its key, and a Free one is left as it is. Each column setter marks the object through
' ChangeObjStatus only when its value really changes. The load, copy, save and delete methods set
' the key and the status only after their database step succeeds. SetService must supply a
' connected service before any database method runs, because all of them, and both SQL builders,
' call through G_objService.
Imports CalvoBex
Imports ADODB

''' <summary>
''' The key in lExStandByID is -1 while the object has no stored row: after construction, ClearData,
''' CopyFromDB or a successful Delete. Otherwise it holds the key that LoadFromDB or an insert in
''' SaveToDB gave it.
''' </summary>
Public Class SvcExStandBy

    Inherits SysBaseCargo

#Region "成员变量定义区"

    '状态信息区==============================
    '对象保存状态
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Some failure paths replace this text with a fixed message before appending ErrorToString
    ''' output, while others only append. Nothing in this class clears it on success, so after
    ''' several failed calls it can still hold text from earlier failures.
    ''' </summary>
    Private strErrorMsg As String

    '基本属性区==============================	
    Private lExStandByID As Int32  ' lExStandByID (Primary Key) 
    Private strHouseBill As String ' HouseBill 
    Private strCont As String ' Cont 
    Private strConsolID As String ' ConsolID 
    Private strOrigin As String ' Origin 
    Private strDest As String ' Dest 
    Private strShipperFullName As String ' ShipperFullName 
    Private strConsigneeFullName As String ' ConsigneeFullName 
    Private strINCO As String ' INCO 
    ''' <summary>
    ''' ClearData sets the date fields to 1900-01-01, so that value, not Nothing, marks an unset
    ''' date and is what the SQL builders write for it.
    ''' </summary>
    Private dtETD As DateTime ' ETD 
    Private dtETA As DateTime ' ETA 
    Private strMasterBill As String ' MasterBill 
    Private strVessel As String ' Vessel 
    Private strVoyage As String ' Voyage 
    Private strPacks As String ' Packs 
    Private strType As String ' Type 
    ''' <summary>
    ''' Wgt and VW are the only Decimal columns. They are concatenated into the SQL without quotes,
    ''' unlike the text and date columns.
    ''' </summary>
    Private cWgt As Decimal ' Wgt 
    Private strUW As String ' UW 
    Private cVW As Decimal ' VW 
    Private strUVW As String ' UVW 
    Private strJobOperator As String ' JobOperator 
    Private strHAZ As String ' HAZ 
    Private strCNRemarks1 As String ' CNRemarks1 
    Private strCNRemarks2 As String ' CNRemarks2 
    Private strCarrierName As String ' CarrierName 
    Private dtMakingdate As DateTime ' Makingdate 
    Private strMakingPerson As String ' MakingPerson 
    Private strShipmentID As String ' ShipmentID 
    Private dtJOBOperDate As DateTime ' JOBOperDate 
    Private strCustomerNo As String ' CustomerNo 

#End Region

#Region "成员方法定义区"

    ' === Class Method Of Declare ===
    Public Sub New()
        ' Every new object starts as a blank Born record with key -1, so its first SaveToDB
        ' inserts a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is installed only when its connection is already open. On False, any service
        ' held before stays in place and later calls keep using it.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status without any check, so a caller can force the next SaveToDB to
            ' insert (Born), update (Dirty) or do nothing (Free). The key is not touched.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

	' lExStandByID (Primary Key) 
    Public Property ExStandByID() As Int32
        Get
            Return lExStandByID
        End Get
        Set(ByVal Value As Int32)
            ' Changing the key does not mark the object Dirty. It does change which row
            ' GetUpdateSQL's Where clause targets and which key LoadFromDB, CopyFromDB and Delete
            ' use by default.
            lExStandByID = Value
        End Set
    End Property
	' HouseBill 
    Public Property HouseBill() As String
        Get
            Return strHouseBill
        End Get
        Set(ByVal Value As String)
            ' Same-value assignments exit here, so reassigning an unchanged value never marks a
            ' clean record. Every column setter below repeats this compare-then-ChangeObjStatus
            ' pattern. VB's string = treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field also exits and leaves it "".
            If strHouseBill = Value Then Exit Property
            strHouseBill = Value
            ChangeObjStatus()
        End Set
    End Property
	' Cont 
    Public Property Cont() As String
        Get
            Return strCont
        End Get
        Set(ByVal Value As String)
            If strCont = Value Then Exit Property
            strCont = Value
            ChangeObjStatus()
        End Set
    End Property
	' ConsolID 
    Public Property ConsolID() As String
        Get
            Return strConsolID
        End Get
        Set(ByVal Value As String)
            If strConsolID = Value Then Exit Property
            strConsolID = Value
            ChangeObjStatus()
        End Set
    End Property
	' Origin 
    Public Property Origin() As String
        Get
            Return strOrigin
        End Get
        Set(ByVal Value As String)
            If strOrigin = Value Then Exit Property
            strOrigin = Value
            ChangeObjStatus()
        End Set
    End Property
	' Dest 
    Public Property Dest() As String
        Get
            Return strDest
        End Get
        Set(ByVal Value As String)
            If strDest = Value Then Exit Property
            strDest = Value
            ChangeObjStatus()
        End Set
    End Property
	' ShipperFullName 
    Public Property ShipperFullName() As String
        Get
            Return strShipperFullName
        End Get
        Set(ByVal Value As String)
            If strShipperFullName = Value Then Exit Property
            strShipperFullName = Value
            ChangeObjStatus()
        End Set
    End Property
	' ConsigneeFullName 
    Public Property ConsigneeFullName() As String
        Get
            Return strConsigneeFullName
        End Get
        Set(ByVal Value As String)
            If strConsigneeFullName = Value Then Exit Property
            strConsigneeFullName = Value
            ChangeObjStatus()
        End Set
    End Property
	' INCO 
    Public Property INCO() As String
        Get
            Return strINCO
        End Get
        Set(ByVal Value As String)
            If strINCO = Value Then Exit Property
            strINCO = Value
            ChangeObjStatus()
        End Set
    End Property
	' ETD 
    Public Property ETD() As DateTime
        Get
            Return dtETD
        End Get
        Set(ByVal Value As DateTime)
            ' DateTime equality includes the time of day, so assigning the same date with a
            ' different time counts as a change and calls ChangeObjStatus.
            If dtETD = Value Then Exit Property
            dtETD = Value
            ChangeObjStatus()
        End Set
    End Property
	' ETA 
    Public Property ETA() As DateTime
        Get
            Return dtETA
        End Get
        Set(ByVal Value As DateTime)
            If dtETA = Value Then Exit Property
            dtETA = Value
            ChangeObjStatus()
        End Set
    End Property
	' MasterBill 
    Public Property MasterBill() As String
        Get
            Return strMasterBill
        End Get
        Set(ByVal Value As String)
            If strMasterBill = Value Then Exit Property
            strMasterBill = Value
            ChangeObjStatus()
        End Set
    End Property
	' Vessel 
    Public Property Vessel() As String
        Get
            Return strVessel
        End Get
        Set(ByVal Value As String)
            If strVessel = Value Then Exit Property
            strVessel = Value
            ChangeObjStatus()
        End Set
    End Property
	' Voyage 
    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage = Value Then Exit Property
            strVoyage = Value
            ChangeObjStatus()
        End Set
    End Property
	' Packs 
    Public Property Packs() As String
        Get
            Return strPacks
        End Get
        Set(ByVal Value As String)
            If strPacks = Value Then Exit Property
            strPacks = Value
            ChangeObjStatus()
        End Set
    End Property
	' Type 
    Public Property Type() As String
        Get
            Return strType
        End Get
        Set(ByVal Value As String)
            If strType = Value Then Exit Property
            strType = Value
            ChangeObjStatus()
        End Set
    End Property
	' Wgt 
    Public Property Wgt() As Decimal
        Get
            Return cWgt
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros: with 12.5 stored, assigning 12.50 exits
            ' here and ChangeObjStatus is not called.
            If cWgt = Value Then Exit Property
            cWgt = Value
            ChangeObjStatus()
        End Set
    End Property
	' UW 
    Public Property UW() As String
        Get
            Return strUW
        End Get
        Set(ByVal Value As String)
            If strUW = Value Then Exit Property
            strUW = Value
            ChangeObjStatus()
        End Set
    End Property
	' VW 
    Public Property VW() As Decimal
        Get
            Return cVW
        End Get
        Set(ByVal Value As Decimal)
            If cVW = Value Then Exit Property
            cVW = Value
            ChangeObjStatus()
        End Set
    End Property
	' UVW 
    Public Property UVW() As String
        Get
            Return strUVW
        End Get
        Set(ByVal Value As String)
            If strUVW = Value Then Exit Property
            strUVW = Value
            ChangeObjStatus()
        End Set
    End Property
	' JobOperator 
    Public Property JobOperator() As String
        Get
            Return strJobOperator
        End Get
        Set(ByVal Value As String)
            If strJobOperator = Value Then Exit Property
            strJobOperator = Value
            ChangeObjStatus()
        End Set
    End Property
	' HAZ 
    Public Property HAZ() As String
        Get
            Return strHAZ
        End Get
        Set(ByVal Value As String)
            If strHAZ = Value Then Exit Property
            strHAZ = Value
            ChangeObjStatus()
        End Set
    End Property
	' CNRemarks1 
    Public Property CNRemarks1() As String
        Get
            Return strCNRemarks1
        End Get
        Set(ByVal Value As String)
            If strCNRemarks1 = Value Then Exit Property
            strCNRemarks1 = Value
            ChangeObjStatus()
        End Set
    End Property
	' CNRemarks2 
    Public Property CNRemarks2() As String
        Get
            Return strCNRemarks2
        End Get
        Set(ByVal Value As String)
            If strCNRemarks2 = Value Then Exit Property
            strCNRemarks2 = Value
            ChangeObjStatus()
        End Set
    End Property
	' CarrierName 
    Public Property CarrierName() As String
        Get
            Return strCarrierName
        End Get
        Set(ByVal Value As String)
            If strCarrierName = Value Then Exit Property
            strCarrierName = Value
            ChangeObjStatus()
        End Set
    End Property
	' Makingdate 
    Public Property Makingdate() As DateTime
        Get
            Return dtMakingdate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakingdate = Value Then Exit Property
            dtMakingdate = Value
            ChangeObjStatus()
        End Set
    End Property
	' MakingPerson 
    Public Property MakingPerson() As String
        Get
            Return strMakingPerson
        End Get
        Set(ByVal Value As String)
            If strMakingPerson = Value Then Exit Property
            strMakingPerson = Value
            ChangeObjStatus()
        End Set
    End Property
	' ShipmentID 
    Public Property ShipmentID() As String
        Get
            Return strShipmentID
        End Get
        Set(ByVal Value As String)
            If strShipmentID = Value Then Exit Property
            strShipmentID = Value
            ChangeObjStatus()
        End Set
    End Property
	' JOBOperDate 
    Public Property JOBOperDate() As DateTime
        Get
            Return dtJOBOperDate
        End Get
        Set(ByVal Value As DateTime)
            If dtJOBOperDate = Value Then Exit Property
            dtJOBOperDate = Value
            ChangeObjStatus()
        End Set
    End Property
	' CustomerNo 
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Exit Property
            strCustomerNo = Value
            ChangeObjStatus()
        End Set
    End Property
    '   == 应从数据库中Load//Save数据的函数 ==	
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = - 1) As Boolean
        ' Any runtime error from here on jumps to L1, which clears the object and returns False.
        On Error GoTo L1
        Dim bResult As Boolean

        ' The default of -1 means "use the current key". If that is also negative, as on a fresh
        ' object, the call returns False without setting any message.
        If lKey < 0 Then lKey = lExStandByID
        If lKey < 0 Then Return False
        bResult = False
        ' The connection is checked on every call, so a service that has disconnected since
        ' SetService makes the load fail with the fixed no-connection message.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills only the column fields. The key and the status are set here,
            ' and only after it returns True.
            If LoadDataFromDB(lKey) Then
                lExStandByID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Only a successful load reaches this line. It leaves the object Free, so a following
        ' SaveToDB does nothing until a setter changes a value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusFree
        Return bResult
L1:
        ' Every failure, including a missing row, resets the object to a blank Born record with
        ' key -1, so the data held before the call is lost. A SaveToDB right after a failed load
        ' would insert that blank record.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = - 1) As Boolean
        Dim bResult As Boolean
        ' Key resolution matches LoadFromDB: an explicit non-negative key wins, otherwise the
        ' current key is used, and a negative result returns False.
        If lKey < 0 Then lKey = lExStandByID
        If lKey < 0 Then Return False
        ' Shortcut for a loaded, unchanged record: there is no reload. As on the reload path below,
        ' the key is set to -1 at once.
        If lKey = lExStandByID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusFree Then
            lExStandByID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusBorn
            Return True
        End If
        ' Every other case reloads from the database. Example: record 42 is loaded and then
        ' edited, so it is Dirty. CopyFromDB(42) reloads row 42 and drops the unsaved edits, then
        ' sets key -1 and Born, so the next SaveToDB inserts a new row and leaves row 42 alone. A
        ' failed reload leaves the object cleared by LoadFromDB.
        bResult = LoadFromDB(lKey)
        If bResult Then
            lExStandByID = -1  ' 设置为新增记录时的ID（通常是-1)
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusBorn
            Return True
        End If
        Return False
    End Function
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim bResult As Boolean

        ' Unlike LoadFromDB, a failure here keeps the field values and the status, so the caller
        ' can retry the save once the cause is dealt with.
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusBorn ' 需要插入
                    ' Born: insert every column and take the new key from DB_GetInsertID. The key
                    ' field is overwritten with the returned value before the check, so a failed
                    ' insert leaves a value of 0 or less there while the status stays Born.
                    strSQL = GetInsertSQL()

                    lExStandByID = G_objService.DB_GetInsertID(strSQL, False)
                    If lExStandByID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusFree
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusDirty ' 需要更新
                    ' Dirty: GetUpdateSQL rewrites every column, not just the changed ones, of the
                    ' row whose ExStandByID equals the current key.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusFree
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjStatusFree
                    bResult = True 'Free状态不需要保存数据
                ' Any status other than Born, Dirty or Free is rejected with a fixed message and
                ' nothing is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' bResult is True on every path that reaches this line.
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Int32 = - 1) As Boolean
        Dim bResult As Boolean
        Dim strSQL As String

        On Error GoTo L1

        ' Key resolution matches LoadFromDB, but a negative result here also sets a fixed message.
        If lKey < 0 Then lKey = lExStandByID
        If lKey < 0 Then
            bResult = False
            strErrorMsg = "请输入编号!"
            Return bResult
        End If

        ' The row is loaded first, which overwrites this object's column fields with the stored
        ' values but leaves the key field as it was. If the row is missing, False is returned
        ' without clearing the object.
        If Not (LoadDataFromDB(lKey)) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        If G_objService.DB_IsConnect() Then

            ' lKey is a non-negative Int32 here, so the statement gets only digits, e.g. "Delete
            ' From SvcExStandBy Where ExStandByID= 42".
            strSQL = "Delete From SvcExStandBy Where ExStandByID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusBorn
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' ClearData resets the key to -1 and the status to Born whichever key was deleted. The
        ' object is then blank, and a SaveToDB on it would insert an empty row.
        ClearData()
        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '   == 32. 从数据库中取出一条数据 ==
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rec As Recordset
        Dim bResult As Boolean
        Dim strSQL As String
        On Error GoTo L0

        ' Reads the row by key and uses only the first record returned. The key is an Int32, so
        ' only digits and a possible minus sign reach the SQL.
        strSQL = "Select * From SvcExStandBy Where ExStandByID= " & lKey
        rec = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' A missing row returns False without setting any message. LoadFromDB then adds its
        ' ErrorToString output, and Delete sets its own fixed text.
        If rec.EOF Then
            bResult = False
            Return bResult
        End If

        ' Each column goes through a service helper: SB_MyTrim for text, DB_MyDate for dates, and
        ' SB_MyVal for Wgt and VW. The fields are assigned one at a time, so an error partway
        ' leaves the earlier fields overwritten and the later ones unchanged when control reaches
        ' L0. A new column needs a field, a property, a read here, entries in both SQL builders,
        ' and a reset in ClearData.
        bResult = True
		'HouseBill 
        strHouseBill = G_objService.SB_MyTrim(rec.Fields("HouseBill").Value)
		'Cont 
        strCont = G_objService.SB_MyTrim(rec.Fields("Cont").Value)
		'ConsolID 
        strConsolID = G_objService.SB_MyTrim(rec.Fields("ConsolID").Value)
		'Origin 
        strOrigin = G_objService.SB_MyTrim(rec.Fields("Origin").Value)
		'Dest 
        strDest = G_objService.SB_MyTrim(rec.Fields("Dest").Value)
		'ShipperFullName 
        strShipperFullName = G_objService.SB_MyTrim(rec.Fields("ShipperFullName").Value)
		'ConsigneeFullName 
        strConsigneeFullName = G_objService.SB_MyTrim(rec.Fields("ConsigneeFullName").Value)
		'INCO 
        strINCO = G_objService.SB_MyTrim(rec.Fields("INCO").Value)
		'ETD 
        dtETD = G_objService.DB_MyDate(rec.Fields("ETD").Value)
		'ETA 
        dtETA = G_objService.DB_MyDate(rec.Fields("ETA").Value)
		'MasterBill 
        strMasterBill = G_objService.SB_MyTrim(rec.Fields("MasterBill").Value)
		'Vessel 
        strVessel = G_objService.SB_MyTrim(rec.Fields("Vessel").Value)
		'Voyage 
        strVoyage = G_objService.SB_MyTrim(rec.Fields("Voyage").Value)
		'Packs 
        strPacks = G_objService.SB_MyTrim(rec.Fields("Packs").Value)
		'Type 
        strType = G_objService.SB_MyTrim(rec.Fields("Type").Value)
		'Wgt 
        cWgt = G_objService.SB_MyVal(rec.Fields("Wgt").Value)
		'UW 
        strUW = G_objService.SB_MyTrim(rec.Fields("UW").Value)
		'VW 
        cVW = G_objService.SB_MyVal(rec.Fields("VW").Value)
		'UVW 
        strUVW = G_objService.SB_MyTrim(rec.Fields("UVW").Value)
		'JobOperator 
        strJobOperator = G_objService.SB_MyTrim(rec.Fields("JobOperator").Value)
		'HAZ 
        strHAZ = G_objService.SB_MyTrim(rec.Fields("HAZ").Value)
		'CNRemarks1 
        strCNRemarks1 = G_objService.SB_MyTrim(rec.Fields("CNRemarks1").Value)
		'CNRemarks2 
        strCNRemarks2 = G_objService.SB_MyTrim(rec.Fields("CNRemarks2").Value)
		'CarrierName 
        strCarrierName = G_objService.SB_MyTrim(rec.Fields("CarrierName").Value)
		'Makingdate 
        dtMakingdate = G_objService.DB_MyDate(rec.Fields("Makingdate").Value)
		'MakingPerson 
        strMakingPerson = G_objService.SB_MyTrim(rec.Fields("MakingPerson").Value)
		'ShipmentID 
        strShipmentID = G_objService.SB_MyTrim(rec.Fields("ShipmentID").Value)
		'JOBOperDate 
        dtJOBOperDate = G_objService.DB_MyDate(rec.Fields("JOBOperDate").Value)
		'CustomerNo 
        strCustomerNo = G_objService.SB_MyTrim(rec.Fields("CustomerNo").Value)

        Return bResult
L0:
        ' The error text is appended and False returned. The key and status fields are never
        ' touched in this method, whatever the outcome.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '   == 37. (Public)生成Update用的SQL语句 ==
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds one SET clause over all 29 columns in a fixed order. Text goes through
        ' SB_FormatSQLString inside single quotes, dates go as 'yyyy-MM-dd HH:mm:ss' text, and Wgt
        ' and VW are appended bare. Every piece ends in a comma except the last, CustomerNo.
        ' Example: an ETD of 5 March 2024 14:30 gives ETD ='2024-03-05 14:30:00', and the
        ' 1900-01-01 default gives '1900-01-01 00:00:00'. The method only reads fields and never
        ' changes the status.
        strSQL = "Update SvcExStandBy Set "
		' HouseBill 
        strSQL = strSQL & "HouseBill ='" & G_objService.SB_FormatSQLString(strHouseBill) & "',"
		' Cont 
        strSQL = strSQL & "Cont ='" & G_objService.SB_FormatSQLString(strCont) & "',"
		' ConsolID 
        strSQL = strSQL & "ConsolID ='" & G_objService.SB_FormatSQLString(strConsolID) & "',"
		' Origin 
        strSQL = strSQL & "Origin ='" & G_objService.SB_FormatSQLString(strOrigin) & "',"
		' Dest 
        strSQL = strSQL & "Dest ='" & G_objService.SB_FormatSQLString(strDest) & "',"
		' ShipperFullName 
        strSQL = strSQL & "ShipperFullName ='" & G_objService.SB_FormatSQLString(strShipperFullName) & "',"
		' ConsigneeFullName 
        strSQL = strSQL & "ConsigneeFullName ='" & G_objService.SB_FormatSQLString(strConsigneeFullName) & "',"
		' INCO 
        strSQL = strSQL & "INCO ='" & G_objService.SB_FormatSQLString(strINCO) & "',"
		' ETD 
        strSQL = strSQL & "ETD ='" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
		' ETA 
        strSQL = strSQL & "ETA ='" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
		' MasterBill 
        strSQL = strSQL & "MasterBill ='" & G_objService.SB_FormatSQLString(strMasterBill) & "',"
		' Vessel 
        strSQL = strSQL & "Vessel ='" & G_objService.SB_FormatSQLString(strVessel) & "',"
		' Voyage 
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
		' Packs 
        strSQL = strSQL & "Packs ='" & G_objService.SB_FormatSQLString(strPacks) & "',"
		' Type 
        strSQL = strSQL & "Type ='" & G_objService.SB_FormatSQLString(strType) & "',"
		' Wgt 
        strSQL = strSQL & "Wgt =" & cWgt & ","
		' UW 
        strSQL = strSQL & "UW ='" & G_objService.SB_FormatSQLString(strUW) & "',"
		' VW 
        strSQL = strSQL & "VW =" & cVW & ","
		' UVW 
        strSQL = strSQL & "UVW ='" & G_objService.SB_FormatSQLString(strUVW) & "',"
		' JobOperator 
        strSQL = strSQL & "JobOperator ='" & G_objService.SB_FormatSQLString(strJobOperator) & "',"
		' HAZ 
        strSQL = strSQL & "HAZ ='" & G_objService.SB_FormatSQLString(strHAZ) & "',"
		' CNRemarks1 
        strSQL = strSQL & "CNRemarks1 ='" & G_objService.SB_FormatSQLString(strCNRemarks1) & "',"
		' CNRemarks2 
        strSQL = strSQL & "CNRemarks2 ='" & G_objService.SB_FormatSQLString(strCNRemarks2) & "',"
		' CarrierName 
        strSQL = strSQL & "CarrierName ='" & G_objService.SB_FormatSQLString(strCarrierName) & "',"
		' Makingdate 
        strSQL = strSQL & "Makingdate ='" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
		' MakingPerson 
        strSQL = strSQL & "MakingPerson ='" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
		' ShipmentID 
        strSQL = strSQL & "ShipmentID ='" & G_objService.SB_FormatSQLString(strShipmentID) & "',"
		' JOBOperDate 
        strSQL = strSQL & "JOBOperDate ='" & Format(dtJOBOperDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' CustomerNo 
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'"
        ' The Where clause uses the current key, e.g. key 42 gives " Where ExStandByID =42". For a
        ' new object the key is -1, which gives " Where ExStandByID =-1".
        strSQL = strSQL & " Where ExStandByID =" & lExStandByID

        Return strSQL
    End Function

    '   == 38. (Public)生成Insert用的SQL语句 ==
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' ExStandByID is not in the column list; SaveToDB takes the new key from DB_GetInsertID
        ' instead. The column list and the Values list below must keep the same 29 columns in the
        ' same order, because values are matched by position.
        strSQL = "Insert Into SvcExStandBy ("
		'HouseBill 
        strSQL = strSQL & "HouseBill,"
		'Cont 
        strSQL = strSQL & "Cont,"
		'ConsolID 
        strSQL = strSQL & "ConsolID,"
		'Origin 
        strSQL = strSQL & "Origin,"
		'Dest 
        strSQL = strSQL & "Dest,"
		'ShipperFullName 
        strSQL = strSQL & "ShipperFullName,"
		'ConsigneeFullName 
        strSQL = strSQL & "ConsigneeFullName,"
		'INCO 
        strSQL = strSQL & "INCO,"
		'ETD 
        strSQL = strSQL & "ETD,"
		'ETA 
        strSQL = strSQL & "ETA,"
		'MasterBill 
        strSQL = strSQL & "MasterBill,"
		'Vessel 
        strSQL = strSQL & "Vessel,"
		'Voyage 
        strSQL = strSQL & "Voyage,"
		'Packs 
        strSQL = strSQL & "Packs,"
		'Type 
        strSQL = strSQL & "Type,"
		'Wgt 
        strSQL = strSQL & "Wgt,"
		'UW 
        strSQL = strSQL & "UW,"
		'VW 
        strSQL = strSQL & "VW,"
		'UVW 
        strSQL = strSQL & "UVW,"
		'JobOperator 
        strSQL = strSQL & "JobOperator,"
		'HAZ 
        strSQL = strSQL & "HAZ,"
		'CNRemarks1 
        strSQL = strSQL & "CNRemarks1,"
		'CNRemarks2 
        strSQL = strSQL & "CNRemarks2,"
		'CarrierName 
        strSQL = strSQL & "CarrierName,"
		'Makingdate 
        strSQL = strSQL & "Makingdate,"
		'MakingPerson 
        strSQL = strSQL & "MakingPerson,"
		'ShipmentID 
        strSQL = strSQL & "ShipmentID,"
		'JOBOperDate 
        strSQL = strSQL & "JOBOperDate,"
		'CustomerNo 
        strSQL = strSQL & "CustomerNo"
        ' Values use the same formatting as GetUpdateSQL. Text is quoted and passed through
        ' SB_FormatSQLString, dates are quoted 'yyyy-MM-dd HH:mm:ss', and Wgt and VW are bare.
        ' Only CustomerNo has no trailing comma.
        strSQL = strSQL & ") Values("
		'HouseBill 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHouseBill) & "',"
		'Cont 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCont) & "',"
		'ConsolID 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsolID) & "',"
		'Origin 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrigin) & "',"
		'Dest 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDest) & "',"
		'ShipperFullName 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperFullName) & "',"
		'ConsigneeFullName 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeFullName) & "',"
		'INCO 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strINCO) & "',"
		'ETD 
        strSQL = strSQL & "'" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
		'ETA 
        strSQL = strSQL & "'" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
		'MasterBill 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMasterBill) & "',"
		'Vessel 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessel) & "',"
		'Voyage 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
		'Packs 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPacks) & "',"
		'Type 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strType) & "',"
		'Wgt 
        strSQL = strSQL & cWgt & ","
		'UW 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUW) & "',"
		'VW 
        strSQL = strSQL & cVW & ","
		'UVW 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUVW) & "',"
		'JobOperator 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strJobOperator) & "',"
		'HAZ 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHAZ) & "',"
		'CNRemarks1 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCNRemarks1) & "',"
		'CNRemarks2 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCNRemarks2) & "',"
		'CarrierName 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierName) & "',"
		'Makingdate 
        strSQL = strSQL & "'" & Format(dtMakingdate, "yyyy-MM-dd HH:mm:ss") & "',"
		'MakingPerson 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPerson) & "',"
		'ShipmentID 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipmentID) & "',"
		'JOBOperDate 
        strSQL = strSQL & "'" & Format(dtJOBOperDate, "yyyy-MM-dd HH:mm:ss") & "',"
		'CustomerNo 
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "'"
        strSQL = strSQL & ")"

        ' Like GetUpdateSQL, this only reads fields and never changes the key or the status.
        Return strSQL
    End Function

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Fields are written directly rather than through the setters, so the status stays Born
        ' after clearing. The constructor, a failed LoadFromDB and a successful Delete all end
        ' here.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjStatusBorn

        ' -1 marks "no stored row". LoadFromDB, CopyFromDB and Delete treat any negative key as
        ' absent and fall back or fail.
        lExStandByID = -1
        strHouseBill = ""
        strCont = ""
        strConsolID = ""
        strOrigin = ""
        strDest = ""
        strShipperFullName = ""
        strConsigneeFullName = ""
        strINCO = ""
        ' 1900-01-01 is the blank date. Unless a setter replaces it, the SQL builders write it as
        ' '1900-01-01 00:00:00'.
        dtETD = CDate("1900-01-01")
        dtETA = CDate("1900-01-01")
        strMasterBill = ""
        strVessel = ""
        strVoyage = ""
        strPacks = ""
        strType = ""
        ' Zero here is written into the SQL as a bare number, like any other Wgt or VW value.
        cWgt = 0.0
        strUW = ""
        cVW = 0.0
        strUVW = ""
        strJobOperator = ""
        strHAZ = ""
        strCNRemarks1 = ""
        strCNRemarks2 = ""
        strCarrierName = ""
        dtMakingdate = CDate("1900-01-01")
        strMakingPerson = ""
        strShipmentID = ""
        dtJOBOperDate = CDate("1900-01-01")
        strCustomerNo = ""
    End Sub
    Private Sub SetDefaultNew()
        ' Only the constructor calls this. It gives a new object the same blank Born state that
        ' ClearData produces.
        ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        ' Only a status with numeric value 1 is moved to Dirty. Values 0, 2 and 3, and any value
        ' with no Case, leave the status as it is. Every column setter calls this after storing a
        ' new value, and the key setter does not.
        Select Case lObjStatus
            Case 0
		        'do nothing
            Case 2
		        'do nothing
            Case 1
                lObjStatus = SysConst.SysObjStatusConstants.ObjStatusDirty
            Case 3
		        'do nothing
        End Select
    End Sub

#End Region

End Class
