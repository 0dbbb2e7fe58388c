' Holds one row of the CRMAgreementSup table in memory and moves it to and from the database
' through the shared service object, which SetService must install before any load, save or
' delete. A status field decides what SaveToDB does. New or copied objects (Added) are inserted
' and receive their database ID, and edited loaded objects (Changed) are updated in full.
' Untouched loaded objects (Original) are not written. Property setters move Original to Changed
' when a value really changes, loading sets Original, and clearing or deleting returns the object
' to a blank Added state with ID -1.
Option Explicit On
Option Strict On


Imports ADODB
Imports CalvoBex.SysConst
Public Class CRMAgreementSup
    Inherits CalvoBex.SysBaseCargo


#Region "Variables"
    ''' <summary>
    ''' Decides whether SaveToDB inserts, updates or skips the write; it is moved by
    ''' ChangeObjStatus, LoadFromDB, CopyFromDB, SaveToDB, Delete and ClearData, or set directly
    ''' through ObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Messages accumulate here: the load, save and delete paths append to this text and none of
    ''' them clears it.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Database key, where -1 means the object has no row; the key checks in LoadFromDB, CopyFromDB
    ''' and Delete treat any value below zero as no key.
    ''' </summary>
    Private lAgreementSupID As Integer
    Private strCRMAgreementNo As String
    Private strCRMAgreementContent As String
    Private strCRMAgreementOpNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strCRMAgreementSupCode As String

#End Region

#Region "Constructor of this Class"

    Public Sub New()
        MyBase.New()

        ' Set Default Value
        SetDefaultNew()
    End Sub

#End Region

#Region "Object system function"
    ''' <summary>
    ''' A disconnected service is refused and G_objService is left as it was; every database method
    ''' here dereferences G_objService, so this must succeed first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' This is the first function need to run.
        If Not objSvc.DB_IsConnect Then Return False
        ' Set the Service Point
        G_objService = objSvc
        Return True
    End Function

#End Region


#Region "Property function"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus, so for example setting Original
            ' on an edited object makes the next SaveToDB return True without writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get

        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    Public Property AgreementSupID() As Integer
        Get
            AgreementSupID = lAgreementSupID
        End Get

        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not mark the object Changed, yet the ID it holds
            ' is the WHERE key of the next update and the default key for LoadFromDB and Delete.
            lAgreementSupID = Value
        End Set
    End Property

    Public Property CRMAgreementNo() As String
        Get
            CRMAgreementNo = strCRMAgreementNo
        End Get

        Set(ByVal Value As String)
            ' Only a real change marks the object, so assigning the same value keeps an Original
            ' object Original; the other setters below follow the same rule.
            If strCRMAgreementNo <> Value Then
                strCRMAgreementNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementContent() As String
        Get
            CRMAgreementContent = strCRMAgreementContent
        End Get

        Set(ByVal Value As String)
            If strCRMAgreementContent <> Value Then
                strCRMAgreementContent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementOpNo() As String
        Get
            CRMAgreementOpNo = strCRMAgreementOpNo
        End Get

        Set(ByVal Value As String)
            If strCRMAgreementOpNo <> Value Then
                strCRMAgreementOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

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

    Public Property CRMAgreementSupCode() As String
        Get
            CRMAgreementSupCode = strCRMAgreementSupCode
        End Get

        Set(ByVal Value As String)
            If strCRMAgreementSupCode <> Value Then
                strCRMAgreementSupCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "Load object"
    ''' <summary>
    ''' Loads a row by key, falling back to the held ID; success sets status Original, while a
    ''' missing row, lost connection or runtime error clears the object to a blank Added state.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Load object data from the DB via Primary Key.
        On Error GoTo NoData

        ' If not setting lKey, using itself cargo id to do it.
        If (lKey < 0) Then lKey = lAgreementSupID
        ' When both keys are negative this returns False without clearing the object or setting a
        ' message.
        If (lKey < 0) Then Return False

        Dim blnGet As Boolean = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lAgreementSupID = lKey
                blnGet = True
            Else
                GoTo NoData
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo NoData
        End If

        lObjStatus = SysObjStatusConstants.Original

        Return blnGet

NoData:
        ' Reached by explicit jumps and by runtime errors alike; ErrorToString appends the text of
        ' the current runtime error, if any, after whatever message was set.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Copy object data from the DB via Primary Key.

        ' If not setting lKey, using itself cargo id to do it.
        If (lKey < 0) Then
            lKey = lAgreementSupID
        End If

        If (lKey < 0) Then
            Return False
        End If

        ' If the object already holds that row unedited, nothing is reloaded; the ID is reset and
        ' the status changes, as below.
        If (lKey = lAgreementSupID And lObjStatus = SysObjStatusConstants.Original) Then
            lAgreementSupID = -1
            lObjStatus = SysObjStatusConstants.Added
            Return True
        End If

        ' A different row is loaded and then turned into an unsaved copy: with ID -1 and status
        ' Added, the next SaveToDB inserts it as a new row with its own ID.
        If LoadFromDB(lKey) Then
            lAgreementSupID = -1
            lObjStatus = SysObjStatusConstants.Added
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Save and Delete object"
    Public Function SaveToDB() As Boolean
        On Error GoTo SaveIt

        Dim strSql As String
        Dim blnSave As Boolean

        If G_objService.DB_IsConnect Then

            ' Validate the attributes before command the object
            ' If any error , Set the strErrorMsg, and then goto SaveIt.

            Select Case lObjStatus
                Case SysObjStatusConstants.Added
                    ' New Insert Into
                    strSql = GetInsertSQL()
                    ' The insert omits AgreementSupID, and the new ID comes back from
                    ' DB_GetInsertID; only a value above zero counts as success, after which the
                    ' object is Original so a second save writes nothing.
                    lAgreementSupID = G_objService.DB_GetInsertID(strSql, False)
                    If (lAgreementSupID > 0) Then
                        lObjStatus = SysObjStatusConstants.Original
                        blnSave = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveIt
                    End If
                Case SysObjStatusConstants.Changed
                    ' Update
                    strSql = GetUpdateSQL()
                    ' The update rewrites every column of the row whose ID the object holds.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.Original
                        blnSave = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveIt
                    End If
                Case SysObjStatusConstants.Original
                    ' Nothing has changed since the last load or save, so this succeeds without
                    ' touching the database.
                    blnSave = True
                Case Else
                    ' An Empty status, or any value not handled above, is rejected.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveIt
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveIt
        End If
        Return blnSave
SaveIt:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or the held ID; on success the object is cleared to a blank Added
    ''' state even when the deleted key differs from the row it held.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo DeleteErr

        ' If not setting lKey, using itself cargo id to do it.
        If (lKey < 0) Then lKey = lAgreementSupID
        ' If not setting lKey, Exit Function
        If (lKey < 0) Then
            Delete = False
            ' A negative key from both sources is refused before any SQL is built.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim blnSave As Boolean = False
        If G_objService.DB_IsConnect Then
            Dim strSql As String = "Delete From CRMAgreementSup Where AgreementSupID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysObjStatusConstants.Added
                blnSave = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo DeleteErr
            End If
            blnSave = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteErr
        End If

        ClearData()
        Return blnSave

DeleteErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
#End Region

#Region "Internal Method"
    ''' <summary>
    ''' Fills the fields from the row matching the key; no row returns False with no message, and
    ''' LoadFromDB then clears the object.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo SearchErr
        Dim rd As Recordset = G_objService.DB_ExecSelectSQL("Select * From CRMAgreementSup Where AgreementSupID = " & lKey, False)

        If rd.EOF() Then
            rd.Close()
            Return False
        End If

        LoadDataFromDB = True
        lAgreementSupID = CInt(G_objService.SB_MyVal(rd.Fields("AgreementSupID").Value))
        strCRMAgreementNo = G_objService.SB_MyTrim(rd.Fields("CRMAgreementNo").Value)
        strCRMAgreementContent = G_objService.SB_MyTrim(rd.Fields("CRMAgreementContent").Value)
        strCRMAgreementOpNo = G_objService.SB_MyTrim(rd.Fields("CRMAgreementOpNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rd.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rd.Fields("MakingPersonNo").Value)
        strCRMAgreementSupCode = G_objService.SB_MyTrim(rd.Fields("CRMAgreementSupCode").Value)
        rd.Close()

        Exit Function

SearchErr:
        ' rd is Nothing if the select itself failed, and already closed if the failure came after
        ' rd.Close, so both are checked before closing.
        If Not rd Is Nothing AndAlso rd.State <> ObjectStateEnum.adStateClosed Then rd.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Every text field passes through SB_FormatSQLString before being quoted, and the date is
    ''' written as yyyy-MM-dd HH:mm:ss, so an unset date goes out as 1900-01-01 00:00:00.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        GetUpdateSQL = "Update CRMAgreementSup Set "
        GetUpdateSQL = GetUpdateSQL & "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMAgreementContent='" & G_objService.SB_FormatSQLString(strCRMAgreementContent) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMAgreementOpNo='" & G_objService.SB_FormatSQLString(strCRMAgreementOpNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "CRMAgreementSupCode='" & G_objService.SB_FormatSQLString(strCRMAgreementSupCode) & "'"
        GetUpdateSQL = GetUpdateSQL & " Where AgreementSupID=" & lAgreementSupID
        Return GetUpdateSQL
    End Function

    ''' <summary>
    ''' Lists the same six columns as GetUpdateSQL in the same order, with the same escaping and
    ''' date format; AgreementSupID is left for the database to assign.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into CRMAgreementSup ("
        GetInsertSQL = GetInsertSQL & "CRMAgreementNo,"
        GetInsertSQL = GetInsertSQL & "CRMAgreementContent,"
        GetInsertSQL = GetInsertSQL & "CRMAgreementOpNo,"
        GetInsertSQL = GetInsertSQL & "MakingDate,"
        GetInsertSQL = GetInsertSQL & "MakingPersonNo,"
        GetInsertSQL = GetInsertSQL & "CRMAgreementSupCode"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementContent) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementOpNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementSupCode) & "'"
        GetInsertSQL = GetInsertSQL & ")"
        Return GetInsertSQL
    End Function

#End Region

#Region "Clear all data in this object"
    ''' <summary>
    ''' Resets to the state of a new object: status Added, ID -1, empty strings and 1900-01-01 as
    ''' the empty date, so a following SaveToDB inserts whatever is set afterwards.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Added
        lAgreementSupID = -1
        strCRMAgreementNo = ""
        strCRMAgreementContent = ""
        strCRMAgreementOpNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCRMAgreementSupCode = ""
    End Sub
#End Region

#Region "Object internal function"
    Private Sub SetDefaultNew()
        ClearData()


    End Sub

    ''' <summary>
    ''' Only Original moves, to Changed; an Added object stays Added so edits to it are still
    ''' inserted, and Empty stays Empty, which SaveToDB rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Change the object status

        Select Case lObjStatus
            Case SysObjStatusConstants.Added
                ' Nothing to do
            Case SysObjStatusConstants.Changed
                ' Nothing to do
            Case SysObjStatusConstants.Original
                lObjStatus = SysObjStatusConstants.Changed
            Case SysObjStatusConstants.Empty
                ' Nothing to do
        End Select
    End Sub

#End Region


End Class
