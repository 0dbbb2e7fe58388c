''' <summary>
''' Holds one SvcOrderHBLOp row: a header note plus a configurable number of numbered operation
''' steps, each with a flag, person number, date and note, stored in columns HBLOp1… to HBLOpN…. The
''' step count is read once from a system value by CheckArray, on the first load, save or SQL build
''' after a service is set. Changing a property through its setter moves a loaded object from normal
''' to modified. SaveToDB uses that status to choose between insert, update or nothing, while
''' LoadFromDB and CopyFromDB fill the object and reset the status. SetService must first store a
''' connected service, because every database method here goes through G_objService; OverOperate
''' instead writes one step straight to the table without touching the object's fields.
''' </summary>
Public Class SvcOrderHBLOp
  Inherits CalvoBex.SysBaseCargo


  ''' <summary>
  ''' Tracks the object's lifecycle: New means SaveToDB inserts, Modify means it updates, Normal
  ''' means there is nothing to save; ChangeObjStatus and the load, save and delete methods move it
  ''' between these states.
  ''' </summary>
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Error text that accumulates: the failure paths append to it with +=, so messages from
    ''' earlier failed calls stay until the field is overwritten by a direct assignment.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the loaded row; -1 (set by ClearData and the copy path) marks an object that has no
    ''' row yet.
    ''' </summary>
    Private lOrderHBLOpID As Integer
    Private strOrderHBLOpNote As String

    Private Structure TPMyOP
        Public lOpFlag As Integer
        Public strOpPersonNo As String
        Public dtOpDate As Date
        Public strHBLOpNote As String
    End Structure
    ''' <summary>
    ''' Per-step data in zero-based slots; public 1-based step index i maps to ArrayItem(i - 1).
    ''' Sized by CheckArray.
    ''' </summary>
    Private ArrayItem() As TPMyOP
    ''' <summary>
    ''' Stays 0 until CheckArray reads the configured step count, and every indexed property treats
    ''' any index above it as out of range.
    ''' </summary>
    Private lArrayCount As Integer = 0
    Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports a live connection; otherwise the previously set
    ''' service stays in place and False is returned.
    ''' </summary>
    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then G_objService = objSvc : Return True
        Return False
    End Function

    Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    Property OrderHBLOpID() As Integer
        Get
            OrderHBLOpID = lOrderHBLOpID
        End Get
        Set(ByVal value As Integer)
            lOrderHBLOpID = value
        End Set
    End Property

    Property OrderHBLOpNote() As String
        Get
            OrderHBLOpNote = strOrderHBLOpNote
        End Get
        Set(ByVal value As String)
            If strOrderHBLOpNote <> value Then
                strOrderHBLOpNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default property, so obj(i) reads or writes step i's flag. An index outside 1..lArrayCount
    ''' is ignored on set and yields the Integer default 0 on get.
    ''' </summary>
    Default Property OpFlag(ByVal lIdx As Integer) As Integer
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then Return ArrayItem(lIdx - 1).lOpFlag
        End Get
        Set(ByVal value As Integer)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).lOpFlag <> value Then
                    ArrayItem(lIdx - 1).lOpFlag = value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range indexes return an empty string and ignore writes; a real change marks the
    ''' object modified.
    ''' </summary>
    Property OpPersonNo(ByVal lIdx As Integer) As String
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then Return ArrayItem(lIdx - 1).strOpPersonNo
            Return ""
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strOpPersonNo <> Value Then
                    ArrayItem(lIdx - 1).strOpPersonNo = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    Property HBLOpNote(ByVal lIdx As Integer) As String
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then Return ArrayItem(lIdx - 1).strHBLOpNote
            Return ""
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strHBLOpNote <> Value Then
                    ArrayItem(lIdx - 1).strHBLOpNote = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' An out-of-range index returns the Date default value, not the 1900-01-01 placeholder that
    ''' CheckArray puts into unused steps.
    ''' </summary>
    Property OpDate(ByVal lIdx As Integer) As Date
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then Return ArrayItem(lIdx - 1).dtOpDate
        End Get
        Set(ByVal Value As Date)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).dtOpDate <> Value Then
                    ArrayItem(lIdx - 1).dtOpDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' With the default -1 the current ID is reloaded; if that is also negative it returns False
    ''' without setting an error message.
    ''' </summary>
    Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderHBLOpID
        If lKey < 0 Then Return False

        Dim bRet As Boolean = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderHBLOpID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Loaded data matches the row, so the object counts as unchanged until a setter modifies
        ' it.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
        Return bRet
' Any failure, including a runtime error from the read, clears the header fields so the object
' looks new, then appends the current error text, if any.
L1:
        ClearData()
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Produces an unsaved duplicate: the data is loaded, then the ID is dropped and the status set
    ''' to New so the next SaveToDB inserts a new row.
    ''' </summary>
    Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderHBLOpID
        If lKey < 0 Then Return False

        ' If this key is already loaded and unchanged, the in-memory data is reused and no
        ' database read is made.
        If lKey = lOrderHBLOpID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal Then
            lOrderHBLOpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If

        If LoadFromDB(lKey) Then
            lOrderHBLOpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Return True
        End If
        Return False
    End Function

    '保存到数据库
    Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bRet As Boolean
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the insert and returns the new key; any value of 0 or
                    ' less is treated as a failed insert.
                    lOrderHBLOpID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lOrderHBLOpID > 0) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                        bRet = True
                        ' Links the new record to its bill by writing the key into SvcHBill; the
                        ' return value of this update does not change the method's result.
                        strSQL = "Update SvcHBill Set OrderHBLOpID=" & CStr(lOrderHBLOpID) & " Where HBillID=" & CStr(lBillKey)
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged object still reports success, so callers can call SaveToDB without
                ' first checking the status.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal    '数据无变化
                    bRet = True
                ' Covers the error status and any other value, which cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bRet

L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    '删除
    Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        If lKey < 0 Then lKey = lOrderHBLOpID
        If lKey < 0 Then
            Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        End If

        bRet = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            strSQL = "Delete From SvcOrderHBLOp Where OrderHBLOpID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' After a delete the object counts as new, so a later SaveToDB would insert it
                ' again as a fresh row under a new ID.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Return bRet
L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    '从数据库中载入
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bRet As Boolean
        Dim strSQL As String
        Dim i As Integer
        Dim rstSvcBill As ADODB.Recordset

        strSQL = "Select * From SvcOrderHBLOp Where OrderHBLOpID = " & CStr(lKey)
        rstSvcBill = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rstSvcBill.EOF Then
            bRet = False
            rstSvcBill.Close()
            Exit Function
        End If

        bRet = True

        strOrderHBLOpNote = G_objService.SB_MyTrim(rstSvcBill.Fields("OrderHBLOpNote").Value)

        ' Ensures lArrayCount is known before the loop. With 3 steps it reads HBLOp1Flag,
        ' HBLOp1PersonNo, HBLOp1Date, HBLOp1Note and so on up to HBLOp3Note.
        CheckArray()
        For i = 1 To lArrayCount
            ArrayItem(i - 1).lOpFlag = CInt(G_objService.SB_MyVal(rstSvcBill.Fields("HBLOp" & CStr(i) & "Flag").Value))
            ArrayItem(i - 1).strOpPersonNo = G_objService.SB_MyTrim(rstSvcBill.Fields("HBLOp" & CStr(i) & "PersonNo").Value)
            ArrayItem(i - 1).dtOpDate = G_objService.DB_MyDate(rstSvcBill.Fields("HBLOp" & CStr(i) & "Date").Value)
            ArrayItem(i - 1).strHBLOpNote = G_objService.SB_MyTrim(rstSvcBill.Fields("HBLOp" & CStr(i) & "Note").Value)
        Next
        rstSvcBill.Close()
        Return bRet
L0:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    '获取更新的SQL语句
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        Dim lMax, i As Integer

        strSQL = "Update SvcOrderHBLOp Set "
        strSQL += "OrderHBLOpNote='" & G_objService.SB_FormatSQLString(strOrderHBLOpNote) & "'"
        CheckArray()

        'HBLOp
        lMax = lArrayCount
        For i = 1 To lMax
            strSQL += ",HBLOp" & CStr(i) & "Flag=" & CStr(ArrayItem(i - 1).lOpFlag)
            strSQL += ",HBLOp" & CStr(i) & "Date='" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            strSQL += ",HBLOp" & CStr(i) & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "'"
            strSQL += ",HBLOp" & CStr(i) & "Note='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strHBLOpNote) & "'"
        Next i

        strSQL += " Where OrderHBLOpID=" & CStr(lOrderHBLOpID)
        GetUpdateSQL = strSQL
    End Function

    '取得新增的SQL语句
    Private Function GetInsertSQL() As String
        Dim strHead, strTail, strSQL As String
        Dim i, lMax As Integer

        strHead = "" : strTail = ""
        CheckArray()

        lMax = lArrayCount
        For i = 1 To lMax
            strHead += ",HBLOp" & CStr(i) & "Flag,HBLOp" & CStr(i) & "PersonNo,HBLOp" & CStr(i) & "Date,HBLOp" & CStr(i) & "Note"
            strTail += "," & CStr(ArrayItem(i - 1).lOpFlag) & _
                    ",'" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "'" & _
                    ",'" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'" & _
                    ",'" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strHBLOpNote) & "'"
        Next

        strSQL = "Insert Into SvcOrderHBLOp (" _
               + "OrderHBLOpNote" & strHead _
               + ") Values(" _
               + "'" & G_objService.SB_FormatSQLString(strOrderHBLOpNote) & "'" _
               + strTail
        strSQL += ")"
        GetInsertSQL = strSQL
    End Function

    '清除所有数据
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        lOrderHBLOpID = -1
        strOrderHBLOpNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Modify. A New object stays New so it is still inserted, and Error is
    ''' left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNormal
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModify
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusError
        End Select
    End Sub

    ''' <summary>
    ''' Marks step lIndex of row lKey done or undone directly in the table. For example,
    ''' OverOperate(5, 2) sets HBLOp2Flag=1, fills in the default person and the current time, and
    ''' leaves the in-memory fields unchanged.
    ''' </summary>
    Public Function OverOperate(ByVal lKey As Integer, ByVal lIndex As Integer, _
                                Optional ByVal strNote As String = "", Optional ByVal lOver As Integer = 1, _
                                Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim strSQL As String
        Dim strAft As String = ""

        ' Keys below 1 are rejected without touching the database.
        If lKey < 1 Then Return False

        If lOver > 0 Then
            If strOpPersonNo = "" Then strOpPersonNo = G_objService.LG_GetParaStr(101)
            If strOpDate = "" Then strOpDate = G_objService.SB_GetTimeNow()
        Else
            lOver = 0
            strOpPersonNo = ""
            strOpDate = "1900-01-01"
        End If

        strSQL = "Update SvcOrderHBLOp Set "
        strSQL += "HBLOp" & CStr(lIndex) & "Flag=" & CStr(lOver) & ","
        strSQL += "HBLOp" & CStr(lIndex) & "PersonNo='" & G_objService.SB_FormatSQLString(strOpPersonNo) & "',"
        strSQL += "HBLOp" & CStr(lIndex) & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL += "HBLOp" & CStr(lIndex) & "Date='" & G_objService.SB_FormatSQLString(strOpDate) & "'"
        strSQL += " Where OrderHBLOpID=" & CStr(lKey) & strAft
        Return G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function
    ''' <summary>
    ''' Runs only while the count is unset and a service exists, so the step count is fixed after
    ''' the first successful read and later configuration changes are not picked up.
    ''' </summary>
    Private Sub CheckArray()
        If lArrayCount <= 0 And Not (G_objService Is Nothing) Then
            lArrayCount = CInt(G_objService.SB_MyVal(G_objService.DB_GetSystemValue(926)))
            ' Allocates indexes 0..lArrayCount, and the loop fills slots 0..lArrayCount-1, the
            ' only ones the 1-based properties and SQL builders reach.
            ReDim ArrayItem(0 To lArrayCount)
            Dim i As Integer
            For i = 1 To lArrayCount
                ArrayItem(i - 1).lOpFlag = 0
                ArrayItem(i - 1).strOpPersonNo = ""
                ArrayItem(i - 1).dtOpDate = CDate("1900-01-01")
                ArrayItem(i - 1).strHBLOpNote = ""
            Next
        End If
    End Sub
End Class
