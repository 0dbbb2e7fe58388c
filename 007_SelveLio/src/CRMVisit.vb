''' <summary>
''' Holds one row of the CRMVisit table in private fields and moves it between memory and the
''' database through G_objService. LoadFromDB reads a row by VisitID, SaveToDB writes it back as an
''' INSERT or an UPDATE, Delete removes a row, and CopyFromDB turns a row into an unsaved duplicate.
''' The status field decides what SaveToDB does. The constructor and ClearData set it to New, a
''' successful load or save sets it to Loaded, and a property setter that really changes a value
''' moves Loaded to Changed. The database methods report failure by returning False and adding text
''' to ErrorMessage rather than by raising.
''' </summary>
Public Class CRMVisit
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Records whether the fields match the database row: New means nothing is saved yet, Loaded
    ''' means unchanged since the last load or save, and Changed means edited since then; SaveToDB
    ''' branches on this value.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text for the caller. The database methods append to it and nothing in this class
    ''' clears it, so messages from several failed calls build up one after another.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. ClearData and CopyFromDB set it to -1 to mean there is no row, and the
    ''' database methods treat any negative key as missing.
    ''' </summary>
    Private lVisitID As Integer
    Private strVisitCode As String
    Private dtVisitTime As Date
    Private strCRMProObjectNo As String
    Private strCRMBaseNo As String
    Private strCRMTaskNo As String
    Private lContentWay As Integer
    Private strVisitPersonT As String
    Private dtVisitStartDate As Date
    Private strVisitContent As String
    Private strVisitResult As String
    Private strManagerDiscass As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private strLastpersonNo As String
    Private dtLastDate As Date
    Private strVisitName As String
    Private dtVisitEndDate As Date
    Private lVisitStatus As Integer
    Private strVisitPlaces As String
    Private strEntourage As String


    Private lVisitType As Integer
    Private strPurposeReasonOfVisit As String
    ''' <summary>
    ''' A new object starts cleared, with VisitID -1 and status New. A SaveToDB straight away would
    ''' insert a row of empty strings, zeros and 1900-01-01 dates.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When objSvc reports no connection, this returns False and keeps the current server, so the
    ''' caller can tell whether later database calls will use the server it passed.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Lets a caller force a state; for example, setting Changed makes SaveToDB issue an UPDATE
    ''' without any field being edited. This setter never calls ChangeObjStatus.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the setters below, this one never calls ChangeObjStatus. Changing the key on a Loaded
    ''' object leaves it Loaded, so SaveToDB writes nothing; on a Changed object the UPDATE is aimed
    ''' at the new key.
    ''' </summary>
    Public Property VisitID() As Integer
        Get
            Return lVisitID
        End Get
        Set(ByVal Value As Integer)
            lVisitID = Value
        End Set
    End Property

    ''' <summary>
    ''' Each setter below follows this pattern: it stores the value and calls ChangeObjStatus only
    ''' when the value differs. VB string comparison treats Nothing and an empty string as equal, so
    ''' assigning Nothing over an empty field counts as no change.
    ''' </summary>
    Public Property VisitCode() As String
        Get
            Return strVisitCode
        End Get
        Set(ByVal Value As String)
            If strVisitCode <> Value Then
                strVisitCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitTime() As Date
        Get
            Return dtVisitTime
        End Get
        Set(ByVal Value As Date)
            If dtVisitTime <> Value Then
                dtVisitTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMProObjectNo() As String
        Get
            Return strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            If strCRMProObjectNo <> Value Then
                strCRMProObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMBaseNo() As String
        Get
            Return strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            If strCRMBaseNo <> Value Then
                strCRMBaseNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMTaskNo() As String
        Get
            Return strCRMTaskNo
        End Get
        Set(ByVal Value As String)
            If strCRMTaskNo <> Value Then
                strCRMTaskNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContentWay() As Integer
        Get
            Return lContentWay
        End Get
        Set(ByVal Value As Integer)
            If lContentWay <> Value Then
                lContentWay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitPersonT() As String
        Get
            Return strVisitPersonT
        End Get
        Set(ByVal Value As String)
            If strVisitPersonT <> Value Then
                strVisitPersonT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitStartDate() As Date
        Get
            Return dtVisitStartDate
        End Get
        Set(ByVal Value As Date)
            If dtVisitStartDate <> Value Then
                dtVisitStartDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitContent() As String
        Get
            Return strVisitContent
        End Get
        Set(ByVal Value As String)
            If strVisitContent <> Value Then
                strVisitContent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitResult() As String
        Get
            Return strVisitResult
        End Get
        Set(ByVal Value As String)
            If strVisitResult <> Value Then
                strVisitResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ManagerDiscass() As String
        Get
            Return strManagerDiscass
        End Get
        Set(ByVal Value As String)
            If strManagerDiscass <> Value Then
                strManagerDiscass = Value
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

    Public Property LastpersonNo() As String
        Get
            Return strLastpersonNo
        End Get
        Set(ByVal Value As String)
            If strLastpersonNo <> Value Then
                strLastpersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Entourage() As String
        Get
            Return strEntourage
        End Get
        Set(ByVal Value As String)
            If strEntourage <> Value Then
                strEntourage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitPlaces() As String
        Get
            Return strVisitPlaces
        End Get
        Set(ByVal Value As String)
            If strVisitPlaces <> Value Then
                strVisitPlaces = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LastDate() As Date
        Get
            Return dtLastDate
        End Get
        Set(ByVal Value As Date)
            If dtLastDate <> Value Then
                dtLastDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitName() As String
        Get
            Return strVisitName
        End Get
        Set(ByVal Value As String)
            If strVisitName <> Value Then
                strVisitName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitEndDate() As Date
        Get
            Return dtVisitEndDate
        End Get
        Set(ByVal Value As Date)
            If dtVisitEndDate <> Value Then
                dtVisitEndDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitStatus() As Integer
        Get
            Return lVisitStatus
        End Get
        Set(ByVal Value As Integer)
            If lVisitStatus <> Value Then
                lVisitStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VisitType() As Integer
        Get
            Return lVisitType
        End Get
        Set(ByVal Value As Integer)
            If lVisitType <> Value Then
                lVisitType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PurposeReasonOfVisit() As String
        Get
            Return strPurposeReasonOfVisit
        End Get
        Set(ByVal Value As String)
            If strPurposeReasonOfVisit <> Value Then
                strPurposeReasonOfVisit = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    

    ''' <summary>
    ''' Reads the row with key lKey, or with the current VisitID when lKey is omitted or negative,
    ''' and marks the object Loaded. A fresh object has VisitID -1, so calling this without a key
    ''' returns False at once, with no message and no change to the fields.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then lKey = lVisitID

        If lKey < 0 Then
            Return False
        End If


        LoadFromDB = False

        ' A missing connection and a missing row both go to L1, which clears every field and
        ' resets the status to New, so a failed load never leaves a half-filled object.
        If G_objService.DB_IsConnect Then

            If LoadDataFromDB(lKey) Then
                lVisitID = lKey
                LoadFromDB = True

            Else

                GoTo L1

            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success. The status has to be set here because LoadDataFromDB fills the
        ' private fields directly and never touches the status.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded

        Exit Function

L1:
        ClearData()

        ' Any message set before the jump stays at the front, and ErrorToString adds the runtime
        ' error text after it when a runtime error caused the jump.
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function

    ''' <summary>
    ''' Makes the object a new, unsaved copy of row lKey. After it returns True, VisitID is -1 and
    ''' the status is New, so the next SaveToDB inserts a second row with the same values instead of
    ''' updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then lKey = lVisitID
        If lKey < 0 Then Return False

        ' The fields in memory already hold this row, so no read is done. The copy is detached
        ' from the source row in the same way as below.
        If lKey = lVisitID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded Then
            lVisitID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
            Return True
        End If

        ' Reached when the key differs or the object is not Loaded. For example, an object loaded
        ' from row 7 and then edited is Changed, so CopyFromDB(7) rereads row 7 and the edits are
        ' lost before the copy is detached. A failed load leaves the object cleared by LoadFromDB.
        If LoadFromDB(lKey) Then

            lVisitID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Writes the fields according to lObjStatus: New runs GetInsertSQL, Changed runs GetUpdateSQL,
    ''' Loaded returns True with no database work, and any other status is an error. The result
    ''' stays False unless one of the branches sets it.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_New

                    strSQL = GetInsertSQL()

                    ' The returned value becomes the new key, and only a positive value counts as
                    ' a successful insert. After success the object is Loaded, so calling SaveToDB
                    ' again does nothing.
                    lVisitID = G_objService.DB_GetInsertID(strSQL, False)
                    If lVisitID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Changed

                    ' The UPDATE targets lVisitID, so the key must still be the one the row was
                    ' loaded or inserted with.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If


                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded

                    SaveToDB = True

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
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, or with the current VisitID when lKey is omitted or negative.
    ''' A successful delete then runs ClearData on this object even when lKey named another row, so
    ''' Delete(5) on an object holding row 7 leaves it cleared with VisitID -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then lKey = lVisitID

        ' A negative key exits here without passing through L1. The message is assigned rather
        ' than appended, so it replaces any earlier text and no runtime error text is added.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then

            ' The key is an Integer, so only digits and an optional minus sign follow the equals
            ' sign in the statement.
            strSQL = "Delete From CRMVisit Where VisitID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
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

        ClearData()




        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Runs a SELECT for lKey and copies each column into its matching private field. It goes
    ''' around the property setters, so the status is not moved to Changed. Returns False when no
    ''' row matches, and LoadFromDB then clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim strSQL As String
        Dim datTemp As ADODB.Recordset

        strSQL = "Select * From CRMVisit Where VisitID = " & lKey

        datTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' EOF straight after the query means no row has this key.
        If datTemp.EOF Then
            Return False
        Else
            LoadDataFromDB = True
        End If

        ' The key is taken from the row itself. Integer columns pass through SB_MyVal and CInt,
        ' text through SB_MyTrim and dates through DB_MyDate. If CInt cannot convert a value,
        ' control jumps to L0 with some fields already overwritten, and ClearData in LoadFromDB
        ' then wipes them.
        lVisitID = CInt(G_objService.SB_MyVal(datTemp.Fields("VisitID").Value))
        strVisitCode = G_objService.SB_MyTrim(datTemp.Fields("VisitCode").Value)
        dtVisitTime = G_objService.DB_MyDate(datTemp.Fields("VisitTime").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(datTemp.Fields("CRMProObjectNo").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(datTemp.Fields("CRMBaseNo").Value)
        strCRMTaskNo = G_objService.SB_MyTrim(datTemp.Fields("CRMTaskNo").Value)
        lContentWay = CInt(G_objService.SB_MyVal(datTemp.Fields("ContentWay").Value))
        strVisitPersonT = G_objService.SB_MyTrim(datTemp.Fields("VisitPersonT").Value)
        dtVisitStartDate = G_objService.DB_MyDate(datTemp.Fields("VisitStartDate").Value)
        strVisitContent = G_objService.SB_MyTrim(datTemp.Fields("VisitContent").Value)
        strVisitResult = G_objService.SB_MyTrim(datTemp.Fields("VisitResult").Value)
        strManagerDiscass = G_objService.SB_MyTrim(datTemp.Fields("ManagerDiscass").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(datTemp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(datTemp.Fields("MakingDate").Value)
        strLastpersonNo = G_objService.SB_MyTrim(datTemp.Fields("LastpersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(datTemp.Fields("LastDate").Value)
        strVisitName = G_objService.SB_MyTrim(datTemp.Fields("VisitName").Value)
        dtVisitEndDate = G_objService.DB_MyDate(datTemp.Fields("VisitEndDate").Value)
        lVisitStatus = CInt(G_objService.SB_MyVal(datTemp.Fields("VisitStatus").Value))
        strEntourage = G_objService.SB_MyTrim(datTemp.Fields("Entourage").Value)
        strVisitPlaces = G_objService.SB_MyTrim(datTemp.Fields("VisitPlaces").Value)
        lVisitType = CInt(G_objService.SB_MyVal(datTemp.Fields("VisitType").Value))
        strPurposeReasonOfVisit = G_objService.SB_MyTrim(datTemp.Fields("PurposeReasonOfVisit").Value)



        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Builds an UPDATE that rewrites every column LoadDataFromDB reads except VisitID, so each
    ''' field must hold the value meant for the row, not only the edited ones. Text goes through
    ''' SB_FormatSQLString inside single quotes, dates become quoted yyyy-MM-dd HH:mm:ss text, and
    ''' integers are written bare.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update CRMVisit Set "

        strSQL = strSQL & "VisitCode='" & G_objService.SB_FormatSQLString(strVisitCode) & "',"
        ' A date field still holding the ClearData value is written as 1900-01-01 00:00:00.
        strSQL = strSQL & "VisitTime='" & Format(dtVisitTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "CRMTaskNo='" & G_objService.SB_FormatSQLString(strCRMTaskNo) & "',"
        strSQL = strSQL & "ContentWay=" & lContentWay & ","
        strSQL = strSQL & "VisitPersonT='" & G_objService.SB_FormatSQLString(strVisitPersonT) & "',"
        strSQL = strSQL & "VisitStartDate='" & Format(dtVisitStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VisitContent='" & G_objService.SB_FormatSQLString(strVisitContent) & "',"
        strSQL = strSQL & "VisitResult='" & G_objService.SB_FormatSQLString(strVisitResult) & "',"
        strSQL = strSQL & "ManagerDiscass='" & G_objService.SB_FormatSQLString(strManagerDiscass) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LastpersonNo='" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VisitName='" & G_objService.SB_FormatSQLString(strVisitName) & "',"
        strSQL = strSQL & "VisitEndDate='" & Format(dtVisitEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Entourage='" & G_objService.SB_FormatSQLString(strEntourage) & "',"
        strSQL = strSQL & "VisitPlaces='" & G_objService.SB_FormatSQLString(strVisitPlaces) & "',"
        strSQL = strSQL & "VisitStatus=" & lVisitStatus & ","
        strSQL = strSQL & "VisitType=" & lVisitType & ","
        ' This is the last assignment and has no trailing comma, so a column added after it must
        ' put a comma here.
        strSQL = strSQL & "PurposeReasonOfVisit='" & G_objService.SB_FormatSQLString(strPurposeReasonOfVisit) & "'"

        strSQL = strSQL & " Where VisitID=" & lVisitID

        Return strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT from the current fields and leaves VisitID out; SaveToDB takes the new key
    ''' from DB_GetInsertID. The column list and the value list match only by position, and their
    ''' order differs from GetUpdateSQL, so any new column must go in the same place in both lists.
    ''' </summary>
    Friend Function GetInsertSQL() As String


        Dim strSQL As String
        strSQL = "Insert Into CRMVisit ("
        strSQL = strSQL & "VisitCode,"
        strSQL = strSQL & "VisitTime,"
        strSQL = strSQL & "CRMProObjectNo,"
        strSQL = strSQL & "CRMBaseNo,"
        strSQL = strSQL & "CRMTaskNo,"
        strSQL = strSQL & "ContentWay,"
        strSQL = strSQL & "VisitPersonT,"
        strSQL = strSQL & "VisitStartDate,"
        strSQL = strSQL & "VisitContent,"
        strSQL = strSQL & "VisitResult,"
        strSQL = strSQL & "ManagerDiscass,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LastpersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "VisitName,"
        strSQL = strSQL & "VisitEndDate,"
        strSQL = strSQL & "VisitStatus,"
        strSQL = strSQL & "VisitType,"
        strSQL = strSQL & "PurposeReasonOfVisit,"
        strSQL = strSQL & "VisitPlaces,"
        strSQL = strSQL & "Entourage"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisitCode) & "',"
        strSQL = strSQL & "'" & Format(dtVisitTime, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMTaskNo) & "',"
        strSQL = strSQL & "" & lContentWay & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisitPersonT) & "',"
        strSQL = strSQL & "'" & Format(dtVisitStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisitContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisitResult) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strManagerDiscass) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastpersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVisitName) & "',"
        strSQL = strSQL & "'" & Format(dtVisitEndDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & lVisitStatus & ","
        strSQL = strSQL & "" & lVisitType & ","
        ' These three values are read through the properties, whose getters return the same
        ' private fields the other values use.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.PurposeReasonOfVisit) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.VisitPlaces) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.Entourage) & "'"


        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty value and the status to New. VisitID becomes -1, so
    ''' LoadFromDB, CopyFromDB and Delete then find no key. ErrorMessage is left as it was.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New

        strEntourage = ""
        strVisitPlaces = ""
        lVisitID = -1
        strVisitCode = ""
        ' Each date literal string is converted to a Date on assignment, so a cleared date field
        ' holds 1900-01-01 at midnight and is saved that way unless it is set first.
        dtVisitTime = "1900-01-01"
        strCRMProObjectNo = ""
        strCRMBaseNo = ""
        strCRMTaskNo = ""
        lContentWay = 0
        strVisitPersonT = ""
        dtVisitStartDate = "1900-01-01"
        strVisitContent = ""
        strVisitResult = ""
        strManagerDiscass = ""
        strMakingPersonNo = ""
        dtMakingDate = "1900-01-01"
        strLastpersonNo = ""
        dtLastDate = "1900-01-01"
        strVisitName = ""
        dtVisitEndDate = "1900-01-01"
        lVisitStatus = 0
        lVisitType = 0
        strPurposeReasonOfVisit = ""



    End Sub

    ''' <summary>
    ''' In this class it is called only from the constructor, so a new object starts in exactly the
    ''' cleared state.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    ''' <summary>
    ''' Only Loaded moves to Changed. New stays New, so an object that was never saved still gets an
    ''' INSERT; Changed and Empty are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_New

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Changed

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Loaded

                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Changed

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Empty

        End Select
    End Sub

    ''' <summary>
    ''' Returns the next visit code for the current month. The prefix is BF followed by the
    ''' two-digit year and month, which makes six characters, and SB_GetNextIndex is asked for the
    ''' next index among codes that begin with that prefix, with 0001 as its last argument.
    ''' </summary>
    Public Function makeVisitcode() As String
        Dim startStr As String = ""
        Dim nextNo As String = ""
        Dim lngLen As Integer
        Dim No As String
        Dim dtTemp As DataTable = Nothing
        No = G_objService.LG_GetParaStr(100)
        startStr = "BF" + Format(Now(), "yyMM")
        lngLen = Len(startStr)
        ' The condition compares the first lngLen characters with the prefix and requires a length
        ' of lngLen + 4, which leaves four characters for the number; with a six-character prefix
        ' this becomes substring(Visitcode,1,6) and len(Visitcode)=10.
        nextNo = G_objService.SB_GetNextIndex("CRMVisit", "Visitcode", "substring(Visitcode,1," & lngLen & ")='" & startStr & "'and len(Visitcode)=" & (lngLen + 4), "0001")
        ' A result of up to four characters is added to the prefix; for example, 0012 gives the
        ' prefix followed by 0012, ten characters in all. A longer result is returned as the whole
        ' code in place of the prefix.
        If nextNo.Length > 4 Then
            startStr = nextNo
        Else
            startStr = startStr + nextNo
        End If
        Return startStr
    End Function

End Class
