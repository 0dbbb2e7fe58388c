' Maps one row of the DocFileManagment table to an object that can load, insert, update and delete
' that row through the G_objService variable, which SetService assigns and which every database
' method reads. The property setters record edits by moving the status from Saved to Updated
' through ChangeObjStatus, and SaveToDB then picks an insert, an update or no action from that
' status. LoadFromDB fills the fields through LoadDataFromDB and marks the object Saved.
' CopyFromDB loads a row and then detaches it so that the next save inserts a new row. SetService
' must succeed before any database method is called, and failure text is appended to strErrorMsg,
' which ErrorMessage returns.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
''' <summary>
''' Each instance holds one record: -1 in lFileManagmentID together with status Default means no row
''' exists yet, and a positive ID together with status Saved means the fields match the database.
''' </summary>
Public Class OADocManage

#Region "Object Base Variables"

    '/* -------------------------------------------------------
    '	Item Object Base Variables
    '/* -------------------------------------------------------
    'Object Status
    Private lObjStatus As SysObjStatusConstants
    'System property
    Private strErrorMsg As String 'Store Error Msg
    'Field Base Variables
    Private lFileManagmentID As Integer
    ''' <summary>
    ''' When this is still empty at insert time, SetFlowNo fills it with a generated number; a value
    ''' set by the caller is kept as it is.
    ''' </summary>
    Private strMainKeyCode As String
    Private lLevelCount As Integer
    Private strClosetDocumentNo As String
    Private strMstDocumentNo As String
    Private strSubstract As String
    Private strContent As String
    Private strMakingPersonNo As String
    ''' <summary>
    ''' Every date field starts at 1900-01-01 after ClearData and is written to SQL as text in the
    ''' form yyyy-MM-dd HH:mm:ss.
    ''' </summary>
    Private dtMakingDate As Date
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    ''' <summary>
    ''' StatusFMType, LevelCount and ManagmentType are the only integer columns besides the key, and
    ''' they are written into the SQL without quotes.
    ''' </summary>
    Private lStatusFMType As Integer
    Private strVersionCode As String
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    Private strDepartmentNo As String
    Private strClassNo As String
    Private lManagmentType As Integer
    Private strFileObjectNo As String


#End Region

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object has ID -1 and status Default, and its
    ''' first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the service is not connected, G_objService is left unchanged and False is returned, so
    ''' any earlier service stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "Object Property Define"

    ''' <summary>
    ''' The setter writes the status directly and skips ChangeObjStatus. Setting Updated forces the
    ''' next save to run an update, and setting Default forces an insert.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '/* ----------------------------------------------
    '	Property Name :ErrorMessage
    '	Return Value : Error String
    '			lNoErr:Success;
    '			lLoadErr: Load Data error;
    '			lSaveErr: Save Data error;
    '	Description: Retreive Service Error Message
    '/* ----------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters, this one never calls ChangeObjStatus. Changing the ID of a Saved
    ''' object leaves SaveToDB with nothing to do, while on an Updated object the update is aimed at
    ''' the new ID.
    ''' </summary>
    Public Property FileManagmentID() As Integer
        Get
            FileManagmentID = lFileManagmentID
        End Get
        Set(ByVal Value As Integer)
            lFileManagmentID = Value
        End Set
    End Property

    Public Property MainKeyCode() As String
        Get
            MainKeyCode = strMainKeyCode
        End Get
        Set(ByVal Value As String)
            ' Every field setter below follows this pattern: nothing happens when the value is
            ' unchanged, so assigning the same value to a Saved object keeps it Saved and saves no
            ' round trip.
            If strMainKeyCode <> Value Then
                strMainKeyCode = Value
                ' For example, a loaded object is Saved; setting MainKeyCode to a different value
                ' makes it Updated, and the next SaveToDB then issues an UPDATE.
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property LevelCount() As Integer
        Get
            LevelCount = lLevelCount
        End Get
        Set(ByVal Value As Integer)
            If lLevelCount <> Value Then
                lLevelCount = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ClosetDocumentNo() As String
        Get
            ClosetDocumentNo = strClosetDocumentNo
        End Get
        Set(ByVal Value As String)
            If strClosetDocumentNo <> Value Then
                strClosetDocumentNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MstDocumentNo() As String
        Get
            MstDocumentNo = strMstDocumentNo
        End Get
        Set(ByVal Value As String)
            If strMstDocumentNo <> Value Then
                strMstDocumentNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property Substract() As String
        Get
            Substract = strSubstract
        End Get
        Set(ByVal Value As String)
            If strSubstract <> Value Then
                strSubstract = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property Content() As String
        Get
            Content = strContent
        End Get
        Set(ByVal Value As String)
            If strContent <> Value Then
                strContent = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property StatusFMType() As Integer
        Get
            StatusFMType = lStatusFMType
        End Get
        Set(ByVal Value As Integer)
            If lStatusFMType <> Value Then
                lStatusFMType = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property VersionCode() As String
        Get
            VersionCode = strVersionCode
        End Get
        Set(ByVal Value As String)
            If strVersionCode <> Value Then
                strVersionCode = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ManagmentType() As Integer
        Get
            ManagmentType = lManagmentType
        End Get
        Set(ByVal Value As Integer)
            If lManagmentType <> Value Then
                lManagmentType = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property FileObjectNo() As String
        Get
            FileObjectNo = strFileObjectNo
        End Get
        Set(ByVal Value As String)
            If strFileObjectNo <> Value Then
                strFileObjectNo = Value
                Call ChangeObjStatus()
            End If

        End Set
    End Property


#End Region

#Region "Object Method"

    '/* ----------------------------------------------
    '	Function Name :LoadFromDB
    '	Parameter Define:
    '			Key: Complex index value(Optional);
    '	Return Value : Boolean
    '	Description: Load Data From DB
    '/* ----------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo ErrHandler
        ' An omitted key falls back to this object's own ID. A new object still holds -1, so the
        ' next check returns False without touching strErrorMsg.
        If lKey < 0 Then lKey = lFileManagmentID
        If lKey < 0 Then
            Exit Function
        End If

        Dim bResult As Boolean
        bResult = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False for a key with no row as well as for a read error; both
            ' cases go to ErrHandler.
            If LoadDataFromDB(lKey) Then
                ' The ID is stored only after a row was read, so the later UpdateSQL targets the
                ' loaded key.
                lFileManagmentID = lKey
                bResult = True
            Else
                GoTo ErrHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        ' The object is marked Saved only after a successful load, so later setter calls are
        ' tracked as changes against the loaded values.
        lObjStatus = SysObjStatusConstants.lObjStatusSaved
        LoadFromDB = bResult
        Exit Function

ErrHandler:
        ' Any failure wipes every field and resets the object to ID -1 and status Default, so
        ' unsaved edits made before the load are lost.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    '/* ----------------------------------------------
    '	Function Name :CopyFromDB
    '	Parameter Define:
    '			Key: Complex index value(Optional);
    '	Return Value : Boolean
    '	Description: Load Data From DB
    '/* ----------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' This method has no error handler of its own; errors and messages come from LoadFromDB.
        ' An exit with no assignment returns False.
        If lKey < 0 Then lKey = lFileManagmentID
        If lKey < 0 Then
            Exit Function
        Else
            ' The record already matches this key and the database, so no reload is done. The ID
            ' is cleared and the status drops to Default, which makes the next SaveToDB insert a
            ' new row from the same fields.
            If lKey = lFileManagmentID And lObjStatus = SysObjStatusConstants.lObjStatusSaved Then
                lFileManagmentID = -1
                lObjStatus = SysObjStatusConstants.lObjStatusDefault
                CopyFromDB = True
                Exit Function
            Else
                ' For a different key, or for an object that is not Saved, the row is read fresh.
                ' It is then detached in the same way as above, so the next save inserts a copy.
                If LoadFromDB(lKey) Then
                    lFileManagmentID = -1
                    lObjStatus = SysObjStatusConstants.lObjStatusDefault
                    CopyFromDB = True
                Else
                    Exit Function
                End If
            End If
        End If
    End Function


    '/* ----------------------------------------------
    '	Function Name :SaveToDB
    '	Return Value : Boolean
    '	Description: Save Data to DB
    '/* ----------------------------------------------
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrHandler

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.lObjStatusDefault
                    ' The number is generated before the SQL text is built, so that an empty
                    ' MainKeyCode is already filled when the INSERT is written.
                    Call SetFlowNo()
                    strSQL = GetInsertSQL
                    ' The new key comes back from the insert call. A value of zero or less counts
                    ' as failure and is still left in lFileManagmentID, while the status stays
                    ' Default, so a retry inserts again.
                    lFileManagmentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lFileManagmentID > 0 Then
                        lObjStatus = SysObjStatusConstants.lObjStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandler
                    End If

                Case SysObjStatusConstants.lObjStatusUpdated
                    strSQL = GetUpdateSQL
                    ' The UPDATE targets the current lFileManagmentID. A failed update leaves the
                    ' status at Updated, so calling SaveToDB again retries the update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.lObjStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandler
                    End If

                ' A Saved object has nothing to write, so True is returned without contacting the
                ' database.
                Case SysObjStatusConstants.lObjStatusSaved
                    SaveToDB = True
                ' Any other status, including Deleted, is refused without writing anything.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        Exit Function

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '/* ----------------------------------------------
    '	Function Name :Delete
    '	Parameter Define:
    '			Key: Complex index value(Optional);
    '	Return Value : Boolean
    '	Description: Delete Data From DB
    '/* ----------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo ErrHandler
        ' As in LoadFromDB, an omitted key means this object's own row. A new object has -1 and
        ' gets the prompt message instead of a DELETE.
        If lKey < 0 Then lKey = lFileManagmentID
        If lKey < 0 Then
            Dim Res As Boolean = False
            strErrorMsg = "请输入编号!"
            Return Res
        Else
            Delete = False
            If G_objService.DB_IsConnect Then
                ' The key is an Integer, so it is joined into the SQL without quotes or escaping.
                strSQL = "Delete From DocFileManagment Where FileManagmentID= " & lKey

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' The status is reset only when the deleted row is this object's own. Deleting
                    ' another key leaves this object's fields and status as they were.
                    If lKey = lFileManagmentID Then lObjStatus = SysObjStatusConstants.lObjStatusDefault
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ErrHandler
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrHandler
            End If
        End If

        ' This runs after a successful delete of this object's own row: it is emptied and reset to
        ' Default.
        If lKey = lFileManagmentID Then ClearData()
        Exit Function

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

#Region "Private Method"

    '/* ----------------------------------------------
    '	Function Name :LoadDataFromDB
    '	Parameter Define: Key:Complex Index
    '	Return Value : Boolean
    '	Description: Load Data From DB with given Key
    '/* ----------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo ErrHandler
        Dim rsTmp As Recordset
        ' Selects every column of the single row with this key. Columns are then read by name, so
        ' a renamed column raises an error and ends up in ErrHandler.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From DocFileManagment Where FileManagmentID = " & lKey, False)
        ' When no row matches, the recordset is closed and False is returned without changing any
        ' field.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If
        ' The result is set to True before the fields are read. An error on any later field jumps
        ' to ErrHandler, which turns it back to False and leaves the fields already read in place.
        LoadDataFromDB = True
        ' Each string column goes through SB_MyTrim, each integer column goes through SB_MyVal and
        ' then CInt, and each date column goes through DB_MyDate, in the same column order as the
        ' INSERT and UPDATE statements.
        strMainKeyCode = G_objService.SB_MyTrim(rsTmp.Fields("MainKeyCode").Value)
        lLevelCount = CInt(G_objService.SB_MyVal(rsTmp.Fields("LevelCount").Value))
        strClosetDocumentNo = G_objService.SB_MyTrim(rsTmp.Fields("ClosetDocumentNo").Value)
        strMstDocumentNo = G_objService.SB_MyTrim(rsTmp.Fields("MstDocumentNo").Value)
        strSubstract = G_objService.SB_MyTrim(rsTmp.Fields("Substract").Value)
        strContent = G_objService.SB_MyTrim(rsTmp.Fields("Content").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        lStatusFMType = CInt(G_objService.SB_MyVal(rsTmp.Fields("StatusFMType").Value))
        strVersionCode = G_objService.SB_MyTrim(rsTmp.Fields("VersionCode").Value)
        dtValidFromDate = G_objService.DB_MyDate(rsTmp.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rsTmp.Fields("ValidToDate").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTmp.Fields("ClassNo").Value)
        lManagmentType = CInt(G_objService.SB_MyVal(rsTmp.Fields("ManagmentType").Value))
        strFileObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("FileObjectNo").Value)
        rsTmp.Close()

        Exit Function

ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset may be Nothing if the select call itself failed, so it is checked before
        ' its state is read.
        If Not rsTmp Is Nothing Then
            If rsTmp.State = ObjectStateEnum.adStateOpen Then rsTmp.Close()
        End If
    End Function

    '/* ----------------------------------------------
    '	Function Name :GetUpdateSQL
    '	Return Value : String
    '	Description: Get Item Information Update SQL
    '/* ----------------------------------------------	
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' The UPDATE sets the same 18 columns, in the same order, as GetInsertSQL. Strings are
        ' passed through SB_FormatSQLString and quoted, integers are written bare, and dates are
        ' formatted, so a default MakingDate becomes '1900-01-01 00:00:00'.
        strSQL = "Update DocFileManagment Set "
        strSQL = strSQL & "MainKeyCode='" & G_objService.SB_FormatSQLString(strMainKeyCode) & "',"
        strSQL = strSQL & "LevelCount=" & lLevelCount & ","
        strSQL = strSQL & "ClosetDocumentNo='" & G_objService.SB_FormatSQLString(strClosetDocumentNo) & "',"
        strSQL = strSQL & "MstDocumentNo='" & G_objService.SB_FormatSQLString(strMstDocumentNo) & "',"
        strSQL = strSQL & "Substract='" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "Content='" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusFMType=" & lStatusFMType & ","
        strSQL = strSQL & "VersionCode='" & G_objService.SB_FormatSQLString(strVersionCode) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "ManagmentType=" & lManagmentType & ","
        strSQL = strSQL & "FileObjectNo='" & G_objService.SB_FormatSQLString(strFileObjectNo) & "'"
        ' The key is taken from the object and not from a parameter, so the object must hold the
        ' ID of the row that is to change.
        strSQL = strSQL & " Where FileManagmentID=" & lFileManagmentID

        GetUpdateSQL = strSQL
    End Function

    '/* ----------------------------------------------
    '	Function Name :GetInsertSQL
    '	Return Value : String
    '	Description: Get Item Information Insert SQL
    '/* ----------------------------------------------	
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' FileManagmentID is left out of the column list because SaveToDB takes the new key from
        ' DB_GetInsertID. A new column must be added in the same position in both lists below and
        ' in GetUpdateSQL.
        strSQL = "Insert Into DocFileManagment ("
        strSQL = strSQL & "MainKeyCode,"
        strSQL = strSQL & "LevelCount,"
        strSQL = strSQL & "ClosetDocumentNo,"
        strSQL = strSQL & "MstDocumentNo,"
        strSQL = strSQL & "Substract,"
        strSQL = strSQL & "Content,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "StatusFMType,"
        strSQL = strSQL & "VersionCode,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "ManagmentType,"
        strSQL = strSQL & "FileObjectNo"
        strSQL = strSQL & ") Values("
        ' The values follow the column list one for one: 18 columns and 18 values, each quoted or
        ' bare in the same way as in GetUpdateSQL.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMainKeyCode) & "',"
        strSQL = strSQL & lLevelCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClosetDocumentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstDocumentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubstract) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lStatusFMType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVersionCode) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lManagmentType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileObjectNo) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    '/* ----------------------------------------------
    '	Procedure Name :ChangeObjStatus
    '	Parameter: None;
    '	Description: Change Object Status
    '/* ----------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only Saved moves to Updated. Default stays Default because an insert writes every field
        ' anyway, and Updated and Deleted are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.lObjStatusDefault
            Case SysObjStatusConstants.lObjStatusUpdated
            Case SysObjStatusConstants.lObjStatusSaved
                lObjStatus = SysObjStatusConstants.lObjStatusUpdated
            Case SysObjStatusConstants.lObjStatusDeleted
        End Select
    End Sub

    '/* ----------------------------------------------
    '	Procedure Name :ClearData
    '	Parameter: bCopy (Optional);
    '	Description: Reset All Variables to Default
    '/* ----------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets the status to Default and the ID to -1, which makes the next SaveToDB insert.
        ' strErrorMsg is not cleared here, so error text keeps building up across calls.
        lObjStatus = SysObjStatusConstants.lObjStatusDefault
        lFileManagmentID = -1
        strMainKeyCode = ""
        lLevelCount = 0
        strClosetDocumentNo = ""
        strMstDocumentNo = ""
        strSubstract = ""
        strContent = ""
        strMakingPersonNo = ""
        ' The dates are set from a fixed literal, so a cleared record always writes 1900-01-01
        ' rather than an empty value.
        dtMakingDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        lStatusFMType = 0
        strVersionCode = ""
        dtValidFromDate = CDate("1900-01-01")
        dtValidToDate = CDate("1900-01-01")
        strDepartmentNo = ""
        strClassNo = ""
        lManagmentType = 0
        strFileObjectNo = ""
    End Sub

    '/* ----------------------------------------------
    '	Procedure Name :SetDefaultNew
    '	Parameter: None;
    '	Description: Reset All Variables to Default New
    '/* ----------------------------------------------

    Private Sub SetDefaultNew()

        ' This is the only work done by the constructor, so a new object and a cleared object
        ' start in the same state.
        ClearData(False)

    End Sub

    '/* ----------------------------------------------
    '	Procedure Name :SetFlowNo
    '	Parameter: None;
    '	Description: 生成流水号
    '/* ----------------------------------------------
    Private Sub SetFlowNo()
        ' This runs only on the insert path of SaveToDB, so an updated record keeps its existing
        ' MainKeyCode even when that code is empty.
        If strMainKeyCode.Length = 0 Then
            strMainKeyCode = G_objService.FL_GenerateFlowNo(2510, "")
        End If
    End Sub

#End Region

#End Region

End Class
