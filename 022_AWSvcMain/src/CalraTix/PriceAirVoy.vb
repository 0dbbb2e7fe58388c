' Maps one row of the PriceAirVoy table, a voyage code tied to a PriceID, and keeps the AllVoys
' text of the matching PriceMain sheet in step with it. SetService must succeed first, because
' every database call goes through the shared G_objService. The status field drives persistence.
' LoadFromDB marks the object SELECT, any changed data setter moves it to EDIT through
' ChangeObjStatus, and SaveToDB then inserts for NEW, updates for EDIT and writes nothing for
' SELECT. Each insert, update and delete then calls UpdateToPriceMain, which rebuilds the parent
' sheet's voyage list from the table.
Option Strict Off
Option Explicit On
Imports AWSvcMain
Imports ADODB
Imports CalvoBex.SysConst
Namespace Global.CalraTix
Public Class PriceAirVoy
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Decides what SaveToDB does: NEW inserts, EDIT updates and SELECT skips the write. Any other
    ''' value, such as QUERY, makes SaveToDB fail with a status error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The error handlers append the current runtime error text to whatever is already here, so it
    ''' can still hold text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key. -1 means the object has no stored row, which is how ClearData and CopyFromDB
    ''' mark it for an insert.
    ''' </summary>
    Private lPriAirVoyID As Integer
    Private lPriceID As Integer
    Private strVoyageCode As String

    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Adopts the service only when it reports a live connection. Otherwise it returns False and
    ''' leaves G_objService as it was.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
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
            ' Assigns directly. Unlike the data setters, it never goes through ChangeObjStatus, so
            ' the value set here is the value kept.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property PriAirVoyID() As Integer
        Get
            PriAirVoyID = lPriAirVoyID
        End Get
        Set(ByVal Value As Integer)
            ' Sets the key without touching the status, so a SELECT object stays SELECT and
            ' SaveToDB will not write after this change alone.
            lPriAirVoyID = Value
        End Set
    End Property

    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get
        Set(ByVal Value As Integer)
            ' Only a real change calls ChangeObjStatus. Assigning the same value to a loaded
            ' object leaves it SELECT, so SaveToDB skips the write.
            If lPriceID <> Value Then
                lPriceID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageCode() As String
        Get
            VoyageCode = strVoyageCode
        End Get
        Set(ByVal Value As String)
            ' VB string <> treats Nothing and an empty string as equal, so switching between them
            ' does not count as a change.
            If strVoyageCode <> Value Then
                strVoyageCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' lKey defaults to the current key, and if both are -1 it returns False without touching state
    ''' or ErrorMessage. On success it keeps the key and sets SELECT. A missing row, no connection
    ''' or a runtime error all jump to L1, which wipes any earlier data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then
            lKey = lPriAirVoyID
        End If
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lPriAirVoyID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SYS_CASE_STATUS_SELECT
        Exit Function
L1:
        ' Leaves the object NEW with key -1, so a later SaveToDB would insert rather than update
        ' the key that failed.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of row lKey. Afterwards the key is -1 and the status
    ''' NEW, so the next SaveToDB inserts a second row with the same PriceID and VoyageCode.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriAirVoyID
        End If
        If lKey < 0 Then Exit Function

        '1.放入另外一个已经Load数据的自己
        '2.发现Load的参数就是自己的主键值,而且对象中已经加载了数据,那么就无需再进行Load了
        If lKey = lPriAirVoyID And lObjStatus = SYS_CASE_STATUS_SELECT Then
            ' Fast path for an object already holding this row unchanged. An EDIT object with the
            ' same key takes the reload branch instead, which discards its unsaved edits.
            lPriAirVoyID = -1
            lObjStatus = SYS_CASE_STATUS_NEW
            CopyFromDB = True
        Else
            '非同一数据,必须进行数据装载
            If LoadFromDB(lKey) Then
                lPriAirVoyID = -1
                lObjStatus = SYS_CASE_STATUS_NEW
                CopyFromDB = True
            Else
                Exit Function
            End If
        End If
        Exit Function


    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSql                          As String
        Dim rsTmp                           As Recordset
        Dim lOldPriceID                     As Integer

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SYS_CASE_STATUS_NEW
                    strSql = GetInsertSQL()
                    ' The insert leaves out the key column. DB_GetInsertID runs it and returns the
                    ' new key, and any value of 0 or less is treated as failure.
                    lPriAirVoyID = G_objService.DB_GetInsertID(strSql, False)
                    If lPriAirVoyID > 0 Then
                        lObjStatus = SYS_CASE_STATUS_SELECT
                        ' This runs after the status change. If UpdateToPriceMain throws, control
                        ' reaches L1 with the row already inserted, the status SELECT and the
                        ' result False.
                        Call UpdateToPriceMain(lPriceID)
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SYS_CASE_STATUS_EDIT
                    ' Defaults the old parent to the current one, so when the stored row is not
                    ' found only one sheet is rebuilt.
                    lOldPriceID = lPriceID
                    Dim cmdSel As New ADODB.Command
                    cmdSel.ActiveConnection = G_objService.DBConnection
                    ' Reads the PriceID still stored in the database before the update overwrites
                    ' it.
                    cmdSel.CommandText = "Select PriceID From PriceAirVoy Where PriAirVoyID=?"
                    cmdSel.Parameters.Append(cmdSel.CreateParameter("@PriAirVoyID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lPriAirVoyID))
                    rsTmp = cmdSel.Execute()
                    If Not rsTmp.EOF Then lOldPriceID = G_objService.SB_MyVal(rsTmp.Fields("PriceID").Value)
                    rsTmp.Close()
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SYS_CASE_STATUS_SELECT
                        Call UpdateToPriceMain(lPriceID)
                        ' A row that moved between sheets needs both sheets rebuilt. For example,
                        ' a PriceID changed from 3 to 5 rebuilds sheet 5, which gains the code,
                        ' then sheet 3, which loses it.
                        If lOldPriceID <> lPriceID Then Call UpdateToPriceMain(lOldPriceID)
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SYS_CASE_STATUS_SELECT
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
        ' ErrorToString() with no argument gives the current runtime error text, which is appended
        ' after any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Loads the row first so lPriceID is known, and rebuilds that sheet only after the delete, so
    ''' the removed code is gone from AllVoys. If the load fails it returns False, and the object
    ''' still ends up cleared.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSql                          As String

        If lKey < 0 Then
            lKey = lPriAirVoyID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            '发现键值
            If LoadFromDB(lKey) Then
                strSql = "Delete From PriceAirVoy" _
                         & " Where PriAirVoyID= " & CStr(lKey)
                If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    Call UpdateToPriceMain(lPriceID)
                    lObjStatus = SYS_CASE_STATUS_NEW
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
                Delete = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached both after a delete and after a failed load. Either way the object ends empty,
        ' NEW, with key -1.
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Copies PriceID and VoyageCode into the fields and leaves key and status to LoadFromDB. An
    ''' error after the row is found reaches L0 with the result already True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTmp                           As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From PriceAirVoy" _
                                              & " Where PriAirVoyID = " & CStr(lKey), False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lPriceID = G_objService.SB_MyVal(rsTmp.Fields("PriceID").Value)
        strVoyageCode = G_objService.SB_MyTrim(rsTmp.Fields("VoyageCode").Value)
        rsTmp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Updates both data columns, keyed by the current PriAirVoyID. The text goes through
    ''' SB_FormatSQLString inside single quotes and the number through CStr, so PriceID 5 with key 7
    ''' yields PriceID=5 and Where PriAirVoyID=7.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql                          As String

        strSql = "Update PriceAirVoy Set "

        strSql = strSql & "PriceID=" & CStr(lPriceID) & ","
        strSql = strSql & "VoyageCode='" & G_objService.SB_FormatSQLString(strVoyageCode) & "'"

        strSql = strSql & " Where PriAirVoyID=" & CStr(lPriAirVoyID)
        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds the column list and the value list side by side, so a new field must be appended to
    ''' both at the same position.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql1                         As String
        Dim strSql2                         As String

        strSql1 = "Insert Into PriceAirVoy ("
        strSql2 = ") Values("

        strSql1 = strSql1 & "PriceID,"
        strSql2 = strSql2 & CStr(lPriceID) & ","

        strSql1 = strSql1 & "VoyageCode"
        strSql2 = strSql2 & "'" & G_objService.SB_FormatSQLString(strVoyageCode) & "'"

        GetInsertSQL = strSql1 & strSql2 & ")"
        Exit Function
    End Function

    ''' <summary>
    ''' Resets to a blank NEW object. Both ids go to -1, which LoadFromDB, Delete and
    ''' UpdateToPriceMain read as having no row.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SYS_CASE_STATUS_NEW

        lPriAirVoyID = -1
        lPriceID = -1
        strVoyageCode = ""

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by setters after a real change. Its only transition is SELECT to EDIT, which makes
    ''' SaveToDB issue an UPDATE, while a NEW object stays NEW and still inserts.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SYS_CASE_STATUS_NEW
                '新的数据对象,不做任何处理

            Case SYS_CASE_STATUS_EDIT
                '数据对象主体,不做任何处理

            Case SYS_CASE_STATUS_SELECT
                '数据对象只读,需要改变对象状态到Edit
                lObjStatus = SYS_CASE_STATUS_EDIT

            Case SYS_CASE_STATUS_QUERY
                '数据对象为查询时,不做任何改变
                '这种设计是考虑到部分对象可能需要进行设置查询现实,而放在这个位置是方便于查询对象的处理。
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds AllVoys on PriceMain lPriMainID from every PriceAirVoy row that carries that
    ''' PriceID, then saves the sheet. Ids of 0 or less, and sheets that fail to load, are skipped
    ''' silently. With no error handler of its own, database errors and the thrown exception surface
    ''' in the caller's handler.
    ''' </summary>
    Private Sub UpdateToPriceMain(ByVal lPriMainID As Integer)
        Dim objPriceMain As New PriceMain
        Dim rsTmp As Recordset
        Dim strAllVoys As String = ""

        objPriceMain.SetService(G_objService)
        If lPriMainID > 0 Then
            If objPriceMain.LoadFromDB(lPriMainID) Then
                rsTmp = G_objService.DB_ExecSelectSQL("Select VoyageCode From PriceAirVoy Where PriceID=" & CStr(lPriMainID), False)
                While Not rsTmp.EOF
                    ' Each code from SB_MyTrim is followed by one space, so two codes give "V01
                    ' V02 " with a trailing space, and no rows give an empty string.
                    strAllVoys = strAllVoys & G_objService.SB_MyTrim(rsTmp.Fields("VoyageCode").Value) & " "
                    rsTmp.MoveNext()
                End While
                rsTmp.Close()
                objPriceMain.AllVoys = strAllVoys
                ' A failed save of the sheet raises an error, so the caller reports it.
                If Not objPriceMain.SaveToDB() Then Throw New Exception("更新航次列表错误!")
            End If
        End If

    End Sub
End Class
End Namespace
