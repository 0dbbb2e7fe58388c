' Keeps one JurisDepartment row in memory, holding a DepartmentNo with customer, agreement and
' project numbers, and persists it through G_objService as set by SetService. lObjStatus decides
' what SaveToDB does: Unready inserts through GetInsertSQL, Modified updates through GetUpdateSQL,
' and Ready writes nothing. Construction and ClearData give an empty Unready object, LoadFromDB
' makes it Ready, and a data setter that changes a value turns Ready into Modified. Errors are
' appended to strErrorMsg, which these methods never reset.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysConstsKeywords
Imports CalvoBex


Public Class JurisDepartment
    Inherits SysBaseCargo

    ''' <summary>
    ''' Only ChangeObjStatus, the load, copy, save and delete methods, ClearData and the ObjStatus
    ''' setter change this state.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String

    ''' <summary>
    ''' Holds -1 when no row is held; LoadFromDB, CopyFromDB and Delete fall back to it when their
    ''' key is omitted.
    ''' </summary>
    Private lJurisDepartmentID As Integer
    Private strCRMBaseNo As String
    Private strCRMAgreementNo As String
    Private strCRMProObjectNo As String
    Private strDepartmentNo As String
    ''' <summary>
    ''' Starts at 1900-01-01 from ClearData and is saved with that value unless MakingDate is
    ''' assigned.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' A disconnected service is rejected, and the current G_objService is kept.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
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
            ' Direct assignment bypasses ChangeObjStatus, letting a caller force an insert or skip
            ' a pending write.
            If lObjStatus <> Value Then lObjStatus = Value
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

    Public Property JurisDepartmentID() As Integer
        Get
            JurisDepartmentID = lJurisDepartmentID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not mark the object Modified; it redirects later UPDATE, load
            ' and Delete calls.
            lJurisDepartmentID = Value
        End Set
    End Property

    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            If strCRMBaseNo <> Value Then
                strCRMBaseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMAgreementNo() As String
        Get
            CRMAgreementNo = strCRMAgreementNo
        End Get
        Set(ByVal Value As String)
            If strCRMAgreementNo <> Value Then
                strCRMAgreementNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CRMProObjectNo() As String
        Get
            CRMProObjectNo = strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            If strCRMProObjectNo <> Value Then
                strCRMProObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' Comparing first keeps a re-assignment of the same value from flagging a loaded row;
            ' changing DepartmentNo from "D1" to "D2" on a Ready row makes it Modified.
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' The date comparison is exact, so a difference in time of day alone marks a loaded
            ' row Modified.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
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

    ''' <summary>
    ''' With no usable key it returns False at once and keeps the data; any later failure, a missing
    ''' row included, runs ClearData, so the object ends empty with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyError

        If lKey < 0 Then lKey = lJurisDepartmentID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored and Ready set only after LoadDataFromDB has written the fields
                ' directly, bypassing the setters that would flag Modified.
                lJurisDepartmentID = lKey
                LoadFromDB = True
            Else
                GoTo MyError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo MyError
        End If

        lObjStatus = SysObjStatusConstants.Ready
        Return LoadFromDB
MyError:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reloads the row unless it is already held unchanged, then detaches it from its key; if the
    ''' reload fails, LoadFromDB has already cleared the object.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lJurisDepartmentID
        If lKey < 0 Then
            Return False
        Else
            ' The loaded, unchanged record gets ID -1 and is marked Unready, so the next SaveToDB
            ' inserts a copy and the ID becomes the new key.
            If lKey = lJurisDepartmentID And lObjStatus = SysObjStatusConstants.Ready Then
                lJurisDepartmentID = -1
                lObjStatus = SysObjStatusConstants.Unready
                Return True
            Else
                If LoadFromDB(lKey) Then
                    lJurisDepartmentID = -1
                    lObjStatus = SysObjStatusConstants.Unready
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' No connection, or a state other than Unready, Modified or Ready (such as Temp), fails
    ''' without changing data or status.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo MyError

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Unready
                    strSQL = GetInsertSQL()
                    ' A result of 0 or less counts as a failed insert; it stays in the ID field
                    ' and the status stays Unready, so a retry inserts again. A result of 15 sets
                    ' the ID to 15 and the status to Ready.
                    lJurisDepartmentID = G_objService.DB_GetInsertID(strSQL, False)
                    If lJurisDepartmentID > 0 Then
                        lObjStatus = SysObjStatusConstants.Ready
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo MyError
                    End If
                Case SysObjStatusConstants.Modified
                    ' The UPDATE targets the held ID, so it writes over whichever row that key
                    ' names.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Ready
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo MyError
                    End If
                Case SysObjStatusConstants.Ready
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo MyError
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo MyError
        End If

        Exit Function
MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key or by the held ID. After a successful delete the object is marked
    ''' Unready and cleared whatever key was deleted, so deleting another row also discards held,
    ''' unsaved changes.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyError

        Dim strSQL As String

        If lKey < 0 Then lKey = lJurisDepartmentID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From JurisDepartment Where JurisDepartmentID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.Unready
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo MyError
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo MyError
        End If

        Call ClearData()

        Exit Function
MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Selects the row by key and copies each column through SB_MyVal, SB_MyTrim and DB_MyDate;
    ''' when no row matches it returns False and leaves the fields unchanged. The recordset is
    ''' closed on every exit.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo MyError

        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From JurisDepartment Where JurisDepartmentID = " & lKey, False)
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lJurisDepartmentID = G_objService.SB_MyVal(rsTemp.Fields("JurisDepartmentID").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNo").Value)
        strCRMAgreementNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMAgreementNo").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMProObjectNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        rsTemp.Close()

        Exit Function
MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' On error the recordset is closed only if it exists and its State equals adStateOpen;
        ' AndAlso keeps State from being read on Nothing.
        If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        Return False
    End Function

    ''' <summary>
    ''' All six data columns are set from the fields: strings are quoted after SB_FormatSQLString,
    ''' and the date becomes a quoted 'yyyy-MM-dd HH:mm:ss' literal.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update JurisDepartment Set "
        strSQL = strSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL = strSQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & " Where JurisDepartmentID=" & lJurisDepartmentID

        Return strSQL
    End Function

    ''' <summary>
    ''' Column and value lists follow the same order; the key is omitted, and SaveToDB gets it back
    ''' from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into JurisDepartment ("

        strSQL = strSQL & "CRMBaseNo,"
        strSQL = strSQL & "CRMAgreementNo,"
        strSQL = strSQL & "CRMProObjectNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Empties the object and marks it Unready with ID -1 and the 1900-01-01 date; ErrorMessage is
    ''' not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Unready
        lJurisDepartmentID = -1
        strCRMBaseNo = ""
        strCRMAgreementNo = ""
        strCRMProObjectNo = ""
        strDepartmentNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a Ready object becomes Modified; an unsaved Unready one must still be inserted, and
    ''' Modified and Temp keep their state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Unready
            Case SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Ready
                lObjStatus = SysObjStatusConstants.Modified
            Case SysObjStatusConstants.Temp
        End Select
    End Sub

End Class
