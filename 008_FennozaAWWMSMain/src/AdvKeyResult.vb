' Keeps one AdvKeyResult row in memory and moves it to and from the database through the shared
' G_objService connection, using lObjStatus to decide whether the row must be inserted, updated or
' left alone. Property setters move a loaded object to modified. LoadFromDB fills the fields
' through LoadDataFromDB, and SaveToDB picks the insert or update SQL based on the status.
' SetService must have supplied a connected service before any database call. MakeAllResult joins
' names from three keyword tables and inserts the results in batches of concatenated insert
' statements.
Imports CalvoBex
Imports ADODB
Imports System.Data
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class AdvKeyResult
    Inherits SysBaseCargo
    '唯一序號KeyResultID
    Public Property KeyResultID() As Integer
        Get
            Return lKeyResultID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the ID does not touch the status, so changing only the ID never makes
            ' SaveToDB issue an update.
            lKeyResultID = Value
        End Set
    End Property
    '关键字名称KeyResultName
    Public Property KeyResultName() As String
        Get
            Return strKeyResultName
        End Get
        Set(ByVal Value As String)
            ' An equal value leaves the status alone. A different value goes through
            ' ChangeObjStatus, which turns smIsLoad into smIsModify.
            If strKeyResultName <> Value Then
                strKeyResultName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '建档日期MakingDate
    Public Property MakingDate() As String
        Get
            Return strMakingDate
        End Get
        Set(ByVal Value As String)
            If strMakingDate <> Value Then
                strMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '关键字种类代号KeyWordMstType
    Public Property KeyWordMstType() As String
        Get
            Return strKeyWordMstType
        End Get
        Set(ByVal Value As String)
            If strKeyWordMstType <> Value Then
                strKeyWordMstType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '关联网址KeyURL
    Public Property KeyURL() As String
        Get
            Return strKeyURL
        End Get
        Set(ByVal Value As String)
            If strKeyURL <> Value Then
                strKeyURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#Region " 属性 "
    ''' <summary>
    ''' Only a connected service is kept. When this returns False, the previous G_objService stays
    ''' in place.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region
#Region " 变量 "
    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String
    Private lKeyResultID As Integer
    Private strKeyResultName As String
    Private strMakingDate As String
    Private strKeyWordMstType As String
    Private strKeyURL As String
#End Region

#Region " 接口函数 "
    Public Sub New()
        Me.SetDefaultNew()
    End Sub
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        ' Without an argument, the current lKeyResultID is used. A negative key from both sources
        ' returns False without clearing fields or changing the error text.
        If lKey < 0 Then lKey = lKeyResultID
        If lKey < 0 Then Return False

        Dim bolResult As Boolean
        bolResult = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lKeyResultID = lKey
                bolResult = True
            Else
                GoTo ErrHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        ' smIsLoad marks the fields as matching the database, so a later setter call moves the
        ' object to smIsModify.
        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
        Return bolResult
ErrHandler:
        ' Every failure here resets the fields, ID and status through ClearData. strErrorMsg is
        ' only appended to, so text from earlier failures stays in front of the new error text.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved copy of an existing row: the fields are kept, but the ID
    ''' becomes -1 and the status smIsNull, so the next SaveToDB inserts a new row. Example: with
    ''' row 7 loaded, CopyFromDB(7) skips the read, while CopyFromDB(9) loads row 9 first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bolResult As Boolean
        If lKey < 0 Then lKey = lKeyResultID
        If lKey < 0 Then Return False
        ' The same record is already loaded, so without reading it again the ID is dropped to -1
        ' and the status changed to make it insert as new.
        If lKey = lKeyResultID And lObjStatus = SysConst.SysObjStatusConstants.smIsLoad Then
            lKeyResultID = -1
            lObjStatus = SysConst.SysObjStatusConstants.smIsNull
            Return True
        End If
        bolResult = LoadFromDB(lKey)
        If bolResult = True Then
            lKeyResultID = -1
            lObjStatus = SysConst.SysObjStatusConstants.smIsNull
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrHandler
        Dim bolResult As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' smIsNull inserts and keeps the ID returned by DB_GetInsertID. smIsModify updates the
            ' row keyed by lKeyResultID. smIsLoad has nothing to write and succeeds. Any other
            ' status, including smIsCreateNew, fails.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.smIsNull
                    strSQL = GetInsertSQL()
                    lKeyResultID = G_objService.DB_GetInsertID(strSQL, False)
                    ' A returned ID of zero or less counts as a failed insert.
                    If lKeyResultID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
                        bolResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandler
                    End If
                Case SysConst.SysObjStatusConstants.smIsModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
                        bolResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandler
                    End If
                Case SysConst.SysObjStatusConstants.smIsLoad
                    bolResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes by the given key or, when none is given, by the current ID. After a successful
    ''' delete, ClearData resets this object even when lKey named a row other than the one held.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        Dim strSQL As String
        If lKey < 0 Then lKey = lKeyResultID
        If lKey < 0 Then
            ' This path returns False through the function name and Exit Function, so it skips the
            ' ErrorToString append used by the other failures.
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Dim bolResult As Boolean
        bolResult = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From " & "AdvKeyResult" & " Where KeyResultID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.smIsNull
                bolResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandler
            End If
            bolResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        ClearData()
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

#Region " 私有函数 "
    ''' <summary>
    ''' Reads the row with the given key. When none exists, the recordset is closed and Exit
    ''' Function returns the default False, which sends LoadFromDB to its error path.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim rsData As Recordset
        Dim bolResult As Boolean
        rsData = G_objService.DB_ExecSelectSQL("Select * From " & "AdvKeyResult" & " Where KeyResultID = " & lKey, False)
        If rsData.EOF Then
            bolResult = False
            rsData.Close()
            Exit Function
        End If
        bolResult = True
        lKeyResultID = G_objService.SB_MyVal(rsData.Fields("KeyResultID").Value)
        strKeyResultName = G_objService.SB_MyTrim(rsData.Fields("KeyResultName").Value)
        strMakingDate = G_objService.SB_MyTrim(rsData.Fields("MakingDate").Value)
        strKeyWordMstType = G_objService.SB_MyTrim(rsData.Fields("KeyWordMstType").Value)
        strKeyURL = G_objService.SB_MyTrim(rsData.Fields("KeyURL").Value)
        rsData.Close()
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed here only when it exists and is open, since the error can happen
        ' before or after the query ran.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function
    ''' <summary>
    ''' Writes all four text columns on every update, so one changed property rewrites the whole
    ''' row. The key column only appears in the Where clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update AdvKeyResult Set "
        strSQL &= "KeyResultName='" & G_objService.SB_FormatSQLString(strKeyResultName) & "',"
        strSQL &= "MakingDate='" & G_objService.SB_FormatSQLString(strMakingDate) & "',"
        strSQL &= "KeyWordMstType='" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL &= "KeyURL='" & G_objService.SB_FormatSQLString(strKeyURL) & "'"
        strSQL &= " Where KeyResultID=" & lKeyResultID
        Return strSQL
    End Function
    ''' <summary>
    ''' Leaves KeyResultID out of the column list; SaveToDB gets the new ID back through
    ''' DB_GetInsertID. MakeAllResult also calls this on a separate instance.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into AdvKeyResult ("
        strSQL &= "KeyResultName,"
        strSQL &= "MakingDate,"
        strSQL &= "KeyWordMstType,"
        strSQL &= "KeyURL"
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyResultName) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingDate) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyURL) & "'"
        strSQL &= ")"
        Return strSQL
    End Function
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to the empty, unsaved state. ID -1 is treated as having no key by LoadFromDB,
        ' CopyFromDB and Delete because it is negative.
        lObjStatus = SysConst.SysObjStatusConstants.smIsNull
        lKeyResultID = -1
        strKeyResultName = ""
        strMakingDate = ""
        strKeyWordMstType = ""
        strKeyURL = ""
    End Sub
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        ' Only smIsLoad changes, to smIsModify. A new object stays smIsNull and is still inserted,
        ' and smIsModify and smIsCreateNew keep their value.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.smIsNull
            Case SysConst.SysObjStatusConstants.smIsModify
            Case SysConst.SysObjStatusConstants.smIsLoad
                lObjStatus = SysConst.SysObjStatusConstants.smIsModify
            Case SysConst.SysObjStatusConstants.smIsCreateNew
        End Select
    End Sub

#End Region
#Region " 自定义函数 "

    Public Function MakeAllResult(bClear As Boolean) As Boolean
        ' The separate instance o serves only to build insert statements. Its own ID and status
        ' are never saved.
        Dim o As New AdvKeyResult
        o.SetService(G_objService)

        Try
            If bClear = True Then
                ' With bClear set, the whole AdvKeyResult table is emptied before anything is
                ' generated.
                G_objService.DB_ExecUpdateSQL("Delete AdvKeyResult", False)
            End If

            Dim objAdoCon As SqlClient.SqlConnection
            objAdoCon = New SqlClient.SqlConnection
            Dim strConString As String
            ' Lookup data is read over a separate SqlClient connection built from
            ' Sys_ConnString(100), while every insert goes through G_objService.
            strConString = G_objService.Sys_ConnString(100)
            objAdoCon.ConnectionString = strConString
            objAdoCon.Open()

            Dim ds As DataSet
            Dim strSQL As String
            ' The three SELECTs run as one batch, so ds.Tables(0), (1) and (2) hold the level-1
            ' names, the level-2 names with URLs, and the level-3 names, in that order.
            strSQL = "Select KeyWordMstType,KeyWord1Name from AdvKeyWord1 Order By KeyWordMstType;"
            strSQL = strSQL & "Select KeyWordMstType,KeyWord2Name,KeyURL from AdvKeyWord2 Order By KeyWordMstType;"
            strSQL = strSQL & "Select KeyWord3Name from AdvKeyWord3;"
            ds = DBSys_ExecSelectSQLNet(objAdoCon, strSQL, "admin")
            objAdoCon.Close()


            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim MstType As String
            MstType = "google"
            Dim strSQLs As String
            strSQLs = ""
            Dim iNum As Integer
            iNum = 0
            ' For each level-1 row, every level-2 row with the same KeyWordMstType is paired with
            ' every level-3 row, and the three names are joined. Example: 2 matching level-2 rows
            ' and 5 level-3 rows give 10 insert statements for that level-1 row.
            For i = 0 To ds.Tables(0).Rows.Count() - 1
                MstType = ds.Tables(0).Rows(i)("KeyWordMstType")
                For j = 0 To ds.Tables(1).Rows.Count - 1
                    If MstType = ds.Tables(1).Rows(j)("KeyWordMstType") Then
                        For k = 0 To ds.Tables(2).Rows.Count - 1
                            o.ClearData(False)
                            o.KeyWordMstType = MstType
                            o.KeyResultName = ds.Tables(0).Rows(i)("KeyWord1Name") & ds.Tables(1).Rows(j)("KeyWord2Name") & ds.Tables(2).Rows(k)("KeyWord3Name")
                            o.KeyURL = G_objService.SB_MyTrim(ds.Tables(1).Rows(j)("KeyURL"))
                            ' Now() is converted to a string on assignment, so MakingDate takes
                            ' the date format of the current culture.
                            o.MakingDate = Now()
                            strSQLs = strSQLs & o.GetInsertSQL() & ";"
                            iNum = iNum + 1
                        Next
                    End If
                Next

                ' The count is checked only after a whole level-1 row, so a batch holds more than
                ' 100 statements and can hold far more. When a batch fails, the function returns
                ' False after the earlier batches were already sent.
                If iNum > 100 Then
                    If Not G_objService.DB_ExecUpdateSQL(strSQLs, False) Then
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                    strSQLs = ""
                    iNum = 0
                End If

            Next
            ' Sends the statements left over after the last batch that reached the threshold.
            If strSQLs.Length > 0 Then
                If Not G_objService.DB_ExecUpdateSQL(strSQLs, False) Then
                    strErrorMsg = "新增数据错误!"
                    Return False
                End If
            End If

            MakeAllResult = True
        Catch ex As Exception
            ' Any exception, including one from reading ds.Tables, ends the run with its message
            ' and returns False.
            strErrorMsg = ex.Message
            MakeAllResult = False
        End Try
    End Function


    ''' <summary>
    ''' Fills a DataSet with one table per result set from the given open connection. On error, it
    ''' logs the user tag, error text and SQL through Sys_WriteDebug and returns the DataSet as far
    ''' as it was filled, so callers cannot count on every table being present.
    ''' </summary>
    Public Function DBSys_ExecSelectSQLNet(ByVal oConn As SqlClient.SqlConnection, strSelectSQL As String, strUserNo As String) As DataSet
        Dim rsData As DataSet
        rsData = New DataSet
        Try
            Dim adpSys As SqlClient.SqlDataAdapter

            Dim cmd = oConn.CreateCommand()
            cmd.CommandText = strSelectSQL

            adpSys = New SqlClient.SqlDataAdapter(cmd)
            adpSys.Fill(rsData)
            Return rsData
        Catch ex As Exception
            G_objService.Sys_WriteDebug("DBSys_ExecSelectSQLNet", "(" & strUserNo & ")" & ErrorToString() & "------" & strSelectSQL)
            Return rsData
        End Try
    End Function

#End Region
End Class
