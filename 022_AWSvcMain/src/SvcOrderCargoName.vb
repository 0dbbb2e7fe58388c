''' <summary>
''' Holds one SvcOrderCargoName row (cargo name and mark) and tracks whether it is new, loaded or
''' changed, so that SaveToDB knows whether to insert, update or do nothing. A new object starts as
''' OSNew with id -1. LoadFromDB reads the row and moves the object to OSLoad, and setting CargoName
''' or Mark to a different value moves OSLoad to OSChanged. On insert, the new id is also linked to
''' a parent bill through GetSetIDsString. Every database method goes through G_objService, which
''' SetService replaces only with a connected service.
''' </summary>
Public Class SvcOrderCargoName
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: OSNew inserts, OSChanged updates, OSLoad skips, and any other value fails.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error paths append ErrorToString() to this text instead of replacing it, so a message set
    ''' earlier in the same call stays in front.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Holds -1 while the object is unsaved. It is set from the database on insert and on a
    ''' successful load.
    ''' </summary>
    Private lOrderCargoNameID As Integer
    Private strCargoName As String
    Private strMark As String

    Public Sub New()
        Me.SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When objSvc is not connected, the previous service is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Lets callers force a status, for example OSChanged so that SaveToDB writes an object
            ' whose fields were not edited.
            If Me.lObjStatus <> value Then
                Me.lObjStatus = value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return Me.strErrorMsg
        End Get
    End Property

    Public Property OrderCargoNameID() As Integer
        Get
            Return Me.lOrderCargoNameID
        End Get
        Set(ByVal value As Integer)
            ' Changing the id leaves the status alone. On a loaded object a later SaveToDB then
            ' writes nothing; on a changed one the UPDATE targets the new id.
            Me.lOrderCargoNameID = value
        End Set
    End Property
    Public Property CargoName() As String
        Get
            Return Me.strCargoName
        End Get
        Set(ByVal value As String)
            ' Only a real change marks the object changed. Setting the same text keeps OSLoad, so
            ' SaveToDB stays a no-op.
            If Me.strCargoName <> value Then
                Me.strCargoName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Mark() As String
        Get
            Return Me.strMark
        End Get
        Set(ByVal value As String)
            If Me.strMark <> value Then
                Me.strMark = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 falls back to the current id. If that is also negative, the method returns
    ''' False with no error text and no cleared data. A key of 0 is still tried.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = Me.lOrderCargoNameID
        If lKey < 0 Then Return False
        Dim rsTemp As ADODB.Recordset
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills only the fields. The id and the status are set here, once the
            ' row is found.
            If Me.LoadDataFromDB(lKey) Then
                Me.lOrderCargoNameID = lKey
                LoadFromDB = True
            Else
                ' A missing row and a read failure both end at L1, which resets the object to new
                ' with id -1 and empty fields.
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSLoad
        Exit Function
L1:
        Me.ClearData()
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored record into an unsaved copy, so the next SaveToDB inserts a new row. The id
    ''' becomes -1, also in the shortcut case.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = Me.lOrderCargoNameID
        If lKey < 0 Then
            Return False
        End If
        ' When this object already holds that record in OSLoad, the fields in memory become the
        ' copy without a database read. An object in OSChanged takes the full reload instead,
        ' which discards its edits.
        If lKey = Me.lOrderCargoNameID And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSLoad Then
            Me.lOrderCargoNameID = -1
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSNew
            Return True
        End If
        ' LoadFromDB sets the id and OSLoad. Both are then overwritten so the copy saves as a new
        ' row.
        If Me.LoadFromDB(lKey) Then
            Me.lOrderCargoNameID = -1
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to link the new id to the parent bill;
    ''' updates ignore them.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case Me.lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OSNew
                    strSQL = Me.GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new id. A value of 0 or less
                    ' counts as failure.
                    Me.lOrderCargoNameID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lOrderCargoNameID > 0 Then
                        ' The status becomes OSLoad before the link step. If linking fails, the
                        ' method returns False but the row stays inserted with its id, and a retry
                        ' does not insert it again.
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSLoad
                        SaveToDB = True
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.OCARGONID, lBillKey, Me.lOrderCargoNameID), False) Then
                            Me.strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.OSChanged
                    strSQL = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSLoad
                        SaveToDB = True
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OSLoad
                    SaveToDB = True
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
L1:
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key, defaulting to the current id. On success, ClearData resets this object to
    ''' new with id -1 and empty fields, even when lKey named a different record.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = Me.lOrderCargoNameID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            strSQL = "Delete SvcOrderCargoName Where OrderCargoNameID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSNew
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Me.ClearData()
        Exit Function
L1:
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Reads only CargoName and Mark, trimmed through SB_MyTrim. When no row matches it returns
    ''' False and leaves the fields for LoadFromDB to clear.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTemp As ADODB.Recordset = Nothing

        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderCargoName Where OrderCargoNameID = " & lKey, False)
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        Me.strCargoName = G_objService.SB_MyTrim(rsTemp.Fields("CargoName").Value)
        Me.strMark = G_objService.SB_MyTrim(rsTemp.Fields("Mark").Value)

        rsTemp.Close()

        Exit Function
L0:
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' rsTemp starts as Nothing, so this cleanup also works when the select itself failed.
        If Not rsTemp Is Nothing Then
            If rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
        End If
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Text values go through SB_FormatSQLString before being quoted. The id appears only in
        ' the WHERE clause, so it is never changed by an update.
        strSQL = "Update SvcOrderCargoName Set "
        strSQL = strSQL & "CargoName='" & G_objService.SB_FormatSQLString(Me.strCargoName) & "',"
        strSQL = strSQL & "Mark='" & G_objService.SB_FormatSQLString(Me.strMark) & "'"

        strSQL = strSQL & " Where OrderCargoNameID=" & Me.lOrderCargoNameID

        GetUpdateSQL = strSQL
    End Function
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        ' The id column is left out because the database assigns it, and DB_GetInsertID hands it
        ' back.
        strSQL = "Insert Into SvcOrderCargoName ("
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "Mark"

        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMark) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' With bCopy True, CargoName and Mark are kept while the id becomes -1 and the status OSNew,
    ''' which gives an unsaved copy of the current values.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If bCopy = False Then
            Me.strCargoName = ""
            Me.strMark = ""
        End If
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSNew
        Me.lOrderCargoNameID = -1
    End Sub
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only OSLoad moves to OSChanged. A new object stays OSNew so it is still inserted, and
    ''' OSChanged and OSDelete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OSNew

            Case CalvoBex.SysConst.SysObjStatusConstants.OSChanged

            Case CalvoBex.SysConst.SysObjStatusConstants.OSLoad
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OSChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.OSDelete

        End Select
    End Sub


End Class
