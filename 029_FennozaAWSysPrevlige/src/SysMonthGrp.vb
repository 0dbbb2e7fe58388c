' Holds one row of the SysMonthGrp table in memory and moves it to and from the database through
' G_objService, building SQL text by concatenation. Each setter that really changes a value calls
' ChangeObjStatus, so a loaded (Saved) record becomes Changed_not_Save while a new record stays
' Added_not_Save. SaveToDB reads that status to choose an INSERT, an UPDATE or nothing. LoadFromDB
' fills the fields and marks them Saved, and CopyFromDB loads a row but drops its key so the next
' save inserts a new row. The database methods report failure by returning False and adding text
' to ErrorMessage, with runtime errors caught by On Error jumps.
Imports System.Math
Imports ADODB
Imports Fennoza.CalvoBex.SysConst   '系统常数定义
Public Class SysMonthGrp
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Tracks whether the fields match the database: Added_not_Save means no row yet,
    ''' Changed_not_Save means the row exists but the fields were edited, and Saved means they
    ''' agree; SaveToDB picks its SQL from this value.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' The failure paths append ErrorToString to this text and ClearData does not reset it, so text
    ''' from an earlier failure can remain in front of newer text.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row and the WHERE key for updates. SaveToDB sets it from the insert ID,
    ''' CopyFromDB sets it to -1, and ClearData sets it to 0.
    ''' </summary>
    Private lMonthGrpIdx As Integer
    Private lMonthGrpType As Integer
    Private strDescription As String
    Private strSelectSQL As String
    Private strAttachSQL As String
    Private strFieldSum As String
    Private strFieldDate As String
    Private strFieldGrp As String
    Private strGrpCaption As String
    Private lValidFlag As Integer
    Private lGrpCaptionIdx As Integer
    Private lOrderIdx As Integer
    Private lPvValIndex As Integer
    Private lPvBitIndex As Integer
    Private lPrvFormIdx As Integer
    Private lQueryIndex As Integer
    Private lTotalRowFlag As Integer
    Private strJSFunName As String
    Private lMonthTabID As Integer
    Private strHavingSQL As String
    Private lMonCaptionIdx As Integer
    Private strMonthScript As String

    ''' <summary>
    ''' A new instance starts cleared with status Added_not_Save, so its first SaveToDB inserts a
    ''' row.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The service is kept only when it reports a live connection; otherwise G_objService keeps
        ' its previous value and False is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force any
            ' state; forcing Saved makes SaveToDB return True without writing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    Property MonthGrpIdx() As Integer
        Get
            Return lMonthGrpIdx
        End Get
        Set(ByVal Value As Integer)
            lMonthGrpIdx = Value
        End Set
    End Property
    Property MonthGrpType() As Integer
        Get
            Return lMonthGrpType
        End Get
        Set(ByVal Value As Integer)
            ' Every setter below uses this pattern: only a real change of value calls
            ' ChangeObjStatus, so assigning the same value again leaves a Saved record Saved.
            If lMonthGrpType <> Value Then
                lMonthGrpType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property Description() As String
        Get
            Return strDescription
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as an empty string, so assigning Nothing over ""
            ' counts as no change and the status stays as it is.
            If strDescription <> Value Then
                strDescription = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property SelectSQL() As String
        Get
            Return strSelectSQL
        End Get
        Set(ByVal Value As String)
            If strSelectSQL <> Value Then
                strSelectSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property AttachSQL() As String
        Get
            Return strAttachSQL
        End Get
        Set(ByVal Value As String)
            If strAttachSQL <> Value Then
                strAttachSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property FieldSum() As String
        Get
            Return strFieldSum
        End Get
        Set(ByVal Value As String)
            If strFieldSum <> Value Then
                strFieldSum = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property FieldDate() As String
        Get
            Return strFieldDate
        End Get
        Set(ByVal Value As String)
            If strFieldDate <> Value Then
                strFieldDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property FieldGrp() As String
        Get
            Return strFieldGrp
        End Get
        Set(ByVal Value As String)
            If strFieldGrp <> Value Then
                strFieldGrp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property GrpCaption() As String
        Get
            Return strGrpCaption
        End Get
        Set(ByVal Value As String)
            If strGrpCaption <> Value Then
                strGrpCaption = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property GrpCaptionIdx() As Integer
        Get
            Return lGrpCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lGrpCaptionIdx <> Value Then
                lGrpCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property PvValIndex() As Integer
        Get
            Return lPvValIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvValIndex <> Value Then
                lPvValIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property PvBitIndex() As Integer
        Get
            Return lPvBitIndex
        End Get
        Set(ByVal Value As Integer)
            If lPvBitIndex <> Value Then
                lPvBitIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property PrvFormIdx() As Integer
        Get
            Return lPrvFormIdx
        End Get
        Set(ByVal Value As Integer)
            If lPrvFormIdx <> Value Then
                lPrvFormIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property QueryIndex() As Integer
        Get
            Return lQueryIndex
        End Get
        Set(ByVal Value As Integer)
            If lQueryIndex <> Value Then
                lQueryIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property TotalRowFlag() As Integer
        Get
            Return lTotalRowFlag
        End Get
        Set(ByVal Value As Integer)
            If lTotalRowFlag <> Value Then
                lTotalRowFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property JSFunName() As String
        Get
            Return strJSFunName
        End Get
        Set(ByVal Value As String)
            If strJSFunName <> Value Then
                strJSFunName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property MonthTabID() As Integer
        Get
            Return lMonthTabID
        End Get
        Set(ByVal Value As Integer)
            If lMonthTabID <> Value Then
                lMonthTabID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property HavingSQL() As String
        Get
            Return strHavingSQL
        End Get
        Set(ByVal Value As String)
            If strHavingSQL <> Value Then
                strHavingSQL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property MonCaptionIdx() As Integer
        Get
            Return lMonCaptionIdx
        End Get
        Set(ByVal Value As Integer)
            If lMonCaptionIdx <> Value Then
                lMonCaptionIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Property MonthScript() As String
        Get
            Return strMonthScript
        End Get
        Set(ByVal Value As String)
            If strMonthScript <> Value Then
                strMonthScript = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 从数据库中装入数据
        ' 如果 lKey < 0，使用本实例中的 MonthGrpIdx
        ' 如果 lKey < 0 则返回错误,如果成功，
        ' 则 MonthGrpIdx 将改变

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lMonthGrpIdx
        End If
        ' Returns False without reading and without error text when both the argument and the
        ' stored key are negative, for example after CopyFromDB has set the key to -1.
        If lKey < 0 Then Return False

        Dim bTmp As Boolean = False

        ' The connection is checked before reading; without one the fields are cleared and the
        ' no-connection message is kept, followed by ErrorToString.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both for a missing row and for a failed read; either
            ' way control goes to L1 and the instance is cleared.
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            Else
                ' The key is taken only after a successful read; a failed load leaves the key at 0
                ' from ClearData.
                lMonthGrpIdx = lKey
                bTmp = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Saved because the fields now equal the row; any later setter change turns this into
        ' Changed_not_Save.
        lObjStatus = SysObjStatusConstants.Saved

        Return bTmp

L1:
        ' All failure paths arrive here. Fields are wiped to their defaults, including any that
        ' LoadDataFromDB had already overwritten before it failed, so no partial row remains.
        ClearData()
        strErrorMsg = strErrorMsg + CStr(ErrorToString)
        Return False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' 从数据库中装入数据
        ' 如果 lKey < 0，使用本实例中的 MonthGrpIdx
        If lKey < 0 Then
            lKey = lMonthGrpIdx
        End If
        If lKey < 0 Then Return False

        ' The fields already match row lKey, so the database is not read. As on the reload path,
        ' MonthGrpIdx is dropped and the status flips to Added_not_Save.
        If lKey = lMonthGrpIdx And lObjStatus = SysObjStatusConstants.Saved Then
            lMonthGrpIdx = -1
            lObjStatus = SysObjStatusConstants.Added_not_Save
            Return True
        End If

        ' Otherwise the row is read first and its key dropped afterwards. Example: CopyFromDB(7)
        ' on an object holding row 3 loads row 7, sets the key to -1 and the status to
        ' Added_not_Save, and the next SaveToDB inserts a new row with row 7's values.
        If Me.LoadFromDB(lKey) = True Then
            lMonthGrpIdx = -1
            lObjStatus = SysObjStatusConstants.Added_not_Save
            Return True
        Else
            ' A failed LoadFromDB has already cleared the fields, so the object is left empty with
            ' key 0.
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strInsertSQL, strUpDateSQL As String

        On Error GoTo L2

        If G_objService.DB_IsConnect Then
            ' The status alone decides the work: an unsaved record is inserted, a loaded and
            ' edited one is updated by its key, and an unchanged one returns True without touching
            ' the database.
            Select Case lObjStatus
                Case SysObjStatusConstants.Added_not_Save
                    strInsertSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the key of the new row. Any result of 0 or less
                    ' counts as a failed insert, but the key field still keeps that value.
                    lMonthGrpIdx = G_objService.DB_GetInsertID(strInsertSQL, False)
                    If lMonthGrpIdx > 0 Then
                        lObjStatus = SysObjStatusConstants.Saved
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.Changed_not_Save
                    strUpDateSQL = GetUpdateSQL()
                    ' The UPDATE rewrites every column, not only the edited ones, and uses
                    ' MonthGrpIdx as its key.
                    If G_objService.DB_ExecUpdateSQL(strUpDateSQL, False) Then
                        lObjStatus = SysObjStatusConstants.Saved
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.Saved
                    Return True
                ' Deleted, or any other status, is refused with the state error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L2
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L2
        End If
        Exit Function
L2:
        ' The current runtime error text is appended to the message set on the failing branch, so
        ' a thrown error's text is kept as well.
        strErrorMsg = strErrorMsg + CStr(ErrorToString)
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strDelSQL As String

        On Error GoTo L1

        ' Deletes the given row, or this object's own row when no key is passed. The key can name
        ' any row, not only the one loaded here.
        If lKey < 0 Then lKey = lMonthGrpIdx

        ' Only negative keys are refused. After ClearData the key is 0, which passes this check
        ' and is sent to the DELETE.
        If lKey < 0 Then
            Dim bTmp As Boolean = False
            strErrorMsg = "请输入编号!"
            Return bTmp
        End If


        Delete = False
        If G_objService.DB_IsConnect Then
            strDelSQL = "Delete From SysMonthGrp " & _
                      "Where MonthGrpIdx= " & CStr(lKey)
            ' Success depends only on DB_ExecUpdateSQL's result; this method does not check how
            ' many rows matched.
            If G_objService.DB_ExecUpdateSQL(strDelSQL, False) Then
                lObjStatus = SysObjStatusConstants.Added_not_Save
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete the instance is reset to status Added_not_Save with key 0, so
        ' a following SaveToDB inserts the cleared values as a new row.
        ClearData()
        Exit Function

L1:
        ' Unlike LoadFromDB, a failed delete does not clear the fields, so the object keeps its
        ' data and status.
        strErrorMsg = strErrorMsg + CStr(ErrorToString)
        Return False
    End Function


    ''' <summary>
    ''' Reads one row by key into the data fields but leaves lMonthGrpIdx and lObjStatus alone;
    ''' LoadFromDB sets both after this returns True.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim strSelSQL As String
        Dim rsTmp As Recordset

        On Error GoTo L0

        ' The key is an Integer formatted by CStr, so only digits and a minus sign reach the SQL
        ' text.
        strSelSQL = "Select * From SysMonthGrp Where MonthGrpIdx = " & CStr(lKey)

        rsTmp = G_objService.DB_ExecSelectSQL(strSelSQL, False)

        With rsTmp
            ' An empty recordset means no row has this key: the result is False, no error text is
            ' added, and the fields are not touched.
            If .EOF Then
                LoadDataFromDB = False
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Only the record at the cursor is read. Numeric columns go through SB_MyVal and then
            ' CInt, which rounds halves to even and raises an overflow outside the Integer range,
            ' which lands in L0; string columns go through SB_MyTrim.
            lMonthGrpType = CInt(G_objService.SB_MyVal(.Fields("MonthGrpType").Value))
            strDescription = G_objService.SB_MyTrim(.Fields("Description").Value)
            strSelectSQL = G_objService.SB_MyTrim(.Fields("SelectSQL").Value)
            strAttachSQL = G_objService.SB_MyTrim(.Fields("AttachSQL").Value)
            strFieldSum = G_objService.SB_MyTrim(.Fields("FieldSum").Value)
            strFieldDate = G_objService.SB_MyTrim(.Fields("FieldDate").Value)
            strFieldGrp = G_objService.SB_MyTrim(.Fields("FieldGrp").Value)
            strGrpCaption = G_objService.SB_MyTrim(.Fields("GrpCaption").Value)
            lValidFlag = CInt(G_objService.SB_MyVal(.Fields("ValidFlag").Value))
            lGrpCaptionIdx = CInt(G_objService.SB_MyVal(.Fields("GrpCaptionIdx").Value))
            lOrderIdx = CInt(G_objService.SB_MyVal(.Fields("OrderIdx").Value))
            lPvValIndex = CInt(G_objService.SB_MyVal(.Fields("PvValIndex").Value))
            lPvBitIndex = CInt(G_objService.SB_MyVal(.Fields("PvBitIndex").Value))
            lPrvFormIdx = CInt(G_objService.SB_MyVal(.Fields("PrvFormIdx").Value))
            lQueryIndex = CInt(G_objService.SB_MyVal(.Fields("QueryIndex").Value))
            lTotalRowFlag = CInt(G_objService.SB_MyVal(.Fields("TotalRowFlag").Value))
            strJSFunName = G_objService.SB_MyTrim(.Fields("JSFunName").Value)
            lMonthTabID = CInt(G_objService.SB_MyVal(.Fields("MonthTabID").Value))
            strHavingSQL = G_objService.SB_MyTrim(.Fields("HavingSQL").Value)
            lMonCaptionIdx = CInt(G_objService.SB_MyVal(.Fields("MonCaptionIdx").Value))
            strMonthScript = G_objService.SB_MyTrim(.Fields("MonthScript").Value)
        End With


        Exit Function

L0:
        ' A failure part way through can leave some fields already overwritten; LoadFromDB then
        ' wipes them with ClearData.
        strErrorMsg = strErrorMsg + CStr(ErrorToString)
        Return False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes all 21 data columns. Numbers go in bare through CStr; strings
    ''' go through SB_FormatSQLString and are wrapped in single quotes. For MonthGrpType 2 and key
    ''' 12 the text begins "Update SysMonthGrp Set MonthGrpType=2," and ends " Where
    ''' MonthGrpIdx=12".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmp As String

        strTmp = "Update SysMonthGrp Set "
        strTmp = strTmp & "MonthGrpType=" & CStr(lMonthGrpType) & ","
        strTmp = strTmp & "Description='" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strTmp = strTmp & "SelectSQL='" & G_objService.SB_FormatSQLString(strSelectSQL) & "',"
        strTmp = strTmp & "AttachSQL='" & G_objService.SB_FormatSQLString(strAttachSQL) & "',"
        strTmp = strTmp & "FieldSum='" & G_objService.SB_FormatSQLString(strFieldSum) & "',"
        strTmp = strTmp & "FieldDate='" & G_objService.SB_FormatSQLString(strFieldDate) & "',"
        strTmp = strTmp & "FieldGrp='" & G_objService.SB_FormatSQLString(strFieldGrp) & "',"
        strTmp = strTmp & "GrpCaption='" & G_objService.SB_FormatSQLString(strGrpCaption) & "',"
        strTmp = strTmp & "ValidFlag=" & CStr(lValidFlag) & ","
        strTmp = strTmp & "GrpCaptionIdx=" & CStr(lGrpCaptionIdx) & ","
        strTmp = strTmp & "OrderIdx=" & CStr(lOrderIdx) & ","
        strTmp = strTmp & "PvValIndex=" & CStr(lPvValIndex) & ","
        strTmp = strTmp & "PvBitIndex=" & CStr(lPvBitIndex) & ","
        strTmp = strTmp & "PrvFormIdx=" & CStr(lPrvFormIdx) & ","
        strTmp = strTmp & "QueryIndex=" & CStr(lQueryIndex) & ","
        strTmp = strTmp & "TotalRowFlag=" & CStr(lTotalRowFlag) & ","
        strTmp = strTmp & "JSFunName='" & G_objService.SB_FormatSQLString(strJSFunName) & "',"
        strTmp = strTmp & "MonthTabID=" & CStr(lMonthTabID) & ","
        strTmp = strTmp & "HavingSQL='" & G_objService.SB_FormatSQLString(strHavingSQL) & "',"
        strTmp = strTmp & "MonCaptionIdx=" & CStr(lMonCaptionIdx) & ","
        ' The last assignment has no trailing comma, so the WHERE clause can follow it directly.
        strTmp = strTmp & "MonthScript='" & G_objService.SB_FormatSQLString(strMonthScript) & "'"
        strTmp = strTmp & " Where MonthGrpIdx=" & CStr(lMonthGrpIdx)

        GetUpdateSQL = strTmp

    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. Adding a column means
    ''' editing both lists, and also GetUpdateSQL, LoadDataFromDB and ClearData. MonthGrpIdx is not
    ''' listed; SaveToDB takes the key from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmp As String

        strTmp = "Insert Into SysMonthGrp ("
        strTmp = strTmp & "MonthGrpType,"
        strTmp = strTmp & "Description,"
        strTmp = strTmp & "SelectSQL,"
        strTmp = strTmp & "AttachSQL,"
        strTmp = strTmp & "FieldSum,"
        strTmp = strTmp & "FieldDate,"
        strTmp = strTmp & "FieldGrp,"
        strTmp = strTmp & "GrpCaption,"
        strTmp = strTmp & "ValidFlag,"
        strTmp = strTmp & "GrpCaptionIdx,"
        strTmp = strTmp & "OrderIdx,"
        strTmp = strTmp & "PvValIndex,"
        strTmp = strTmp & "PvBitIndex,"
        strTmp = strTmp & "PrvFormIdx,"
        strTmp = strTmp & "QueryIndex,"
        strTmp = strTmp & "TotalRowFlag,"
        strTmp = strTmp & "JSFunName,"
        strTmp = strTmp & "MonthTabID,"
        strTmp = strTmp & "HavingSQL,"
        strTmp = strTmp & "MonCaptionIdx,"
        strTmp = strTmp & "MonthScript"
        strTmp = strTmp & ") Values("
        strTmp = strTmp & CStr(lMonthGrpType) & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDescription) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strSelectSQL) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strAttachSQL) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFieldSum) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFieldDate) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFieldGrp) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strGrpCaption) & "',"
        strTmp = strTmp & CStr(lValidFlag) & ","
        strTmp = strTmp & CStr(lGrpCaptionIdx) & ","
        strTmp = strTmp & CStr(lOrderIdx) & ","
        strTmp = strTmp & CStr(lPvValIndex) & ","
        strTmp = strTmp & CStr(lPvBitIndex) & ","
        strTmp = strTmp & CStr(lPrvFormIdx) & ","
        strTmp = strTmp & CStr(lQueryIndex) & ","
        strTmp = strTmp & CStr(lTotalRowFlag) & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strJSFunName) & "',"
        strTmp = strTmp & CStr(lMonthTabID) & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strHavingSQL) & "',"
        strTmp = strTmp & CStr(lMonCaptionIdx) & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMonthScript) & "'"
        strTmp = strTmp & ")"
        GetInsertSQL = strTmp

    End Function

    ''' <summary>
    ''' Called by the constructor, by failed loads and after successful deletes. The status becomes
    ''' Added_not_Save, so a SaveToDB after clearing inserts a row rather than updating one.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.Added_not_Save
        ' The key becomes 0 rather than -1, so LoadFromDB or Delete called with no argument after
        ' a clear use key 0 instead of returning early.
        lMonthGrpIdx = 0
        lMonthGrpType = 0
        strDescription = ""
        strSelectSQL = ""
        strAttachSQL = ""
        strFieldSum = ""
        strFieldDate = ""
        strFieldGrp = ""
        strGrpCaption = ""
        lValidFlag = 0
        lGrpCaptionIdx = 0
        lOrderIdx = 0
        lPvValIndex = 0
        lPvBitIndex = 0
        lPrvFormIdx = 0
        lQueryIndex = 0
        lTotalRowFlag = 0
        strJSFunName = ""
        ' MonthTabID is the only field reset to -1; every other number becomes 0 and every string
        ' becomes empty.
        lMonthTabID = -1
        strHavingSQL = ""
        lMonCaptionIdx = 0
        strMonthScript = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only Saved changes here, to Changed_not_Save. Added_not_Save stays so a new record is still
    ''' inserted, and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.Added_not_Save
            Case SysObjStatusConstants.Changed_not_Save
            Case SysObjStatusConstants.Saved
                lObjStatus = SysObjStatusConstants.Changed_not_Save
            Case SysObjStatusConstants.Deleted
        End Select
    End Sub
End Class
