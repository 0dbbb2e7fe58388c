' Keeps one B2CExprFee row in memory, an ExpressID with ten paired fee amounts and notes, and
' moves it to and from the database through G_objService. SetService assigns that service, and
' every database method here calls it. LoadFromDB or CopyFromDB fill the fields, the property
' setters edit them, and SaveToDB or Delete write back. The lObjStatus field ties these steps
' together: ClearData starts it at objNew, a successful load or save sets objNormal, a real change
' through a setter turns objNormal into objModify, and SaveToDB chooses INSERT, UPDATE or no write
' from it. A failure returns False and adds text to ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class B2CExprFee
    Inherits SysBaseCargo

    ''' <summary>
    ''' Persistence state that SaveToDB switches on. ClearData, LoadFromDB, CopyFromDB, SaveToDB,
    ''' Delete, ChangeObjStatus and the public ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text. Failure paths append to it, except Delete's missing-key case, which replaces it.
    ''' No method here resets it, so text from earlier failures stays in it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key. -1, set by ClearData and CopyFromDB, means the object holds no stored row. A
    ''' negative value makes LoadFromDB, CopyFromDB and Delete stop early.
    ''' </summary>
    Private lB2CFeeID As Integer
    ''' <summary>
    ''' ExpressID column value. ClearData resets it to -1.
    ''' </summary>
    Private lExpressID As Integer

    ''' <summary>
    ''' Ten fee amounts, each paired with the note field of the same number. They map by name to
    ''' columns in LoadDataFromDB, GetUpdateSQL and GetInsertSQL. Adding a fee slot therefore needs
    ''' edits in all three methods and in ClearData.
    ''' </summary>
    Private cB2CFee1Amount As Decimal
    Private cB2CFee2Amount As Decimal
    Private cB2CFee3Amount As Decimal
    Private cB2CFee4Amount As Decimal
    Private cB2CFee5Amount As Decimal
    Private cB2CFee6Amount As Decimal
    Private cB2CFee7Amount As Decimal
    Private cB2CFee8Amount As Decimal
    Private cB2CFee9Amount As Decimal
    Private cB2CFee10Amount As Decimal

    Private StrB2CFee1Note As String
    Private StrB2CFee2Note As String
    Private StrB2CFee3Note As String
    Private StrB2CFee4Note As String
    Private StrB2CFee5Note As String
    Private StrB2CFee6Note As String
    Private StrB2CFee7Note As String
    Private StrB2CFee8Note As String
    Private StrB2CFee9Note As String
    Private StrB2CFee10Note As String


    ''' <summary>
    ''' Construction runs ClearData. A fresh object is therefore objNew, with both IDs -1, zero
    ''' amounts and empty notes.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when DB_IsConnect reports a connection. On False, G_objService keeps
    ''' whatever value it already had.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' 对象状态
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Plain assignment that skips ChangeObjStatus, so a caller can force any state. For
            ' example, setting objModify makes the next SaveToDB issue an UPDATE.
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property

    ''' <summary>
    ''' 对象错误
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' 唯一编号
    ''' </summary>
    Public Property B2CFeeID() As Integer
        Get
            Return lB2CFeeID
        End Get
        Set(ByVal value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
            ' the key leaves the state alone. GetUpdateSQL and Delete then act on whatever row the
            ' new key names.
            lB2CFeeID = value
        End Set
    End Property

    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal value As Integer)
            ' Pattern shared by every value setter: an equal value returns early, otherwise the
            ' value is stored and ChangeObjStatus runs. Example: a loaded object (objNormal) has
            ' ExpressID 3. Setting 3 keeps it objNormal; setting 4 makes it objModify.
            If lExpressID = value Then Exit Property
            lExpressID = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property B2CFee1Amount() As Decimal
        Get
            Return cB2CFee1Amount
        End Get
        Set(ByVal value As Decimal)
            ' Decimal equality compares by value. Assigning 12.50 over 12.5 therefore counts as no
            ' change and does not mark the object modified.
            If cB2CFee1Amount = value Then Exit Property
            cB2CFee1Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee2Amount() As Decimal
        Get
            Return cB2CFee2Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee2Amount = value Then Exit Property
            cB2CFee2Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee3Amount() As Decimal
        Get
            Return cB2CFee3Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee3Amount = value Then Exit Property
            cB2CFee3Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee4Amount() As Decimal
        Get
            Return cB2CFee4Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee4Amount = value Then Exit Property
            cB2CFee4Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee5Amount() As Decimal
        Get
            Return cB2CFee5Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee5Amount = value Then Exit Property
            cB2CFee5Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee6Amount() As Decimal
        Get
            Return cB2CFee6Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee6Amount = value Then Exit Property
            cB2CFee6Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee7Amount() As Decimal
        Get
            Return cB2CFee7Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee7Amount = value Then Exit Property
            cB2CFee7Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee8Amount() As Decimal
        Get
            Return cB2CFee8Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee8Amount = value Then Exit Property
            cB2CFee8Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee9Amount() As Decimal
        Get
            Return cB2CFee9Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee9Amount = value Then Exit Property
            cB2CFee9Amount = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee10Amount() As Decimal
        Get
            Return cB2CFee10Amount
        End Get
        Set(ByVal value As Decimal)
            If cB2CFee10Amount = value Then Exit Property
            cB2CFee10Amount = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property B2CFee1Note() As String
        Get
            Return StrB2CFee1Note
        End Get
        Set(ByVal value As String)
            ' VB string "=" treats Nothing and "" as equal. Assigning Nothing over an empty note,
            ' or the reverse, exits here and keeps the old value.
            If StrB2CFee1Note = value Then Exit Property
            StrB2CFee1Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee2Note() As String
        Get
            Return StrB2CFee2Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee2Note = value Then Exit Property
            StrB2CFee2Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee3Note() As String
        Get
            Return StrB2CFee3Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee3Note = value Then Exit Property
            StrB2CFee3Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee4Note() As String
        Get
            Return StrB2CFee4Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee4Note = value Then Exit Property
            StrB2CFee4Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee5Note() As String
        Get
            Return StrB2CFee5Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee5Note = value Then Exit Property
            StrB2CFee5Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee6Note() As String
        Get
            Return StrB2CFee6Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee6Note = value Then Exit Property
            StrB2CFee6Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee7Note() As String
        Get
            Return StrB2CFee7Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee7Note = value Then Exit Property
            StrB2CFee7Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee8Note() As String
        Get
            Return StrB2CFee8Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee8Note = value Then Exit Property
            StrB2CFee8Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee9Note() As String
        Get
            Return StrB2CFee9Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee9Note = value Then Exit Property
            StrB2CFee9Note = value
            ChangeObjStatus()
        End Set
    End Property
    Public Property B2CFee10Note() As String
        Get
            Return StrB2CFee10Note
        End Get
        Set(ByVal value As String)
            If StrB2CFee10Note = value Then Exit Property
            StrB2CFee10Note = value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' 从数据库中加载
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, and each explicit GoTo L1, ends in the handler below. The handler
        ' wipes the object.
        On Error GoTo L1
        ' The default -1 means "reload the current key". If that key is also negative, the
        ' function returns its default False without touching the database or the fields.
        If lKey < 0 Then lKey = lB2CFeeID
        If lKey < 0 Then Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' The key is stored only after a row was read. Any failure still reaches ClearData, so
            ' the previous values are lost and the object is left objNew with ID -1.
            If LoadDataFromDB(lKey) Then
                lB2CFeeID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' LoadDataFromDB writes the fields directly rather than through the setters, so no
        ' objModify arises. Setting objNormal marks the fields as matching the stored row.
        lObjStatus = SysObjStatusConstants.objNormal
        Exit Function
' Clears the object, then appends the text of the current runtime error, if one is pending, to any
' message set above.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' 从数据库复制对象为新建对象，如果同一编号已加载则只将对象改为新建状态。
    ''' </summary>
    ''' <param name="lKey">唯一编号</param>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key fallback as LoadFromDB. Both keys negative returns the default False.
        If lKey < 0 Then lKey = lB2CFeeID
        If lKey < 0 Then Exit Function
        ' Shortcut when the requested row is already loaded and unchanged. The object flips to
        ' objNew, keeps its values and its lB2CFeeID, and reads nothing. SaveToDB then inserts and
        ' overwrites lB2CFeeID with the new ID. An objModify object with the same key skips this
        ' shortcut and is reloaded, which discards its edits.
        If lKey = lB2CFeeID And lObjStatus = SysObjStatusConstants.objNormal Then
            lObjStatus = SysObjStatusConstants.objNew
            Return True
        End If

        ' Example: CopyFromDB(7) reads row 7, then sets the ID to -1 and the state to objNew. The
        ' next SaveToDB inserts a copy under a new ID instead of updating row 7. If the load
        ' fails, LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lB2CFeeID = -1
            lObjStatus = SysObjStatusConstants.objNew
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' 保存到数据库
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1
        If G_objService.DB_IsConnect() Then
            ' objNew inserts, objModify updates, objNormal succeeds with no write, and any other
            ' state is an error.
            Select Case lObjStatus
                Case SysObjStatusConstants.objNew
                    strSQL = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID, and only a positive value counts as
                    ' success. A value of 0 or less is still stored in lB2CFeeID, and the state
                    ' stays objNew, so a retry inserts again.
                    lB2CFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lB2CFeeID > 0 Then
                        lObjStatus = SysObjStatusConstants.objNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.objModify
                    strSQL = GetUpdateSQL()
                    ' On failure the state stays objModify, so calling SaveToDB again reissues the
                    ' same UPDATE.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.objNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing is pending, so this reports success without database access.
                Case SysObjStatusConstants.objNormal
                    SaveToDB = True

                ' Includes objDelete. Delete itself leaves the object objNew, so objDelete reaches
                ' here only through the ObjStatus setter.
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
        ' Appends the runtime error text, if any, to the message set by the branch that jumped
        ' here.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim strSQL As String
        ' A negative key after fallback replaces strErrorMsg rather than appending to it, and
        ' returns False without database access.
        If lKey < 0 Then lKey = lB2CFeeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            ' Deletes by lKey. That key can name a different row from the one this object holds.
            strSQL = "Delete From B2CExprFee Where B2CFeeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.objDelete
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

        ' Runs after every successful delete, even of another key, and clears this object. It
        ' overrides the objDelete set above, so after Delete returns True, ObjStatus reads objNew
        ' and B2CFeeID reads -1. On failure the fields are kept.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by key into the fields and returns whether a row was found.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim mrc As Recordset = Nothing

        mrc = G_objService.DB_ExecSelectSQL("Select * From B2CExprFee Where B2CFeeID = " & lKey, False)

        LoadDataFromDB = False
        ' No row leaves every field untouched and returns False. LoadFromDB then clears the
        ' object.
        If mrc.EOF Then mrc.Close() : LoadDataFromDB = False : Exit Function
        ' True is set before the fields are read. An error partway through jumps to L0, which
        ' returns False, with some fields already overwritten.
        LoadDataFromDB = True

        ' Numeric columns pass through G_objService.SB_MyVal and note columns through SB_MyTrim.
        ' Assigning the private fields directly keeps ChangeObjStatus out of the load.
        lExpressID = G_objService.SB_MyVal(mrc.Fields("ExpressID").Value)
        cB2CFee1Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee1Amount").Value)
        cB2CFee2Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee2Amount").Value)
        cB2CFee3Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee3Amount").Value)
        cB2CFee4Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee4Amount").Value)
        cB2CFee5Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee5Amount").Value)
        cB2CFee6Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee6Amount").Value)
        cB2CFee7Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee7Amount").Value)
        cB2CFee8Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee8Amount").Value)
        cB2CFee9Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee9Amount").Value)
        cB2CFee10Amount = G_objService.SB_MyVal(mrc.Fields("B2CFee10Amount").Value)
        StrB2CFee1Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee1Note").Value)
        StrB2CFee2Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee2Note").Value)
        StrB2CFee3Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee3Note").Value)
        StrB2CFee4Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee4Note").Value)
        StrB2CFee5Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee5Note").Value)
        StrB2CFee6Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee6Note").Value)
        StrB2CFee7Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee7Note").Value)
        StrB2CFee8Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee8Note").Value)
        StrB2CFee9Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee9Note").Value)
        StrB2CFee10Note = G_objService.SB_MyTrim(mrc.Fields("B2CFee10Note").Value)

        mrc.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Closes the recordset only if it exists and is still open. This covers an error raised
        ' before the query returned as well as one raised during the field reads.
        If mrc IsNot Nothing AndAlso mrc.State <> ObjectStateEnum.adStateClosed Then mrc.Close()
    End Function

    ''' <summary>
    ''' Builds an UPDATE that sets all 21 columns from the fields, with no comma after the last
    ''' assignment. The WHERE clause uses lB2CFeeID, so that key must be the stored row's.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strReturn As String
        strReturn = "Update B2CExprFee Set "

        strReturn = strReturn & "ExpressID=" & lExpressID & ","
        ' Decimals are joined with VB's default Decimal-to-String conversion. Example: 12.5 yields
        ' "B2CFee1Amount=12.5,".
        strReturn = strReturn & "B2CFee1Amount=" & cB2CFee1Amount & ","
        strReturn = strReturn & "B2CFee2Amount=" & cB2CFee2Amount & ","
        strReturn = strReturn & "B2CFee3Amount=" & cB2CFee3Amount & ","
        strReturn = strReturn & "B2CFee4Amount=" & cB2CFee4Amount & ","
        strReturn = strReturn & "B2CFee5Amount=" & cB2CFee5Amount & ","
        strReturn = strReturn & "B2CFee6Amount=" & cB2CFee6Amount & ","
        strReturn = strReturn & "B2CFee7Amount=" & cB2CFee7Amount & ","
        strReturn = strReturn & "B2CFee8Amount=" & cB2CFee8Amount & ","
        strReturn = strReturn & "B2CFee9Amount=" & cB2CFee9Amount & ","
        strReturn = strReturn & "B2CFee10Amount=" & cB2CFee10Amount & ","
        ' Each note is passed through SB_FormatSQLString, and the result is placed between single
        ' quotes as a SQL string literal.
        strReturn = strReturn & "B2CFee1Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee1Note) & "',"
        strReturn = strReturn & "B2CFee2Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee2Note) & "',"
        strReturn = strReturn & "B2CFee3Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee3Note) & "',"
        strReturn = strReturn & "B2CFee4Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee4Note) & "',"
        strReturn = strReturn & "B2CFee5Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee5Note) & "',"
        strReturn = strReturn & "B2CFee6Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee6Note) & "',"
        strReturn = strReturn & "B2CFee7Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee7Note) & "',"
        strReturn = strReturn & "B2CFee8Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee8Note) & "',"
        strReturn = strReturn & "B2CFee9Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee9Note) & "',"
        strReturn = strReturn & "B2CFee10Note=" & "'" & G_objService.SB_FormatSQLString(StrB2CFee10Note) & "'"
        strReturn = strReturn & " Where B2CFeeID=" & lB2CFeeID

        Return strReturn
    End Function

    ''' <summary>
    ''' Builds an INSERT over 21 columns: ExpressID, ten amounts and ten notes. B2CFeeID is left
    ''' out; SaveToDB takes the key from DB_GetInsertID. Columns and values match by position, so a
    ''' column added to one list must go at the same position in the other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strReturn As String

        strReturn = "Insert Into B2CExprFee ("
        strReturn = strReturn & "ExpressID,"
        strReturn = strReturn & "B2CFee1Amount,"
        strReturn = strReturn & "B2CFee2Amount,"
        strReturn = strReturn & "B2CFee3Amount,"
        strReturn = strReturn & "B2CFee4Amount,"
        strReturn = strReturn & "B2CFee5Amount,"
        strReturn = strReturn & "B2CFee6Amount,"
        strReturn = strReturn & "B2CFee7Amount,"
        strReturn = strReturn & "B2CFee8Amount,"
        strReturn = strReturn & "B2CFee9Amount,"
        strReturn = strReturn & "B2CFee10Amount,"
        strReturn = strReturn & "B2CFee1Note,"
        strReturn = strReturn & "B2CFee2Note,"
        strReturn = strReturn & "B2CFee3Note,"
        strReturn = strReturn & "B2CFee4Note,"
        strReturn = strReturn & "B2CFee5Note,"
        strReturn = strReturn & "B2CFee6Note,"
        strReturn = strReturn & "B2CFee7Note,"
        strReturn = strReturn & "B2CFee8Note,"
        strReturn = strReturn & "B2CFee9Note,"
        strReturn = strReturn & "B2CFee10Note"
        strReturn = strReturn & ") Values("
        ' Values are written in the same order as the column list above, using the same
        ' conversions as GetUpdateSQL.
        strReturn = strReturn & lExpressID & ","
        strReturn = strReturn & cB2CFee1Amount & ","
        strReturn = strReturn & cB2CFee2Amount & ","
        strReturn = strReturn & cB2CFee3Amount & ","
        strReturn = strReturn & cB2CFee4Amount & ","
        strReturn = strReturn & cB2CFee5Amount & ","
        strReturn = strReturn & cB2CFee6Amount & ","
        strReturn = strReturn & cB2CFee7Amount & ","
        strReturn = strReturn & cB2CFee8Amount & ","
        strReturn = strReturn & cB2CFee9Amount & ","
        strReturn = strReturn & cB2CFee10Amount & ","
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee1Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee2Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee3Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee4Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee5Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee6Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee7Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee8Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee9Note) & "',"
        strReturn = strReturn & "'" & G_objService.SB_FormatSQLString(StrB2CFee10Note) & "'"
        strReturn = strReturn & ")"

        Return strReturn
    End Function

    ''' <summary>
    ''' 清除数据
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' objNew makes the next SaveToDB insert rather than update.
        lObjStatus = SysObjStatusConstants.objNew

        ' The -1 key is what LoadFromDB, CopyFromDB and Delete treat as "no row".
        lB2CFeeID = -1
        lExpressID = -1

        cB2CFee1Amount = 0
        cB2CFee2Amount = 0
        cB2CFee3Amount = 0
        cB2CFee4Amount = 0
        cB2CFee5Amount = 0
        cB2CFee6Amount = 0
        cB2CFee7Amount = 0
        cB2CFee8Amount = 0
        cB2CFee9Amount = 0
        cB2CFee10Amount = 0
        StrB2CFee1Note = ""
        StrB2CFee2Note = ""
        StrB2CFee3Note = ""
        StrB2CFee4Note = ""
        StrB2CFee5Note = ""
        StrB2CFee6Note = ""
        StrB2CFee7Note = ""
        StrB2CFee8Note = ""
        StrB2CFee9Note = ""
        StrB2CFee10Note = ""

    End Sub

    ''' <summary>
    ''' Kept separate from ClearData so the constructor's defaults have one entry point.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only objNormal moves, to objModify. objNew stays objNew, so edits made before the first save
    ''' still produce an INSERT. objModify and objDelete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.objNew

            Case SysObjStatusConstants.objModify

            Case SysObjStatusConstants.objNormal
                lObjStatus = SysObjStatusConstants.objModify

            Case SysObjStatusConstants.objDelete

        End Select
    End Sub


End Class
