' Keeps one row of the TsObjAddress table in memory as private fields and moves it to and from the
' database through the shared G_objService object. A new instance starts cleared, with
' ObjAddressID -1 and status SO_NEW. LoadFromDB fills the fields from the stored row and sets
' SO_SAVED. After that, any property setter that really changes a value moves the object to
' SO_CHANGED, and SaveToDB reads that status to decide between an INSERT, an UPDATE or no SQL at
' all. Every database method first checks DB_IsConnect on G_objService, which SetService assigns
' only when it is connected. Failures do not throw: the method returns False and leaves the reason
' in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex

''' <summary>
''' Each private field below maps to exactly one table column. The exceptions are lObjAddressID, the
''' key the database generates, and lObjStatus and strErrorMsg, which hold object state only. Adding
''' a column means changing the field, its property, LoadDataFromDB, both SQL builders and ClearData
''' together.
''' </summary>
Public Class TsObjAddress
    Inherits SysBaseCargo
    '|-------------------------------------------------------------------------------------------------------------------
    '|  Objects Properties For TsObjAddress
    '|-------------------------------------------------------------------------------------------------------------------
    '|  ObjAddressID          -
    '|  ObjectNo          -
    '|  DeliverAddress          -
    '|  MakingDate          -
    '|  MakingPersonNo          -
    '|  LatestPersonNo          -
    '|  LatestDate          -
    '|  ValidFlag          -
    '|  AddressNote          -
    '|  AddressTel          -
    '|  AddressMobile          -
    '|  AddressName          -
    '|  AddressContact          -
    '|  CityNo          -
    '|  ProvinceNo          -
    '|  AreaNo          -
    '|  RemberCode          -
    '|  AddressDesc          -
    '|  ShareType          -
    '|  CargoName          -
    '|  CargoNature          -
    '|  DangerDocIndex          -
    '|  UNCode          -
    '|  HandleNote          -
    '|  TimeNote          -
    '|  SafeNote          -
    '|  TruckNote          -
    '|  JobNote          -
    '|  WorkNote          -
    '|  CustomNote          -
    '|  CheckNote          -
    '|  LinerNote          -
    '|  WorkTime          -
    '|  OtherNote          -
    '|  CusServiceNo          -
    '|  CusServiceTel          -
    '|  ArgPrnNo          -
    '|  ArgTel          -
    '|  AddressType          -
    '|
    '|-------------------------------------------------------------------------------------------------------------------

    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths either assign a fixed message or keep the current text and append
    ''' ErrorToString. Because of this, text left by an earlier failed call can still sit in front
    ''' of a later message.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The value -1 means no row. LoadFromDB sets it to the loaded key and SaveToDB sets it to
    ''' DB_GetInsertID's result. It is the default key for LoadFromDB, CopyFromDB and Delete, and
    ''' the WHERE value of every UPDATE.
    ''' </summary>
    Private lObjAddressID As Integer

    Private strObjectNo As String

    Private strDeliverAddress As String

    ''' <summary>
    ''' ClearData resets both date fields to midnight on 1900-01-01. Both SQL builders write them as
    ''' quoted 'yyyy-MM-dd HH:mm:ss' text.
    ''' </summary>
    Private dtMakingDate As Date

    Private strMakingPersonNo As String

    Private strLatestPersonNo As String

    Private dtLatestDate As Date

    ''' <summary>
    ''' Integer fields like this one are written into SQL unquoted and reset to 0 by ClearData.
    ''' </summary>
    Private lValidFlag As Integer

    Private strAddressNote As String

    Private strAddressTel As String

    Private strAddressMobile As String

    Private strAddressName As String

    Private strAddressContact As String

    Private strCityNo As String

    Private strProvinceNo As String

    Private strAreaNo As String

    Private strRemberCode As String

    Private strAddressDesc As String

    Private lAddressType As Integer

    ''' <summary>
    ''' UseType and OrderIdx are loaded, saved and cleared like every other column, so they follow
    ''' the same change tracking.
    ''' </summary>
    Private lUseType As Integer

    Private lOrderIdx As Integer

    Private lShareType As Integer

    Private strCargoName As String

    Private strCargoNature As String

    Private lDangerDocIndex As Integer

    Private strUNCode As String

    Private strHandleNote As String

    Private strTimeNote As String

    Private strSafeNote As String

    Private strTruckNote As String

    Private strJobNote As String

    Private strWorkNote As String

    Private strCustomNote As String

    Private strCheckNote As String

    Private strLinerNote As String

    Private strWorkTime As String

    Private strOtherNote As String

    Private strCusServiceNo As String

    Private strCusServiceTel As String

    Private strArgPrnNo As String

    Private strArgTel As String
    ''' <summary>
    ''' Going through ClearData means a fresh instance is SO_NEW with ID -1. Its first SaveToDB
    ''' therefore inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection. On False, G_objService keeps
    ''' whatever it held before, so later database calls still use that earlier object.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus. A caller can force a state
    ''' this way, for example SO_CHANGED to make the next SaveToDB run an UPDATE, or SO_NEW to make
    ''' it insert.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read this after any method returns False. It holds the fixed message for the failing case
    ''' plus the runtime error text, if there was one.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus. Assigning an ID to a new
    ''' object therefore still leaves it SO_NEW, and SaveToDB inserts. To update an existing row,
    ''' load it first or set ObjStatus.
    ''' </summary>
    Public Property ObjAddressID() As Integer
        Get
            ObjAddressID = lObjAddressID
        End Get
        Set(ByVal Value As Integer)
            lObjAddressID = Value
        End Set
    End Property
    '|-------------------------------------------------------------------------------------------------------------------
    '|  Objects Properties For TsObjAddress
    '|-------------------------------------------------------------------------------------------------------------------
    '|  ObjectNo          -
    '|  DeliverAddress          -
    '|  MakingDate          -
    '|  MakingPersonNo          -
    '|  LatestPersonNo          -
    '|  LatestDate          -
    '|  ValidFlag          -
    '|  AddressNote          -
    '|  AddressTel          -
    '|  AddressMobile          -
    '|  AddressName          -
    '|  AddressContact          -
    '|  CityNo          -
    '|  ProvinceNo          -
    '|  AreaNo          -
    '|  RemberCode          -
    '|  AddressDesc          -
    '|
    '|-------------------------------------------------------------------------------------------------------------------


    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' The setter compares before assigning, so writing an equal value leaves a saved
            ' object SO_SAVED and SaveToDB then runs no SQL. Under VB string comparison, Nothing
            ' equals an empty string, so assigning Nothing to an empty field counts as no change
            ' and the field stays empty.
            If strObjectNo <> Value Then
                strObjectNo = Value
                ' The status moves only on a real change. The rules for each state are in
                ' ChangeObjStatus.
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliverAddress() As String
        Get
            DeliverAddress = strDeliverAddress
        End Get
        Set(ByVal Value As String)
            If strDeliverAddress <> Value Then
                strDeliverAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date inequality includes the time part. The same day with a different time counts as
            ' a change and marks a saved object SO_CHANGED.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            ' For integer properties, any differing value counts as a change. Setting ValidFlag
            ' from 0 to 1 on a loaded object makes the next SaveToDB write "ValidFlag=1".
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressNote() As String
        Get
            AddressNote = strAddressNote
        End Get
        Set(ByVal Value As String)
            If strAddressNote <> Value Then
                strAddressNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressTel() As String
        Get
            AddressTel = strAddressTel
        End Get
        Set(ByVal Value As String)
            If strAddressTel <> Value Then
                strAddressTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressMobile() As String
        Get
            AddressMobile = strAddressMobile
        End Get
        Set(ByVal Value As String)
            If strAddressMobile <> Value Then
                strAddressMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressName() As String
        Get
            AddressName = strAddressName
        End Get
        Set(ByVal Value As String)
            If strAddressName <> Value Then
                strAddressName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressContact() As String
        Get
            AddressContact = strAddressContact
        End Get
        Set(ByVal Value As String)
            If strAddressContact <> Value Then
                strAddressContact = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo <> Value Then
                strCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProvinceNo() As String
        Get
            ProvinceNo = strProvinceNo
        End Get
        Set(ByVal Value As String)
            If strProvinceNo <> Value Then
                strProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AreaNo() As String
        Get
            AreaNo = strAreaNo
        End Get
        Set(ByVal Value As String)
            If strAreaNo <> Value Then
                strAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AddressDesc() As String
        Get
            AddressDesc = strAddressDesc
        End Get
        Set(ByVal Value As String)
            If strAddressDesc <> Value Then
                strAddressDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShareType() As Integer
        Get
            ShareType = lShareType
        End Get
        Set(ByVal Value As Integer)
            If lShareType <> Value Then
                lShareType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNature() As String
        Get
            CargoNature = strCargoNature
        End Get
        Set(ByVal Value As String)
            If strCargoNature <> Value Then
                strCargoNature = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DangerDocIndex() As Integer
        Get
            DangerDocIndex = lDangerDocIndex
        End Get
        Set(ByVal Value As Integer)
            If lDangerDocIndex <> Value Then
                lDangerDocIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UNCode() As String
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal Value As String)
            If strUNCode <> Value Then
                strUNCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HandleNote() As String
        Get
            HandleNote = strHandleNote
        End Get
        Set(ByVal Value As String)
            If strHandleNote <> Value Then
                strHandleNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TimeNote() As String
        Get
            TimeNote = strTimeNote
        End Get
        Set(ByVal Value As String)
            If strTimeNote <> Value Then
                strTimeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SafeNote() As String
        Get
            SafeNote = strSafeNote
        End Get
        Set(ByVal Value As String)
            If strSafeNote <> Value Then
                strSafeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckNote() As String
        Get
            TruckNote = strTruckNote
        End Get
        Set(ByVal Value As String)
            If strTruckNote <> Value Then
                strTruckNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property JobNote() As String
        Get
            JobNote = strJobNote
        End Get
        Set(ByVal Value As String)
            If strJobNote <> Value Then
                strJobNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WorkNote() As String
        Get
            WorkNote = strWorkNote
        End Get
        Set(ByVal Value As String)
            If strWorkNote <> Value Then
                strWorkNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomNote() As String
        Get
            CustomNote = strCustomNote
        End Get
        Set(ByVal Value As String)
            If strCustomNote <> Value Then
                strCustomNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerNote() As String
        Get
            LinerNote = strLinerNote
        End Get
        Set(ByVal Value As String)
            If strLinerNote <> Value Then
                strLinerNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WorkTime() As String
        Get
            WorkTime = strWorkTime
        End Get
        Set(ByVal Value As String)
            If strWorkTime <> Value Then
                strWorkTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OtherNote() As String
        Get
            OtherNote = strOtherNote
        End Get
        Set(ByVal Value As String)
            If strOtherNote <> Value Then
                strOtherNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CusServiceNo() As String
        Get
            CusServiceNo = strCusServiceNo
        End Get
        Set(ByVal Value As String)
            If strCusServiceNo <> Value Then
                strCusServiceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CusServiceTel() As String
        Get
            CusServiceTel = strCusServiceTel
        End Get
        Set(ByVal Value As String)
            If strCusServiceTel <> Value Then
                strCusServiceTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ArgPrnNo() As String
        Get
            ArgPrnNo = strArgPrnNo
        End Get
        Set(ByVal Value As String)
            If strArgPrnNo <> Value Then
                strArgPrnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ArgTel() As String
        Get
            ArgTel = strArgTel
        End Get
        Set(ByVal Value As String)
            If strArgTel <> Value Then
                strArgTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' AddressType, UseType and OrderIdx are reset to 0 by ClearData and sit in both SQL builders
    ''' as bare integers.
    ''' </summary>
    Public Property AddressType() As Integer
        Get
            AddressType = lAddressType
        End Get
        Set(ByVal Value As Integer)
            If lAddressType <> Value Then
                lAddressType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UseType() As Integer
        Get
            UseType = lUseType
        End Get
        Set(ByVal Value As Integer)
            If lUseType <> Value Then
                lUseType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '|-------------------------------------------------------------------------------------------------------------------
    '|  Objects CRUD Method
    '|-------------------------------------------------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including one raised inside the service calls, jumps to L1. L1 clears
        ' the object and returns False.
        On Error GoTo L1

        Dim blnLoadFromDB As Boolean

        ' Without an argument the current ID is used, so LoadFromDB() on an object holding row 42
        ' reloads row 42. On a cleared object the key stays -1 and the function returns False
        ' without touching the fields or ErrorMessage.
        If lKey < 0 Then lKey = lObjAddressID
        If lKey < 0 Then
            Exit Function
        End If

        blnLoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' The key is adopted only after LoadDataFromDB has filled every field. A missing row
            ' therefore never leaves the object pointing at that key.
            If LoadDataFromDB(lKey) Then
                lObjAddressID = lKey
                blnLoadFromDB = True
            Else
                ' A missing row is handled like an error. L1 wipes the object, so whatever it held
                ' before the call is lost, not kept.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' LoadDataFromDB assigns the private fields directly and bypasses the setters. Setting
        ' SO_SAVED here is what makes the loaded row count as unchanged.
        lObjStatus = SysConst.SysObjStatusConstants.SO_SAVED
        LoadFromDB = blnLoadFromDB
        Exit Function
L1:
        ' After any failed load, the object ends up in the same state as a new instance: SO_NEW,
        ' with ID -1 and empty values.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '|-------------------------------------------------------------------------------------------------------------------
    '|  copy data from database
    '|-------------------------------------------------------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Falls back to the object's own ID. With neither a key nor a loaded row, the key is -1
        ' and the function returns False without touching the data.
        If (lKey < 0) Then lKey = lObjAddressID
        If (lKey < 0) Then
            Return False
        Else
            ' When this object already holds the saved row for the key, no reload is needed:
            ' switching to SO_NEW makes the next SaveToDB insert the current values as a new row.
            ' The source key is dropped, as on the reload path.
            If lKey = lObjAddressID And lObjStatus = SysConst.SysObjStatusConstants.SO_SAVED Then
                lObjAddressID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SO_NEW
                Return True
            ElseIf LoadFromDB(lKey) Then
                lObjAddressID = -1 '赋值给新，为了防止错误更新原来的数据用
                lObjStatus = SysConst.SysObjStatusConstants.SO_NEW
                Return True
            Else
                Return False
            End If
        End If
    End Function
    '|-------------------------------------------------------------------------------------------------------------------
    '|  save data to database
    '|-------------------------------------------------------------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        ' Any runtime error jumps to L1, which returns False and keeps the status unchanged, so
        ' the same save can be retried.
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            ' The status chooses the SQL. SO_NEW inserts, SO_CHANGED updates, SO_SAVED does
            ' nothing, and any other status is refused.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SO_NEW
                    strSQL = GetInsertSQL()
                    ' The ID is taken from the service's insert call, and a value above 0 counts
                    ' as success. Example: if the database assigns 57, ObjAddressID becomes 57,
                    ' the status becomes SO_SAVED, and later edits update row 57.
                    lObjAddressID = G_objService.DB_GetInsertID(strSQL, False) '|get new id value
                    If lObjAddressID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SO_SAVED
                        SaveToDB = True
                    Else
                        ' ObjAddressID already holds the returned value here, 0 or below, and the
                        ' status stays SO_NEW.
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SO_CHANGED
                    ' The UPDATE targets the row whose key is the current ObjAddressID. This is
                    ' the row LoadFromDB loaded, unless the ID was reassigned since.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SO_SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so success is reported without
                ' contacting the database beyond the connection check.
                Case SysConst.SysObjStatusConstants.SO_SAVED
                    SaveToDB = True
                ' Reached for SO_DELETE or any other status. Nothing is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Stops the success path before it falls into the error block at L1.
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    '|-------------------------------------------------------------------------------------------------------------------
    '|  delete data from database
    '|-------------------------------------------------------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        ' As in LoadFromDB, the key defaults to the current ID. With neither, the function sets a
        ' "please enter a number" message and returns False.
        If lKey < 0 Then lKey = lObjAddressID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The integer key is concatenated straight into the statement. Only the row with that
            ' key is removed.
            strSQL = "Delete From TsObjAddress Where ObjAddressID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The object's status returns to SO_NEW because the row it may have mirrored no
                ' longer exists.
                lObjStatus = SysConst.SysObjStatusConstants.SO_NEW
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
        ' The object is cleared after every successful delete, even when lKey named a different
        ' row. Delete(7) on an object holding row 42 removes row 7 and still blanks this object.
        ' The failure path at L1 keeps the data.
        Call ClearData(False)

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Reads the single row with the given key into the private fields. It returns False when no
    ''' row matches or an error occurs, and it never changes lObjStatus or lObjAddressID; LoadFromDB
    ''' handles both.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoPrimaryRst As ADODB.Recordset

        On Error GoTo L0

        Dim blnLoadDataFromDB As Boolean

        Dim strSQL As String

        strSQL = "Select * From TsObjAddress Where ObjAddressID = " & lKey
        adoPrimaryRst = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF right after the select means no row has this key. The recordset is closed before
        ' returning.
        If adoPrimaryRst.EOF Then
            LoadDataFromDB = False
            adoPrimaryRst.Close()
            Exit Function
        Else
            blnLoadDataFromDB = True
        End If

        ' Each column passes through a G_objService helper chosen by field type: SB_MyTrim for
        ' strings, DB_MyDate for dates and SB_MyVal for integers. A missing column raises an error
        ' part way through and jumps to L0, leaving some fields updated and others not; LoadFromDB
        ' then clears them all.
        strObjectNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("ObjectNo").Value)
        strDeliverAddress = G_objService.SB_MyTrim(adoPrimaryRst.Fields("DeliverAddress").Value)
        dtMakingDate = G_objService.DB_MyDate(adoPrimaryRst.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("MakingPersonNo").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(adoPrimaryRst.Fields("LatestDate").Value)
        lValidFlag = G_objService.SB_MyVal(adoPrimaryRst.Fields("ValidFlag").Value)
        strAddressNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressNote").Value)
        strAddressTel = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressTel").Value)
        strAddressMobile = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressMobile").Value)
        strAddressName = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressName").Value)
        strAddressContact = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressContact").Value)
        strCityNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CityNo").Value)
        strProvinceNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("ProvinceNo").Value)
        strAreaNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AreaNo").Value)
        strRemberCode = G_objService.SB_MyTrim(adoPrimaryRst.Fields("RemberCode").Value)
        strAddressDesc = G_objService.SB_MyTrim(adoPrimaryRst.Fields("AddressDesc").Value)
        lAddressType = G_objService.SB_MyVal(adoPrimaryRst.Fields("AddressType").Value)
        lUseType = G_objService.SB_MyVal(adoPrimaryRst.Fields("UseType").Value)
        lOrderIdx = G_objService.SB_MyVal(adoPrimaryRst.Fields("OrderIdx").Value)
        lShareType = G_objService.SB_MyVal(adoPrimaryRst.Fields("ShareType").Value)
        strCargoName = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CargoName").Value)
        strCargoNature = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CargoNature").Value)
        lDangerDocIndex = G_objService.SB_MyVal(adoPrimaryRst.Fields("DangerDocIndex").Value)
        strUNCode = G_objService.SB_MyTrim(adoPrimaryRst.Fields("UNCode").Value)
        strHandleNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("HandleNote").Value)
        strTimeNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("TimeNote").Value)
        strSafeNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("SafeNote").Value)
        strTruckNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("TruckNote").Value)
        strJobNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("JobNote").Value)
        strWorkNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("WorkNote").Value)
        strCustomNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CustomNote").Value)
        strCheckNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CheckNote").Value)
        strLinerNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("LinerNote").Value)
        strWorkTime = G_objService.SB_MyTrim(adoPrimaryRst.Fields("WorkTime").Value)
        strOtherNote = G_objService.SB_MyTrim(adoPrimaryRst.Fields("OtherNote").Value)
        strCusServiceNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CusServiceNo").Value)
        strCusServiceTel = G_objService.SB_MyTrim(adoPrimaryRst.Fields("CusServiceTel").Value)
        strArgPrnNo = G_objService.SB_MyTrim(adoPrimaryRst.Fields("ArgPrnNo").Value)
        strArgTel = G_objService.SB_MyTrim(adoPrimaryRst.Fields("ArgTel").Value)
        ' Closing happens only after every field has been read, because the Fields values come
        ' from the open recordset.
        adoPrimaryRst.Close()

        LoadDataFromDB = blnLoadDataFromDB
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' On an error the recordset may be unassigned, open or already closed. It is closed only
        ' when it exists and is still open.
        If Not adoPrimaryRst Is Nothing AndAlso adoPrimaryRst.State <> ADODB.ObjectStateEnum.adStateClosed Then adoPrimaryRst.Close()
        LoadDataFromDB = False
    End Function
    '|-------------------------------------------------------------------------------------------------------------------
    '|  update sql
    '|-------------------------------------------------------------------------------------------------------------------
    Private Function GetUpdateSQL() As String
        ' Builds one UPDATE that rewrites every column except the key, whether or not it changed.
        ' Strings are quoted after SB_FormatSQLString, dates become quoted 'yyyy-MM-dd HH:mm:ss'
        ' text, and integers are written bare. For example, lOrderIdx 3 becomes "OrderIdx=3,".
        Dim strUpdate As String

        strUpdate = "Update TsObjAddress Set "
        strUpdate = strUpdate & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strUpdate = strUpdate & "DeliverAddress='" & G_objService.SB_FormatSQLString(strDeliverAddress) & "',"
        strUpdate = strUpdate & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdate = strUpdate & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strUpdate = strUpdate & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strUpdate = strUpdate & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strUpdate = strUpdate & "ValidFlag=" & lValidFlag & ","
        strUpdate = strUpdate & "AddressNote='" & G_objService.SB_FormatSQLString(strAddressNote) & "',"
        strUpdate = strUpdate & "AddressTel='" & G_objService.SB_FormatSQLString(strAddressTel) & "',"
        strUpdate = strUpdate & "AddressMobile='" & G_objService.SB_FormatSQLString(strAddressMobile) & "',"
        strUpdate = strUpdate & "AddressName='" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        strUpdate = strUpdate & "AddressContact='" & G_objService.SB_FormatSQLString(strAddressContact) & "',"
        strUpdate = strUpdate & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strUpdate = strUpdate & "ProvinceNo='" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strUpdate = strUpdate & "AreaNo='" & G_objService.SB_FormatSQLString(strAreaNo) & "',"
        strUpdate = strUpdate & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strUpdate = strUpdate & "AddressDesc='" & G_objService.SB_FormatSQLString(strAddressDesc) & "',"
        strUpdate = strUpdate & "AddressType=" & lAddressType & ","
        strUpdate = strUpdate & "UseType=" & lUseType & ","
        strUpdate = strUpdate & "OrderIdx=" & lOrderIdx & ","
        strUpdate = strUpdate & "ShareType=" & lShareType & ","
        strUpdate = strUpdate & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strUpdate = strUpdate & "CargoNature='" & G_objService.SB_FormatSQLString(strCargoNature) & "',"
        strUpdate = strUpdate & "DangerDocIndex=" & lDangerDocIndex & ","
        strUpdate = strUpdate & "UNCode='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strUpdate = strUpdate & "HandleNote='" & G_objService.SB_FormatSQLString(strHandleNote) & "',"
        strUpdate = strUpdate & "TimeNote='" & G_objService.SB_FormatSQLString(strTimeNote) & "',"
        strUpdate = strUpdate & "SafeNote='" & G_objService.SB_FormatSQLString(strSafeNote) & "',"
        strUpdate = strUpdate & "TruckNote='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strUpdate = strUpdate & "JobNote='" & G_objService.SB_FormatSQLString(strJobNote) & "',"
        strUpdate = strUpdate & "WorkNote='" & G_objService.SB_FormatSQLString(strWorkNote) & "',"
        strUpdate = strUpdate & "CustomNote='" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strUpdate = strUpdate & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strUpdate = strUpdate & "LinerNote='" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strUpdate = strUpdate & "WorkTime='" & G_objService.SB_FormatSQLString(strWorkTime) & "',"
        strUpdate = strUpdate & "OtherNote='" & G_objService.SB_FormatSQLString(strOtherNote) & "',"
        strUpdate = strUpdate & "CusServiceNo='" & G_objService.SB_FormatSQLString(strCusServiceNo) & "',"
        strUpdate = strUpdate & "CusServiceTel='" & G_objService.SB_FormatSQLString(strCusServiceTel) & "',"
        strUpdate = strUpdate & "ArgPrnNo='" & G_objService.SB_FormatSQLString(strArgPrnNo) & "',"
        ' The last column has no trailing comma, so a column added after ArgTel must also move
        ' this comma.
        strUpdate = strUpdate & "ArgTel='" & G_objService.SB_FormatSQLString(strArgTel) & "'"

        ' The WHERE clause uses the in-memory key. The correct row is updated only when
        ' ObjAddressID still holds the key the data came from.
        strUpdate = strUpdate & " Where ObjAddressID=" & lObjAddressID
        GetUpdateSQL = strUpdate
    End Function
    '|-------------------------------------------------------------------------------------------------------------------
    '|  insert sql
    '|-------------------------------------------------------------------------------------------------------------------
    Private Function GetInsertSQL() As String
        ' The 40 names in the column list and the 40 values after "Values(" must stay in the same
        ' order, because the database matches them by position. ObjAddressID is left out, so the
        ' database supplies the key and SaveToDB reads it back through DB_GetInsertID.
        Dim strInsert As String

        strInsert = "Insert Into TsObjAddress ("
        strInsert = strInsert & "ObjectNo,"
        strInsert = strInsert & "DeliverAddress,"
        strInsert = strInsert & "MakingDate,"
        strInsert = strInsert & "MakingPersonNo,"
        strInsert = strInsert & "LatestPersonNo,"
        strInsert = strInsert & "LatestDate,"
        strInsert = strInsert & "ValidFlag,"
        strInsert = strInsert & "AddressNote,"
        strInsert = strInsert & "AddressTel,"
        strInsert = strInsert & "AddressMobile,"
        strInsert = strInsert & "AddressName,"
        strInsert = strInsert & "AddressContact,"
        strInsert = strInsert & "CityNo,"
        strInsert = strInsert & "ProvinceNo,"
        strInsert = strInsert & "AreaNo,"
        strInsert = strInsert & "RemberCode,"
        strInsert = strInsert & "AddressDesc,"
        strInsert = strInsert & "AddressType,"
        strInsert = strInsert & "UseType,"
        strInsert = strInsert & "OrderIdx,"
        strInsert = strInsert & "ShareType,"
        strInsert = strInsert & "CargoName,"
        strInsert = strInsert & "CargoNature,"
        strInsert = strInsert & "DangerDocIndex,"
        strInsert = strInsert & "UNCode,"
        strInsert = strInsert & "HandleNote,"
        strInsert = strInsert & "TimeNote,"
        strInsert = strInsert & "SafeNote,"
        strInsert = strInsert & "TruckNote,"
        strInsert = strInsert & "JobNote,"
        strInsert = strInsert & "WorkNote,"
        strInsert = strInsert & "CustomNote,"
        strInsert = strInsert & "CheckNote,"
        strInsert = strInsert & "LinerNote,"
        strInsert = strInsert & "WorkTime,"
        strInsert = strInsert & "OtherNote,"
        strInsert = strInsert & "CusServiceNo,"
        strInsert = strInsert & "CusServiceTel,"
        strInsert = strInsert & "ArgPrnNo,"
        strInsert = strInsert & "ArgTel"
        strInsert = strInsert & ") Values("
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strDeliverAddress) & "',"
        ' A cleared date goes in as '1900-01-01 00:00:00', so a new record saved without setting
        ' it stores that value, not an empty one.
        strInsert = strInsert & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strInsert = strInsert & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Integer values are inserted unquoted, matching the bare integers in GetUpdateSQL.
        strInsert = strInsert & lValidFlag & ","
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressTel) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressMobile) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressName) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressContact) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAreaNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strAddressDesc) & "',"
        strInsert = strInsert & lAddressType & ","
        strInsert = strInsert & lUseType & ","
        strInsert = strInsert & lOrderIdx & ","
        strInsert = strInsert & lShareType & ","
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCargoNature) & "',"
        strInsert = strInsert & lDangerDocIndex & ","
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strHandleNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strTimeNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strSafeNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strJobNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strWorkNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCustomNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strLinerNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strWorkTime) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strOtherNote) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCusServiceNo) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strCusServiceTel) & "',"
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strArgPrnNo) & "',"
        ' ArgTel is the last value and closes without a comma, mirroring the column list above it.
        strInsert = strInsert & "'" & G_objService.SB_FormatSQLString(strArgTel) & "'"
        strInsert = strInsert & ")"
        GetInsertSQL = strInsert
    End Function

    ''' <summary>
    ''' Resets every field to its empty value (strings "", integers 0, dates 1900-01-01), sets ID -1
    ''' and sets status SO_NEW. It is public, so a caller can reuse one instance for a new record,
    ''' and LoadFromDB and Delete use it too.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' With SO_NEW and ID -1 together, a SaveToDB after clearing inserts a new row and cannot
        ' update an old one.
        lObjStatus = SysConst.SysObjStatusConstants.SO_NEW
        lObjAddressID = -1
        strObjectNo = ""
        strDeliverAddress = ""
        ' With Option Strict Off, the string literal is converted implicitly to a Date value of
        ' midnight on 1 January 1900.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strLatestPersonNo = ""
        dtLatestDate = "1900-01-01"
        lValidFlag = 0
        strAddressNote = ""
        strAddressTel = ""
        strAddressMobile = ""
        strAddressName = ""
        strAddressContact = ""
        strCityNo = ""
        strProvinceNo = ""
        strAreaNo = ""
        strRemberCode = ""
        strAddressDesc = ""
        lShareType = 0
        strCargoName = ""
        strCargoNature = ""
        lDangerDocIndex = 0
        strUNCode = ""
        strHandleNote = ""
        strTimeNote = ""
        strSafeNote = ""
        strTruckNote = ""
        strJobNote = ""
        strWorkNote = ""
        strCustomNote = ""
        strCheckNote = ""
        strLinerNote = ""
        strWorkTime = ""
        strOtherNote = ""
        strCusServiceNo = ""
        strCusServiceTel = ""
        strArgPrnNo = ""
        strArgTel = ""
        lAddressType = 0
        lUseType = 0
        lOrderIdx = 0
    End Sub
    ''' <summary>
    ''' Kept separate from ClearData so the constructor has one place that sets a new instance's
    ''' defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub
    '|-------------------------------------------------------------------------------------------------------------------
    '|  change object status
    '|-------------------------------------------------------------------------------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only SO_SAVED moves to SO_CHANGED. SO_NEW stays SO_NEW, so edits made before the first
        ' save still produce an INSERT. SO_CHANGED needs no move, and SO_DELETE is left as it is,
        ' so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SO_NEW
            Case SysConst.SysObjStatusConstants.SO_CHANGED
            Case SysConst.SysObjStatusConstants.SO_SAVED
                lObjStatus = SysConst.SysObjStatusConstants.SO_CHANGED
            Case SysConst.SysObjStatusConstants.SO_DELETE
        End Select
    End Sub
End Class
