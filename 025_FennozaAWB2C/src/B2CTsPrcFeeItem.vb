' Keeps one row of B2CTsPrcFeeItem, identified by PrcFeeItemID, in private fields and writes it
' back with generated SQL. A status field ties the methods together. LoadFromDB sets it to
' Fetched, column setters turn Fetched into Modified, and CopyFromDB and ClearData set New.
' SaveToDB then chooses INSERT for New, UPDATE for Modified and no query for Fetched. Every query
' runs through G_objService, which SetService stores only when it is connected, and failures
' return False with text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysServer
Imports CalvoBex.SysCommon
Imports CalvoBex.SysBaseCargo

Public Class B2CTsPrcFeeItem
    Inherits CalvoBex.SysBaseCargo

    '实例状态信息
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Each error handler appends to this text and no method here empties it, so it grows across
    ''' failed calls.
    ''' </summary>
    Private strErrorMsg As String


    '对象属性
    Private lPrcFeeItemID As Integer
    ''' <summary>
    ''' These column fields are assigned directly by LoadDataFromDB, so reading a row never counts
    ''' as a change.
    ''' </summary>
    Private strPrcFeeGrpNo As String
    Private lMatchType As Integer
    Private lValidFlag As Integer
    Private lFromQty As Integer
    Private lToQty As Integer
    Private cBaseFee As Decimal
    Private cAddFee As Decimal
    Private strFeeNote As String

    ''' <summary>
    ''' The object starts in status New with ID -1, through ClearData.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the given service is not connected, this returns False and leaves G_objService
    ''' unchanged.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '实例状态属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing ObjStatus sets the state as given without ChangeObjStatus. For example,
            ' putting a Fetched object into New has SaveToDB insert its values as a new row.
            If lObjStatus = Value Then
                Exit Property
            Else
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '对象属性
    Public Property PrcFeeItemID() As Integer
        Get
            PrcFeeItemID = lPrcFeeItemID
        End Get
        Set(value As Integer)
            ' The ID setter leaves the status alone. A New object with an assigned ID is still
            ' inserted by SaveToDB, which then overwrites the ID with the key it gets back.
            lPrcFeeItemID = value
        End Set
    End Property

    Public Property PrcFeeGrpNo() As String
        Get
            PrcFeeGrpNo = strPrcFeeGrpNo
        End Get
        Set(ByVal Value As String)
            ' Unchanged values exit early, so only a real change can move a Fetched object to
            ' Modified.
            If strPrcFeeGrpNo = Value Then
                Exit Property
            Else
                strPrcFeeGrpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchType() As Integer
        Get
            MatchType = lMatchType
        End Get
        Set(ByVal Value As Integer)
            If lMatchType = Value Then
                Exit Property
            Else
                lMatchType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag = Value Then
                Exit Property
            Else
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromQty() As Integer
        Get
            FromQty = lFromQty
        End Get
        Set(ByVal Value As Integer)
            If lFromQty = Value Then
                Exit Property
            Else
                lFromQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ToQty() As Integer
        Get
            ToQty = lToQty
        End Get
        Set(ByVal Value As Integer)
            If lToQty = Value Then
                Exit Property
            Else
                lToQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BaseFee() As Decimal
        Get
            BaseFee = cBaseFee
        End Get
        Set(ByVal Value As Decimal)
            If cBaseFee = Value Then
                Exit Property
            Else
                cBaseFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AddFee() As Decimal
        Get
            AddFee = cAddFee
        End Get
        Set(ByVal Value As Decimal)
            If cAddFee = Value Then
                Exit Property
            Else
                cAddFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeNote() As String
        Get
            FeeNote = strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote = Value Then
                Exit Property
            Else
                strFeeNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        ' A negative lKey means "use the current ID". If both are negative, the function ends at
        ' once with False and no message.
        If lKey < 0 Then lKey = lPrcFeeItemID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() = False Then
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Any failure here, including a missing row, sends control to the handler, which clears
        ' the object. Callers must check the return value before reading properties.
        If LoadDataFromDB(lKey) Then
            lPrcFeeItemID = lKey
            LoadFromDB = True
        Else
            GoTo ErrorHandle
        End If
        ' Fetched records that the fields now match the stored row, so SaveToDB skips it until a
        ' setter changes something.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
        Exit Function

ErrorHandle:
        Call ClearData(False)
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPrcFeeItemID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' The object already holds this row unchanged, so switching to New is enough for SaveToDB
        ' to insert a duplicate. For example, after LoadFromDB(5) with no edits, CopyFromDB(5)
        ' returns True without a query, while CopyFromDB(6) reads row 6.
        If lKey = lPrcFeeItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
            CopyFromDB = True
            Exit Function
        End If
        If LoadFromDB(lKey) Then
            ' Setting the ID to -1 detaches the copy from its source row, so Delete() without an
            ' argument now fails instead of removing the source.
            lPrcFeeItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
            CopyFromDB = True
            Exit Function
        End If
        CopyFromDB = False
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        SaveToDB = False
        Dim strSQL As String

        If G_objService.DB_IsConnect() = False Then
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' A New object is inserted, a Modified one is updated in place, a Fetched one needs
        ' nothing, and any other state is refused.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_New
                strSQL = GetInsertSQL()
                ' A returned key of 0 or less is treated as a failed insert, and the status stays
                ' New.
                lPrcFeeItemID = G_objService.DB_GetInsertID(strSQL, False)
                If lPrcFeeItemID > 0 Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
                    SaveToDB = True
                Else
                    Me.strErrorMsg = "新增数据错误!"
                    GoTo ErrorHandle
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Modified
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
                    SaveToDB = True
                Else
                    Me.strErrorMsg = "更新数据错误!"
                    GoTo ErrorHandle
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
                SaveToDB = True
            Case Else
                Me.strErrorMsg = "当前对象状态错误!"
                GoTo ErrorHandle
        End Select
        Exit Function


ErrorHandle:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        ' Without an argument the current ID is used. A negative key stops here with a prompt
        ' message and no database call.
        If lKey < 0 Then lKey = lPrcFeeItemID
        If lKey < 0 Then
            Delete = False
            Me.strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        Dim strSQL As String
        If G_objService.DB_IsConnect() = False Then
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        strSQL = "Delete From B2CTsPrcFeeItem Where PrcFeeItemID= " & CStr(lKey)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
            Delete = True
        Else
            Me.strErrorMsg = "删除数据错误!"
            GoTo ErrorHandle
        End If
        Delete = True

        ' A successful delete always empties the object, whichever row was removed.
        Call ClearData(False)
        Exit Function

ErrorHandle:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns True only when a row with this key exists, and only then are the fields overwritten
    ''' before the recordset is closed.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim rstTmp As ADODB.Recordset
        rstTmp = G_objService.DB_ExecSelectSQL("Select * From B2CTsPrcFeeItem Where PrcFeeItemID = " & CStr(lKey), False)
        If rstTmp.EOF Then
            LoadDataFromDB = False
            rstTmp.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        strPrcFeeGrpNo = G_objService.SB_MyTrim(rstTmp.Fields("PrcFeeGrpNo").Value)
        lMatchType = CInt(G_objService.SB_MyVal(rstTmp.Fields("MatchType").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rstTmp.Fields("ValidFlag").Value))
        ' FromQty and ToQty go through CInt, so a stored fraction is rounded to a whole number,
        ' and an out-of-range value raises an error caught by the handler.
        lFromQty = CInt(G_objService.SB_MyVal(rstTmp.Fields("FromQty").Value))
        lToQty = CInt(G_objService.SB_MyVal(rstTmp.Fields("ToQty").Value))
        cBaseFee = G_objService.SB_MyVal(rstTmp.Fields("BaseFee").Value)
        cAddFee = G_objService.SB_MyVal(rstTmp.Fields("AddFee").Value)
        strFeeNote = G_objService.SB_MyTrim(rstTmp.Fields("FeeNote").Value)

        rstTmp.Close()
        Exit Function

ErrorHandle:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Rewrites all columns of the row whose key is the current PrcFeeItemID. Text goes in quotes
    ''' after SB_FormatSQLString, and numbers go through CStr.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update B2CTsPrcFeeItem Set "
        strSQL = strSQL & "PrcFeeGrpNo='" & G_objService.SB_FormatSQLString(strPrcFeeGrpNo) & "',"
        strSQL = strSQL & "MatchType=" & CStr(lMatchType) & ","
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "FromQty=" & CStr(lFromQty) & ","
        strSQL = strSQL & "ToQty=" & CStr(lToQty) & ","
        strSQL = strSQL & "BaseFee=" & CStr(cBaseFee) & ","
        strSQL = strSQL & "AddFee=" & CStr(cAddFee) & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "'"
        strSQL = strSQL & " Where PrcFeeItemID=" & CStr(lPrcFeeItemID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Values follow the column list position by position, so adding a column means editing both
    ''' lists at the same place. The key column is not listed; it comes back from DB_GetInsertID in
    ''' SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into B2CTsPrcFeeItem ("
        strSQL = strSQL & "PrcFeeGrpNo,"
        strSQL = strSQL & "MatchType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "FromQty,"
        strSQL = strSQL & "ToQty,"
        strSQL = strSQL & "BaseFee,"
        strSQL = strSQL & "AddFee,"
        strSQL = strSQL & "FeeNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrcFeeGrpNo) & "',"
        strSQL = strSQL & CStr(lMatchType) & ","
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & CStr(lFromQty) & ","
        strSQL = strSQL & CStr(lToQty) & ","
        strSQL = strSQL & CStr(cBaseFee) & ","
        strSQL = strSQL & CStr(cAddFee) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Afterwards the object looks new: status New, ID -1, empty strings, and 0 in every numeric
    ''' field, since Nothing assigned to an Integer or Decimal is zero.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
        lPrcFeeItemID = -1
        strPrcFeeGrpNo = ""
        lMatchType = Nothing
        lValidFlag = Nothing
        lFromQty = Nothing
        lToQty = Nothing
        cBaseFee = Nothing
        cAddFee = Nothing
        strFeeNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only a Fetched object is marked Modified. New, Modified and Clean stay as they are, so a
    ''' Clean object still cannot be saved.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_New
                'do nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Modified
                'do nothing
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Clean
                'do nothing
        End Select
    End Sub


End Class
