' Keeps one row of the MTProfitCenter table in memory and moves it to and from the database
' through G_objService, which SetService assigns. Each property setter stores a value only when it
' differs, then marks a loaded record as modified; this status tells SaveToDB whether to insert,
' update or do nothing. LoadFromDB reads a row by profit center number, CopyFromDB turns a row
' into a new record ready to insert, and Delete reloads the row before removing it. Failures
' return False and add text to ErrorMessage.
Imports ADODB
Imports CalvoBex
Public Class MTProfitCenter
    Inherits SysBaseCargo
    ''' <summary>
    ''' Record status driving SaveToDB: New inserts, Modified updates, Unchanged does nothing, and
    ''' any other value fails.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text that load, save and delete add to. Only an empty key passed to Delete replaces
    ''' it, so messages from earlier calls pile up.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row; LoadDataFromDB never reads it from the recordset, so LoadFromDB sets
    ''' it from the key.
    ''' </summary>
    Private strProfitCenterNo As String
    ''' <summary>
    ''' Starts as a New record with every field cleared and MakingDate set to 1900-01-01.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Only a connected server is kept; when it is not connected, the current G_objService stays as
    ''' it was.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal ObjStatusIn As SysConst.SysObjStatusConstants)
            ' Setting the status to New also runs SetDefaultNew, which clears every field
            ' including the key. Setting the value it already has changes nothing.
            If lObjStatus <> ObjStatusIn Then
                lObjStatus = ObjStatusIn
                If lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew Then
                    SetDefaultNew()
                End If
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property ProfitCenterNo() As String
        Get
            ProfitCenterNo = strProfitCenterNo
        End Get

        Set(ByVal ProfitCenterNoIn As String)

            ' Every setter follows this pattern: compare, store, then ChangeObjStatus, so writing
            ' the same value back leaves an Unchanged record Unchanged.
            If strProfitCenterNo <> ProfitCenterNoIn Then
                strProfitCenterNo = ProfitCenterNoIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strProfitCenterNameC As String
    Public Property ProfitCenterNameC() As String
        Get
            ProfitCenterNameC = strProfitCenterNameC
        End Get

        Set(ByVal ProfitCenterNameCIn As String)

            If strProfitCenterNameC <> ProfitCenterNameCIn Then
                strProfitCenterNameC = ProfitCenterNameCIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strProfitCenterNameE As String
    Public Property ProfitCenterNameE() As String
        Get
            ProfitCenterNameE = strProfitCenterNameE
        End Get

        Set(ByVal ProfitCenterNameEIn As String)

            If strProfitCenterNameE <> ProfitCenterNameEIn Then
                strProfitCenterNameE = ProfitCenterNameEIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strRemberCode As String
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get

        Set(ByVal RemberCodeIn As String)

            If strRemberCode <> RemberCodeIn Then
                strRemberCode = RemberCodeIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get

        Set(ByVal ValidFlagIn As Integer)

            If lValidFlag <> ValidFlagIn Then
                lValidFlag = ValidFlagIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private lDeleteFlag As Integer
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get

        Set(ByVal DeleteFlagIn As Integer)

            If lDeleteFlag <> DeleteFlagIn Then
                lDeleteFlag = DeleteFlagIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strNote As String
    Public Property Note() As String
        Get
            Note = strNote
        End Get

        Set(ByVal NoteIn As String)

            If strNote <> NoteIn Then
                strNote = NoteIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strDepartmentNo As String
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get

        Set(ByVal DepartmentNoIn As String)

            If strDepartmentNo <> DepartmentNoIn Then
                strDepartmentNo = DepartmentNoIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private lSubLevel As Integer
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get

        Set(ByVal SubLevelIn As Integer)

            If lSubLevel <> SubLevelIn Then
                lSubLevel = SubLevelIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strStandarCode As String
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get

        Set(ByVal StandarCodeIn As String)

            If strStandarCode <> StandarCodeIn Then
                strStandarCode = StandarCodeIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strFatherNo As String
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get

        Set(ByVal FatherNoIn As String)

            If strFatherNo <> FatherNoIn Then
                strFatherNo = FatherNoIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strClassNo As String
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get

        Set(ByVal ClassNoIn As String)

            If strClassNo <> ClassNoIn Then
                strClassNo = ClassNoIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get

        Set(ByVal MakingPersonNoIn As String)

            If strMakingPersonNo <> MakingPersonNoIn Then
                strMakingPersonNo = MakingPersonNoIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    Private dtMakingDate As System.DateTime
    Public Property MakingDate() As System.DateTime
        Get
            MakingDate = dtMakingDate
        End Get

        Set(ByVal MakingDateIn As System.DateTime)

            If dtMakingDate <> MakingDateIn Then
                dtMakingDate = MakingDateIn
                ChangeObjStatus()
            End If

        End Set
    End Property
    ''' <summary>
    ''' With no key, the held ProfitCenterNo is used; if both are empty, False is returned and no
    ''' state or message changes.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then strKey = strProfitCenterNo
        If strKey = "" Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() = True Then
            ' A missing row makes LoadDataFromDB return False without a message of its own, so the
            ' handler adds only ErrorToString output.
            If LoadDataFromDB(strKey) Then
                ' The key is stored as passed, so a lower-case key read from a row that matched in
                ' a different case keeps the caller's casing.
                strProfitCenterNo = strKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' A successful load resets status to Unchanged, so a save right after it writes nothing.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUnchanged
        Exit Function

L1:
        ' Any failure wipes all fields, including the key, and leaves the record New.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Prepares a row for insertion as a new record: after success the status is New, so SaveToDB
    ''' runs an Insert.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strProfitCenterNo

        If strKey = "" Then
            CopyFromDB = False
        ElseIf strKey = strProfitCenterNo And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUnchanged Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        ElseIf LoadFromDB(strKey) Then
            lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        If G_objService.DB_IsConnect() = True Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjStatusNew
                    ' The held key is upper-cased before the Insert, so after saving it matches
                    ' the stored row's case.
                    strProfitCenterNo = UCase(strProfitCenterNo)
                    strSQL = GetInsertSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    ' The status is reset only after the statement succeeded. A failed statement
                    ' or an error skips this line, and the record keeps its status.
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUnchanged
                    SaveToDB = True
                Case SysConst.SysObjStatusConstants.SysObjStatusModified
                    ' The Update's Where clause uses the current ProfitCenterNo, so changing the
                    ' number on a loaded record makes the Update target the row with the new
                    ' number.
                    strSQL = GetUpdateSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusUnchanged
                    SaveToDB = True
                ' Nothing to write; this still counts as a successful save.
                Case SysConst.SysObjStatusConstants.SysObjStatusUnchanged
                    SaveToDB = True
                ' Reached for SysObjStatusDeleted or any other status, which SaveToDB cannot save.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Key lookup matches LoadFromDB, except that an empty key replaces ErrorMessage instead of
    ''' adding to it.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey = "" Then strKey = strProfitCenterNo

        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() = True Then
            ' The row is loaded first so a missing key fails before any Delete runs; a failed load
            ' also clears the fields.
            If LoadFromDB(strKey) Then
                Dim strSQL As String
                strSQL = "Delete MTProfitCenter Where ProfitCenterNo= '" + G_objService.SB_FormatSQLString(strKey) + "'"
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' After the row is gone, the record goes back to New, and ClearData below then
                    ' empties every field.
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the first row matching the key into the fields other than the key. Returns False when
    ''' no row exists, closing the recordset on each path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        Dim rsIn As Recordset
        Dim strSQL As String

        strSQL = "Select * From MTProfitCenter Where ProfitCenterNo = '" + G_objService.SB_FormatSQLString(strKey) + "'"

        rsIn = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' No matching row: the fields keep their earlier values and the caller decides what to do.
        If rsIn.EOF Then
            LoadDataFromDB = False
            rsIn.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strProfitCenterNameC = G_objService.SB_MyTrim(rsIn.Fields("ProfitCenterNameC").Value)
        strProfitCenterNameE = G_objService.SB_MyTrim(rsIn.Fields("ProfitCenterNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsIn.Fields("RemberCode").Value)
        ' Numeric columns go through SB_MyVal, then CInt; a value outside the Integer range raises
        ' an error that jumps to L0.
        lValidFlag = CInt(G_objService.SB_MyVal(rsIn.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rsIn.Fields("DeleteFlag").Value))
        strNote = G_objService.SB_MyTrim(rsIn.Fields("Note").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsIn.Fields("DepartmentNo").Value)
        lSubLevel = CInt(G_objService.SB_MyVal(rsIn.Fields("SubLevel").Value))
        strStandarCode = G_objService.SB_MyTrim(rsIn.Fields("StandarCode").Value)
        strFatherNo = G_objService.SB_MyTrim(rsIn.Fields("FatherNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsIn.Fields("ClassNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsIn.Fields("MakingPersonNo").Value)
        ' MakingDate is read through DB_MyDate, unlike the text columns.
        dtMakingDate = G_objService.DB_MyDate(rsIn.Fields("MakingDate").Value)
        rsIn.Close()

        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        ' A failure can happen before the recordset is assigned or after it is closed, so it is
        ' closed only when it exists and is still open.
        If Not rsIn Is Nothing Then
            If rsIn.State = ObjectStateEnum.adStateOpen Then rsIn.Close()
        End If
    End Function
    ''' <summary>
    ''' Builds an Update that writes every column except the key, matching the row by the current
    ''' ProfitCenterNo.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update MTProfitCenter Set "

        strSQL = strSQL + "ProfitCenterNameC='" + G_objService.SB_FormatSQLString(strProfitCenterNameC) + "',"
        strSQL = strSQL + "ProfitCenterNameE='" + G_objService.SB_FormatSQLString(strProfitCenterNameE) + "',"
        strSQL = strSQL + "RemberCode='" + G_objService.SB_FormatSQLString(strRemberCode) + "',"
        ' Integer columns are written without quotes, as CStr gives them, e.g. ValidFlag=1.
        strSQL = strSQL + "ValidFlag=" + CStr(lValidFlag) + ","
        strSQL = strSQL + "DeleteFlag=" + CStr(lDeleteFlag) + ","
        strSQL = strSQL + "Note='" + G_objService.SB_FormatSQLString(strNote) + "',"
        strSQL = strSQL + "DepartmentNo='" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "SubLevel=" + CStr(lSubLevel) + ","
        strSQL = strSQL + "StandarCode='" + G_objService.SB_FormatSQLString(strStandarCode) + "',"
        strSQL = strSQL + "FatherNo='" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        strSQL = strSQL + "ClassNo='" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        ' Dates use a fixed 24-hour format; a cleared record writes '1900-01-01 00:00:00'.
        strSQL = strSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "'"
        strSQL = strSQL + " Where ProfitCenterNo='" + G_objService.SB_FormatSQLString(strProfitCenterNo) + "'"

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an Insert for all 14 columns; the column list and the value list must stay in the
    ''' same order, since values are matched by position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTProfitCenter ("
        strSQL = strSQL + "ProfitCenterNo,"
        strSQL = strSQL + "ProfitCenterNameC,"
        strSQL = strSQL + "ProfitCenterNameE,"
        strSQL = strSQL + "RemberCode,"
        strSQL = strSQL + "ValidFlag,"
        strSQL = strSQL + "DeleteFlag,"
        strSQL = strSQL + "Note,"
        strSQL = strSQL + "DepartmentNo,"
        strSQL = strSQL + "SubLevel,"
        strSQL = strSQL + "StandarCode,"
        strSQL = strSQL + "FatherNo,"
        strSQL = strSQL + "ClassNo,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "MakingDate"
        strSQL = strSQL + ") Values("

        ' The number is stored upper-cased. SaveToDB upper-cases the held number before an insert,
        ' so a later Update or Delete uses the stored case.
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(UCase(strProfitCenterNo)) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProfitCenterNameC) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strProfitCenterNameE) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRemberCode) + "',"
        ' Integer values are written without quotes; the empty string before each changes nothing.
        strSQL = strSQL + "" + CStr(lValidFlag) + ","
        strSQL = strSQL + "" + CStr(lDeleteFlag) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "" + CStr(lSubLevel) + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strStandarCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        ' Same fixed date format as GetUpdateSQL, so inserted and updated dates are written alike.
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "'"
        strSQL = strSQL + ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the record to a blank New state: empty strings, zero integers and 1900-01-01 for
    ''' MakingDate. Load and Delete call it, and so does setting ObjStatus to New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusNew
        strProfitCenterNo = ""
        strProfitCenterNameC = ""
        strProfitCenterNameE = ""
        strRemberCode = ""
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        strDepartmentNo = ""
        lSubLevel = 0
        strStandarCode = ""
        strFatherNo = ""
        strClassNo = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Called by every setter after a real change. Only Unchanged moves to Modified; New stays New
    ''' so a pending Insert is not turned into an Update, and Deleted and Modified are left as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjStatusNew
            Case SysConst.SysObjStatusConstants.SysObjStatusModified
            Case SysConst.SysObjStatusConstants.SysObjStatusUnchanged
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusModified
            Case SysConst.SysObjStatusConstants.SysObjStatusDeleted
        End Select
    End Sub
End Class
