' Maps one row of the B2CTsExprFeeItem table, keyed by ExprFeeItemID, onto an object that records
' whether it must be inserted, updated or left alone. LoadFromDB calls LoadDataFromDB, which fills
' the private fields directly, and then marks the object Fetched. After that, any column setter
' turns Fetched into Modified through ChangeObjStatus. SaveToDB reads the status to choose between
' an INSERT from GetInsertSQL and an UPDATE from GetUpdateSQL, then returns the object to Fetched.
' All database work goes through G_objService, which must hold a connected service (SetService
' provides one) before any load, save or delete. Load, save and delete report failure by returning
' False and appending text to the message read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysServer
Imports CalvoBex.SysCommon
Imports CalvoBex.SysBaseCargo

Public Class B2CTsExprFeeItem
    Inherits CalvoBex.SysBaseCargo

    '实例状态信息
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Every failure path appends to this text and nothing in this class clears it, so ErrorMessage
    ''' can still carry text from earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String


    '对象属性
    Private lExprFeeItemID As Integer
    ''' <summary>
    ''' LoadDataFromDB writes these column fields without going through the setters, so loading a
    ''' row never marks the object Modified.
    ''' </summary>
    Private strExprFeeGrpNo As String
    Private lMatchType As Integer
    Private lValidFlag As Integer
    Private strProvinceNo As String
    Private strCityNo As String
    Private strExprCorpNo As String
    Private cFirstWT As Decimal
    Private cFirstFee As Decimal
    Private cSecondWT As Decimal
    Private cSecondFee As Decimal
    Private strFeeNote As String

    ''' <summary>
    ''' A new object starts with status New and ID -1, so calling SaveToDB straight away inserts a
    ''' row of empty strings and zeros.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection; on False the previous
    ''' G_objService is kept and later calls go on using it.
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
            ' Assigning the status here bypasses ChangeObjStatus, so a caller can force any state.
            ' For example, Modified makes SaveToDB issue an UPDATE for the current ID, and Clean
            ' makes SaveToDB refuse.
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
    Public Property ExprFeeItemID() As Integer
        Get
            ExprFeeItemID = lExprFeeItemID
        End Get
        Set(value As Integer)
            ' Setting the key leaves the status alone. It only chooses the row that LoadFromDB,
            ' CopyFromDB and Delete use when called without an argument, and the row GetUpdateSQL
            ' targets. For example, after ExprFeeItemID = 7, LoadFromDB() reads row 7.
            lExprFeeItemID = value
        End Set
    End Property

    Public Property ExprFeeGrpNo() As String
        Get
            ExprFeeGrpNo = strExprFeeGrpNo
        End Get
        Set(ByVal Value As String)
            ' Equal values return early, so re-assigning an unchanged value does not turn a
            ' Fetched object into Modified and cause a needless UPDATE.
            If strExprFeeGrpNo = Value Then
                Exit Property
            Else
                strExprFeeGrpNo = Value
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

    Public Property ProvinceNo() As String
        Get
            ProvinceNo = strProvinceNo
        End Get
        Set(ByVal Value As String)
            If strProvinceNo = Value Then
                Exit Property
            Else
                strProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo = Value Then
                Exit Property
            Else
                strCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExprCorpNo() As String
        Get
            ExprCorpNo = strExprCorpNo
        End Get
        Set(ByVal Value As String)
            If strExprCorpNo = Value Then
                Exit Property
            Else
                strExprCorpNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FirstWT() As Decimal
        Get
            FirstWT = cFirstWT
        End Get
        Set(ByVal Value As Decimal)
            If cFirstWT = Value Then
                Exit Property
            Else
                cFirstWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FirstFee() As Decimal
        Get
            FirstFee = cFirstFee
        End Get
        Set(ByVal Value As Decimal)
            If cFirstFee = Value Then
                Exit Property
            Else
                cFirstFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SecondWT() As Decimal
        Get
            SecondWT = cSecondWT
        End Get
        Set(ByVal Value As Decimal)
            If cSecondWT = Value Then
                Exit Property
            Else
                cSecondWT = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SecondFee() As Decimal
        Get
            SecondFee = cSecondFee
        End Get
        Set(ByVal Value As Decimal)
            If cSecondFee = Value Then
                Exit Property
            Else
                cSecondFee = Value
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

    ''' <summary>
    ''' A negative lKey, including the default -1, falls back to the current ID. If that is also
    ''' negative, as after ClearData, the function returns False without touching the data or the
    ''' error message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lExprFeeItemID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect() = False Then
            Me.strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' LoadDataFromDB returns False both for a missing row and for a read error, and in either
        ' case the handler below wipes the object.
        If LoadDataFromDB(lKey) Then
            lExprFeeItemID = lKey
            LoadFromDB = True
        Else
            GoTo ErrorHandle
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
        Exit Function

ErrorHandle:
        ' A failed load leaves the object cleared (status New, ID -1) rather than half-filled, so
        ' a following SaveToDB would insert an empty row instead of overwriting the requested one.
        Call ClearData(False)
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lExprFeeItemID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If
        ' When the requested row is already loaded and unchanged, no query is needed: switching to
        ' New makes the next SaveToDB insert a copy of the current values, and that insert
        ' replaces the old ID. For example, after LoadFromDB(42), CopyFromDB() sets New, and
        ' SaveToDB then stores the key returned by the service. A Modified object with the same
        ' key takes the reload path below instead, so its unsaved edits are replaced by the stored
        ' values.
        If lKey = lExprFeeItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
            CopyFromDB = True
            Exit Function
        End If
        ' The row is reloaded and its ID dropped, so the object no longer points at the source
        ' row. On failure, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lExprFeeItemID = -1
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
        ' The status decides the statement. New inserts, Modified updates the row named by the
        ' current ID, Fetched means nothing changed and succeeds without a query, and any other
        ' state, such as Clean, fails.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_New
                strSQL = GetInsertSQL()
                ' The service returns the key of the inserted row. A value of 0 or below counts as
                ' failure, and that value stays in the ID field while the status remains New.
                lExprFeeItemID = G_objService.DB_GetInsertID(strSQL, False)
                If lExprFeeItemID > 0 Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_Fetched
                    SaveToDB = True
                Else
                    Me.strErrorMsg = "新增数据错误!"
                    GoTo ErrorHandle
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.Stat_Modified
                strSQL = GetUpdateSQL()
                ' On success the object is Fetched again, so repeated saves without edits do no
                ' database work.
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

        ' With no argument the current ID is deleted. A negative key fails with a prompt message
        ' before the connection is checked.
        If lKey < 0 Then lKey = lExprFeeItemID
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
        strSQL = "Delete From B2CTsExprFeeItem Where ExprFeeItemID= " & CStr(lKey)
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
            Delete = True
        Else
            Me.strErrorMsg = "删除数据错误!"
            GoTo ErrorHandle
        End If
        Delete = True

        ' The object is cleared after every successful delete, even when lKey named a different
        ' row than the one loaded.
        Call ClearData(False)
        Exit Function

ErrorHandle:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with the given key and copies each column into its field through the service
    ''' helpers. When no row matches, it returns False and no field has changed.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim rstTmp As ADODB.Recordset
        rstTmp = G_objService.DB_ExecSelectSQL("Select * From B2CTsExprFeeItem Where ExprFeeItemID = " & CStr(lKey), False)
        ' Hitting EOF at once means no row has this key; the recordset is closed before returning.
        If rstTmp.EOF Then
            LoadDataFromDB = False
            rstTmp.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        strExprFeeGrpNo = G_objService.SB_MyTrim(rstTmp.Fields("ExprFeeGrpNo").Value)
        ' Integer columns pass through CInt, which rounds a fractional value to the nearest
        ' integer (halves go to the even neighbour). A value outside the Integer range raises an
        ' error that lands in the handler.
        lMatchType = CInt(G_objService.SB_MyVal(rstTmp.Fields("MatchType").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rstTmp.Fields("ValidFlag").Value))
        strProvinceNo = G_objService.SB_MyTrim(rstTmp.Fields("ProvinceNo").Value)
        strCityNo = G_objService.SB_MyTrim(rstTmp.Fields("CityNo").Value)
        strExprCorpNo = G_objService.SB_MyTrim(rstTmp.Fields("ExprCorpNo").Value)
        ' The Decimal fields take the helper's result through an implicit conversion, which Option
        ' Strict Off allows.
        cFirstWT = G_objService.SB_MyVal(rstTmp.Fields("FirstWT").Value)
        cFirstFee = G_objService.SB_MyVal(rstTmp.Fields("FirstFee").Value)
        cSecondWT = G_objService.SB_MyVal(rstTmp.Fields("SecondWT").Value)
        cSecondFee = G_objService.SB_MyVal(rstTmp.Fields("SecondFee").Value)
        strFeeNote = G_objService.SB_MyTrim(rstTmp.Fields("FeeNote").Value)

        rstTmp.Close()
        Exit Function

ErrorHandle:
        Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' The recordset is closed only if it is open, because the error may come from the select
        ' itself and leave rstTmp as Nothing.
        If Not rstTmp Is Nothing AndAlso rstTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rstTmp.Close()
    End Function

    ''' <summary>
    ''' Every column is rewritten from the current fields, even if only one property changed.
    ''' Strings go through SB_FormatSQLString inside single quotes, numbers through CStr. The row is
    ''' chosen by lExprFeeItemID, which must be the loaded row's ID.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update B2CTsExprFeeItem Set "
        strSQL = strSQL & "ExprFeeGrpNo='" & G_objService.SB_FormatSQLString(strExprFeeGrpNo) & "',"
        strSQL = strSQL & "MatchType=" & CStr(lMatchType) & ","
        strSQL = strSQL & "ValidFlag=" & CStr(lValidFlag) & ","
        strSQL = strSQL & "ProvinceNo='" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strSQL = strSQL & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSQL = strSQL & "ExprCorpNo='" & G_objService.SB_FormatSQLString(strExprCorpNo) & "',"
        strSQL = strSQL & "FirstWT=" & CStr(cFirstWT) & ","
        strSQL = strSQL & "FirstFee=" & CStr(cFirstFee) & ","
        strSQL = strSQL & "SecondWT=" & CStr(cSecondWT) & ","
        strSQL = strSQL & "SecondFee=" & CStr(cSecondFee) & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "'"
        strSQL = strSQL & " Where ExprFeeItemID=" & CStr(lExprFeeItemID)
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order, because values match
    ''' columns by position. ExprFeeItemID is not listed; SaveToDB takes the new key from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into B2CTsExprFeeItem ("
        strSQL = strSQL & "ExprFeeGrpNo,"
        strSQL = strSQL & "MatchType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ProvinceNo,"
        strSQL = strSQL & "CityNo,"
        strSQL = strSQL & "ExprCorpNo,"
        strSQL = strSQL & "FirstWT,"
        strSQL = strSQL & "FirstFee,"
        strSQL = strSQL & "SecondWT,"
        strSQL = strSQL & "SecondFee,"
        strSQL = strSQL & "FeeNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExprFeeGrpNo) & "',"
        strSQL = strSQL & CStr(lMatchType) & ","
        strSQL = strSQL & CStr(lValidFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExprCorpNo) & "',"
        strSQL = strSQL & CStr(cFirstWT) & ","
        strSQL = strSQL & CStr(cFirstFee) & ","
        strSQL = strSQL & CStr(cSecondWT) & ","
        strSQL = strSQL & CStr(cSecondFee) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Puts the object back in the state of a new one: status New, ID -1 for no row, empty strings,
    ''' and 0 in the numeric fields, since assigning Nothing to an Integer or Decimal gives its
    ''' default.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Stat_New
        lExprFeeItemID = -1
        strExprFeeGrpNo = ""
        lMatchType = Nothing
        lValidFlag = Nothing
        strProvinceNo = ""
        strCityNo = ""
        strExprCorpNo = ""
        cFirstWT = Nothing
        cFirstFee = Nothing
        cSecondWT = Nothing
        cSecondFee = Nothing
        strFeeNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    ''' <summary>
    ''' Only Fetched moves to Modified. New stays New so the first save is still an INSERT, Modified
    ''' needs no change, and Clean stays Clean, which SaveToDB rejects.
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
