' Maps one row of the SysWarningFormPic table, a picture attached to a warning form, onto private
' fields, and loads, copies, inserts, updates and deletes that row through the service object in
' G_objService, which SetService assigns. The status in lObjStatus decides what SaveToDB does:
' ObjNew inserts, ObjChange updates and ObjSaved skips the database. Property setters move a saved
' object to ObjChange only when a value really differs. Loading fills the fields directly and then
' marks the object saved. Failures do not throw; each path appends text to the error message and
' returns False.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports ADODB

Public Class SysWarningFormPic
    Inherits SysBaseCargo

    ''' <summary>
    ''' ClearData sets ObjNew, a successful load or save sets ObjSaved, and a changing setter turns
    ''' ObjSaved into ObjChange. ChangeObjStatus leaves ObjCopy as it is, and SaveToDB rejects it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '数据对象的状态
    ''' <summary>
    ''' Failure paths append to this text rather than replacing it, and nothing in the class clears
    ''' it, not even ClearData. A caller that wants only the latest error must reset ErrorMessage
    ''' before the call.
    ''' </summary>
    Private strErrorMsg As String

    '各数据对象的变量，字段定义 1 --------------------变量定义开始

    Private lWarningFormPicID As Integer '报警单图片ID
    Private lWarningFormID As Integer '报警单ID
    Private strPicDocumentNo As String '图片文档编号
    Private strPicFileName As String '图片文件名
    Private strPicPath As String '图片路径
    Private strPicNote As String '图片说明
    Private strPicSize As String '图片大小
    ''' <summary>
    ''' ClearData sets 1900-01-01 when there is no date, and inserts and updates write that value as
    ''' it stands.
    ''' </summary>
    Private dtMakingDate As Date '制单日期
    Private strMakingPersonNo As String '制单人编号

    '各数据对象的变量，字段定义 1 --------------------变量定义结束

    Public Sub New()
        ' A new object starts as ObjNew with ID -1, so its first SaveToDB inserts a row.
        Call SetDefaultNew()
    End Sub

    '对象信息的属性和函数部分
    '------------------------
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is kept only if it is connected. When this returns False, the service set
        ' earlier stays in use.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            Dim lNewStatus As CalvoBex.SysConst.SysObjStatusConstants

            lNewStatus = Value
            ' The setter performs no checks, so a caller can force any status, for example
            ' ObjChange to make SaveToDB rewrite an unchanged row.
            If lObjStatus <> lNewStatus Then
                lObjStatus = lNewStatus
            End If
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property

    '增加查询/修改属性，字段定义 2 ------------------------属性定义开始

    Public Property WarningFormPicID() As Integer '报警单图片ID
        Get
            WarningFormPicID = lWarningFormPicID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not flag a change, yet GetUpdateSQL uses this ID
            ' in its Where clause, so changing it redirects the next update to another row.
            lWarningFormPicID = Value
        End Set
    End Property
    Public Property WarningFormID() As Integer '报警单ID
        Get
            WarningFormID = lWarningFormID
        End Get
        Set(ByVal Value As Integer)
            ' A change is flagged only when the new value differs, so setting the same value keeps
            ' an ObjSaved object saved and SaveToDB skips the database.
            If lWarningFormID <> Value Then
                lWarningFormID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicDocumentNo() As String '图片文档编号
        Get
            PicDocumentNo = strPicDocumentNo
        End Get
        Set(ByVal Value As String)
            ' With VB string comparison, Nothing and an empty string compare equal, so assigning
            ' Nothing to an empty field does not flag a change.
            If strPicDocumentNo <> Value Then
                strPicDocumentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicFileName() As String '图片文件名
        Get
            PicFileName = strPicFileName
        End Get
        Set(ByVal Value As String)
            If strPicFileName <> Value Then
                strPicFileName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicPath() As String '图片路径
        Get
            PicPath = strPicPath
        End Get
        Set(ByVal Value As String)
            If strPicPath <> Value Then
                strPicPath = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicNote() As String '图片说明
        Get
            PicNote = strPicNote
        End Get
        Set(ByVal Value As String)
            If strPicNote <> Value Then
                strPicNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PicSize() As String '图片大小
        Get
            PicSize = strPicSize
        End Get
        Set(ByVal Value As String)
            If strPicSize <> Value Then
                strPicSize = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date '制单日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String '制单人编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '各数据对象的变量，字段定义 2 --------------------属性定义结束

    '对象信息的属性和函数部分
    '------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle
        ' The default of -1 means "reload the current ID". If the ID is still negative, the
        ' function returns False with no message and leaves the fields untouched.
        If lKey < 0 Then lKey = lWarningFormPicID
        If lKey < 0 Then Exit Function

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields without the setters, so the status is not touched
            ' until the success line below sets ObjSaved.
            If LoadDataFromDB(lKey) Then
                lWarningFormPicID = lKey
                LoadFromDB = True
            Else
                ' A missing row ends here as well, so the object is cleared to an empty ObjNew
                ' object and the function returns False.
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjSaved
        Exit Function
ErrorHandle:
        ' On any failure the previous contents are discarded: the ID becomes -1 and the status
        ' becomes ObjNew.
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' The ID falls back to the current one as in LoadFromDB, and a negative result returns
        ' False.
        If lKey < 0 Then lKey = lWarningFormPicID
        If lKey < 0 Then
            Exit Function
        End If

        ' The object already holds this saved row, so nothing is reloaded; ID -1 and ObjNew
        ' make the next save insert a copy.
        If lKey = lWarningFormPicID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjSaved Then
            lWarningFormPicID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
            Return True
        Else
            ' For another key the row is loaded first and then detached. If loading fails,
            ' LoadFromDB has already cleared the object. For example, a saved object with ID 12
            ' and CopyFromDB(12) ends with ID -1 and ObjNew, and the next SaveToDB inserts a
            ' second row with a new ID.
            If LoadFromDB(lKey) Then
                lWarningFormPicID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                Return True
            Else
                Return False
            End If
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle
        Dim sSQLString As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                    sSQLString = GetInsertSQL()
                    ' The insert returns the key the database assigned. Only a value above 0
                    ' counts as success.
                    lWarningFormPicID = G_objService.DB_GetInsertID(sSQLString, False)
                    If lWarningFormPicID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                ' The update writes every column, not only the ones whose setters fired.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjChange
                    sSQLString = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(sSQLString, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing has changed since the last load or save, so the call succeeds without
                ' touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjSaved
                    SaveToDB = True
                ' ObjCopy or any other status fails here without writing anything.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle
        Dim sSQLString As String
        ' The key may differ from this object's ID. The given row is deleted, but on success this
        ' object is still cleared by the ClearData call that follows.
        If lKey < 0 Then lKey = lWarningFormPicID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect Then
            sSQLString = "Delete From SysWarningFormPic Where WarningFormPicID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQLString, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Clearing leaves ObjNew and ID -1, so a later SaveToDB on this object inserts a new row
        ' instead of updating the deleted one.
        Call ClearData()
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    '对象信息的属性和函数部分
    '------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim sSQLString As String, objRS As Recordset

        ' The key is an Integer, so only its digits go into the query.
        sSQLString = "Select * From SysWarningFormPic Where WarningFormPicID = " & lKey
        objRS = G_objService.DB_ExecSelectSQL(sSQLString, False)
        ' An empty result means no row has that key. The function returns False without adding a
        ' message, and LoadFromDB then clears the object.
        If objRS.EOF Then
            LoadDataFromDB = False
            objRS.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        '报警单图片，变量字段对应的赋值语句 7 --------------------变量开始

        lWarningFormPicID = G_objService.SB_MyVal(objRS.Fields("WarningFormPicID").Value) '报警单图片ID
        lWarningFormID = G_objService.SB_MyVal(objRS.Fields("WarningFormID").Value) '报警单ID
        strPicDocumentNo = G_objService.SB_MyTrim(objRS.Fields("PicDocumentNo").Value) '图片文档编号
        strPicFileName = G_objService.SB_MyTrim(objRS.Fields("PicFileName").Value) '图片文件名
        strPicPath = G_objService.SB_MyTrim(objRS.Fields("PicPath").Value) '图片路径
        strPicNote = G_objService.SB_MyTrim(objRS.Fields("PicNote").Value) '图片说明
        strPicSize = G_objService.SB_MyTrim(objRS.Fields("PicSize").Value) '图片大小
        dtMakingDate = G_objService.DB_MyDate(objRS.Fields("MakingDate").Value) '制单日期
        strMakingPersonNo = G_objService.SB_MyTrim(objRS.Fields("MakingPersonNo").Value) '制单人编号

        '报警单图片，变量字段对应的赋值语句 7 --------------------变量结束

        objRS.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open, so a failure before or
        ' after opening does not leave it open.
        If Not objRS Is Nothing AndAlso objRS.State = ADODB.ObjectStateEnum.adStateOpen Then objRS.Close()
        Exit Function
    End Function
    ''' <summary>
    ''' Builds one statement that sets all columns from the fields. String values are passed through
    ''' SB_FormatSQLString and quoted, and the number goes in unquoted. For example, WarningFormID 3
    ''' and ID 12 give "Update SysWarningFormPic Set WarningFormID=3,PicDocumentNo='…',… Where
    ''' WarningFormPicID=12".
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim sSQLString As String

        sSQLString = "Update SysWarningFormPic Set "

        '报警单图片，增加SQL到 SQLString 8 --------------------SQL语句开始

        sSQLString = sSQLString & "WarningFormID=" & lWarningFormID & ","
        sSQLString = sSQLString & "PicDocumentNo='" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        sSQLString = sSQLString & "PicFileName='" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        sSQLString = sSQLString & "PicPath='" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        sSQLString = sSQLString & "PicNote='" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        sSQLString = sSQLString & "PicSize='" & G_objService.SB_FormatSQLString(strPicSize) & "',"
        ' The date is written as text in a fixed pattern. The ClearData default becomes
        ' '1900-01-01 00:00:00'.
        sSQLString = sSQLString & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQLString = sSQLString & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        '报警单图片，增加SQL到 SQLString 8 --------------------SQL语句结束

        sSQLString = sSQLString & " Where WarningFormPicID=" & lWarningFormPicID

        GetUpdateSQL = sSQLString
    End Function
    ''' <summary>
    ''' WarningFormPicID is left out because the database assigns it and SaveToDB reads it back
    ''' through DB_GetInsertID. The column list and the value list below must stay in the same
    ''' order.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim sSQLString As String

        sSQLString = "Insert Into SysWarningFormPic ("

        '报警单图片，增加字段名称到 SQLString 9 --------------------字段开始

        sSQLString = sSQLString & "WarningFormID,"
        sSQLString = sSQLString & "PicDocumentNo,"
        sSQLString = sSQLString & "PicFileName,"
        sSQLString = sSQLString & "PicPath,"
        sSQLString = sSQLString & "PicNote,"
        sSQLString = sSQLString & "PicSize,"
        sSQLString = sSQLString & "MakingDate,"
        sSQLString = sSQLString & "MakingPersonNo"

        '报警单图片，增加字段名称到 SQLString 9 --------------------字段结束

        sSQLString = sSQLString & ") Values("

        '报警单图片，增加字段内容到 SQLString 10 --------------------内容开始

        sSQLString = sSQLString & lWarningFormID & ","
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strPicDocumentNo) & "',"
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strPicFileName) & "',"
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strPicPath) & "',"
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strPicNote) & "',"
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strPicSize) & "',"
        ' The date uses the same fixed pattern as the update, so an insert and a later update
        ' store the same text.
        sSQLString = sSQLString & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQLString = sSQLString & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        '报警单图片，增加字段内容到 SQLString 10 --------------------内容结束

        sSQLString = sSQLString & ")"

        GetInsertSQL = sSQLString
    End Function

    '所有的变量字段赋空，使用一个记录集赋值 11 --------------------变量开始

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets every field to its empty value: the IDs to -1, the strings to empty and the date
        ' to 1900-01-01. The error message is kept.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjNew
        lWarningFormPicID = -1 '报警单图片ID
        lWarningFormID = -1 '报警单ID
        strPicDocumentNo = "" '图片文档编号
        strPicFileName = "" '图片文件名
        strPicPath = "" '图片路径
        strPicNote = "" '图片说明
        strPicSize = "" '图片大小
        dtMakingDate = CDate("1900-01-01") '制单日期
        strMakingPersonNo = "" '制单人编号
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a saved object becomes ObjChange. An ObjNew object stays new, so it is still inserted
    ''' rather than updated, and an ObjChange object stays as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjNew
                'DO NOTHING
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjChange
                'DO NOTHING
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjChange
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjCopy
                'DO NOTHING
        End Select
    End Sub
End Class
