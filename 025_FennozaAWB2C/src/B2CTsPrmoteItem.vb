' Keeps one row of the B2CTsPrmoteItem table in private fields and moves it to and from the
' database through G_objService, which SetService stores and every database method expects to be
' set. LoadFromDB reads a row by PrmoteItemID through LoadDataFromDB, SaveToDB writes the fields
' back, and Delete removes the row. A status field decides what SaveToDB does: NEW_ rows are
' inserted, CHANGED rows are updated by key, and LOADED rows are left alone. Property setters move
' a LOADED object to CHANGED through ChangeObjStatus, so the update path is only reached after a
' load or a save.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class B2CTsPrmoteItem
    Inherits SysBaseCargo

    Public Sub New()
        ' Starts every instance empty, with status NEW_, key -1 and dates at 1900-01-01, so a
        ' first SaveToDB inserts.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the new service is not connected, the current one is kept and the function returns
        ' its default False.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
    End Function

    '--------------------------------------------------------------------------'
    '               Public property list                                       '
    '--------------------------------------------------------------------------'
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force any state, for
            ' example LOADED to make SaveToDB skip writing.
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

    Public Property PrmoteItemID() As Integer
        Get
            PrmoteItemID = lPrmoteItemID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not alter status; a CHANGED object is updated at whatever row
            ' this value names when SaveToDB runs.
            lPrmoteItemID = Value
        End Set
    End Property

    Public Property PrmoteGrpNo() As String
        Get
            PrmoteGrpNo = strPrmoteGrpNo
        End Get
        Set(ByVal Value As String)
            ' Each data setter compares first, so assigning an equal value leaves a LOADED object
            ' LOADED and SaveToDB issues no update.
            If strPrmoteGrpNo <> Value Then
                strPrmoteGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MatchType() As Integer
        Get
            MatchType = lMatchType
        End Get
        Set(ByVal Value As Integer)
            If lMatchType <> Value Then
                lMatchType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PromoteCargoNo() As String
        Get
            PromoteCargoNo = strPromoteCargoNo
        End Get
        Set(ByVal Value As String)
            If strPromoteCargoNo <> Value Then
                strPromoteCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PromoteQty() As Decimal
        Get
            PromoteQty = cPromoteQty
        End Get
        Set(ByVal Value As Decimal)
            If cPromoteQty <> Value Then
                cPromoteQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidDate() As Date
        Get
            ValidDate = dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PromoteNote() As String
        Get
            PromoteNote = strPromoteNote
        End Get
        Set(ByVal Value As String)
            If strPromoteNote <> Value Then
                strPromoteNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromQty() As Decimal
        Get
            FromQty = cFromQty
        End Get
        Set(ByVal Value As Decimal)
            If cFromQty <> Value Then
                cFromQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ToQty() As Decimal
        Get
            ToQty = cToQty
        End Get
        Set(ByVal Value As Decimal)
            If cToQty <> Value Then
                cToQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '--------------------------------------------------------------------------'
    '               Public Method list                                         '
    '--------------------------------------------------------------------------'
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean

        ' A negative key falls back to the current PrmoteItemID; if that is also negative, as
        ' after ClearData, the function exits returning False without touching the data or the
        ' message.
        If lKey < 0 Then lKey = lPrmoteItemID
        If lKey < 0 Then Exit Function

        bResult = False
        If G_objService.DB_IsConnect() Then
            ' lPrmoteItemID is set only after the fields are read; on a missing row or an error
            ' the L1 path runs ClearData, which resets every field and sets the key to -1.
            If LoadDataFromDB(lKey) = True Then
                lPrmoteItemID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The reads assign fields directly rather than through setters, so nothing marks the
        ' object CHANGED during the load; LOADED is set once at the end.
        lObjStatus = SysConst.SysObjStatusConstants.LOADED
        LoadFromDB = bResult
        Exit Function

L1:
        ClearData()
        ' ErrorToString with no argument gives the text of the current runtime error, or nothing
        ' when none is pending; strErrorMsg is appended to and ClearData does not reset it, so
        ' earlier messages stay in ErrorMessage.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Makes this object an unsaved duplicate of a stored row, so the next SaveToDB inserts a
        ' new one.
        If lKey < 0 Then lKey = lPrmoteItemID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When the requested row is already loaded here, no read is needed and only the status
        ' flips to NEW_.
        If lKey = lPrmoteItemID And lObjStatus = SysConst.SysObjStatusConstants.LOADED Then
            lObjStatus = SysConst.SysObjStatusConstants.NEW_
            CopyFromDB = True
            Exit Function
        End If

        If LoadFromDB(lKey) = True Then
            ' Setting the key to -1 after loading detaches the copy from its source row, and
            ' SaveToDB later takes the new key from DB_GetInsertID. Example: CopyFromDB(7) loads
            ' row 7, then holds its values with key -1 and status NEW_.
            lPrmoteItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.NEW_
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            ' Status chooses the statement: NEW_ inserts, CHANGED updates by lPrmoteItemID, and
            ' LOADED has nothing to write but still returns True; any other value, such as
            ' UNKNOWN, fails.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.NEW_
                    strSQL = GetInsertSQL()
                    ' The returned id becomes the key; a value of 0 or less is treated as failure
                    ' and leaves status NEW_, so a retry inserts again.
                    lPrmoteItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPrmoteItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.CHANGED
                    strSQL = GetUpdateSQL()
                    ' Success returns the object to LOADED, so later setter calls mark it CHANGED
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.LOADED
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
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean
        Dim strSQL As String

        ' Without a usable key the method stops before any database work and returns False with a
        ' message.
        If lKey < 0 Then lKey = lPrmoteItemID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From B2CTsPrmoteItem Where PrmoteItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Status becomes NEW_ and ClearData below resets every field and the key, even
                ' when lKey named a different row than the one this object holds; a later SaveToDB
                ' would therefore insert.
                lObjStatus = SysConst.SysObjStatusConstants.NEW_
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Delete = bResult

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function


    '--------------------------------------------------------------------------'
    '               Private method list                                        '
    '--------------------------------------------------------------------------'
	'''<summary>
	'''	根据指定的编号，装载数据
	'''</summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rs As ADODB.Recordset
        Dim bResult As Boolean

        ' Reads the row whose PrmoteItemID equals lKey; on no match the recordset is closed and
        ' the function returns its default False.
        rs = G_objService.DB_ExecSelectSQL("Select * From B2CTsPrmoteItem Where PrmoteItemID = " & lKey, False)
        If rs.EOF = True Then
            bResult = False
            rs.Close()
            Exit Function
        End If
        bResult = True
        ' Each column passes through the service helpers before conversion, with CInt for the two
        ' integer fields and CDec for the three quantities; fields are set directly, not through
        ' the property setters.
        strPrmoteGrpNo = G_objService.SB_MyTrim(rs("PrmoteGrpNo").Value)
        lMatchType = CInt(G_objService.SB_MyVal(rs("MatchType").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rs("ValidFlag").Value))
        strPromoteCargoNo = G_objService.SB_MyTrim(rs("PromoteCargoNo").Value)
        cPromoteQty = CDec(G_objService.SB_MyVal(rs("PromoteQty").Value))
        dtValidDate = G_objService.DB_MyDate(rs("ValidDate").Value)
        strPromoteNote = G_objService.SB_MyTrim(rs("PromoteNote").Value)
        dtValidFromDate = G_objService.DB_MyDate(rs("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(rs("ValidToDate").Value)
        cFromQty = CDec(G_objService.SB_MyVal(rs("FromQty").Value))
        cToQty = CDec(G_objService.SB_MyVal(rs("ToQty").Value))

        LoadDataFromDB = bResult
        rs.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one Update statement that sets all eleven data columns and is keyed by lPrmoteItemID;
    ''' text goes through SB_FormatSQLString inside quotes, dates use the yyyy-MM-dd HH:mm:ss form,
    ''' and numbers are written bare. Example: with key 12 and cleared fields it ends
    ''' ValidToDate='1900-01-01 00:00:00',FromQty=0,ToQty=0 Where PrmoteItemID=12.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update B2CTsPrmoteItem Set "
        strSQL = strSQL & "PrmoteGrpNo='" & G_objService.SB_FormatSQLString(strPrmoteGrpNo) & "',"
        strSQL = strSQL & "MatchType=" & lMatchType & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "PromoteCargoNo='" & G_objService.SB_FormatSQLString(strPromoteCargoNo) & "',"
        strSQL = strSQL & "PromoteQty=" & cPromoteQty & ","
        strSQL = strSQL & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PromoteNote='" & G_objService.SB_FormatSQLString(strPromoteNote) & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FromQty=" & cFromQty & ","
        strSQL = strSQL & "ToQty=" & cToQty & ""
        strSQL = strSQL & " Where PrmoteItemID=" & lPrmoteItemID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list must stay in the same order, and PrmoteItemID is in
    ''' neither because SaveToDB takes the new key from DB_GetInsertID; a new field needs this
    ''' method, GetUpdateSQL, LoadDataFromDB and ClearData changed together.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into B2CTsPrmoteItem ("
        strSQL = strSQL & "PrmoteGrpNo,"
        strSQL = strSQL & "MatchType,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "PromoteCargoNo,"
        strSQL = strSQL & "PromoteQty,"
        strSQL = strSQL & "ValidDate,"
        strSQL = strSQL & "PromoteNote,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "FromQty,"
        strSQL = strSQL & "ToQty"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrmoteGrpNo) & "',"
        strSQL = strSQL & "" & lMatchType & ","
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromoteCargoNo) & "',"
        strSQL = strSQL & "" & cPromoteQty & ","
        strSQL = strSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPromoteNote) & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & cFromQty & ","
        strSQL = strSQL & "" & cToQty & ""
        strSQL = strSQL & ")"


        GetInsertSQL = strSQL
    End Function

	'''<summary>
	'''	清除当前数据
	'''</summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to the state New creates: status NEW_, key -1, empty strings, zero numbers and
        ' 1900-01-01 dates, leaving strErrorMsg as it is. LoadFromDB and Delete rely on the -1
        ' key, so later calls made without a key exit early.
        lObjStatus = SysConst.SysObjStatusConstants.NEW_
        lPrmoteItemID = -1
        strPrmoteGrpNo = ""
        lMatchType = 0
        lValidFlag = 0
        strPromoteCargoNo = ""
        cPromoteQty = 0
        dtValidDate = CDate("1900-01-01")
        strPromoteNote = ""
        dtValidFromDate = CDate("1900-01-01")
        dtValidToDate = CDate("1900-01-01")
        cFromQty = 0
        cToQty = 0
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only LOADED moves to CHANGED; NEW_ stays NEW_ so an unsaved object is still inserted,
        ' and CHANGED and UNKNOWN are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NEW_
            Case SysConst.SysObjStatusConstants.CHANGED
            Case SysConst.SysObjStatusConstants.LOADED
                lObjStatus = SysConst.SysObjStatusConstants.CHANGED
            Case SysConst.SysObjStatusConstants.UNKNOWN
        End Select
    End Sub

#Region "Class Member Variable"
    ''' <summary>
    ''' Holds a SysObjStatusConstants value such as NEW_, LOADED or CHANGED, which decides the
    ''' statement SaveToDB issues.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means no stored row; positive values come from the database on load or insert.
    ''' </summary>
    Private lPrmoteItemID As Integer
    Private strPrmoteGrpNo As String
    Private lMatchType As Integer
    Private lValidFlag As Integer
    Private strPromoteCargoNo As String
    Private cPromoteQty As Decimal
    Private dtValidDate As Date
    Private strPromoteNote As String
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    Private cFromQty As Decimal
    Private cToQty As Decimal
#End Region

End Class
