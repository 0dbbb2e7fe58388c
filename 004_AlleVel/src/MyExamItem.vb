' Holds one row of the MyExamItem table in private fields and keeps it in step with the database
' through G_objService, which SetService assigns and which every load, save and delete calls. A
' status field drives persistence: ClearData sets NObj, a successful load or save sets Obj, and a
' data setter that changes a value turns Obj into UObj through ChangeObjStatus. SaveToDB reads
' that status to choose an insert, an update or nothing. The database methods report failure by
' returning False and appending text to ErrorMessage rather than raising.
Option Strict Off
Option Explicit On

Imports ADODB


Public Class MyExamItem
	'Private and local variable declarations

    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text, and nothing in this class resets it, so it can still hold
    ''' messages from earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String


    'Property variable declarations
    Private lExamItemID As Integer
    Private lExamineID As Integer
    Private strExamPersonNo As String
    Private lItemStatus As Integer
    Private cScoreGet As Decimal
    Private strGetNote As String
    Private cScoreSelf As Decimal
    Private strSelfNote As String
    Private cScoreManage As Decimal
    Private strManageNote As String
    Private strDepartmentNo As String

 
    ''' <summary>
    ''' A new object starts in NObj with ExamItemID and ExamineID at -1, so its first SaveToDB
    ''' inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '设置服务部件
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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

    ''' <summary>
    ''' Unlike the data setters below, this one does not call ChangeObjStatus, so changing only the
    ''' key leaves an Obj object in Obj and SaveToDB then writes nothing.
    ''' </summary>
    Public Property ExamItemID() As Integer
        Get
            ExamItemID = lExamItemID
        End Get
        Set(ByVal Value As Integer)
            lExamItemID = Value
        End Set
    End Property

    Public Property ExamineID() As Integer
        Get
            ExamineID = lExamineID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter calls ChangeObjStatus only on a real change, so assigning a field
            ' its current value leaves a loaded object in Obj.
            If lExamineID <> Value Then
                lExamineID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExamPersonNo() As String
        Get
            ExamPersonNo = strExamPersonNo
        End Get
        Set(ByVal Value As String)
            If strExamPersonNo <> Value Then
                strExamPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ItemStatus() As Integer
        Get
            ItemStatus = lItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lItemStatus <> Value Then
                lItemStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScoreGet() As Decimal
        Get
            ScoreGet = cScoreGet
        End Get
        Set(ByVal Value As Decimal)
            If cScoreGet <> Value Then
                cScoreGet = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GetNote() As String
        Get
            GetNote = strGetNote
        End Get
        Set(ByVal Value As String)
            If strGetNote <> Value Then
                strGetNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScoreSelf() As Decimal
        Get
            ScoreSelf = cScoreSelf
        End Get
        Set(ByVal Value As Decimal)
            If cScoreSelf <> Value Then
                cScoreSelf = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SelfNote() As String
        Get
            SelfNote = strSelfNote
        End Get
        Set(ByVal Value As String)
            If strSelfNote <> Value Then
                strSelfNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ScoreManage() As Decimal
        Get
            ScoreManage = cScoreManage
        End Get
        Set(ByVal Value As Decimal)
            If cScoreManage <> Value Then
                cScoreManage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ManageNote() As String
        Get
            ManageNote = strManageNote
        End Get
        Set(ByVal Value As String)
            If strManageNote <> Value Then
                strManageNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

  
    ''' <summary>
    ''' A negative key falls back to the current ID. If that is also negative, the function returns
    ''' the default False without running a query or touching the data or error text. Example: a
    ''' fresh object with ID -1 calling LoadFromDB() returns False at once.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then
            lKey = lExamItemID
        End If
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lExamItemID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' This is set only after LoadDataFromDB has filled the fields. Those fields were written
        ' directly, bypassing the setters, so a freshly loaded object starts unmodified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj
        Exit Function
L1:
        ' A failed load wipes all earlier data, including the ID, so the object becomes a blank
        ' NObj record.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a row, so the next SaveToDB inserts a duplicate.
    ''' Example: an object loaded with ID 7 in Obj calls CopyFromDB(7); no query runs, and the ID
    ''' becomes -1 with status NObj. In UObj the same call reloads row 7 first, which discards the
    ''' unsaved edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean

        If lKey < 0 Then
            lKey = lExamItemID
        End If
        ' When the key and the ID are both negative, the result stays the default False.
        If lKey < 0 Then Exit Function

        If lKey = lExamItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj Then
            ' NObj makes the next SaveToDB insert a new row and replace lExamItemID with the new
            ' ID. The ID is cleared as in the other branch.
            lExamItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NObj
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                lExamItemID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NObj

                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

	Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NObj
                    strSQL = GetInsertSQL()
                    ' The value returned by DB_GetInsertID becomes the ID directly. A result of 0
                    ' or less counts as a failed insert; it is left in lExamItemID and the status
                    ' stays NObj.
                    lExamItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lExamItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.UObj
                    ' The update writes every column of the row whose ID is lExamItemID. It does
                    ' not check whether the ID is positive.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.Obj
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unmodified object succeeds without any database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.Obj
                    SaveToDB = True
                ' This catches TObj and any other status value.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' The key falls back to the current ID. This path assigns its message instead of appending, so
    ''' it replaces any earlier error text.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lExamItemID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect() Then
            ' The row is deleted by the given key even when it differs from this object's own ID.
            ' This object is cleared afterwards only when the key is its own.
            strSQL = "Delete From MyExamItem Where ExamItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                If lKey = lExamItemID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NObj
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
        ' ClearData also sets the ID to -1 and the status to NObj. A later Delete() without a key
        ' therefore fails with the missing-number message instead of running the delete again.
        If lKey = lExamItemID Then ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

	''' <summary>
	''' Fields are assigned directly, so the status does not change here; LoadFromDB sets Obj
	''' afterwards. Text columns go through SB_MyTrim and numeric columns through SB_MyVal before
	''' assignment.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo L0
        Dim rec As Recordset
        Dim strSQL As String

        strSQL = "Select * From MyExamItem Where ExamItemID = " & lKey
        rec = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row returns False without adding error text. LoadFromDB then clears the
        ' object.
        If rec.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True
            lExamineID = G_objService.SB_MyVal(rec.Fields("ExamineID").Value)
            strExamPersonNo = G_objService.SB_MyTrim(rec.Fields("ExamPersonNo").Value)
            lItemStatus = G_objService.SB_MyVal(rec.Fields("ItemStatus").Value)
            cScoreGet = G_objService.SB_MyVal(rec.Fields("ScoreGet").Value)
            strGetNote = G_objService.SB_MyTrim(rec.Fields("GetNote").Value)
            cScoreSelf = G_objService.SB_MyVal(rec.Fields("ScoreSelf").Value)
            strSelfNote = G_objService.SB_MyTrim(rec.Fields("SelfNote").Value)
            cScoreManage = G_objService.SB_MyVal(rec.Fields("ScoreManage").Value)
            strManageNote = G_objService.SB_MyTrim(rec.Fields("ManageNote").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rec.Fields("DepartmentNo").Value)
        End If
        ' The recordset is closed on both the found and the not-found paths.
        rec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        ' The error may occur before rec is assigned or after it is closed, so it is closed only
        ' when it exists and is still open.
        If Not rec Is Nothing Then
            If rec.State <> ObjectStateEnum.adStateClosed Then rec.Close()
        End If
    End Function

	''' <summary>
	''' Every data column is written, not only the changed ones. Text values pass through
	''' SB_FormatSQLString inside single quotes, and numbers are concatenated unquoted. Example:
	''' ExamineID 5, ItemStatus 1 and ID 9 give "Update MyExamItem Set
	''' ExamineID=5,...,ItemStatus=1,... Where ExamItemID=9".
	''' </summary>
	Private Function GetUpdateSQL() As String
        GetUpdateSQL = "Update MyExamItem Set "
        GetUpdateSQL = GetUpdateSQL & "ExamineID=" & lExamineID & ","
        GetUpdateSQL = GetUpdateSQL & "ExamPersonNo='" & G_objService.SB_FormatSQLString(strExamPersonNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ItemStatus=" & lItemStatus & ","
        GetUpdateSQL = GetUpdateSQL & "ScoreGet=" & cScoreGet & ","
        GetUpdateSQL = GetUpdateSQL & "GetNote='" & G_objService.SB_FormatSQLString(strGetNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ScoreSelf=" & cScoreSelf & ","
        GetUpdateSQL = GetUpdateSQL & "SelfNote='" & G_objService.SB_FormatSQLString(strSelfNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "ScoreManage=" & cScoreManage & ","
        GetUpdateSQL = GetUpdateSQL & "ManageNote='" & G_objService.SB_FormatSQLString(strManageNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        GetUpdateSQL = GetUpdateSQL & " Where ExamItemID=" & lExamItemID
    End Function

	''' <summary>
	''' The column list and the value list must keep the same order. ExamItemID is not listed;
	''' SaveToDB takes the new ID from DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into MyExamItem ("
        GetInsertSQL = GetInsertSQL & "ExamineID,"
        GetInsertSQL = GetInsertSQL & "ExamPersonNo,"
        GetInsertSQL = GetInsertSQL & "ItemStatus,"
        GetInsertSQL = GetInsertSQL & "ScoreGet,"
        GetInsertSQL = GetInsertSQL & "GetNote,"
        GetInsertSQL = GetInsertSQL & "ScoreSelf,"
        GetInsertSQL = GetInsertSQL & "SelfNote,"
        GetInsertSQL = GetInsertSQL & "ScoreManage,"
        GetInsertSQL = GetInsertSQL & "ManageNote,"
        GetInsertSQL = GetInsertSQL & "DepartmentNo"
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & lExamineID & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strExamPersonNo) & "',"
        GetInsertSQL = GetInsertSQL & lItemStatus & ","
        GetInsertSQL = GetInsertSQL & cScoreGet & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strGetNote) & "',"
        GetInsertSQL = GetInsertSQL & cScoreSelf & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strSelfNote) & "',"
        GetInsertSQL = GetInsertSQL & cScoreManage & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strManageNote) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        GetInsertSQL = GetInsertSQL & ")"
    End Function

     ''' <summary>
     ''' Resets every data field: the two IDs to -1, the numbers to 0 and the text to empty strings.
     ''' It also sets the status to NObj so the next save inserts. The error text is kept.
     ''' </summary>
     Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '初试化当前的数据  

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NObj
        lExamItemID = -1
        lExamineID = -1
        strExamPersonNo = ""
        lItemStatus = 0
        cScoreGet = 0
        strGetNote = ""
        cScoreSelf = 0
        strSelfNote = ""
        cScoreManage = 0
        strManageNote = ""
        strDepartmentNo = ""
    End Sub

	Private Sub SetDefaultNew()
        ClearData()
    End Sub

	''' <summary>
	''' Only Obj changes here, becoming UObj. An NObj object edited many times therefore still
	''' inserts, and UObj and TObj are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
        '在设置数据时，必须加上调整自身状态的调用
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NObj
            Case CalvoBex.SysConst.SysObjStatusConstants.UObj
            Case CalvoBex.SysConst.SysObjStatusConstants.Obj
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.UObj
            Case CalvoBex.SysConst.SysObjStatusConstants.TObj
        End Select
    End Sub

End Class
