' Keeps one JurisAffiliated row in memory and moves it to and from the database through
' G_objService, which SetService installs. The lObjStatus field drives persistence. ClearData and
' construction leave it Unready, a successful load or save makes it Ready, and a data setter that
' changes a value turns Ready into Modified. SaveToDB reads that state to choose an INSERT from
' GetInsertSQL, an UPDATE from GetUpdateSQL, or no write. Failing methods append text to
' strErrorMsg, which nothing here resets, so messages pile up until a caller assigns ErrorMessage.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
Imports CalvoBex.SysConst.SysConstsKeywords
Imports CalvoBex


Public Class JurisAffiliated
    Inherits SysBaseCargo

    ''' <summary>
    ''' SaveToDB reads this state: Unready means insert, Modified means update and Ready means there
    ''' is nothing to write; any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failing methods append to this text rather than replace it, and ClearData leaves it alone.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the held row, or -1 after ClearData when no row is held; LoadFromDB, CopyFromDB and
    ''' Delete fall back to it when their lKey is omitted.
    ''' </summary>
    Private lJurisAffiliatedID As Integer
    Private strCRMBaseNo As String
    Private strCRMAgreementNo As String
    Private strCRMProObjectNo As String
    Private strAffiliatedNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Only a connected service is installed; an unconnected one leaves the previous G_objService
    ''' in place and returns False.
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
            ' Assigning ObjStatus writes the state directly, bypassing ChangeObjStatus, so a
            ' caller can force an insert (Unready) or skip a pending write (Ready).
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

    Public Property JurisAffiliatedID() As Integer
        Get
            JurisAffiliatedID = lJurisAffiliatedID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key does not call ChangeObjStatus; it redirects which row a later
            ' UPDATE, LoadFromDB or Delete targets without marking the object Modified.
            lJurisAffiliatedID = Value
        End Set
    End Property

    Public Property CRMBaseNo() As String
        Get
            CRMBaseNo = strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            ' Status changes only when the value really differs: on a loaded (Ready) row, changing
            ' CRMBaseNo from "A" to "B" makes it Modified, while assigning "B" again leaves it as
            ' is.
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

    Public Property AffiliatedNo() As String
        Get
            AffiliatedNo = strAffiliatedNo
        End Get
        Set(ByVal Value As String)
            If strAffiliatedNo <> Value Then
                strAffiliatedNo = Value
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
    ''' With neither lKey nor a held ID (both below 0) it returns False at once and leaves the data
    ''' alone; any later failure, a missing row included, runs ClearData, so the object ends Unready
    ''' with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyError

        If lKey < 0 Then lKey = lJurisAffiliatedID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields directly, not through the setters, so loading does
            ' not mark the object Modified; Ready is set only after this branch succeeds.
            If LoadDataFromDB(lKey) Then
                lJurisAffiliatedID = lKey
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
    ''' Turns the row for lKey into an unsaved copy; when that row is not already the held,
    ''' unchanged one it is loaded first, and a failed load returns False with the object already
    ''' cleared by LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lJurisAffiliatedID
        If lKey < 0 Then
            Return False
        Else
            ' The record is already loaded and unchanged, so the ID is reset and it is marked
            ' Unready for the next SaveToDB to insert a copy. For example, with record 7 loaded,
            ' CopyFromDB then SaveToDB leaves row 7 as is and the ID becomes the newly inserted key.
            If lKey = lJurisAffiliatedID And lObjStatus = SysObjStatusConstants.Ready Then
                lJurisAffiliatedID = -1
                lObjStatus = SysObjStatusConstants.Unready
                Return True
            Else
                If LoadFromDB(lKey) Then
                    lJurisAffiliatedID = -1
                    lObjStatus = SysObjStatusConstants.Unready
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True also when there is nothing to write (Ready); with no connection, or a Temp or
    ''' other state, it fails without changing data or status.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo MyError

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.Unready
                    strSQL = GetInsertSQL()
                    ' The value DB_GetInsertID returns becomes the key; 0 or less counts as a
                    ' failed insert, stays in the ID field, and the status stays Unready, so
                    ' another SaveToDB tries the insert again.
                    lJurisAffiliatedID = G_objService.DB_GetInsertID(strSQL, False)
                    If lJurisAffiliatedID > 0 Then
                        lObjStatus = SysObjStatusConstants.Ready
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo MyError
                    End If
                Case SysObjStatusConstants.Modified
                    ' The UPDATE rewrites every data column of the row named by the held ID, so an
                    ' ID changed through JurisAffiliatedID redirects it.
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
    ''' Deletes by the given key or, without one, by the held ID; when both are below 0 it fails
    ''' before any database call.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyError

        Dim strSQL As String

        If lKey < 0 Then lKey = lJurisAffiliatedID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From JurisAffiliated Where JurisAffiliatedID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Status is reset only for the held row, so deleting a different key keeps this
                ' object's pending insert or update.
                If lKey = lJurisAffiliatedID Then lObjStatus = SysObjStatusConstants.Unready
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

        ' The object is cleared only when the deleted row is the one it held.
        If lKey = lJurisAffiliatedID Then Call ClearData()

        Exit Function
MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Selects one row by key and copies each column through SB_MyVal, SB_MyTrim and DB_MyDate;
    ''' when no row matches it returns False and leaves the fields unchanged. The recordset is
    ''' closed on every exit.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo MyError

        Dim rsTemp As ADODB.Recordset

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From JurisAffiliated Where JurisAffiliatedID = " & lKey, False)
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        lJurisAffiliatedID = G_objService.SB_MyVal(rsTemp.Fields("JurisAffiliatedID").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNo").Value)
        strCRMAgreementNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMAgreementNo").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMProObjectNo").Value)
        strAffiliatedNo = G_objService.SB_MyTrim(rsTemp.Fields("AffiliatedNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
        rsTemp.Close()

        Exit Function
MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' ADODB State is a bit mask, so the open flag is tested with And before closing, and a
        ' recordset that was never assigned is skipped.
        If Not rsTemp Is Nothing Then
            If (rsTemp.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsTemp.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Sets all six data columns: each string goes through SB_FormatSQLString inside quotes, and
    ''' the date is written as a quoted 'yyyy-MM-dd HH:mm:ss' literal.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update JurisAffiliated Set "
        strSQL = strSQL & "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL = strSQL & "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "AffiliatedNo='" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"
        strSQL = strSQL & " Where JurisAffiliatedID=" & lJurisAffiliatedID

        Return strSQL
    End Function

    ''' <summary>
    ''' Column and value lists follow the same order; the key column is omitted, and SaveToDB takes
    ''' the new ID from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into JurisAffiliated ("

        strSQL = strSQL & "CRMBaseNo,"
        strSQL = strSQL & "CRMAgreementNo,"
        strSQL = strSQL & "CRMProObjectNo,"
        strSQL = strSQL & "AffiliatedNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets to an empty, unsaved object: Unready, ID -1, empty strings and the 1900-01-01 date,
    ''' which is then saved unless MakingDate is assigned.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Unready
        lJurisAffiliatedID = -1
        strCRMBaseNo = ""
        strCRMAgreementNo = ""
        strCRMProObjectNo = ""
        strAffiliatedNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Ready moves to Modified; an Unready object edited before its first save stays Unready
    ''' and is still inserted, and Modified and Temp keep their state.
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
