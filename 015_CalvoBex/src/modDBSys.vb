' Wraps database access for the application: SQL Server calls through SqlClient return DataSets,
' DataTables or new identity values, and an ADODB path returns read-only recordsets. Every query
' and update path reads system setting 32 as a slow-statement threshold in seconds and logs
' statements that exceed it through G_WriteDebug. The SqlClient write paths can upper-case their
' SQL when setting 10024 is positive. Settings, captions and constants come from a shared
' SysArray, G_Array, which DBSys_CheckArray loads on demand from the ASP.NET cache before each
' lookup. Most failures are caught and turned into -1, False, Nothing or an empty string instead
' of being thrown, unless a caller asks for re-raising.
Imports ADODB
Imports System.Web
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Module modDBSys

    ''' <summary>
    ''' Returns True without examining the connection; the ADODB query path uses it as its
    ''' connection guard.
    ''' </summary>
    Public Function DBSys_IsDBConnect(ByVal G_Connection As ADODB.Connection) As Boolean
        On Error GoTo L0
        Return True
L0:
        DBSys_IsDBConnect = False
        G_WriteDebug("DBSys_IsDBConnect", ErrorToString())
    End Function

    ''' <summary>
    ''' Returns True without checking the state of the SqlConnection, so a closed connection shows
    ''' up only when a command runs.
    ''' </summary>
    Public Function DBSys_IsDBConnectNet(ByVal G_Connection As SqlConnection) As Boolean
        Return True
    End Function

    Public Function DBSys_InsertGetID(ByVal G_Connection As SqlConnection, ByVal strInsertSQL As String, Optional ByVal bRaiseErr As Boolean = False) As Integer
        Dim strSQL As String = ""
        Try
            If Not DBSys_IsDBConnectNet(G_Connection) Then
                Return -1
            End If
            ' A positive setting 10024 upper-cases the whole statement, string literals included,
            ' before it is sent.
            If DBCvt_MyVal(DBSys_GetSystemSetMemory(10024)) > 0 Then
                strInsertSQL = strInsertSQL.ToUpper()
            End If
            ' The insert and the identity query go in one batch so that SCOPE_IDENTITY() sees the
            ' identity created by this insert. SET NOCOUNT ON stops the insert from reporting a
            ' row count, and the identity is read from the first cell of the first table.
            strSQL = "SET NOCOUNT ON;" & strInsertSQL & ";SELECT SCOPE_IDENTITY();"
            Dim oDS As DataSet = DBSys_ExecSelectSQLNet(G_Connection, strSQL, "")
            If Not DBSys_Eof(oDS) Then
                Dim oValue As Object = oDS.Tables(0).Rows(0)(0)
                ' A NULL identity, as from an insert into a table without an identity column,
                ' falls through to -1.
                If Not IsDBNull(oValue) Then
                    ' SCOPE_IDENTITY() comes back as a decimal and Int drops any fraction before CInt. A
                    ' value beyond the Integer range throws and ends in the Catch, returning -1.
                    Return CInt(Int(oDS.Tables(0).Rows(0)(0)))
                End If
            End If
            Return -1
        Catch ex As Exception
            ' With bRaiseErr the caught error is raised again from the Err object, so the caller
            ' gets the exception and the log call below is skipped.
            If bRaiseErr Then
                Err.Raise(Err.Number, Err.Source, Err.Description)
            End If
            G_WriteDebug("DBSys_InsertGetID", ErrorToString() & strInsertSQL)
            Return -1
        End Try
    End Function

    Public Function DBSys_ExecUpdateSQL(ByVal G_Connection As SqlConnection, ByVal strUpdateSQL As String, Optional ByVal bRaiseErr As Boolean = False) As Boolean
        Try
            If Not DBSys_IsDBConnectNet(G_Connection) Then
                Return False
            End If
            If DBCvt_MyVal(DBSys_GetSystemSetMemory(10024)) > 0 Then
                strUpdateSQL = strUpdateSQL.ToUpper()
            End If
            Dim dtStart As DateTime
            Dim lRows As Integer, lMaxSec As Integer
            Dim oCmd As SqlCommand = G_Connection.CreateCommand()
            oCmd.CommandText = strUpdateSQL
            dtStart = Now
            ' Setting 32 is the slow-statement threshold in seconds, and zero or less turns the
            ' timing log off. For example, with a threshold of 5 and a statement that takes 7
            ' seconds, 7 > 5 and the SQL is logged.
            lMaxSec = CInt(DBCvt_MyVal(DBSys_GetSystemSetMemory(32)))
            lRows = oCmd.ExecuteNonQuery()
            If lMaxSec > 0 Then
                Dim dtEnd As DateTime = Now
                ' DateDiff gives a whole-second difference. Abs keeps it non-negative if the
                ' system clock moves back during the call.
                Dim lSec As Integer = CInt(Math.Abs(DateDiff(DateInterval.Second, dtStart, dtEnd)))
                If lSec > lMaxSec Then
                    G_WriteDebug("DBSys_ExecSelectSQL(时间" & CStr(lSec) & "秒)", strUpdateSQL)
                End If
            End If
            ' True means only that the statement ran. An update that touches zero rows still
            ' returns True.
            Return True
        Catch ex As Exception
            If bRaiseErr Then
                Err.Raise(Err.Number, Err.Source, Err.Description)
            End If
            G_WriteDebug("DBSys_ExecUpdateSQL", ErrorToString() & "------" & strUpdateSQL)
            Return False
        End Try
    End Function

    Public Function DBSys_ExecSelectSQL(ByVal G_Connection As ADODB.Connection, ByVal strSelectSQL As String, ByVal strUserNo As String) As ADODB.Recordset
        Try
            If Not DBSys_IsDBConnect(G_Connection) Then
                Return Nothing
            End If
            Dim dtStart As DateTime = Now
            Dim lMaxSec As Integer = CInt(DBCvt_MyVal(DBSys_GetSystemSetMemory(32)))
            Dim oRS As ADODB.Recordset = New ADODB.Recordset
            ' A client-side, static, read-only cursor fetches the results into a recordset that
            ' can be read and navigated.
            oRS.CursorLocation = CursorLocationEnum.adUseClient
            oRS.Open(strSelectSQL, G_Connection, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
            If lMaxSec > 0 Then
                Dim dtEnd As DateTime = Now
                Dim lSec As Integer = CInt(Math.Abs(DateDiff(DateInterval.Second, dtStart, dtEnd)))
                If lSec > lMaxSec Then
                    G_WriteDebug("DBSys_ExecSelectSQL(时间" & CStr(lSec) & "秒)", "(" & strUserNo & ")------" & strSelectSQL)
                End If
            End If
            Return oRS
        Catch ex As Exception
            ' The caller's user number goes into the log line so that a failing query can be tied
            ' to the user who made the request.
            G_WriteDebug("DBSys_ExecSelectSQL", "(" & strUserNo & ")" & ErrorToString() & "------" & strSelectSQL)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The command and adapter are built outside the Try, so an exception there reaches the caller
    ''' without being logged. An error from Fill is logged and the DataSet is still returned,
    ''' perhaps with no tables.
    ''' </summary>
    Public Function DBSys_ExecSelectSQLNet(ByVal G_Connection As SqlConnection, ByVal strSelectSQL As String, ByVal strUserNo As String) As DataSet
        Dim oAdapter As SqlDataAdapter
        Dim oCmd As SqlCommand
        Dim oDS As New DataSet
        oCmd = G_Connection.CreateCommand()
        oCmd.CommandText = strSelectSQL
        oAdapter = New SqlDataAdapter(oCmd)
        Try
            Dim dtStart As DateTime = Now
            Dim lMaxSec As Integer = CInt(DBCvt_MyVal(DBSys_GetSystemSetMemory(32)))
            ' Fill adds one DataTable for each result set the batch returns. DBSys_InsertGetID
            ' depends on the SELECT SCOPE_IDENTITY() set landing in Tables(0).
            oAdapter.Fill(oDS)
            If lMaxSec > 0 Then
                Dim dtEnd As DateTime = Now
                Dim lSec As Integer = CInt(Math.Abs(DateDiff(DateInterval.Second, dtStart, dtEnd)))
                If lSec > lMaxSec Then
                    G_WriteDebug("DBSys_ExecSelectSQLNet(时间" & CStr(lSec) & "秒)", "(" & strUserNo & ")------" & strSelectSQL)
                End If
            End If
            Return oDS
        Catch ex As Exception
            G_WriteDebug("DBSys_ExecSelectSQLNet", "(" & strUserNo & ")" & ErrorToString() & "------" & strSelectSQL)
            Return oDS
        Finally
            oDS.Dispose()
            oAdapter.Dispose()
            oCmd.Dispose()
        End Try
    End Function

    Public Function DBSys_ExecSelectSQLTable(ByVal G_Connection As SqlConnection, ByVal strSelectSQL As String, ByVal strUserNo As String) As DataTable
        Dim oAdapter As SqlDataAdapter
        Dim oCmd As SqlCommand
        Dim oDS As New DataSet
        oCmd = G_Connection.CreateCommand()
        oCmd.CommandText = strSelectSQL
        oAdapter = New SqlDataAdapter(oCmd)
        Try
            Dim dtStart As DateTime = Now
            Dim lMaxSec As Integer = CInt(DBCvt_MyVal(DBSys_GetSystemSetMemory(32)))
            oAdapter.Fill(oDS)
            If lMaxSec > 0 Then
                Dim dtEnd As DateTime = Now
                Dim lSec As Integer = CInt(Math.Abs(DateDiff(DateInterval.Second, dtStart, dtEnd)))
                If lSec > lMaxSec Then
                    G_WriteDebug("DBSys_ExecSelectSQLTable(时间" & CStr(lSec) & "秒)", "(" & strUserNo & ")------" & strSelectSQL)
                End If
            End If
            ' Only the first result set is returned and later sets from a multi-statement batch
            ' are dropped. No table at all, or an error, gives Nothing.
            If oDS.Tables.Count > 0 Then
                Return oDS.Tables(0)
            End If
        Catch ex As Exception
            G_WriteDebug("DBSys_ExecSelectSQLTable", "(" & strUserNo & ")" & ErrorToString() & "------" & strSelectSQL)
        Finally
            oDS.Dispose()
            oAdapter.Dispose()
            oCmd.Dispose()
        End Try
        Return Nothing
    End Function

    Public Function DBSys_GetFieldCaption(ByVal lLanguage As Integer, ByVal lCapIdx As Integer) As String
        Try
            ' DBSys_CheckArray must run first so that G_Array is loaded. If G_Array stays Nothing,
            ' the lookup below throws and an empty caption is returned.
            DBSys_CheckArray()
            Return G_Array.GetFieldCaption(lLanguage, lCapIdx)
        Catch ex As Exception
            G_WriteDebug("DBSys_GetFieldCaption", ErrorToString())
            Return ""
        End Try
    End Function

    Public Function DBSys_GetFieldCapDesc(ByVal lLanguage As Integer, ByVal lCapIdx As Integer) As String
        Try
            DBSys_CheckArray()
            Return G_Array.GetFieldCapDesc(lLanguage, lCapIdx)
        Catch ex As Exception
            G_WriteDebug("DBSys_GetFieldCapDesc", ErrorToString())
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Reads a setting from the cached SysArray, not from the database. Any error returns an empty
    ''' string with no log entry, and this runs on every query path to get the timing threshold.
    ''' </summary>
    Public Function DBSys_GetSystemSetMemory(ByVal lSysIdx As Integer) As String
        Try
            DBSys_CheckArray()
            Return G_Array.GetSystemSet(lSysIdx)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function DBSys_GetSystemSetDB(ByVal G_Connection As SqlConnection, ByVal lSysIdx As Integer) As String
        ' Reads the SystemSet table directly and bypasses the cache. Because the index is an
        ' Integer, the built SQL holds only a number; for example, 32 gives "...Where
        ' SetIndex=32".
        Dim oDS As DataSet = DBSys_ExecSelectSQLNet(G_Connection, "Select SetValue from SystemSet Where SetIndex=" & CStr(lSysIdx), "")
        If Not DBSys_Eof(oDS) Then
            ' Only the first matching row is used, trimmed through DBCvt_MyTrim.
            Return DBCvt_MyTrim(oDS.Tables(0).Rows(0)("SetValue"))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Unlike the lookups around it, this has no Try, so a failed G_Array load or lookup passes the
    ''' error to the caller.
    ''' </summary>
    Public Function DBSys_GetAllConst(ByVal bList As Boolean, ByVal lConstType As Integer) As String
        DBSys_CheckArray()
        Dim strResult As String = G_Array.GetAllConst(bList, lConstType)
        Return strResult
    End Function

    Public Function DBSys_ConvertConst(ByVal lLanguage As Integer, ByVal bList As Boolean, ByVal lConvertType As Integer, ByVal lConstValue As Integer, ByVal lBaseCurr As Integer) As String
        Try
            DBSys_CheckArray()
            Return G_Array.ConvertConst(lLanguage, bList, lConvertType, lConstValue)
        Catch ex As Exception
            G_WriteDebug("DB_ConstConvert", ErrorToString())
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Loads G_Array on first use, first from the ASP.NET cache entry "G_Array" and otherwise
    ''' through InitSysArray on that cache. Outside an HTTP request HttpContext.Current is Nothing,
    ''' so the error is logged and G_Array stays unset.
    ''' </summary>
    Public Sub DBSys_CheckArray()
        On Error GoTo L0
        If G_Array Is Nothing Then
            G_Array = CType(HttpContext.Current.Cache("G_Array"), SysArray)
        End If
        If G_Array Is Nothing Then
            InitSysArray(HttpContext.Current.Cache)
        End If
        Exit Sub
L0:
        G_WriteDebug("DBSys_CheckArray", ErrorToString())
    End Sub

    ''' <summary>
    ''' Treats the DataSet as empty when it has no tables or its first table has no rows. Later
    ''' tables are not examined.
    ''' </summary>
    Public Function DBSys_Eof(ByVal oDS As DataSet) As Boolean
        If oDS.Tables.Count > 0 AndAlso oDS.Tables(0).Rows.Count > 0 Then
            Return False
        End If
        Return True
    End Function

End Module
