' Represents one row of the MyStoreOutItem table as an object whose private fields mirror the
' columns, with a status that decides what saving does. ClearData puts the object in Create state
' with key -1, LoadFromDB fills it from the database and sets Load, and any real change made
' through a data property moves a loaded object to Edit through ChangeObjStatus. SaveToDB then
' inserts for Create or updates for Edit, checking MyOutQty first against what is left on the
' linked incoming item. After each insert, update or delete, the incoming item's outgoing quantity
' is reset through MyStoreInItem, and ExecProcedure(83, ...) is called with 0, 1 or 2 as its
' second argument. SetService must succeed before any database call, because every method works
' through the G_objService it assigns.
Imports ADODB
Imports CalvoBex.SysConst

Public Class MyStoreOutItem
    ' 变量定义
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error handlers append to this text, while validation and connection failures overwrite it;
    ''' ClearData does not reset it, so old text can remain across calls.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key, -1 when the row has not been saved; SaveToDB fills it from the ID returned by the
    ''' insert.
    ''' </summary>
    Private lMyOutItemID As Integer
    Private lMyOutMainID As Integer
    ''' <summary>
    ''' Incoming item this row draws its quantity from; inserts and updates are checked against it,
    ''' and saves and deletes reset its outgoing quantity.
    ''' </summary>
    Private lMyInItemID As Integer
    Private lMyInMainID As Integer
    Private lMyOutQty As Integer
    Private lStautsType As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    Private cMyOutUnitPrice As Decimal
    ''' <summary>
    ''' Stored as given; nothing in this class computes it from the unit price and quantity.
    ''' </summary>
    Private cMyOutAmountPrice As Decimal
    Private strMyOutNote As String

    Public Sub New()
        ' A new object starts in Create state with all IDs at -1 and empty values.
        SetDefaultNew()
    End Sub

    '=======================================================
    ' 业务处理方法
    '=======================================================
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' A connected service replaces G_objService; otherwise the previous service stays in place
        ' and False is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '----------------------------------------------------------------
    ' 属性定义
    '----------------------------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus=lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the state directly skips ChangeObjStatus, so a caller can force which branch
            ' SaveToDB takes.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() as String
        Get
            ErrorMessage=strErrorMsg
        End Get
    End Property

    Public Property MyOutItemID() As Integer
        Get
            MyOutItemID=lMyOutItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the data setters, changing the key does not touch the state, so it can be set
            ' before LoadFromDB or Delete without marking the object edited.
            lMyOutItemID = Value
        End Set
    End Property

    Public Property MyOutMainID() as Integer
        Get
            MyOutMainID=lMyOutMainID
        End Get	
        Set
            ' Each data setter follows this pattern: only a real change calls ChangeObjStatus, so
            ' assigning an equal value leaves a loaded row in Load state and SaveToDB writes
            ' nothing.
            If lMyOutMainID <> Value Then
                lMyOutMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyInItemID() as Integer
        Get
            MyInItemID=lMyInItemID
        End Get	
        Set
            If lMyInItemID <> Value Then
                lMyInItemID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyInMainID() as Integer
        Get
            MyInMainID=lMyInMainID
        End Get	
        Set
            If lMyInMainID <> Value Then
                lMyInMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyOutQty() as Integer
        Get
            MyOutQty=lMyOutQty
        End Get	
        Set
            If lMyOutQty <> Value Then
                lMyOutQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StautsType() as Integer
        Get
            StautsType=lStautsType
        End Get	
        Set
            If lStautsType <> Value Then
                lStautsType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckPersonNo() as String
        Get
            CheckPersonNo=strCheckPersonNo
        End Get	
        Set
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckDate() as Date
        Get
            CheckDate=dtCheckDate
        End Get	
        Set
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyOutUnitPrice() as Decimal
        Get
            MyOutUnitPrice=cMyOutUnitPrice
        End Get	
        Set
            If cMyOutUnitPrice <> Value Then
                cMyOutUnitPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyOutAmountPrice() as Decimal
        Get
            MyOutAmountPrice=cMyOutAmountPrice
        End Get	
        Set
            If cMyOutAmountPrice <> Value Then
                cMyOutAmountPrice = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MyOutNote() as String
        Get
            MyOutNote=strMyOutNote
        End Get	
        Set
            If strMyOutNote <> Value Then
                strMyOutNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '----------------------------------------------------------------
    ' 方法定义
    '----------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey as Long = -1) As Boolean
        ' Any runtime error jumps to L1, which clears every field, appends the error text and
        ' returns False.
        On Error goto L1
        ' A negative key falls back to the current MyOutItemID; when that is also negative, for
        ' example -1 after ClearData, the function returns False with no error message.
        If lKey < 0 Then
            lKey = lMyOutItemID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect() Then
            ' When the row is missing, LoadDataFromDB returns False without assigning any field,
            ' so the object keeps its previous values and state and no message is set.
            If LoadDataFromDB(lKey) Then
                lMyOutItemID = lKey
                bResult = True
            Else
                Exit function
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' Set only after a successful read, so the freshly loaded object counts as unchanged until
        ' a setter moves it to Edit.
        lObjStatus = SysObjStatusConstants.objStatusOnLoad
        LoadFromDB = bResult
        Exit Function
        L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = false
        Exit Function
    End Function

    Public Function CopyFromDB(Optional ByVal lKey as Long = -1) As Boolean
        ' No error handler here; errors while reading are handled inside LoadFromDB.
        If lKey < 0 Then
            lKey = lMyOutItemID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        ' Already holding this row, so no reload is needed. Dropping the key and switching to Create
        ' is enough to make the next save insert a copy.
        If lKey = lMyOutItemID And lObjStatus = SysObjStatusConstants.objStatusOnLoad Then
            lMyOutItemID = -1
            lObjStatus = SysObjStatusConstants.objStatusOnCreate
            CopyFromDB = True
            Exit Function
        End If
        ' A different key, or an object not in Load state, needs the row read first; on failure
        ' LoadFromDB leaves the object as described there.
        If Not LoadFromDB(lKey) Then
            CopyFromDB = False
            Exit Function
        End If
        ' Example: CopyFromDB(12) followed by SaveToDB inserts a new row carrying row 12's values,
        ' checking MyOutQty against what is left on that row's MyInItemID.
        lMyOutItemID = -1
        lObjStatus = SysObjStatusConstants.objStatusOnCreate
        CopyFromDB = True
    End Function

    Public Function SaveToDB() As Boolean
        ' Any runtime error appends its text and returns False; the state is not reset, and steps
        ' already run stay done.
        On Error GoTo L1
        Dim bReturn As Boolean
        Dim strSql As String
        Dim objOldRec As Recordset
        Dim lOldInItemID As Integer

        ' Without a connection the function returns False with a message and the state is
        ' unchanged.
        If Not G_objService.DB_IsConnect Then
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' Create inserts, Edit updates, Load succeeds without running SQL, and any other state
        ' fails with a message.
        Select Case lObjStatus
            Case SysObjStatusConstants.objStatusOnCreate
                ' The insert is refused when MyOutQty is larger than the quantity left on the
                ' incoming item.
                If Not DataCheckInsert() Then
                    SaveToDB = False
                    Exit Function
                End If
                strSql = GetInsertSQL()
                ' DB_GetInsertID runs the insert and returns the new key; 0 or less counts as
                ' failure, and the key field then holds that value instead of -1.
                lMyOutItemID = G_objService.DB_GetInsertID(strSql, False)
                If lMyOutItemID > 0 Then
                    ' 改变入仓的件数
                    Call DoChangeInItemQty(lMyInItemID)

                    ' State moves to Load only after the row exists, so a second SaveToDB does
                    ' nothing; ExecProcedure is then called with 0 here, 1 after an update and 2
                    ' before a delete.
                    lObjStatus = SysObjStatusConstants.objStatusOnLoad
                    bReturn = True
                    ' 计算费用
                    Call ExecProcedure(83, 0, lMyOutItemID, 0, "", "")
                Else
                    strErrorMsg = "新增数据错误!"
                    Exit Function
                End If
            Case SysObjStatusConstants.objStatusOnEdit
                ' Validation excludes this row's own stored quantity, so re-saving an unchanged
                ' quantity passes.
                If Not DataCheckUpdate() Then
                    SaveToDB = False
                    Exit Function
                End If
                ' Defaults to the current incoming item, so if the stored row cannot be read no
                ' move is detected below.
                lOldInItemID = lMyInItemID
                Dim cmdOld As New ADODB.Command
                cmdOld.ActiveConnection = G_objService.DBConnection
                cmdOld.CommandText = "Select MyInItemID From MyStoreOutItem Where MyOutItemID = ?"
                ' Reads MyInItemID as it is stored before this update, so a move to another
                ' incoming item can be detected.
                cmdOld.Parameters.Append(cmdOld.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lMyOutItemID))
                objOldRec = cmdOld.Execute()
                If Not objOldRec.EOF Then
                    lOldInItemID = G_objService.SB_MyVal(objOldRec.Fields("MyInItemID").Value)
                End If
                objOldRec.Close()
                strSql = GetUpdateSQL()
                ' Example: if the row moved from incoming item 5 to 7, ResetOutQty runs for 7 and
                ' then for 5; if it stayed on 5, it runs only for 5.
                If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    ' 改变入仓的件数
                    Call DoChangeInItemQty(lMyInItemID)
                    If lOldInItemID <> lMyInItemID Then
                        Call DoChangeInItemQty(lOldInItemID)
                    End If

                    lObjStatus = SysObjStatusConstants.objStatusOnLoad
                    bReturn = True
                    ' 计算费用   
                    Call ExecProcedure(83, 1, lMyOutItemID, 0, "", "")
                Else
                    strErrorMsg = "更新数据错误!"
                    Exit Function
                End If
           ' Nothing changed since the load, so True is returned without touching the database.
           Case SysObjStatusConstants.objStatusOnLoad
                bReturn = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                Exit Function
        End Select

        SaveToDB = bReturn
        Exit Function
        L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = false
        Exit Function
    End Function

    Public Function Delete(Optional ByVal lKey as Long = -1) As Boolean
        ' Runtime errors append their text and return False without clearing the object.
        On Error GoTo L1
        Dim strSql As String
        Dim bReturn As Boolean

        ' A negative key falls back to the current MyOutItemID; -1 there fails with a message
        ' asking for a number.
        If lKey < 0 Then
            lKey = lMyOutItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bReturn = False
        If G_objService.DB_IsConnect Then
            ' 检查是否可以删除
            If Not DataCheckDelete(lKey) Then
                Delete = False
                Exit Function
            End If

            ' 删除前,作一些清除工作
            If lObjStatus <> SysObjStatusConstants.objStatusOnLoad Or lKey <> lMyInItemID Then
                If Not LoadFromDB(lKey) Then
                    strErrorMsg = "lMyInItemID装载数据错误!"
                    Delete = False
                    Exit Function
                End If
            End If

            ' 计算费用
            Call ExecProcedure(83, 2, lMyOutItemID, 0, "", "")

            ' ExecProcedure above runs while the row still exists; the delete itself is built by
            ' concatenating the numeric key.
            strSql = "Delete From MyStoreOutItem Where MyOutItemID= " & lKey
            ' MyInItemID is still held in memory after the row is gone, so its incoming item can
            ' be reset.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' 改变入仓的件数
                Call DoChangeInItemQty(lMyInItemID)

                lObjStatus = SysObjStatusConstants.objStatusOnCreate
                bReturn = True
            Else
                strErrorMsg = "删除数据错误!"
                Exit Function
            End If

            bReturn = True
        Else
            strErrorMsg = "没有数据库联结!"
            Exit Function
        End If

        ' On success the fields are cleared, leaving Create state with key -1.
        Call ClearData()
        Delete = bReturn
        Exit Function
        L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = false
        Exit Function
    End Function

    '=======================================================
    ' 私有方法定义
    '=======================================================
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo L0
        Dim objrec As Recordset

        ' The key is numeric, so concatenation produces a filter such as MyOutItemID = 12.
        objrec = G_objService.DB_ExecSelectSQL("Select * From MyStoreOutItem Where MyOutItemID = " & lKey, False)

        If objrec.EOF Then
            LoadDataFromDB = false
            objrec.Close()
            Exit Function
        End If

        ' Each column passes through SB_MyVal, SB_MyTrim or DB_MyDate before assignment;
        ' MyOutItemID is not read here because LoadFromDB sets the key itself.
        LoadDataFromDB = True
        lMyOutMainID = G_objService.SB_MyVal(objrec.Fields("MyOutMainID").Value)
        lMyInItemID = G_objService.SB_MyVal(objrec.Fields("MyInItemID").Value)
        lMyInMainID = G_objService.SB_MyVal(objrec.Fields("MyInMainID").Value)
        lMyOutQty = G_objService.SB_MyVal(objrec.Fields("MyOutQty").Value)
        lStautsType = G_objService.SB_MyVal(objrec.Fields("StautsType").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(objrec.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(objrec.Fields("CheckDate").Value)
        cMyOutUnitPrice = G_objService.SB_MyVal(objrec.Fields("MyOutUnitPrice").Value)
        cMyOutAmountPrice = G_objService.SB_MyVal(objrec.Fields("MyOutAmountPrice").Value)
        strMyOutNote = G_objService.SB_MyTrim(objrec.Fields("MyOutNote").Value)
        objrec.Close()

        Exit Function
        L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was opened before the error.
        If Not objrec Is Nothing AndAlso objrec.State <> ObjectStateEnum.adStateClosed Then objrec.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSql As String

        ' Every column is rewritten from the current fields, with strings passed through
        ' SB_FormatSQLString and placed in quotes.
        strSql = "Update MyStoreOutItem Set "
        strSql = strSql & "MyOutMainID=" & lMyOutMainID & "," 
        strSql = strSql & "MyInItemID=" & lMyInItemID & "," 
        strSql = strSql & "MyInMainID=" & lMyInMainID & "," 
        strSql = strSql & "MyOutQty=" & lMyOutQty & "," 
        strSql = strSql & "StautsType=" & lStautsType & "," 
        strSql = strSql & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "'," 
        ' Only the date part is written, so any time part of dtCheckDate is dropped.
        strSql = strSql & "CheckDate='" & Format(dtCheckDate,"yyyy-MM-dd") & "'," 
        strSql = strSql & "MyOutUnitPrice=" & cMyOutUnitPrice & "," 
        strSql = strSql & "MyOutAmountPrice=" & cMyOutAmountPrice & "," 
        strSql = strSql & "MyOutNote='" & G_objService.SB_FormatSQLString(strMyOutNote) & "'"
        ' The filter uses the current key, so the object must hold a loaded or saved row.
        strSql = strSql & " Where MyOutItemID=" & lMyOutItemID

        GetUpdateSQL = strSql
    End Function

    Private Function GetInsertSQL() As String
        Dim strSql As String

        ' MyOutItemID is left out of the column list; SaveToDB reads the new key back from
        ' DB_GetInsertID, and the values below follow the column order.
        strSql = "Insert Into MyStoreOutItem ("
        strSql = strSql & "MyOutMainID," 
        strSql = strSql & "MyInItemID," 
        strSql = strSql & "MyInMainID," 
        strSql = strSql & "MyOutQty," 
        strSql = strSql & "StautsType," 
        strSql = strSql & "CheckPersonNo," 
        strSql = strSql & "CheckDate," 
        strSql = strSql & "MyOutUnitPrice," 
        strSql = strSql & "MyOutAmountPrice," 
        strSql = strSql & "MyOutNote"
        strSql = strSql & ") Values("
        strSql = strSql & lMyOutMainID & "," 
        strSql = strSql & lMyInItemID & "," 
        strSql = strSql & lMyInMainID & "," 
        strSql = strSql & lMyOutQty & "," 
        strSql = strSql & lStautsType & "," 
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "'," 
        strSql = strSql & "'" & Format(dtCheckDate,"yyyy-MM-dd") & "'," 
        strSql = strSql & cMyOutUnitPrice & "," 
        strSql = strSql & cMyOutAmountPrice & "," 
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMyOutNote) & "'"
        strSql = strSql & ")" 

        GetInsertSQL = strSql
    End Function

    ''' <summary>
    ''' Returns the object to Create state with IDs -1, numbers 0 and empty strings; strErrorMsg is
    ''' kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False) 
        lObjStatus = SysObjStatusConstants.objStatusOnCreate

        lMyOutItemID = -1
        lMyOutMainID = -1
        lMyInItemID = -1
        lMyInMainID = -1
        lMyOutQty = 0
        lStautsType = 0
        strCheckPersonNo = ""
        ' The literal is converted to a Date; an object that is never given a CheckDate saves
        ' 1900-01-01.
        dtCheckDate = "1900-01-01"
        cMyOutUnitPrice = 0
        cMyOutAmountPrice = 0
        strMyOutNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    Private Sub ChangeObjStatus()
        ' Only Load moves to Edit; Create stays Create so a new object still inserts, and Edit and
        ' Delete stay unchanged.
        Select Case lObjStatus
            Case SysObjStatusConstants.objStatusOnCreate

            Case SysObjStatusConstants.objStatusOnEdit

            Case SysObjStatusConstants.objStatusOnLoad
                lObjStatus = SysObjStatusConstants.objStatusOnEdit

            Case SysObjStatusConstants.objStatusOnDelete

        End Select
    End Sub

    Private Function DataCheckInsert() As Boolean
        Dim lQty As Integer
        ' The filter fragment limits MyStoreQtyRest to this incoming item. Example: if it returns
        ' 10, MyOutQty 10 passes and 11 fails with the message.
        lQty = MyStoreQtyRest(" And MyInItemID=" & lMyInItemID.ToString)

        If lMyOutQty > lQty Then
            strErrorMsg = "出仓的件数(" & lMyOutQty.ToString & ")不能大于对应最大剩余件数(" & lQty.ToString & ")!"
            Return False
        Else
            Return True
        End If
    End Function

    Private Function DataCheckUpdate() As Boolean
        Dim lCount As Integer
        Dim lQty As Integer
        Dim lRest As Integer

        ' This row is excluded from the outgoing total so its stored quantity is not counted
        ' against itself. Example: MyStoreQtyIn 20 and other rows 15 give a rest of 5, so MyOutQty
        ' 5 passes and 6 fails.
        lCount = MyStoreQtyOut(" And MyInItemID=" & lMyInItemID.ToString & " And MyOutItemID!=" & lMyOutItemID.ToString)
        lQty = MyStoreQtyIn(" And MyInItemID=" & lMyInItemID.ToString)
        lRest = lQty - lCount
        If lRest < lMyOutQty Then
            strErrorMsg = "出仓的件数(" & lMyOutQty.ToString & ")不能大于对应最大剩余件数(" & lRest.ToString & ")!"
            Return False
        End If

        Return True
    End Function

    Private Function DataCheckDelete(ByVal lKey As Integer) As Boolean
        ' Rejects keys of 0 or less, then makes sure the object holds row lKey so Delete works
        ' from that row's values.
        If lKey <= 0 Then
            strErrorMsg = "OutItemID错误!"
            Return False
        End If

        If lObjStatus <> SysObjStatusConstants.objStatusOnLoad Or lKey <> lMyOutItemID Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lOutItemID装载数据错误!"
                Return False
            End If
        End If

        Return True
    End Function

    Private Sub DoChangeInItemQty(ByVal lInID As Integer)
        ' A new MyStoreInItem gets the same service and resets the outgoing quantity of item
        ' lInID; its result is not checked.
        Dim objInItem As New MyStoreInItem

        ' 改变入仓的件数
        objInItem.SetService(G_objService)
        objInItem.ResetOutQty(lInID)
    End Sub

    Private Sub DoChangePreItemQty(ByVal lPreItemID As Integer)
        Dim objPreItem As New MyStoreOutPreItem

        objPreItem.SetService(G_objService)
    End Sub
End Class
