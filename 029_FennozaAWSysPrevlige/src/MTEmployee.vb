' Maps one row of the MTEmployee table to an in-memory object that knows whether it is new,
' unchanged or edited, and loads, inserts, updates or deletes that row through a service object
' stored by SetService. The status field drives persistence: ClearData sets ObjInit so SaveToDB
' inserts, LoadFromDB sets ObjNoInit, and a property setter that changes a value moves ObjNoInit
' to ObjEdit so SaveToDB issues an update. Inserting first creates a linked SysPrevilige record
' and keeps its id, and deleting removes that id's rows in three privilege tables and the
' user-group row before the employee row. The password is held as plain text in memory but written
' only to the CryPassword column, after passing through a service call, while the Password column
' is written empty. The load, save and delete methods report failure through ErrorMessage and a
' False result.
Option Explicit On 
Option Strict Off

Imports CalvoBex.SysConst

''' <summary>
''' Every database method reads G_objService, which is not declared in this class; SetService must
''' have stored a connected service before LoadFromDB, SaveToDB, Delete or the password helpers are
''' called.
''' </summary>
Public Class MTEmployee
    Inherits CalvoBex.SysBaseCargo

    '数据结构
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The error handlers append to this rather than replace it, so it can still hold text from an
    ''' earlier failure.
    ''' </summary>
    Private strErrorMsg As String '------在出现错误的时候设置该参数

    '表结构
    Private strEmployeeNo As String
    ''' <summary>
    ''' Each field below mirrors the MTEmployee column of the same name. ClearData gives the
    ''' defaults, LoadDataFromDB fills them from a row, and GetInsertSQL and GetUpdateSQL write them
    ''' back in that same set of columns.
    ''' </summary>
    Private lEmployeeType As Integer
    Private strEmployeeNameC As String
    Private strEmployeeNameE As String
    Private strRemberCode As String
    Private lValidFlag As Integer
    Private lDeleteFlag As Integer
    ''' <summary>
    ''' Holds the plain password for the life of the object. SaveToDB blanks it only while the SQL
    ''' text is built, so the Password column is written empty and the value reaches the database
    ''' only through CryPassword.
    ''' </summary>
    Private strPassword As String
    Private lSexType As Integer
    Private lMarrigeType As Integer
    Private dtBirthDate As Date
    Private strProfession As String
    Private strMobile As String
    Private strTel As String
    Private strBP As String
    Private strEMail As String
    Private strAddress As String
    Private strEmployeeNote As String
    Private strDepartmentNo As String
    Private strClassNo As String
    Private strCity As String
    Private strCountryNo As String
    ''' <summary>
    ''' Id of the SysPrevilige record linked to this employee. It is -1 after ClearData and replaced
    ''' by a fresh id in PreInsertAttach on every insert. Delete uses it to remove the rows of three
    ''' privilege tables.
    ''' </summary>
    Private lPreviligeID As Integer
    Private strNote As String
    Private dtWorkDate As Date
    Private strIDCode As String
    Private strIDAddress As String
    Private strTelBranch As String
    Private lUserType As Integer
    Private lSubLevel As Integer
    Private strFatherNo As String
    Private strPosition As String
    Private strFlowCode As String
    Private strMTCustomerNo As String
    Private strStandarCode As String
    Private lInetFlag As Integer
    Private lTimeLocal As Integer
    Private lTimeInet As Integer
    Private strHWCode As String
    Private lParallelType As Integer
    Private strContactNo As String
    Private strHWSubCode As String
    Private strWareHouseNo As String
    Private strSectionNo As String
    Private strTMSSiteNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLastLoginDate As Date
    Private dtLastChangeDate As Date
    Private lPwdChangeType As Integer
    Private dtUserLockDate As Date
    Private lUserLockType As Integer


    '属性开放区
    Public Sub New()
        ' Starts every new object at ObjInit with default field values, so an object saved without
        ' a prior LoadFromDB becomes an insert.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when its database is already connected. On False the service stored
    ''' earlier, if any, stays in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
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
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force an
            ' insert (ObjInit) or an update (ObjEdit) on the next SaveToDB.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Read this only after a method returned False; a successful call never clears it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the number on a loaded object moves it to ObjEdit. GetUpdateSQL then targets the
    ''' row whose number equals the new value, not the one loaded. On an ObjInit object, an empty
    ''' number makes SaveToDB generate one.
    ''' </summary>
    Public Property EmployeeNo() As String
        Get
            EmployeeNo = strEmployeeNo
        End Get
        Set(ByVal Value As String)
            ' Every setter in this class follows this pattern: assigning an equal value is
            ' ignored, so it does not mark a loaded object as edited.
            If strEmployeeNo <> Value Then
                strEmployeeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeType() As Integer
        Get
            EmployeeType = lEmployeeType
        End Get
        Set(ByVal Value As Integer)
            If lEmployeeType <> Value Then
                lEmployeeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeNameC() As String
        Get
            EmployeeNameC = strEmployeeNameC
        End Get
        Set(ByVal Value As String)
            If strEmployeeNameC <> Value Then
                strEmployeeNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeNameE() As String
        Get
            EmployeeNameE = strEmployeeNameE
        End Get
        Set(ByVal Value As String)
            If strEmployeeNameE <> Value Then
                strEmployeeNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored upper-cased, because both GetInsertSQL and GetUpdateSQL apply UCase. After a reload
    ''' it reads back in capitals even if it was set in lower case.
    ''' </summary>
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

    ''' <summary>
    ''' ClearData starts this at 1. Delete's log line records its value.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the plain password. LoadDataFromDB decrypts CryPassword into it when that column is
    ''' non-empty, and otherwise uses the Password column as stored. An empty value at insert time
    ''' is replaced by a fixed default in SaveToDB.
    ''' </summary>
    Public Property Password() As String
        Get
            Password = strPassword
        End Get
        Set(ByVal Value As String)
            If strPassword <> Value Then
                strPassword = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SexType() As Integer
        Get
            SexType = lSexType
        End Get
        Set(ByVal Value As Integer)
            If lSexType <> Value Then
                lSexType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MarrigeType() As Integer
        Get
            MarrigeType = lMarrigeType
        End Get
        Set(ByVal Value As Integer)
            If lMarrigeType <> Value Then
                lMarrigeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every date field defaults to a fixed date in ClearData. Each is written as text in the
    ''' pattern yyyy-MM-dd HH:mm:ss, so an unset birth date is saved as midnight of that default
    ''' day.
    ''' </summary>
    Public Property BirthDate() As Date
        Get
            BirthDate = dtBirthDate
        End Get
        Set(ByVal Value As Date)
            If dtBirthDate <> Value Then
                dtBirthDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Profession() As String
        Get
            Profession = strProfession
        End Get
        Set(ByVal Value As String)
            If strProfession <> Value Then
                strProfession = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Mobile = strMobile
        End Get
        Set(ByVal Value As String)
            If strMobile <> Value Then
                strMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BP() As String
        Get
            BP = strBP
        End Get
        Set(ByVal Value As String)
            If strBP <> Value Then
                strBP = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail() As String
        Get
            EMail = strEMail
        End Get
        Set(ByVal Value As String)
            If strEMail <> Value Then
                strEMail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EmployeeNote() As String
        Get
            EmployeeNote = strEmployeeNote
        End Get
        Set(ByVal Value As String)
            If strEmployeeNote <> Value Then
                strEmployeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If this is empty when a new record is saved, SaveToDB fills it with the lowest DepartmentNo
    ''' among MTDepartment rows with ValidFlag=1.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If this is empty at insert, SaveToDB fills it from LG_GetParaStr(106).
    ''' </summary>
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property City() As String
        Get
            City = strCity
        End Get
        Set(ByVal Value As String)
            If strCity <> Value Then
                strCity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CountryNo() As String
        Get
            CountryNo = strCountryNo
        End Get
        Set(ByVal Value As String)
            If strCountryNo <> Value Then
                strCountryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting this on an object that will be inserted has no lasting effect, because
    ''' PreInsertAttach overwrites it with the id of a newly created SysPrevilige.
    ''' </summary>
    Public Property PreviligeID() As Integer
        Get
            PreviligeID = lPreviligeID
        End Get
        Set(ByVal Value As Integer)
            If lPreviligeID <> Value Then
                lPreviligeID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkDate() As Date
        Get
            WorkDate = dtWorkDate
        End Get
        Set(ByVal Value As Date)
            If dtWorkDate <> Value Then
                dtWorkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IDCode() As String
        Get
            IDCode = strIDCode
        End Get
        Set(ByVal Value As String)
            If strIDCode <> Value Then
                strIDCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IDAddress() As String
        Get
            IDAddress = strIDAddress
        End Get
        Set(ByVal Value As String)
            If strIDAddress <> Value Then
                strIDAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TelBranch() As String
        Get
            TelBranch = strTelBranch
        End Get
        Set(ByVal Value As String)
            If strTelBranch <> Value Then
                strTelBranch = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData starts this at 1, not 0.
    ''' </summary>
    Public Property UserType() As Integer
        Get
            UserType = lUserType
        End Get
        Set(ByVal Value As Integer)
            If lUserType <> Value Then
                lUserType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Position() As String
        Get
            Position = strPosition
        End Get
        Set(ByVal Value As String)
            If strPosition <> Value Then
                strPosition = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FlowCode() As String
        Get
            FlowCode = strFlowCode
        End Get
        Set(ByVal Value As String)
            If strFlowCode <> Value Then
                strFlowCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTCustomerNo() As String
        Get
            MTCustomerNo = strMTCustomerNo
        End Get
        Set(ByVal Value As String)
            If strMTCustomerNo <> Value Then
                strMTCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' InetFlag, TimeLocal and TimeInet all start at -1 in ClearData rather than 0.
    ''' </summary>
    Public Property InetFlag() As Integer
        Get
            InetFlag = lInetFlag
        End Get
        Set(ByVal Value As Integer)
            If lInetFlag <> Value Then
                lInetFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TimeLocal() As Integer
        Get
            TimeLocal = lTimeLocal
        End Get
        Set(ByVal Value As Integer)
            If lTimeLocal <> Value Then
                lTimeLocal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TimeInet() As Integer
        Get
            TimeInet = lTimeInet
        End Get
        Set(ByVal Value As Integer)
            If lTimeInet <> Value Then
                lTimeInet = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HWCode() As String
        Get
            HWCode = strHWCode
        End Get
        Set(ByVal Value As String)
            If strHWCode <> Value Then
                strHWCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ParallelType() As Integer
        Get
            ParallelType = lParallelType
        End Get
        Set(ByVal Value As Integer)
            If lParallelType <> Value Then
                lParallelType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNo() As String
        Get
            ContactNo = strContactNo
        End Get
        Set(ByVal Value As String)
            If strContactNo <> Value Then
                strContactNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HWSubCode() As String
        Get
            HWSubCode = strHWSubCode
        End Get
        Set(ByVal Value As String)
            If strHWSubCode <> Value Then
                strHWSubCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TMSSiteNo() As String
        Get
            TMSSiteNo = strTMSSiteNo
        End Get
        Set(ByVal Value As String)
            If strTMSSiteNo <> Value Then
                strTMSSiteNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When MakingPersonNo is empty at insert, SaveToDB sets the maker from LG_GetParaStr(101) and
    ''' this date to the current time. If a maker is already set, the date is kept as given,
    ''' including the default.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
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
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeChangePwd sets this column to the server's GetDate() in the database but leaves the
    ''' value held here unchanged.
    ''' </summary>
    Public Property LastLoginDate() As Date
        Get
            LastLoginDate = dtLastLoginDate
        End Get
        Set(ByVal Value As Date)
            If dtLastLoginDate <> Value Then
                dtLastLoginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastChangeDate() As Date
        Get
            LastChangeDate = dtLastChangeDate
        End Get
        Set(ByVal Value As Date)
            If dtLastChangeDate <> Value Then
                dtLastChangeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PwdChangeType() As Integer
        Get
            PwdChangeType = lPwdChangeType
        End Get
        Set(ByVal Value As Integer)
            If lPwdChangeType <> Value Then
                lPwdChangeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserLockDate() As Date
        Get
            UserLockDate = dtUserLockDate
        End Get
        Set(ByVal Value As Date)
            If dtUserLockDate <> Value Then
                dtUserLockDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserLockType() As Integer
        Get
            UserLockType = lUserLockType
        End Get
        Set(ByVal Value As Integer)
            If lUserLockType <> Value Then
                lUserLockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '方法开放区
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Fills every field from the row whose EmployeeNo is strKey, or from the current number
        ' when strKey is omitted, and marks the object ObjNoInit. An empty key returns False
        ' without touching the fields or ErrorMessage. Any other failure (no connection, no
        ' matching row, or a runtime error) jumps to L1. L1 wipes the object with ClearData, which
        ' leaves it at ObjInit, and appends the runtime error text.
        On Error GoTo L1
        ' Example: LoadFromDB() on an object whose number is "E01" reloads "E01". On a cleared
        ' object both strings are empty, so the next line returns.
        If strKey = "" Then strKey = strEmployeeNo
        If strKey = "" Then Return False


        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB does not set strEmployeeNo, so the number is copied here only after
            ' the row was found.
            If LoadDataFromDB(strKey) Then
                strEmployeeNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Set after the fields are filled. The direct field writes in LoadDataFromDB never pass
        ' through ChangeObjStatus, so the object ends up clean.
        lObjStatus = SysObjStatusConstants.ObjNoInit

        Exit Function
L1:
        ' Clearing on failure means a failed reload of an edited object also discards its unsaved
        ' changes.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares the object to be saved as a new record that starts from an existing row: it makes
    ''' sure that row's data is loaded, then sets ObjInit so the next SaveToDB inserts. The caller
    ''' must give the copy a different number, or clear it so one is generated, because the insert
    ''' path rejects a number that already exists. A new privilege record is created for the copy by
    ''' PreInsertAttach.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strEmployeeNo
        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strEmployeeNo And lObjStatus = SysObjStatusConstants.ObjNoInit Then
            lObjStatus = SysObjStatusConstants.ObjInit
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.ObjInit
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. ObjInit inserts, ObjEdit rewrites every column,
    ''' ObjNoInit sends nothing and returns True, and any other status fails. After a successful
    ''' insert or update the status becomes ObjNoInit, so a second call without changes sends no
    ''' SQL.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L2
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjInit
                    ' An empty number is replaced by the next index from SB_GetNextIndex over the
                    ' maintain table and field for employees. The filter skips rows whose
                    ' EmployeeType has the 1024 bit or the 2048 bit set, so those rows take no
                    ' part in the numbering.
                    If strEmployeeNo.Length = 0 Then
                        strEmployeeNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.maintainType_Employee, 0), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.maintainType_Employee, 1), " And (EmployeeType & Power(2,10))=0 And (EmployeeType & Power(2,11))=0", "001")
                    End If
                    ' Checked before PreInsertAttach, so a duplicate number returns False without
                    ' creating a privilege record. The check uses the number as held, while
                    ' GetInsertSQL stores it upper-cased.
                    If CheckKeyExist(strEmployeeNo) Then
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False
                    End If

                    ' Creates the linked SysPrevilige record and stores its id in lPreviligeID
                    ' before the insert SQL is built, so the new row refers to it. If that save
                    ' fails, PreInsertAttach throws, the On Error handler catches the exception,
                    ' and SaveToDB returns False.
                    Call PreInsertAttach()

                    ' An empty password is replaced by a fixed default, so a new user is never
                    ' inserted with an empty plain password.
                    If strPassword.Length = 0 Then strPassword = "12345"
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    If strMakingPersonNo.Length = 0 Then
                        strMakingPersonNo = G_objService.LG_GetParaStr(101)
                        dtMakingDate = Now
                    End If
                    If strDepartmentNo.Length = 0 Then
                        ' Takes the first valid department in DepartmentNo order. If there is
                        ' none, the field stays empty and the insert goes ahead.
                        With G_objService.DB_ExecSelectSQL("Select DepartmentNo From MTDepartment Where ValidFlag=1 Order By DepartmentNo", False)
                            If Not .EOF Then strDepartmentNo = G_objService.SB_MyTrim(.Fields("DepartmentNo").Value)
                        End With
                    End If

                    ' The plain value is set aside and strPassword blanked while GetInsertSQL
                    ' runs, so the Password column is written as an empty string and only
                    ' CryPassword carries the password. It is restored right after, so the
                    ' Password property still returns the plain text.
                    Dim strCryPass As String = SubMakeCryPwd(strPassword)
                    Dim strPlainPass As String = strPassword
                    strPassword = ""
                    strSQL = GetInsertSQL(strCryPass)
                    strPassword = strPlainPass

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjNoInit
                        ' SubExecScript runs with 1000 and the new number only after the insert
                        ' succeeded; the update path never calls it.
                        Call modScript.SubExecScript(G_objService, 1000, strEmployeeNo, "", -1)
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.ObjEdit
                    ' Same blank-and-restore step as the insert path. An update therefore also
                    ' clears the Password column and rewrites CryPassword, even when the password
                    ' did not change.
                    Dim strCryPass As String = SubMakeCryPwd(strPassword)
                    Dim strPlainPass As String = strPassword
                    strPassword = ""
                    strSQL = GetUpdateSQL(strCryPass)
                    strPassword = strPlainPass
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Back to clean, so further setters are needed before the next save sends
                        ' SQL again.
                        lObjStatus = SysObjStatusConstants.ObjNoInit
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.ObjNoInit
                    ' Nothing changed since the last load or save, so no SQL is sent and the call
                    ' still reports success.
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If

        Exit Function
L2:
        ' ErrorToString() appends the message of the current runtime error. A failure caused by an
        ' exception, such as the one thrown by PreInsertAttach, is therefore added after any text
        ' set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes an employee and its linked privilege data in one batch. The key defaults to the
    ''' current number. An empty key, or "admin" in any letter case, fails with a message. The row
    ''' is loaded first because the privilege id comes from it. On success the object is cleared to
    ''' ObjInit with default values.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L2

        If strKey = "" Then strKey = strEmployeeNo
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If strKey.ToLower = "admin" Then
            strErrorMsg = "admin为系统账号不能删除!"
            Return False
        End If
        If G_objService.DB_IsConnect Then
            ' LoadFromDB replaces the current fields with the stored row, so unsaved edits are
            ' lost even if the delete then fails. A missing row ends here with a load error added
            ' to the message.
            If LoadFromDB(strKey) Then
                ' All five DELETE statements are joined with line breaks and sent in a single
                ' DB_ExecUpdateSQL call. The three privilege tables are keyed by the loaded
                ' lPreviligeID and the last two by the employee number. MTEmployee is removed
                ' last.
                Dim strSQL As String = "Delete SysPrevilige Where PreviligeID=" & lPreviligeID & vbCrLf
                strSQL = strSQL & "Delete SysPreviligeQrySQL Where PreviligeID=" & lPreviligeID & vbCrLf
                strSQL = strSQL & "Delete SysPrvStatusSet Where PreviligeID=" & lPreviligeID & vbCrLf
                strSQL = strSQL & "Delete SysSetUserGroup Where EmployeeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'" & vbCrLf
                strSQL = strSQL & "Delete MTEmployee Where EmployeeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' Set to ObjInit so that, even before ClearData runs, a save would insert
                    ' rather than update a row that no longer exists.
                    lObjStatus = SysObjStatusConstants.ObjInit
                    Delete = True
                    ' Logged before ClearData runs, so GetLogString still sees the deleted
                    ' employee's number, codes and flag.
                    Call G_objService.LG_WriteToLog(Me.GetLogString, 0)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L2
                End If
            Else
                strErrorMsg = "转载数据错误!"
                GoTo L2
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        ' Resets the object after a successful delete so it can be reused for a new insert.
        ClearData()
        Exit Function
L2:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '私有函数区
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Reads the single MTEmployee row for strKey into the fields. It sets neither the number
        ' nor the status, leaving both to LoadFromDB. It returns False with the fields untouched
        ' when no row matches. On a runtime error the fields read so far keep their new values,
        ' which LoadFromDB then clears.
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From MTEmployee Where EmployeeNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' EOF right after the query means no row. The recordset is closed before returning so no
        ' cursor stays open.
        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True
        ' Numeric columns go through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate.
        ' A column missing from the result makes ADO raise an error, which lands in L0.
        lEmployeeType = G_objService.SB_MyVal(rsTemp.Fields("EmployeeType").Value)
        strEmployeeNameC = G_objService.SB_MyTrim(rsTemp.Fields("EmployeeNameC").Value)
        strEmployeeNameE = G_objService.SB_MyTrim(rsTemp.Fields("EmployeeNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTemp.Fields("DeleteFlag").Value)
        strPassword = G_objService.SB_MyTrim(rsTemp.Fields("Password").Value)
        ' CryPassword takes precedence: when it is non-empty, it is decrypted into strPassword.
        ' Otherwise the plain Password column value stays, so rows holding only a plain Password
        ' still load.
        Dim strCryPassword As String = G_objService.SB_MyTrim(rsTemp.Fields("CryPassword").Value)
        If strCryPassword.Length > 0 Then strPassword = SubMakeDeCryPwd(strCryPassword)

        lSexType = G_objService.SB_MyVal(rsTemp.Fields("SexType").Value)
        lMarrigeType = G_objService.SB_MyVal(rsTemp.Fields("MarrigeType").Value)
        dtBirthDate = G_objService.DB_MyDate(rsTemp.Fields("BirthDate").Value)
        strProfession = G_objService.SB_MyTrim(rsTemp.Fields("Profession").Value)
        strMobile = G_objService.SB_MyTrim(rsTemp.Fields("Mobile").Value)
        strTel = G_objService.SB_MyTrim(rsTemp.Fields("Tel").Value)
        strBP = G_objService.SB_MyTrim(rsTemp.Fields("BP").Value)
        strEMail = G_objService.SB_MyTrim(rsTemp.Fields("EMail").Value)
        strAddress = G_objService.SB_MyTrim(rsTemp.Fields("Address").Value)
        strEmployeeNote = G_objService.SB_MyTrim(rsTemp.Fields("EmployeeNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTemp.Fields("ClassNo").Value)
        strCity = G_objService.SB_MyTrim(rsTemp.Fields("City").Value)
        strCountryNo = G_objService.SB_MyTrim(rsTemp.Fields("CountryNo").Value)
        lPreviligeID = G_objService.SB_MyVal(rsTemp.Fields("PreviligeID").Value)
        strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
        dtWorkDate = G_objService.DB_MyDate(rsTemp.Fields("WorkDate").Value)
        strIDCode = G_objService.SB_MyTrim(rsTemp.Fields("IDCode").Value)
        strIDAddress = G_objService.SB_MyTrim(rsTemp.Fields("IDAddress").Value)
        strTelBranch = G_objService.SB_MyTrim(rsTemp.Fields("TelBranch").Value)
        lUserType = G_objService.SB_MyVal(rsTemp.Fields("UserType").Value)
        lSubLevel = G_objService.SB_MyVal(rsTemp.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTemp.Fields("FatherNo").Value)
        strPosition = G_objService.SB_MyTrim(rsTemp.Fields("Position").Value)
        strFlowCode = G_objService.SB_MyTrim(rsTemp.Fields("FlowCode").Value)
        strMTCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("MTCustomerNo").Value)
        lInetFlag = G_objService.SB_MyVal(rsTemp.Fields("InetFlag").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)
        lTimeLocal = G_objService.SB_MyVal(rsTemp.Fields("TimeLocal").Value)
        lTimeInet = G_objService.SB_MyVal(rsTemp.Fields("TimeInet").Value)
        strHWCode = G_objService.SB_MyTrim(rsTemp.Fields("HWCode").Value)
        lParallelType = G_objService.SB_MyVal(rsTemp.Fields("ParallelType").Value)
        strContactNo = G_objService.SB_MyTrim(rsTemp.Fields("ContactNo").Value)
        strHWSubCode = G_objService.SB_MyTrim(rsTemp.Fields("HWSubCode").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTemp.Fields("SectionNo").Value)
        strTMSSiteNo = G_objService.SB_MyTrim(rsTemp.Fields("TMSSiteNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        dtLastLoginDate = G_objService.DB_MyDate(rsTemp.Fields("LastLoginDate").Value)
        dtLastChangeDate = G_objService.DB_MyDate(rsTemp.Fields("LastChangeDate").Value)
        lPwdChangeType = G_objService.SB_MyVal(rsTemp.Fields("PwdChangeType").Value)
        dtUserLockDate = G_objService.DB_MyDate(rsTemp.Fields("UserLockDate").Value)
        lUserLockType = G_objService.SB_MyVal(rsTemp.Fields("UserLockType").Value)
        rsTemp.Close()

        Exit Function
L0:
        ' rsTemp may be Nothing if the query call itself failed, hence both checks before closing.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column except EmployeeNo, whose current value selects
    ''' the row in the WHERE clause. Strings pass through SB_FormatSQLString, numbers are
    ''' concatenated as they are, and dates are formatted as text. The password columns take the
    ''' current strPassword (blank while SaveToDB calls this) and the passed value.
    ''' </summary>
    Private Function GetUpdateSQL(ByVal strCryPassword As String) As String
        Dim strSQL As String
        strSQL = "Update MTEmployee Set "
        strSQL = strSQL & "EmployeeType=" & lEmployeeType & ","
        strSQL = strSQL & "EmployeeNameC='" & G_objService.SB_FormatSQLString(strEmployeeNameC) & "',"
        strSQL = strSQL & "EmployeeNameE='" & G_objService.SB_FormatSQLString(strEmployeeNameE) & "',"
        ' Upper-cased here as in GetInsertSQL, so RemberCode is always stored in capitals.
        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(UCase(strRemberCode)) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "Password='" & G_objService.SB_FormatSQLString(strPassword) & "',"
        strSQL = strSQL & "CryPassword='" & G_objService.SB_FormatSQLString(strCryPassword) & "',"
        strSQL = strSQL & "SexType=" & lSexType & ","
        strSQL = strSQL & "MarrigeType=" & lMarrigeType & ","
        ' Each date becomes quoted text such as '<year>-<month>-<day> 14:07:09', with a 24-hour
        ' clock and zero-padded parts, so the server must accept this text form for its date
        ' columns.
        strSQL = strSQL & "BirthDate='" & Format(dtBirthDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Profession='" & G_objService.SB_FormatSQLString(strProfession) & "',"
        strSQL = strSQL & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "BP='" & G_objService.SB_FormatSQLString(strBP) & "',"
        strSQL = strSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "EmployeeNote='" & G_objService.SB_FormatSQLString(strEmployeeNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "City='" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "CountryNo='" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        strSQL = strSQL & "PreviligeID=" & lPreviligeID & ","
        strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "WorkDate='" & Format(dtWorkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "IDCode='" & G_objService.SB_FormatSQLString(strIDCode) & "',"
        strSQL = strSQL & "IDAddress='" & G_objService.SB_FormatSQLString(strIDAddress) & "',"
        strSQL = strSQL & "TelBranch='" & G_objService.SB_FormatSQLString(strTelBranch) & "',"
        strSQL = strSQL & "UserType=" & lUserType & ","
        strSQL = strSQL & "SubLevel=" & lSubLevel & ","
        strSQL = strSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "Position='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSQL = strSQL & "FlowCode='" & G_objService.SB_FormatSQLString(strFlowCode) & "',"
        strSQL = strSQL & "MTCustomerNo='" & G_objService.SB_FormatSQLString(strMTCustomerNo) & "',"
        strSQL = strSQL & "InetFlag=" & lInetFlag & ","
        strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "TimeLocal=" & lTimeLocal & ","
        strSQL = strSQL & "TimeInet=" & lTimeInet & ","
        strSQL = strSQL & "HWCode='" & G_objService.SB_FormatSQLString(strHWCode) & "',"
        strSQL = strSQL & "ParallelType=" & lParallelType & ","
        strSQL = strSQL & "ContactNo='" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSQL = strSQL & "HWSubCode='" & G_objService.SB_FormatSQLString(strHWSubCode) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "TMSSiteNo='" & G_objService.SB_FormatSQLString(strTMSSiteNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LastLoginDate='" & Format(dtLastLoginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastChangeDate='" & Format(dtLastChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PwdChangeType=" & lPwdChangeType & ","
        strSQL = strSQL & "UserLockDate='" & Format(dtUserLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last assignment has no trailing comma, so the WHERE clause follows directly.
        strSQL = strSQL & "UserLockType=" & lUserLockType & ""
        strSQL = strSQL & " Where EmployeeNo='" & G_objService.SB_FormatSQLString(strEmployeeNo) & "'"

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds one INSERT whose column list and values list run in the same order. Adding a column
    ''' means adding it to both lists at the same position, or values land in the wrong columns.
    ''' Strings are escaped with SB_FormatSQLString, and dates use the same text format as the
    ''' update.
    ''' </summary>
    Private Function GetInsertSQL(ByVal strCryPassword As String) As String
        Dim strSQL As String
        strSQL = "Insert Into MTEmployee ("
        strSQL = strSQL & "EmployeeNo,"
        strSQL = strSQL & "EmployeeType,"
        strSQL = strSQL & "EmployeeNameC,"
        strSQL = strSQL & "EmployeeNameE,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "Password,"
        strSQL = strSQL & "CryPassword,"
        strSQL = strSQL & "SexType,"
        strSQL = strSQL & "MarrigeType,"
        strSQL = strSQL & "BirthDate,"
        strSQL = strSQL & "Profession,"
        strSQL = strSQL & "Mobile,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "BP,"
        strSQL = strSQL & "EMail,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "EmployeeNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "City,"
        strSQL = strSQL & "CountryNo,"
        strSQL = strSQL & "PreviligeID,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "WorkDate,"
        strSQL = strSQL & "IDCode,"
        strSQL = strSQL & "IDAddress,"
        strSQL = strSQL & "TelBranch,"
        strSQL = strSQL & "UserType,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "Position,"
        strSQL = strSQL & "FlowCode,"
        strSQL = strSQL & "MTCustomerNo,"
        strSQL = strSQL & "InetFlag,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "TimeLocal,"
        strSQL = strSQL & "TimeInet,"
        strSQL = strSQL & "HWCode,"
        strSQL = strSQL & "ParallelType,"
        strSQL = strSQL & "ContactNo,"
        strSQL = strSQL & "HWSubCode,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "TMSSiteNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LastLoginDate,"
        strSQL = strSQL & "LastChangeDate,"
        strSQL = strSQL & "PwdChangeType,"
        strSQL = strSQL & "UserLockDate,"
        strSQL = strSQL & "UserLockType"
        strSQL = strSQL & ") Values("
        ' The number is stored upper-cased, so "e05" is inserted as "E05", while this object keeps
        ' the lower-case value until reloaded.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(UCase(strEmployeeNo)) & "',"
        strSQL = strSQL & lEmployeeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(UCase(strRemberCode)) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPassword) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCryPassword) & "',"
        strSQL = strSQL & lSexType & ","
        strSQL = strSQL & lMarrigeType & ","
        strSQL = strSQL & "'" & Format(dtBirthDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfession) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBP) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmployeeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountryNo) & "',"
        strSQL = strSQL & lPreviligeID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & Format(dtWorkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strIDAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTelBranch) & "',"
        strSQL = strSQL & lUserType & ","
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFlowCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTCustomerNo) & "',"
        strSQL = strSQL & lInetFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & lTimeLocal & ","
        strSQL = strSQL & lTimeInet & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHWCode) & "',"
        strSQL = strSQL & lParallelType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHWSubCode) & "',"
        ' Read through the WareHouseNo property, which returns the same field the neighbouring
        ' lines use directly.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(WareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTMSSiteNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastLoginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtLastChangeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lPwdChangeType & ","
        strSQL = strSQL & "'" & Format(dtUserLockDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lUserLockType & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to ObjInit, so the next SaveToDB inserts.
    ''' It is public and assigns fields directly, so calling it on a loaded object discards values
    ''' without marking anything as edited.
    ''' </summary>
    Public Sub ClearData()
        'Obj Align
        lObjStatus = SysObjStatusConstants.ObjInit


        'Cargo

        strEmployeeNo = ""
        lEmployeeType = 0
        strEmployeeNameC = ""
        strEmployeeNameE = ""
        strRemberCode = ""
        ' ValidFlag and DeleteFlag both start at 1.
        lValidFlag = 1
        lDeleteFlag = 1
        strPassword = ""
        lSexType = 0
        lMarrigeType = 0
        ' Date fields start at a fixed early date instead of the type's minimum, so the formatted
        ' text written by the SQL builders stays a plain date.
        dtBirthDate = CDate("1900-01-01")
        strProfession = ""
        strMobile = ""
        strTel = ""
        strBP = ""
        strEMail = ""
        strAddress = ""
        strEmployeeNote = ""
        strDepartmentNo = ""
        strClassNo = ""
        strCity = ""
        strCountryNo = ""
        ' -1 marks that no SysPrevilige record is linked yet; PreInsertAttach replaces it on
        ' insert.
        lPreviligeID = -1
        strNote = ""
        dtWorkDate = CDate("1900-01-01")
        strIDCode = ""
        strIDAddress = ""
        strTelBranch = ""
        lUserType = 1
        lSubLevel = 0
        strFatherNo = ""
        strPosition = ""
        strFlowCode = ""
        strMTCustomerNo = ""
        lInetFlag = -1
        strStandarCode = ""
        lTimeLocal = -1
        lTimeInet = -1
        strHWCode = ""
        lParallelType = 0
        strContactNo = ""
        strHWSubCode = ""
        strWareHouseNo = ""
        strSectionNo = ""
        strTMSSiteNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLastLoginDate = CDate("1900-01-01")
        dtLastChangeDate = CDate("1900-01-01")
        lPwdChangeType = 0
        dtUserLockDate = CDate("1900-01-01")
        lUserLockType = 0
    End Sub

    Private Sub SetDefaultNew()
        ' The constructor's only step; the defaults live in ClearData so that the constructor, a
        ' failed load and a delete all reset to the same values.
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only the clean state ObjNoInit moves, to ObjEdit. ObjInit stays so a new object remains an
    ''' insert, and ObjEdit and ObjBeforeNoInit stay as they are. Example: after LoadFromDB, setting
    ''' Mobile to a different value gives ObjEdit, and SaveToDB then runs GetUpdateSQL.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjInit
                '不用做任何事情
            Case SysObjStatusConstants.ObjEdit
                '不用做任何事情    
            Case SysObjStatusConstants.ObjNoInit
                lObjStatus = SysObjStatusConstants.ObjEdit
            Case SysObjStatusConstants.ObjBeforeNoInit
                '不用做任何事情
        End Select
    End Sub

    ''' <summary>
    ''' Saves a new SysPrevilige through the same service and copies its PreviligeID. On failure it
    ''' throws, and SaveToDB's On Error handler catches the exception.
    ''' </summary>
    Private Sub PreInsertAttach()
        Dim objAttach As New SysPrevilige
        objAttach.SetService(G_objService)
        If objAttach.SaveToDB Then lPreviligeID = objAttach.PreviligeID Else Throw New Exception("建立权限记录错误!")
    End Sub

    ''' <summary>
    ''' Returns True when any MTEmployee row has this number, by the database's own rules for string
    ''' equality. The recordset is closed before returning.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select EmployeeNo From MTEmployee Where EmployeeNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If rsTemp.EOF Then CheckKeyExist = False Else CheckKeyExist = True
        rsTemp.Close()
    End Function

    ''' <summary>
    ''' Builds the text Delete writes to the log from the number, RemberCode, EmployeeNameC and
    ''' ValidFlag, for example "(Delete Employee) -- EpyNo:E01,ABC,&lt;name&gt;|,1".
    ''' </summary>
    Private Function GetLogString() As String
        GetLogString = "(Delete Employee) -- EpyNo:" & Me.strEmployeeNo & "," & Me.RemberCode & "," & Me.strEmployeeNameC & "|" & "," & Trim(CStr(Me.lValidFlag))
    End Function

    ''' <summary>
    ''' Empty input returns an empty string without calling the service. Otherwise the value is
    ''' whatever Sys_GetSysPara returns for code 8888 and this password, and that value is stored in
    ''' CryPassword.
    ''' </summary>
    Private Function SubMakeCryPwd(ByVal strMyPassword As String) As String
        SubMakeCryPwd = ""
        If strMyPassword.Length > 0 Then SubMakeCryPwd = G_objService.Sys_GetSysPara(8888, 0, strMyPassword, "")
    End Function

    ''' <summary>
    ''' The reverse step for values read from CryPassword, made through Sys_GetSysPara with code
    ''' 8889. An empty input gives an empty result.
    ''' </summary>
    Private Function SubMakeDeCryPwd(ByVal strMyCryPassword As String) As String
        SubMakeDeCryPwd = ""
        If strMyCryPassword.Length > 0 Then SubMakeDeCryPwd = G_objService.Sys_GetSysPara(8889, 0, strMyCryPassword, "")
    End Function

    ''' <summary>
    ''' Enforced only when system value 10021 is greater than zero; otherwise every password passes.
    ''' The trimmed text must hold at least one digit, one lower-case letter, one upper-case letter
    ''' and one other character, and be at least 8 characters long. Characters that are neither
    ''' digits nor cased letters, such as inner spaces or CJK characters, count as other. Example:
    ''' "Abcdef1!" has 1 upper, 5 lower, 1 digit and 1 other in 8 characters and passes. "Abcdefg1"
    ''' has no other character, fails and sets the message.
    ''' </summary>
    Public Function MakeChkPwdComplex(ByVal strPwd As String) As Boolean
        strPwd = strPwd.Trim
        Dim LowCaseLetter As Integer = 0 'a-z
        Dim Digit As Integer = 0 '0-9
        Dim Others As Integer = 0
        Dim UpCaseLetter As Integer = 0

        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10021)) > 0 Then
            For Each i As Char In strPwd
                If Char.IsDigit(i) Then
                    Digit += 1
                ElseIf Char.IsLower(i) Then
                    LowCaseLetter += 1
                ElseIf Char.IsUpper(i) Then
                    UpCaseLetter += 1
                Else
                    Others += 1
                End If
            Next

            If LowCaseLetter >= 1 And Digit >= 1 And UpCaseLetter >= 1 And Others >= 1 AndAlso strPwd.Length >= 8 Then
                Return True
            Else
                strErrorMsg = "密码必须至少包括大写字母、小写字母、数字、特殊字符，并不少于8个字符!"
                Return False
            End If
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Changes a stored password directly in the database without reading or changing this object's
    ''' fields. The old password must equal the stored one, which is taken from CryPassword through
    ''' SubMakeDeCryPwd when that column is non-empty, otherwise from the Password column. On
    ''' success Password is blanked, CryPassword is rewritten, LastLoginDate is set with the
    ''' server's GetDate(), and a log entry is written. Complexity is not checked here, so
    ''' MakeChkPwdComplex must be called first when it is required.
    ''' </summary>
    Public Function MakeChangePwd(ByVal strMyEmployeeNo As String, ByVal strOldPwd As String, ByVal strNewPwd As String) As Boolean
        If strMyEmployeeNo.Length = 0 Then
            strErrorMsg = "用户编号不能为空!"
            Return False
        End If

        Dim rsTemp As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select Password,CryPassword From MTEmployee Where EmployeeNo = '" & G_objService.SB_FormatSQLString(strMyEmployeeNo) & "'", False)

        If Not rsTemp.EOF Then
            Dim strPwd As String = G_objService.SB_MyTrim(rsTemp.Fields("Password").Value)
            Dim strCryPassword As String = G_objService.SB_MyTrim(rsTemp.Fields("CryPassword").Value)
            If strCryPassword.Length > 0 Then strPwd = SubMakeDeCryPwd(strCryPassword)
            ' Example: a row with empty CryPassword and Password "abc" accepts strOldPwd "abc" and
            ' rejects "abc " (a trailing space), because no trimming is applied to the argument.
            If strPwd <> strOldPwd Then
                strErrorMsg = "原密码错误，请检查!"
                Return False
            Else
                Dim strSQL As String = ""
                ' An empty new password clears both columns rather than calling SubMakeCryPwd,
                ' which would also return an empty string for empty input.
                If strNewPwd.Length > 0 Then
                    strSQL = "Update MTEmployee Set LastLoginDate=GetDate(),Password='',CryPassword='" & G_objService.SB_FormatSQLString(SubMakeCryPwd(strNewPwd)) & "' Where EmployeeNo='" & G_objService.SB_FormatSQLString(strMyEmployeeNo) & "'"
                Else
                    strSQL = "Update MTEmployee Set LastLoginDate=GetDate(),Password='',CryPassword='' Where EmployeeNo='" & G_objService.SB_FormatSQLString(strMyEmployeeNo) & "'"
                End If
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    Call G_objService.LG_WriteToLog("用户更改密码", 102)
                    Return True
                Else
                    ' Here the service's own ErrorMessage replaces any earlier text instead of
                    ' being appended.
                    strErrorMsg = G_objService.ErrorMessage
                    Return False
                End If
            End If
        Else
            strErrorMsg = "未找到对应用户!"
            Return False
        End If

    End Function

End Class
