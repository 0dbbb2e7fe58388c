' Maps one SvcOrderOperate row to an object holding an operate note and a run of numbered
' operation slots, each with a flag, operator number, date and note. The slot count is read from a
' system value once a connected SysServer has been given through SetService, which must happen
' before any database call. LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB. The
' property setters move the status from Normal to Changed, and SaveToDB chooses insert or update
' from that status. OverOperate works straight on the database row, finishing or resetting one
' slot without touching the loaded fields, and then calls ExecProcedure for the linked bill.
Option Strict Off
Option Explicit On 
Imports ADODB
Imports CalvoBex
Public Class SvcOrderOperate
    Inherits CalvoBex.SysBaseCargo

    '本地变量拷贝这是一个本类注释
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means no row yet; ClearData and CopyFromDB set it to -1, and a successful insert replaces
    ''' it with the new key.
    ''' </summary>
    Private lOrderOperateID As Integer
    Private strOperateNote As String
    ''' <summary>
    ''' One slot per numbered column group OpNFlag/OpNPersonNo/OpNDate/OpNNote; slot N is stored at
    ''' array index N-1.
    ''' </summary>
    Private Structure TPMyOP
        Dim lOpFlag As Integer
        Dim strOpPersonNo As String
        Dim dtOpDate As Date
        Dim strOpNote As String
    End Structure
    ''' <summary>
    ''' Sized by CheckArray with ReDim ArrayItem(lArrayCount), so it holds lArrayCount+1 elements;
    ''' every loop stops at index lArrayCount-1.
    ''' </summary>
    Private ArrayItem() As TPMyOP
    ''' <summary>
    ''' Zero means not sized yet; CheckArray sizes the array only while this is zero or less, so
    ''' sizing normally happens once per instance.
    ''' </summary>
    Private lArrayCount As Integer = 0

    Public Sub New()
        SetDefaultNew()
        ' Unless a service is already set at this point, CheckArray does nothing here and the
        ' slots stay empty until SetService.
        CheckArray()
    End Sub
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when it reports a connection, but CheckArray runs either way
        ' and sizes the slots if any service is set by then.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
        CheckArray()
    End Function
    '对象状态指示
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigning the status directly skips ChangeObjStatus, so a caller can force New,
            ' Changed or Normal before SaveToDB.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ' 订单综合操作编号
    Public Property OrderOperateID() As Integer
        Get
            Return lOrderOperateID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the ID does not change the status; the ID only chooses the row that
            ' LoadFromDB, Delete and the update statement use.
            lOrderOperateID = Value
        End Set
    End Property
    ' 操作备注
    Public Property OperateNote() As String
        Get
            Return strOperateNote
        End Get
        Set(ByVal Value As String)
            ' The status is marked changed only when the new note differs, so writing back the
            ' same value keeps a Normal object Normal.
            If strOperateNote <> Value Then
                strOperateNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 操作标志
    Public Property OpFlag(ByVal lIdx As Integer) As Integer
        Get
            ' lIdx is 1-based; out of range, the getter falls through and returns the Integer
            ' default 0.
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).lOpFlag
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Writes to an index outside 1..lArrayCount are ignored, and the status is left
            ' unchanged.
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).lOpFlag <> Value Then
                    ArrayItem(lIdx - 1).lOpFlag = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ' 操作员
    Public Property OpPersonNo(ByVal lIdx As Integer) As String
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).strOpPersonNo
            Else
                Return ""
            End If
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

    ' 操作日期
    Public Property OpDate(ByVal lIdx As Integer) As Date
        Get
            ' Out of range, the getter falls through and returns the default Date value, not the
            ' 1900-01-01 value used for empty slots.
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).dtOpDate
            End If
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

    ' 操作备注
    Public Property OpNote(ByVal lIdx As Integer) As String
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).strOpNote
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strOpNote <> Value Then
                    ArrayItem(lIdx - 1).strOpNote = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key the current ID is used, and a negative key returns False without setting an
    ''' error message. On success the status becomes Normal.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If lKey < 0 Then lKey = lOrderOperateID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lOrderOperateID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysConst.SysObjStatusConstants.ObjStNormal
        Return LoadFromDB
L1:
        ' The failure path resets the ID, the note and the status to New, but the slot values keep
        ' whatever was read before the failure.
        ClearData()
        strErrorMsg += ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bRes As Boolean

        bRes = (lKey < 0)
        If bRes Then
            lKey = lOrderOperateID
        End If
        bRes = (lKey < 0)
        If bRes Then
            Return False
        End If

        ' When this record is already loaded and unchanged, no reload is needed. As on the reload
        ' path, the ID is dropped and the status switched to New, so the next save inserts a copy.
        bRes = (lKey = lOrderOperateID And lObjStatus = SysConst.SysObjStatusConstants.ObjStNormal)
        If bRes Then
            lOrderOperateID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjStNew
            Return True
        End If

        ' Reload path, for example key 12 while the object holds row 12 in Changed state: row 12
        ' is read again, pending edits are lost, then the ID becomes -1 and the status New.
        bRes = LoadFromDB(lKey)
        If bRes Then
            lOrderOperateID = -1
            lObjStatus = SysConst.SysObjStatusConstants.ObjStNew
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' On an insert, the SvcOrderBill row whose OrderBillID equals lBillKey is then pointed at the
    ''' new operate row. The result of that bill update is not checked.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim strDB As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.ObjStNew
                    strDB = GetInsertSQL()
                    ' The insert must come first because the bill link needs the key it returns; a
                    ' key of 0 or less is treated as a failed insert.
                    lOrderOperateID = G_objService.DB_GetInsertID(strDB, False)
                    If lOrderOperateID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.ObjStNormal
                        SaveToDB = True
                        strDB = "Update SvcOrderBill Set OrderOperateID=" & lOrderOperateID & " Where OrderBillID=" & lBillKey
                        G_objService.DB_ExecUpdateSQL(strDB, False)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.ObjStChanged
                    strDB = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strDB, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.ObjStNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Saving an unchanged object succeeds without touching the database; ObjStNull and
                ' any other status fall to the error branch.
                Case SysConst.SysObjStatusConstants.ObjStNormal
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
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key, or by the current ID when none is given. On success ClearData
    ''' resets the ID to -1 and the status to New, even when the deleted key was not the loaded one.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strDB As String

        If lKey < 0 Then
            lKey = lOrderOperateID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            strDB = "Delete From SvcOrderOperate Where OrderOperateID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strDB, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.ObjStNew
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
        ClearData()
        Exit Function
L1:
        strErrorMsg += ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Returns False when no row matches. Otherwise the column names Op1Flag…OpNFlag and the others
    ''' are built from the slot index, so the table must have a column group for every slot up to
    ''' lArrayCount.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim cnADO As ADODB.Recordset
        Dim bExist As Boolean
        Dim i As Integer

        cnADO = G_objService.DB_ExecSelectSQL("Select * From SvcOrderOperate Where OrderOperateID = " & lKey, False)
        If cnADO.EOF Then
            bExist = False
            cnADO.Close()
            Return bExist
        Else
            bExist = True
        End If
        strOperateNote = G_objService.SB_MyTrim(cnADO.Fields("OperateNote").Value)
        ' Ensures the slot count is known before the loop reads columns by index.
        CheckArray()
        For i = 1 To lArrayCount
            ArrayItem(i - 1).lOpFlag = G_objService.SB_MyVal(cnADO.Fields("Op" & i & "Flag").Value)
            ArrayItem(i - 1).strOpPersonNo = G_objService.SB_MyTrim(cnADO.Fields("Op" & i & "PersonNo").Value)
            ArrayItem(i - 1).dtOpDate = G_objService.DB_MyDate(cnADO.Fields("Op" & i & "Date").Value)
            ArrayItem(i - 1).strOpNote = G_objService.SB_MyTrim(cnADO.Fields("Op" & i & "Note").Value)
        Next i
        cnADO.Close()
        Return bExist
L0:
        strErrorMsg += ErrorToString()
        ' On a runtime error the recordset is closed only if it was created and is still open.
        If Not cnADO Is Nothing Then
            If cnADO.State = ObjectStateEnum.adStateOpen Then cnADO.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' With two slots the result reads "Update SvcOrderOperate Set
    ''' OperateNote='…',Op1Flag=…,Op1Date='…',Op1PersonNo='…',Op1Note='…',Op2Flag=…" and ends with
    ''' the current ID in the Where clause.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim i As Integer

        GetUpdateSQL = "Update SvcOrderOperate Set "
        GetUpdateSQL = GetUpdateSQL & "OperateNote='" & G_objService.SB_FormatSQLString(strOperateNote) & "'"
        CheckArray()
        For i = 1 To lArrayCount
            GetUpdateSQL = GetUpdateSQL & ",Op" & i & "Flag=" & ArrayItem(i - 1).lOpFlag
            ' Dates are written as yyyy-MM-dd HH:mm:ss text in quotes, the same form GetInsertSQL
            ' uses.
            GetUpdateSQL = GetUpdateSQL & ",Op" & i & "Date='" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            GetUpdateSQL = GetUpdateSQL & ",Op" & i & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "'"
            GetUpdateSQL = GetUpdateSQL & ",Op" & i & "Note='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpNote) & "'"
        Next i
        GetUpdateSQL = GetUpdateSQL & " Where OrderOperateID=" & lOrderOperateID
    End Function

    ''' <summary>
    ''' Column and value lists are built in the same loop so each OpN column lines up with its
    ''' value; each piece starts with a comma, which works because OperateNote always comes first.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strKey As String
        Dim strValue As String
        Dim i As Integer

        strKey = ""
        strValue = ""
        CheckArray()
        For i = 1 To lArrayCount
            strKey = strKey & ",Op" & i & "Flag,Op" & i & "PersonNo,Op" & i & "Date,Op" & i & "Note"
            strValue = strValue & "," & ArrayItem(i - 1).lOpFlag & ",'" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "','" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "','" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpNote) & "'"
        Next i
        GetInsertSQL = "Insert Into SvcOrderOperate ("
        GetInsertSQL = GetInsertSQL & "OperateNote" & strKey
        GetInsertSQL = GetInsertSQL & ") Values("
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "'" & strValue
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Resets only the status, ID and note; the slot array keeps its values.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.ObjStNew
        lOrderOperateID = -1
        strOperateNote = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal moves to Changed. A New object stays New, so edits before its first save still
    ''' lead to an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ObjStNew
            Case SysConst.SysObjStatusConstants.ObjStChanged
            Case SysConst.SysObjStatusConstants.ObjStNormal
                lObjStatus = SysConst.SysObjStatusConstants.ObjStChanged
            Case SysConst.SysObjStatusConstants.ObjStNull
        End Select
    End Sub
    '单操作完成
    Public Function OverOperate(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal lOver As Integer = 1, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim cnADO As Recordset
        Dim strSQL As String
        Dim strState As String

        OverOperate = False
        strState = ""
        strSQL = ""
        If lKey < 1 Then Return False
        If lOver > 0 Then
            If strOpPersonNo = "" Then
                strOpPersonNo = G_objService.LG_GetParaStr(SysConst.ClientParaConstants.SysOperatorNo)
            End If
            If strOpDate = "" Then strOpDate = G_objService.SB_GetTimeNow
        Else
            lOver = 0
            strOpPersonNo = ""
            strOpDate = "1900-01-01"
        End If
        ' The join finds the row only when a SvcOrderBill row references this operate row, so an
        ' unlinked row is reported as not found.
        cnADO = G_objService.DB_ExecSelectSQL("Select SvcOrderBill.OrderBillID,Op" & lIndex.ToString & "Flag from SvcOrderBill,SvcOrderOperate Where SvcOrderBill.OrderOperateID=SvcOrderOperate.OrderOperateID And (SvcOrderOperate.OrderOperateID=" & lKey.ToString & ")", False)
        If Not cnADO.EOF Then
            ' The update runs only while the slot flag is 0. For example, a slot with flag 1
            ' refuses both a second finish and a reset call with lOver 0.
            If G_objService.SB_MyVal(cnADO.Fields("Op" & lIndex.ToString & "Flag").Value) = 0 Then
                strSQL = "Update SvcOrderOperate Set "
                strSQL = strSQL & "Op" & lIndex & "Flag=" & lOver & ","
                strSQL = strSQL & "Op" & lIndex & "PersonNo='" & G_objService.SB_FormatSQLString(strOpPersonNo) & "',"
                strSQL = strSQL & "Op" & lIndex & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
                strSQL = strSQL & "Op" & lIndex & "Date='" & G_objService.SB_FormatSQLString(strOpDate) & "'"
                ' strState is always empty here, so the row is selected by OrderOperateID alone.
                strSQL = strSQL & " Where OrderOperateID=" & lKey & strState
                OverOperate = G_objService.DB_ExecUpdateSQL(strSQL, False)
                If lOver > 0 And OverOperate Then
                    ' Runs only after a successful finish, not after a reset, and passes the slot
                    ' index, the operate key and the linked bill's ID.
                    ExecProcedure(G_objService, PrevligeConstants.probill_setoverorderstate, lIndex, lKey, CInt(G_objService.SB_MyVal(cnADO.Fields("OrderBillID").Value)), "", "")
                End If
            Else
                strErrorMsg = "此操作当前状态已完成，不可重复操作!"
            End If
        Else
            strErrorMsg = "未找到对应的SvcOrderOperate!"
        End If
        ' The result is the update's success; when the row is missing or the slot is already set,
        ' only strErrorMsg explains the False.
        cnADO.Close()
    End Function

    ''' <summary>
    ''' The count comes from system value 930 converted by SB_MyVal. If that gives 0, nothing is
    ''' sized and the read is tried again on the next call.
    ''' </summary>
    Private Sub CheckArray()
        If lArrayCount <= 0 And Not G_objService Is Nothing Then
            lArrayCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(930))
            ReDim ArrayItem(lArrayCount)
            Dim i As Integer
            For i = 1 To lArrayCount
                ArrayItem(i - 1).lOpFlag = 0
                ArrayItem(i - 1).strOpPersonNo = ""
                ' Under Option Strict Off the string is converted to a Date. 1900-01-01 is also
                ' the value OverOperate writes when it resets a slot.
                ArrayItem(i - 1).dtOpDate = "1900-01-01"
                ArrayItem(i - 1).strOpNote = ""
            Next
        End If
    End Sub
End Class
