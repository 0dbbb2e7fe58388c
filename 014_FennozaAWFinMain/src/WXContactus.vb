' Holds one WXContactus row in memory and writes it back through the shared G_objService, which
' SetService assigns only when that service reports a live connection. The lObjStatus field ties
' the pieces together: ClearData and CopyFromDB mark it FromCreate, LoadFromDB marks it FromDB,
' and the property setters turn FromDB into FromLoad through ChangeObjStatus. SaveToDB reads that
' status to choose between an INSERT built by GetInsertSQL, an UPDATE built by GetUpdateSQL, or no
' work at all. LoadFromDB, CopyFromDB and Delete all read the row through the private
' LoadDataFromDB.
Imports CalvoBex

Public Class WXContactus
    Inherits SysBaseCargo


    ''' <summary>
    ''' Drives SaveToDB: FromCreate inserts, FromLoad updates and FromDB does nothing. Any other
    ''' value, such as FromMemory, makes SaveToDB report a state error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Filled by SaveToDB and Delete when they fail and exposed through ErrorMessage. Nothing here
    ''' clears it on success, so it can still hold a message from an earlier call.
    ''' </summary>
    Private strErrorMsg As String
    Private strContactusTitle As String
    Private strContactusAddress As String
    Private strContactusTEL As String
    Private strContactusFAX As String
    Private strContactusPIC As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01 to stand for an empty date.
    ''' </summary>
    Private dtContactusDate As DateTime
    Private lValidFlag As Integer
    Private strCreator As String
    ''' <summary>
    ''' A value of -1 means the object has no database row. It is set from the new key after an
    ''' insert and from the key after a successful LoadFromDB.
    ''' </summary>
    Private lContactusID As Integer
    Private strItemNameE As String
    Private lintorder As Integer
    ''' <summary>
    ''' A new object starts FromCreate with key -1 and empty fields, so its first SaveToDB inserts.
    ''' </summary>
    Public Sub New()

        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' When DB_IsConnect is false, the previously assigned G_objService is left in place and False
    ''' is returned.
    ''' </summary>
    Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' The setter assigns the value directly without calling ChangeLog, so setting FromLoad by hand
    ''' forces an UPDATE on the next SaveToDB.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            If (lObjStatus = value) Then
            Else
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property ContactusTitle() As String
        Get
            Return strContactusTitle
        End Get
        Set(ByVal value As String)

            ' Every setter except ContactusID follows the same pattern. An equal value is ignored;
            ' otherwise ChangeLog sees the old and new values before the field changes, and
            ' ChangeObjStatus then marks a loaded record as edited.
            If (strContactusTitle = value) Then
            Else
                Me.ChangeLog("ContactusTitle", strContactusTitle, value)
                strContactusTitle = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusAddress() As String
        Get
            Return strContactusAddress
        End Get
        Set(ByVal value As String)

            If (strContactusAddress = value) Then
            Else
                Me.ChangeLog("ContactusAddress", strContactusAddress, value)
                strContactusAddress = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusTEL() As String
        Get
            Return strContactusTEL
        End Get
        Set(ByVal value As String)

            If (strContactusTEL = value) Then
            Else
                Me.ChangeLog("ContactusTEL", strContactusTEL, value)
                strContactusTEL = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusFAX() As String
        Get
            Return strContactusFAX
        End Get
        Set(ByVal value As String)

            If (strContactusFAX = value) Then
            Else
                Me.ChangeLog("ContactusFAX", strContactusFAX, value)
                strContactusFAX = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusPIC() As String
        Get
            Return strContactusPIC
        End Get
        Set(ByVal value As String)

            If (strContactusPIC = value) Then
            Else
                Me.ChangeLog("ContactusPIC", strContactusPIC, value)
                strContactusPIC = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusDate() As DateTime
        Get
            Return dtContactusDate
        End Get
        Set(ByVal value As DateTime)

            If (dtContactusDate = value) Then
            Else
                ' ChangeLog takes String parameters, so both dates are converted to text here, as
                ' the integers are in the ValidFlag and intorder setters.
                Me.ChangeLog("ContactusDate", dtContactusDate, value)
                dtContactusDate = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal value As Integer)

            If (lValidFlag = value) Then
            Else
                Me.ChangeLog("ValidFlag", lValidFlag, value)
                lValidFlag = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property Creator() As String
        Get
            Return strCreator
        End Get
        Set(ByVal value As String)

            If (strCreator = value) Then
            Else
                Me.ChangeLog("Creator", strCreator, value)
                strCreator = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ContactusID() As Integer
        Get
            Return lContactusID
        End Get
        Set(ByVal value As Integer)

            ' This setter skips the equality check, ChangeLog and ChangeObjStatus. Changing only
            ' the key on a FromDB object therefore leaves SaveToDB with nothing to write.
            lContactusID = value

        End Set
    End Property

    Public Property ItemNameE() As String
        Get
            Return strItemNameE
        End Get
        Set(ByVal value As String)

            If (strItemNameE = value) Then
            Else
                Me.ChangeLog("ItemNameE", strItemNameE, value)
                strItemNameE = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property intorder() As Integer
        Get
            Return lintorder
        End Get
        Set(ByVal value As Integer)

            If (lintorder = value) Then
            Else
                Me.ChangeLog("intorder", lintorder, value)
                lintorder = value
                Me.ChangeObjStatus()
            End If

        End Set
    End Property
    ''' <summary>
    ''' A negative key falls back to the current ContactusID. A new object has key -1, so
    ''' LoadFromDB() returns False without touching any field.
    ''' </summary>
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        If lKey < 0 Then
            lKey = lContactusID
        End If

        If lKey < 0 Then
            Return False
        End If

        If LoadDataFromDB(lKey) Then
            lContactusID = lKey
            ' A freshly loaded record is marked FromDB, so SaveToDB runs an UPDATE only after a
            ' property has changed.
            lObjStatus = SysConst.SysObjStatusConstants.FromDB
            Return True
        Else
            ' A failed read resets every field, the key and the status, which also discards any
            ' unsaved edits.
            Me.ClearData()
            Return False
        End If

    End Function

    ''' <summary>
    ''' Turns a stored row into a new unsaved record that SaveToDB will insert as a separate row
    ''' with the same values.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lContactusID
        End If

        If lKey < 0 Then
            Return False
        End If

        ' When the object already holds this row unchanged, nothing is read again and only the
        ' status becomes FromCreate. The old key is kept but is replaced by the new key on insert.
        If lKey = lContactusID And lObjStatus = SysConst.SysObjStatusConstants.FromDB Then
            lObjStatus = SysConst.SysObjStatusConstants.FromCreate
            Return True
        End If

        If Me.LoadFromDB(lKey) Then
            ' The key is reset after loading so the copy no longer points at the source row.
            lContactusID = -1
            lObjStatus = SysConst.SysObjStatusConstants.FromCreate
            Return True
        Else
            Return False
        End If


    End Function

    Function SaveToDB() As Boolean

        Dim strSql As String = String.Empty
        Dim bRet As Boolean

        Try

            '更新数据库
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.FromCreate
                    strSql = Me.GetInsertSQL()
                    ' The value returned by DB_GetInsertID becomes the key. A result of 0 or less
                    ' counts as failure and leaves the status FromCreate, so a later SaveToDB
                    ' tries the insert again.
                    lContactusID = G_objService.DB_GetInsertID(strSql, False)

                    If lContactusID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.FromDB
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysConst.SysObjStatusConstants.FromLoad
                    strSql = Me.GetUpdateSQL()

                    ' The UPDATE targets the row named by lContactusID, so that key must still
                    ' match the loaded row.
                    bRet = G_objService.DB_ExecUpdateSQL(strSql, False)
                    If bRet Then
                        lObjStatus = SysConst.SysObjStatusConstants.FromDB
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysConst.SysObjStatusConstants.FromDB
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select


        Catch excp As Exception
            strErrorMsg = excp.Message
            Return False
        End Try

    End Function

    ''' <summary>
    ''' A negative key falls back to the current ContactusID, the same way LoadFromDB does.
    ''' </summary>
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSql As String = String.Empty
        Dim bRet As Boolean

        If lKey < 0 Then
            lKey = lContactusID
        End If

        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' This first read confirms that the row exists. It also overwrites the in-memory fields
        ' with that row's values, but leaves the key and the status unchanged.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        strSql = "Delete From WXContactus Where ContactusID= " & lKey

        Try

            bRet = G_objService.DB_ExecUpdateSQL(strSql, False)

            If bRet Then
                lObjStatus = SysConst.SysObjStatusConstants.FromCreate
                ' A successful delete leaves an empty FromCreate object with key -1, so a later
                ' SaveToDB would insert a new row.
                Me.ClearData()
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If

        Catch excp As Exception
            strErrorMsg = excp.Message
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Only the first returned row is used. Fields are assigned only after the empty-result checks,
    ''' so a missing row changes nothing. An exception partway through can leave some fields already
    ''' overwritten; it is logged through Sys_WriteDebug. The key and status are left for the caller
    ''' to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean   '重新装入

        Dim dt As DataTable

        Try
            dt = G_objService.DB_ExecSelectSQLTable("Select * From WXContactus Where ContactusID= " & lKey, False)

            If dt Is Nothing Then
                Return False
            End If

            If dt.Rows.Count = 0 Then
                Return False
            End If

            strContactusTitle = G_objService.SB_MyTrim(dt.Rows(0)("ContactusTitle"))
            strContactusAddress = G_objService.SB_MyTrim(dt.Rows(0)("ContactusAddress"))
            strContactusTEL = G_objService.SB_MyTrim(dt.Rows(0)("ContactusTEL"))
            strContactusFAX = G_objService.SB_MyTrim(dt.Rows(0)("ContactusFAX"))
            strContactusPIC = G_objService.SB_MyTrim(dt.Rows(0)("ContactusPIC"))
            dtContactusDate = G_objService.DB_MyDate(dt.Rows(0)("ContactusDate"))
            lValidFlag = G_objService.SB_MyVal(dt.Rows(0)("ValidFlag"))
            strCreator = G_objService.SB_MyTrim(dt.Rows(0)("Creator"))
            strItemNameE = G_objService.SB_MyTrim(dt.Rows(0)("ItemNameE"))
            lintorder = G_objService.SB_MyVal(dt.Rows(0)("intorder"))
            Return True

        Catch excp As Exception
            G_objService.Sys_WriteDebug("WXContactus.LoadDataFromDB", excp.Message)
            Return False
        End Try

    End Function

    Function GetUpdateSQL() As String

        '注意日期格式必须为 "yyyy-MM-dd HH:mm:ss" 格式，
        '否则写入数据库的时间会有毫秒不一致，无法正确写入
        Dim strSql As String

        strSql = "Update WXContactus Set "
        ' Text values pass through SB_FormatSQLString inside quotes, while ValidFlag, intorder and
        ' the key are written unquoted.
        strSql = strSql & "ContactusTitle ='" & G_objService.SB_FormatSQLString(strContactusTitle) & "',"
        strSql = strSql & "ContactusAddress ='" & G_objService.SB_FormatSQLString(strContactusAddress) & "',"
        strSql = strSql & "ContactusTEL ='" & G_objService.SB_FormatSQLString(strContactusTEL) & "',"
        strSql = strSql & "ContactusFAX ='" & G_objService.SB_FormatSQLString(strContactusFAX) & "',"
        strSql = strSql & "ContactusPIC ='" & G_objService.SB_FormatSQLString(strContactusPIC) & "',"
        strSql = strSql & "ContactusDate ='" & Format(dtContactusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "ValidFlag =" & lValidFlag & ","
        strSql = strSql & "Creator ='" & G_objService.SB_FormatSQLString(strCreator) & "',"
        strSql = strSql & "ItemNameE ='" & G_objService.SB_FormatSQLString(strItemNameE) & "',"
        ' The last column has no trailing comma, so a new column added after it must add one here.
        strSql = strSql & "intorder =" & lintorder & ""
        ' For a key of 7, the statement ends with "intorder =0 Where ContactusID =7" when intorder
        ' is 0.
        strSql = strSql & " Where ContactusID =" & lContactusID

        Return strSql

    End Function

    Function GetInsertSQL() As String
        '注意日期格式必须为 "yyyy-MM-dd HH:mm:ss" 格式，
        '否则写入数据库的时间会有毫秒不一致，无法正确写入
        Dim strSql As String


        ' The column list and the value list below must stay in the same order. ContactusID is
        ' left out, and its value comes back from DB_GetInsertID in SaveToDB.
        strSql = "Insert Into WXContactus ("
        strSql = strSql & "ContactusTitle,"
        strSql = strSql & "ContactusAddress,"
        strSql = strSql & "ContactusTEL,"
        strSql = strSql & "ContactusFAX,"
        strSql = strSql & "ContactusPIC,"
        strSql = strSql & "ContactusDate,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "Creator,"
        strSql = strSql & "ItemNameE,"
        strSql = strSql & "intorder"
        strSql = strSql & ") Values("

        '...前列的Tag编号如果是自增长，这里不必输入... 
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactusTitle) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactusAddress) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactusTEL) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactusFAX) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactusPIC) & "',"
        strSql = strSql & "'" & Format(dtContactusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & lValidFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCreator) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strItemNameE) & "',"
        ' The last value has no trailing comma, matching intorder as the last column named above.
        strSql = strSql & lintorder & ""
        strSql = strSql & ")"

        Return strSql

    End Function

    ''' <summary>
    ''' Resets the object to an unsaved blank state. Key -1 makes LoadFromDB, CopyFromDB and Delete
    ''' called without a key return False.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)  '清空数值 （增加时重新指定默认值）

        lObjStatus = SysConst.SysObjStatusConstants.FromCreate

        strContactusTitle = ""
        strContactusAddress = ""
        strContactusTEL = ""
        strContactusFAX = ""
        strContactusPIC = ""
        dtContactusDate = CDate("1900-01-01")
        lValidFlag = 0
        strCreator = ""
        lContactusID = -1
        strItemNameE = ""
        lintorder = 0
    End Sub

    Private Sub SetDefaultNew() '建立一个新纪录

        Me.ClearData()

    End Sub


    ''' <summary>
    ''' Only FromDB changes here, and it becomes FromLoad so the next SaveToDB runs an UPDATE.
    ''' FromCreate stays, so edits to a new record still lead to an insert. FromLoad and FromMemory
    ''' also stay unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()

        '只是记录在FromLoad(代表和数据库里面的值不同了)
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.FromCreate
                '下面的objStatus在内存中已经将FromLoad改为FromCreate,就不再改变了
                Return
            Case SysConst.SysObjStatusConstants.FromLoad
                Return
            Case SysConst.SysObjStatusConstants.FromDB
                lObjStatus = SysConst.SysObjStatusConstants.FromLoad
            Case SysConst.SysObjStatusConstants.FromMemory
                Return
        End Select

    End Sub

    Private Sub ChangeLog(ByVal strCode As String, ByVal strOldVal As String, ByVal strNewVal As String)

        ' Records without a stored key (0 or less), such as new or copied objects, are never
        ' logged.
        If lContactusID <= 0 Then Return

        Dim blCodeList As String = G_objService.DB_GetSystemValue(30001)
        Dim blCodeOld As String
        Dim blCodeNew As String
        ' The check uses a substring match on the string from DB_GetSystemValue, so any listed
        ' text that contains the property name turns on logging for that property. Matching
        ' changes are only written to the debug log; no state on the object changes.
        If blCodeList.Contains(strCode) Then
            blCodeOld = strOldVal
            blCodeNew = strNewVal
            G_objService.Sys_WriteDebug("blCodeOld", blCodeOld)
            G_objService.Sys_WriteDebug("blCodeNew", blCodeNew)

        End If

    End Sub


End Class
