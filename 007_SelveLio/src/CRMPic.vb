' Holds one row of the CRMPic table in memory and moves it to and from the database through
' G_objService. LoadFromDB reads a row by OrderPicID into the private fields, and SaveToDB writes
' them back. Delete removes a row by key, and ClearData resets the object to a blank new record.
' The lObjStatus field ties these together. The data setters move a saved object to sysCHANGED,
' and SaveToDB uses the status to choose between an insert, an update or no work. G_objService
' must hold a connected server, which SetService can assign, before any database method runs.
' Error paths append their text to strErrorMsg.
Imports ADODB
Imports CalvoBex

Public Class CRMPic
    Inherits SysBaseCargo
#Region " Propertys "
    '**************************************************************************
    '文件属性字段的定义,由这个类的实例拥有
    '*************************************************************************
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants          ' 状态
    ''' <summary>
    ''' The error paths add to this text rather than replace it. Messages from several failed calls
    ''' pile up until a caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row. It is -1 while the object has no row, is filled from DB_GetInsertID after an
    ''' insert, and is the Where value for updates.
    ''' </summary>
    Private lOrderPicID As Integer  '关联单据的照片
    Private strCRMBaseNo As String
    Private strCRMContactNo As String
    Private strCRMAgreementNo As String
    Private strCRMProObjectNo As String
    Private strPicDocumentNo As String
    Private strPicFileName As String
    Private strPicPath As String
    Private strPicNote As String
    ''' <summary>
    ''' Written to SQL as text in the form yyyy-MM-dd HH:mm:ss, using a 24-hour clock.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' PicSize and the two type fields are the only numeric columns. They go into the SQL unquoted.
    ''' </summary>
    Private dPicSize As Double
    Private lPicFromType As Integer
    Private lPicShowType As Integer
    ''' <summary>
    ''' Latitude and longitude are kept as strings and quoted in the SQL like the other text
    ''' columns.
    ''' </summary>
    Private strPicLatitude As String
    Private strPicLongitude As String
    Private strPicLocation As String
    Private strQuotedPriceCode As String
    Private strVisitcode As String

#End Region

    Public Sub New()
        ' Goes through ClearData, so a fresh object has key -1, empty text fields and status
        ' sysNEW.
        Call SetDefaultNew()
    End Sub

#Region "  Propertys 属性 "

    ''' <summary>
    ''' Only takes a server whose DB_IsConnect returns True. Otherwise G_objService keeps its old
    ''' value and the result is False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants         ' 状态
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus. A caller can set sysNEW or
            ' sysCHANGED here to steer what the next SaveToDB runs.
            If (lObjStatus <> Value) Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    Public Property OrderPicID() As Integer
        Get
            Return lOrderPicID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object changed. On a sysSAVED object the next
            ' SaveToDB writes nothing, and on a sysCHANGED one the update targets the new key.
            lOrderPicID = Value
        End Set
    End Property
    Public Property CRMBaseNo() As String
        Get
            Return strCRMBaseNo
        End Get
        Set(ByVal Value As String)
            ' Like every data setter below, it stores the value and calls ChangeObjStatus only
            ' when the value differs. Assigning the value a loaded object already holds leaves it
            ' sysSAVED, so no update is issued. VB string comparison treats Nothing and "" as
            ' equal, so setting Nothing over an empty field does nothing.
            If (strCRMBaseNo <> Value) Then
                strCRMBaseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMContactNo() As String
        Get
            Return strCRMContactNo
        End Get
        Set(ByVal Value As String)
            If (strCRMContactNo <> Value) Then
                strCRMContactNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMAgreementNo() As String
        Get
            Return strCRMAgreementNo
        End Get
        Set(ByVal Value As String)
            If (strCRMAgreementNo <> Value) Then
                strCRMAgreementNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CRMProObjectNo() As String
        Get
            Return strCRMProObjectNo
        End Get
        Set(ByVal Value As String)
            If (strCRMProObjectNo <> Value) Then
                strCRMProObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicDocumentNo() As String
        Get
            Return strPicDocumentNo
        End Get
        Set(ByVal Value As String)
            If (strPicDocumentNo <> Value) Then
                strPicDocumentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicFileName() As String
        Get
            Return strPicFileName
        End Get
        Set(ByVal Value As String)
            If (strPicFileName <> Value) Then
                strPicFileName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicPath() As String
        Get
            Return strPicPath
        End Get
        Set(ByVal Value As String)
            If (strPicPath <> Value) Then
                strPicPath = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicNote() As String
        Get
            Return strPicNote
        End Get
        Set(ByVal Value As String)
            If (strPicNote <> Value) Then
                strPicNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared exactly, so a value that differs only in its time part still
            ' marks the object changed.
            If (dtMakingDate <> Value) Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If (strMakingPersonNo <> Value) Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicSize() As Double
        Get
            Return dPicSize
        End Get
        Set(ByVal Value As Double)
            ' An exact Double comparison: any change in value, however small, counts as a change.
            If (dPicSize <> Value) Then
                dPicSize = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicFromType() As Integer
        Get
            Return lPicFromType
        End Get
        Set(ByVal Value As Integer)
            If (lPicFromType <> Value) Then
                lPicFromType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicShowType() As Integer
        Get
            Return lPicShowType
        End Get
        Set(ByVal Value As Integer)
            If (lPicShowType <> Value) Then
                lPicShowType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicLatitude() As String
        Get
            Return strPicLatitude
        End Get
        Set(ByVal Value As String)
            If (strPicLatitude <> Value) Then
                strPicLatitude = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicLongitude() As String
        Get
            Return strPicLongitude
        End Get
        Set(ByVal Value As String)
            If (strPicLongitude <> Value) Then
                strPicLongitude = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicLocation() As String
        Get
            Return strPicLocation
        End Get
        Set(ByVal Value As String)
            If (strPicLocation <> Value) Then
                strPicLocation = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property QuotedPriceCode() As String
        Get
            Return strQuotedPriceCode
        End Get
        Set(ByVal Value As String)
            If (strQuotedPriceCode <> Value) Then
                strQuotedPriceCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Visitcode() As String
        Get
            Return strVisitcode
        End Get
        Set(ByVal Value As String)
            If (strVisitcode <> Value) Then
                strVisitcode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
#End Region

    '**************************************************************************
    '从数据库中加载数据
    '*************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorPart
        ' A negative key means no key was passed, so the current OrderPicID is used. A new object
        ' still has -1 there and returns False without touching the error text.
        If (lKey < 0) Then
            lKey = lOrderPicID
        End If
        If (lKey < 0) Then Return False
        LoadFromDB = False
        If (G_objService.DB_IsConnect()) Then
            ' LoadDataFromDB fills the fields itself, and the key is stored again here only after
            ' it reports success.
            If (LoadDataFromDB(lKey)) Then
                lOrderPicID = lKey
                LoadFromDB = True
            Else
                ' A missing row or a failed read takes the same path as a lost connection.
                GoTo ErrorPart
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorPart
        End If
        ' The row was written to the fields without the setters, so nothing raised the status
        ' during loading. Setting sysSAVED here makes a later SaveToDB a no-op until a setter
        ' changes something.
        lObjStatus = SysConst.SysObjStatusConstants.sysSAVED
        Exit Function
ErrorPart:
        ' A failed load wipes the fields rather than keeping what the object held before. The
        ' caller is left with a blank sysNEW object with key -1.
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '**************************************************************************
    '从数据库中加载与内存中的数据不相同的数据(如果内存数据是新的))
    '*************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Falls back to the current key the same way as LoadFromDB. A negative result returns
        ' False.
        If lKey < 0 Then
            lKey = lOrderPicID
        End If
        If (lKey < 0) Then Return False

        ' Same key and already saved means memory already holds that row, so it flips to sysNEW
        ' with lOrderPicID -1 without a reload. The next SaveToDB inserts a copy and sets
        ' lOrderPicID to the new ID. A sysCHANGED object with the same key is reloaded instead,
        ' which discards its unsaved edits.
        If (lKey = lOrderPicID And lObjStatus = SysConst.SysObjStatusConstants.sysSAVED) Then
            lOrderPicID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysNEW
            Return True
        Else
            ' A different key, or a same key that is not sysSAVED, loads the row and then detaches
            ' it. For example, CopyFromDB(42) on an object holding row 7 reads row 42, then sets
            ' key -1 and sysNEW, so SaveToDB inserts a second copy of row 42.
            If LoadFromDB(lKey) Then
                lOrderPicID = -1
                lObjStatus = SysConst.SysObjStatusConstants.sysNEW
                Return True
            Else
                ' LoadFromDB has already cleared the fields on failure, so the object is blank
                ' here.
                Return False
            End If
        End If
    End Function

    '**************************************************************************
    '保存到数据库
    '*************************************************************************
    Public Function SaveToDB() As Boolean
        On Error GoTo ERRORPART
        Dim strSQL As String

        If (G_objService.DB_IsConnect()) Then
            ' The status picks the SQL. A new object is inserted, a changed one is updated by key,
            ' and a saved one needs nothing.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysNEW
                    strSQL = GetInsertSQL()
                    ' The returned ID goes straight into the key, and only a positive value counts
                    ' as success. A zero or negative result stays in lOrderPicID while the error
                    ' path runs, and the status stays sysNEW.
                    lOrderPicID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lOrderPicID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysSAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ERRORPART
                    End If
                Case SysConst.SysObjStatusConstants.sysCHANGED
                    ' The update's Where clause uses lOrderPicID, so the key must still point at
                    ' the loaded row.
                    strSQL = GetUpdateSQL()
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sysSAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ERRORPART
                    End If
                Case SysConst.SysObjStatusConstants.sysSAVED
                    ' Nothing has changed since the last load or save, so the method returns True
                    ' without running any SQL.
                    SaveToDB = True
                Case Else
                    ' sysDELETED and any other status land here, so a deleted object cannot be
                    ' saved without resetting its status first.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ERRORPART
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ERRORPART
        End If
        Exit Function
ERRORPART:
        ' Any runtime error, or a GoTo from the branches above, ends here with the status left as
        ' it was.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    '**************************************************************************
    '删除
    '*************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ERRORPART
        Dim strSQL As String

        ' Uses the current key when none is passed. A new object with -1 fails with a message
        ' before any SQL is sent.
        If (lKey < 0) Then
            lKey = lOrderPicID
        End If
        If (lKey < 0) Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        Delete = False
        If (G_objService.DB_IsConnect()) Then
            ' Deletes by the key passed in. This can be a different row from the one the object
            ' holds.
            strSQL = "Delete From CRMPic Where OrderPicID= " & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                lObjStatus = SysConst.SysObjStatusConstants.sysDELETED
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' A failed delete leaves the fields and status as they were.
                GoTo ERRORPART
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ERRORPART
        End If
        ' After a successful delete, ClearData resets the key to -1 and the status to sysNEW,
        ' replacing the sysDELETED set above. A later SaveToDB on this object would insert the
        ' blank fields as a new row.
        Call ClearData()
        Exit Function
ERRORPART:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '**************************************************************************
    '从数据库中加载数据
    '*************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Worker for LoadFromDB. It returns True only when a row with this key exists and every
        ' field read succeeds.
        On Error GoTo ERRORPART
        Dim user As Recordset
        Dim strSQL As String
        strSQL = "Select * From CRMPic Where OrderPicID = " & lKey

        user = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' EOF on the first read means no row has that key. The recordset is closed before the
        ' early return so it is not left open.
        If (user.EOF) Then
            LoadDataFromDB = False
            user.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Fields are assigned directly, bypassing the property setters, so ChangeObjStatus never
        ' runs during a load. Numbers go through SB_MyVal, text through SB_MyTrim and the date
        ' through DB_MyDate.
        lOrderPicID = G_objService.SB_MyVal(user.Fields("OrderPicID").Value)
        strCRMBaseNo = G_objService.SB_MyTrim(user.Fields("CRMBaseNo").Value)
        strCRMContactNo = G_objService.SB_MyTrim(user.Fields("CRMContactNo").Value)
        strCRMAgreementNo = G_objService.SB_MyTrim(user.Fields("CRMAgreementNo").Value)
        strCRMProObjectNo = G_objService.SB_MyTrim(user.Fields("CRMProObjectNo").Value)
        strPicDocumentNo = G_objService.SB_MyTrim(user.Fields("PicDocumentNo").Value)
        strPicFileName = G_objService.SB_MyTrim(user.Fields("PicFileName").Value)
        strPicPath = G_objService.SB_MyTrim(user.Fields("PicPath").Value)
        strPicNote = G_objService.SB_MyTrim(user.Fields("PicNote").Value)
        dtMakingDate = G_objService.DB_MyDate(user.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(user.Fields("MakingPersonNo").Value)
        dPicSize = G_objService.SB_MyVal(user.Fields("PicSize").Value)
        lPicFromType = G_objService.SB_MyVal(user.Fields("PicFromType").Value)
        lPicShowType = G_objService.SB_MyVal(user.Fields("PicShowType").Value)
        strPicLatitude = G_objService.SB_MyTrim(user.Fields("PicLatitude").Value)
        strPicLongitude = G_objService.SB_MyTrim(user.Fields("PicLongitude").Value)
        strPicLocation = G_objService.SB_MyTrim(user.Fields("PicLocation").Value)
        strQuotedPriceCode = G_objService.SB_MyTrim(user.Fields("QuotedPriceCode").Value)
        strVisitcode = G_objService.SB_MyTrim(user.Fields("Visitcode").Value)
        ' Only the first row is read. The key comes from the Where clause on OrderPicID.
        user.Close()
        Exit Function
ERRORPART:
        ' The recordset may be Nothing if the select itself failed, or already closed. It is
        ' closed here only when it is still open.
        If Not user Is Nothing AndAlso user.State = ADODB.ObjectStateEnum.adStateOpen Then user.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds an Update that sets all 18 data columns from the fields, with OrderPicID used only in
    ''' the Where clause. Text goes through SB_FormatSQLString inside single quotes, the date is
    ''' formatted, and numbers are appended bare.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update CRMPic Set "
        strSQL += "CRMBaseNo='" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL += "CRMContactNo='" & G_objService.SB_FormatSQLString(strCRMContactNo) & "',"
        strSQL += "CRMAgreementNo='" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL += "CRMProObjectNo='" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL += "PicDocumentNo='" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        strSQL += "PicFileName='" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        strSQL += "PicPath='" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        strSQL += "PicNote='" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        ' The date is quoted text in a fixed year-month-day, 24-hour layout, the same as in
        ' GetInsertSQL.
        strSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The & operator turns the numbers into text, so these three columns appear unquoted.
        strSQL += "PicSize=" & dPicSize & ","
        strSQL += "PicFromType=" & lPicFromType & ","
        strSQL += "PicShowType=" & lPicShowType & ","
        strSQL += "PicLatitude='" & G_objService.SB_FormatSQLString(strPicLatitude) & "',"
        strSQL += "PicLongitude='" & G_objService.SB_FormatSQLString(strPicLongitude) & "',"
        strSQL += "PicLocation='" & G_objService.SB_FormatSQLString(strPicLocation) & "',"
        strSQL += "QuotedPriceCode='" & G_objService.SB_FormatSQLString(strQuotedPriceCode) & "',"
        strSQL += "Visitcode='" & G_objService.SB_FormatSQLString(strVisitcode) & "'"
        ' The key decides which row is updated, so OrderPicID must be set from a load or an insert
        ' before this runs.
        strSQL += " Where OrderPicID=" & lOrderPicID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an Insert for the same 18 columns as GetUpdateSQL. OrderPicID is left out, and
    ''' SaveToDB takes the new key from DB_GetInsertID. The column names and the values below must
    ''' stay in the same order, because they are matched by position.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into CRMPic ("
        strSQL += "CRMBaseNo,"
        strSQL += "CRMContactNo,"
        strSQL += "CRMAgreementNo,"
        strSQL += "CRMProObjectNo,"
        strSQL += "PicDocumentNo,"
        strSQL += "PicFileName,"
        strSQL += "PicPath,"
        strSQL += "PicNote,"
        strSQL += "MakingDate,"
        strSQL += "MakingPersonNo,"
        strSQL += "PicSize,"
        strSQL += "PicFromType,"
        strSQL += "PicShowType,"
        strSQL += "PicLatitude,"
        strSQL += "PicLongitude,"
        strSQL += "PicLocation,"
        strSQL += "QuotedPriceCode,"
        strSQL += "Visitcode"
        ' The values follow in the same order as the columns above, with the same quoting rules as
        ' the update.
        strSQL += ") Values("
        strSQL += "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCRMContactNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCRMAgreementNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strCRMProObjectNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        strSQL += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The empty string in front only forces the number to text. No quotes are added.
        strSQL += "" & dPicSize & ","
        strSQL += "" & lPicFromType & ","
        strSQL += "" & lPicShowType & ","
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicLatitude) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicLongitude) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strPicLocation) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strQuotedPriceCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strVisitcode) & "'"
        strSQL += ")"
        Return strSQL
    End Function

    '**************************************************************************
    '清除自己
    '*************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Every reset lands at sysNEW. This runs from the constructor, after a failed LoadFromDB
        ' and after a successful Delete, so a following SaveToDB inserts.
        lObjStatus = SysConst.SysObjStatusConstants.sysNEW

        ' -1 is the no-row marker that LoadFromDB, CopyFromDB and Delete test with a key below
        ' zero.
        lOrderPicID = -1
        strCRMBaseNo = ""
        strCRMContactNo = ""
        strCRMAgreementNo = ""
        strCRMProObjectNo = ""
        strPicDocumentNo = ""
        strPicFileName = ""
        strPicPath = ""
        strPicNote = ""
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dPicSize = 0.0
        lPicFromType = 0
        lPicShowType = 0
        strPicLatitude = ""
        strPicLongitude = ""
        strPicLocation = ""
        strQuotedPriceCode = ""
        strVisitcode = ""
    End Sub

    '**************************************************************************
    '初始化自己私有变量
    '*************************************************************************
    Private Sub SetDefaultNew()
        ' Shared start state is kept in ClearData, so the constructor and a reset give the same
        ' field values.
        Call ClearData()
    End Sub

    '**************************************************************************
    '改变自己的对象状态
    '*************************************************************************
    Private Sub ChangeObjStatus()
        ' Only sysSAVED becomes sysCHANGED. A sysNEW object stays new, so edits made before the
        ' first save still insert, and sysCHANGED and sysDELETED are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sysNEW
            Case SysConst.SysObjStatusConstants.sysCHANGED
            Case SysConst.SysObjStatusConstants.sysSAVED
                lObjStatus = SysConst.SysObjStatusConstants.sysCHANGED
            Case SysConst.SysObjStatusConstants.sysDELETED
        End Select
    End Sub
End Class
