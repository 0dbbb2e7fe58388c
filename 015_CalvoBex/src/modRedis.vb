' Copies query results listed in the SysMTRedis table into Redis and reads them back. Each valid
' SysMTRedis row supplies a name, a type and a SQL query. Type 0 stores each result row as a hash,
' type 1 as a single string keyed by the first column, and type 2 as one JSON string holding the
' whole result. Every routine opens the Redis database whose index comes from system setting
' 10026, so loaders and lookups share one database. Lookups build keys as "table:key" and read
' SysMTRedis:<TABLE> to choose between hash and string reads.
Imports StackExchange.Redis
Imports Newtonsoft.Json

Imports System.Net
Imports System.Data.SqlClient

Module modRedis

    '========================================================================================
    '= 初始化所有 Redis Table/Hash, 來源為 SysMTRedis
    Public Sub SubInitAllTable(oRedis As ConnectionMultiplexer, ByVal G_Connection As SqlConnection)
        '全部 Table 初始化
        'SysMtRedis 來源從資料庫 (SysMTRedis) Sql 來取得 & 重作
        Dim intI As Integer
        Dim intReDis As Integer
        Dim oDB As IDatabase
        Dim oMT As DataTable, strSql As String
        Dim iReType As Double

        intReDis = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
        oDB = oRedis.GetDatabase(intReDis)

        'Basic 節點 -go
        strSql = "Select * From SysMTRedis Where ValidFlag=1"
        oMT = DBSys_ExecSelectSQLTable(G_Connection, strSql, "")
        For intI = 0 To oMT.Rows.Count - 1
            ' RedisType is held as a Double and compared with 0, 1 and 2; rows with any other type
            ' are skipped without notice.
            iReType = DBCvt_MyVal(oMT.Rows(intI).Item("RedisType"))
            Select Case iReType
                Case 0
                    SubMakeTableHash(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL")))
                Case 1
                    SubMakeTableString(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL")))
                Case 2
                    SubMakeTableData(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL")))
            End Select
        Next

    End Sub
    Public Function SubInitOneTable(oRedis As ConnectionMultiplexer, ByVal G_Connection As SqlConnection, ByVal strTable As String, ByVal strAttSQL As String) As Boolean
        '單個 Table 初始化
        Dim intI As Integer
        Dim intReDis As Integer
        Dim oDB As IDatabase
        Dim oMT As DataTable, strSql As String, strStcSQL As String
        Dim iReType As Double

        intReDis = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
        oDB = oRedis.GetDatabase(intReDis)

        ' Redis Dictionary
        strSql = "Select * From SysMTRedis Where ValidFlag=1 And RedisName='" & Replace(strTable, "'", "''") & "'"
        oMT = DBSys_ExecSelectSQLTable(G_Connection, strSql, "")
        strStcSQL = ""
        For intI = 0 To oMT.Rows.Count - 1
            iReType = DBCvt_MyVal(oMT.Rows(intI).Item("RedisType"))
            Select Case iReType
                Case 0
                    strStcSQL = DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL"))
                    ' FC_AddSQLString inserts the extra condition before any Group By or Order By
                    ' and adds Where or And as needed, e.g. "Select No, Name From Item Order By
                    ' No" plus "No='A1'" gives "Select No, Name From Item Where No='A1' Order By
                    ' No".
                    strStcSQL = FC_AddSQLString(strStcSQL, strAttSQL)
                    SubMakeTableHash(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), strStcSQL)
                Case 1
                    strStcSQL = DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL"))
                    strStcSQL = FC_AddSQLString(strStcSQL, strAttSQL)
                    SubMakeTableString(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), strStcSQL)
                Case 2
                    ' The JSON entry holds the whole table, so it is rebuilt from the configured SQL.
                    strStcSQL = DBCvt_MyTrim(oMT.Rows(intI).Item("RedisSQL"))
                    SubMakeTableData(G_Connection, oDB, DBCvt_MyTrim(oMT.Rows(intI).Item("RedisName")), strStcSQL)
            End Select
        Next

        ' Returns True even when no SysMTRedis row matched and nothing was rebuilt.
        Return True
    End Function
    Public Sub SubTableClear(oRedis As ConnectionMultiplexer, ByVal strTable As String)
        '清除 redis 資料 
        Dim oDB As IDatabase
        Dim intReDis As Integer
        Dim oEndPoints As EndPoint() = Nothing
        Dim oHashEntry As HashEntry() = Nothing

        intReDis = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
        oDB = oRedis.GetDatabase(intReDis)
        oHashEntry = Nothing

        ' Only the first endpoint is scanned, so keys are enumerated from that one server.
        oEndPoints = oRedis.GetEndPoints(False)
        Dim oServer As IServer = oRedis.GetServer(oEndPoints(0))

        ' Keys pages through matching keys ten at a time. Deletes are sent asynchronously and not
        ' awaited. A type 2 entry, stored under the bare table name with no colon, does not match
        ' "table:*" and is kept.
        For Each xKey As RedisKey In oServer.Keys(intReDis, strTable & ":*", 10, 0, 0, CommandFlags.None)
            oDB.KeyDeleteAsync(xKey, CommandFlags.None)
        Next

    End Sub

    Public Function SubTableSearch(oRedis As ConnectionMultiplexer, ByVal strMatchKey As String) As IEnumerable(Of RedisKey)
        'Match Keys Search = Table:P*
        Dim intReDis As Integer
        Dim oEndPoints As EndPoint()
        intReDis = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
        oEndPoints = oRedis.GetEndPoints(False)
        Dim oServer As IServer = oRedis.GetServer(oEndPoints(0))
        ' The key sequence is lazy; the server is queried only when the caller enumerates it.
        Dim xKey = oServer.Keys(intReDis, strMatchKey, 10, 0, 0, CommandFlags.None)
        Return xKey
    End Function
    Public Function SubCvtCode2No(oRedis As ConnectionMultiplexer, ByVal strTable As String, ByVal strKey As String) As String
        '依 Code 轉回 No, 用於 DataMy 中.
        Dim strValue As String = ""
        Try
            Dim iReDis As Integer = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            Dim oDB As IDatabase = oRedis.GetDatabase(iReDis)
            ' The loaders upper-case the key part, but this read does not, and Redis keys are
            ' case-sensitive. So "a1" misses an entry stored as "ITEM:A1".
            Dim oRtn As RedisValue = oDB.StringGet(strTable & ":" & strKey)
            If oRtn.IsNullOrEmpty = False Then
                Return oRtn.ToString
            Else
                Return ""
            End If
        Catch ex As Exception
            ' Any failure is logged and yields "", the same result as a missing key.
            G_WriteDebug("Redis-SubCvtCode2No", ex.Message)
            strValue = ""
        End Try
        Return strValue
    End Function
    Public Function SubCvtNo2Code(oRedis As ConnectionMultiplexer, ByVal strTable As String, ByVal strKey As String) As String
        '依 No 轉回 Code, 用於 Data 中
        Dim strValue As String = ""
        Try
            Dim intRedis As Integer = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            Dim oDB As IDatabase = oRedis.GetDatabase(intRedis)

            Dim intCheck As Integer = 0
            ' A missing or zero type under SysMTRedis:<TABLE> selects the hash read; any other
            ' number selects a plain string read.
            intCheck = DBCvt_MyVal(SubCvtCode2No(oRedis, "SysMTRedis", strTable.ToUpper))
            If intCheck = 0 Then
                ' Joins every field and value of the hash with "@". A hash {No: A1, Name: Bolt}
                ' gives "No@A1@Name@Bolt@", with the field order set by the Redis scan.
                For Each sScan As HashEntry In oDB.HashScan(strTable & ":" & strKey)
                    strValue = strValue & sScan.Name.ToString & "@" & sScan.Value.ToString & "@"
                Next
                If strValue.Length > 0 Then
                    ' Drops the trailing "@". An empty or missing hash leaves "".
                    strValue = Left(strValue, strValue.Length - 1)
                End If
            Else
                strValue = SubCvtCode2No(oRedis, strTable, strKey)
            End If
        Catch ex As Exception
            G_WriteDebug("Redis-SubCvtNo2Code", ex.Message)
        End Try
        Return strValue
    End Function
    Public Function SubNoExist(oRedis As ConnectionMultiplexer, ByVal strTable As String, ByVal strKey As String) As Boolean
        '檢查 No 是否存在
        Dim g_Check As Boolean = False
        Try
            Dim intRedis As Integer = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            Dim oDB As IDatabase = oRedis.GetDatabase(intRedis)

            Dim intCheck As Integer = 0
            intCheck = DBCvt_MyVal(SubCvtCode2No(oRedis, "SysMTRedis", strTable.ToUpper))
            If intCheck = 0 Then
                ' The first hash entry found is enough to prove the key exists, so the scan stops
                ' there.
                For Each sScan As HashEntry In oDB.HashScan(strTable & ":" & strKey)
                    Return True
                Next
                Return g_Check
            Else
                Dim sRedis As RedisValue = oDB.StringGet(strTable & ":" & strKey)
                If sRedis.IsNullOrEmpty = False Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' On error it logs and returns False, so a Redis failure looks the same as a missing
            ' key.
            G_WriteDebug("Redis-SubNoExist", ex.Message)
        End Try
        Return g_Check
    End Function

    Public Sub SubClearAll(oRedis As ConnectionMultiplexer)
        ''清除 redis 資料 
        Try
            Dim oDb As IDatabase, oServer As IServer, oEndPoints As EndPoint()
            Dim intReDis As Integer = DBCvt_MyVal(DBSys_GetSystemSetMemory(10026))
            oDb = oRedis.GetDatabase(intReDis)
            oEndPoints = oRedis.GetEndPoints(False)
            oServer = oRedis.GetServer(oEndPoints(0))
            ' Flushing removes every key in the configured database, not only the keys built here;
            ' the background save then asks Redis to persist the empty state.
            oServer.FlushDatabase(intReDis)
            oServer.Save(SaveType.BackgroundSave)

        Catch ex As Exception
            G_WriteDebug("Redis-SubClearAll", ex.Message)
        End Try
    End Sub

    '========================================================================================
    Private Sub SubMakeTableHash(G_Connection As SqlConnection, oDB As IDatabase, ByVal strTable As String, ByVal strSQL As String)
        Dim intI, intJ As Integer
        Dim oTB As DataTable, strField As String
        Try
            oTB = DBSys_ExecSelectSQLTable(G_Connection, strSQL, "")
            For intI = 0 To oTB.Rows.Count - 1
                For intJ = 0 To oTB.Columns.Count - 1
                    strField = oTB.Columns(intJ).ColumnName
                    ' The hash key is the table name plus the upper-cased first column, and every
                    ' column becomes a field with its trimmed value. For a row (a1, Bolt) with
                    ' columns No and Name, this gives ITEM:A1 with No=a1 and Name=Bolt. Rows that
                    ' repeat a first-column value write into the same hash.
                    oDB.HashSet(strTable & ":" & DBCvt_MyTrim(oTB.Rows(intI).Item(0)).ToUpper, strField, DBCvt_MyTrim(oTB.Rows(intI).Item(intJ)))
                Next
            Next
        Catch ex As Exception
            ' Errors are logged and swallowed; rows written before the failure stay in Redis.
            G_WriteDebug("Redis-SubMakeTableHash", ex.Message)
        End Try
    End Sub
    Private Sub SubMakeTableString(G_Connection As SqlConnection, oDB As IDatabase, ByVal strTable As String, ByVal strSQL As String)
        Dim intI As Integer
        Dim oTB As DataTable
        Try
            oTB = DBSys_ExecSelectSQLTable(G_Connection, strSQL, "")
            For intI = 0 To oTB.Rows.Count - 1
                ' Column 0 forms the key and column 1 the value; any further columns are ignored.
                ' When first-column values repeat, the last row wins.
                oDB.StringSet(strTable & ":" & DBCvt_MyTrim(oTB.Rows(intI).Item(0)).ToUpper, DBCvt_MyTrim(oTB.Rows(intI).Item(1)))
            Next
        Catch ex As Exception
            G_WriteDebug("Redis-SubMakeTableString", ex.Message)
        End Try
    End Sub
    Private Sub SubMakeTableData(G_Connection As SqlConnection, oDB As IDatabase, ByVal strTable As String, ByVal strSQL As String)
        Dim oTB As DataTable, strJson As String
        Try
            oTB = DBSys_ExecSelectSQLTable(G_Connection, strSQL, "")
            ' Json.NET writes the DataTable as an array of row objects keyed by column name. It is
            ' stored under the bare table name, so "table:key" lookups do not reach it.
            strJson = JsonConvert.SerializeObject(oTB)
            oDB.StringSet(strTable, strJson)
        Catch ex As Exception
            G_WriteDebug("Redis-SubMakeTableData", ex.Message)
        End Try
    End Sub
End Module
