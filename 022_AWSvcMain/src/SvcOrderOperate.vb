' Holds one SvcOrderOperate row in memory: a note plus a configurable number of numbered operation
' slots, each stored in columns Op<i>Flag, Op<i>PersonNo, Op<i>Date and Op<i>Note. The slot count
' comes from a system value read through the shared G_objService the first time CheckArray runs
' with a service present, so a service must be set before loading or saving for the slots to
' exist. Setters on a saved object move its status to modified through ChangeObjStatus, and
' SaveToDB picks insert, update or nothing from that status; after an insert it writes the new ID
' into a SvcOrderBill row. OverOperate works on the database directly, completing one slot only
' while its flag is still zero and then running a follow-up procedure.
Imports ADODB
Imports CalvoBex

Public Class SvcOrderOperate
    Inherits SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: SysObjNotSav inserts, SysObjModify updates, SysObjSaved writes nothing;
    ''' loads, saves, deletes and setters move it between these.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failures append ErrorToString() to whatever message was set before the jump to the handler,
    ''' and nothing in this class clears it between calls.
    ''' </summary>
    Private strErrorMsg As String   '#--?付?中的最近?生的??信息
    ''' <summary>
    ''' -1 means no row yet; ClearData and CopyFromDB set it so, and the Optional lKey = -1 defaults
    ''' of the load and delete methods fall back to it.
    ''' </summary>
    Private lOrderOperateID As Integer
    Private strOperateNote As String

    ''' <summary>
    ''' One operation slot; slot i (1-based) maps to the columns Op{i}Flag, Op{i}PersonNo, Op{i}Date
    ''' and Op{i}Note.
    ''' </summary>
    Private Structure TPMyOP
        Dim lOpFlag As Integer
        Dim strOpPersonNo As String
        Dim dtOpDate As Date
        Dim strOpNote As String
    End Structure
    Private ArrayItem() As TPMyOP
    ''' <summary>
    ''' Stays 0 until CheckArray finds a service; while it is 0 every indexed getter returns its
    ''' default and every indexed setter is ignored.
    ''' </summary>
    Private lArrayCount As Integer = 0

    Public Sub New()
        SetDefaultNew()
        ' Only sizes the slots if G_objService is already set; otherwise SetService sizes them
        ' later.
        CheckArray()
    End Sub

    Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when connected, but CheckArray below runs either way and
        ' sizes the slots if any service is already held.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
        CheckArray()
    End Function


#Region "属性"
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        '_DESCRIPTION = "syslpk对象的状态"
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns the status directly without ChangeObjStatus, so callers can force any state,
            ' including SysObjSaved to skip the next save.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        '_DESCRIPTION = "返回最近赋值一次人信息"
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property OrderOperateID() As Integer
        Get
            OrderOperateID = lOrderOperateID
        End Get
        Set(ByVal Value As Integer)
            lOrderOperateID = Value
        End Set
    End Property

    Public Property OperateNote() As String
        Get
            OperateNote = strOperateNote
        End Get
        Set(ByVal Value As String)
            If strOperateNote <> Value Then
                strOperateNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default property, so obj(i) reads slot i's flag. Indices are 1-based: with 5 slots, obj(5) =
    ''' 1 writes ArrayItem(4), while obj(0) = 1 or obj(6) = 1 is ignored and reading them returns 0.
    ''' </summary>
    Default Property OpFlag(ByVal lIdx As Integer) As Integer
        Get
            OpFlag = 0
            If lIdx > 0 And lIdx <= lArrayCount Then
                OpFlag = ArrayItem(lIdx - 1).lOpFlag
            End If
        End Get
        Set(ByVal Value As Integer)
            If lIdx > 0 And lIdx <= lArrayCount Then
                ' Only a real change marks the object modified, so rewriting the same value keeps
                ' it SysObjSaved and SaveToDB stays a no-op.
                If ArrayItem(lIdx - 1).lOpFlag <> Value Then
                    ArrayItem(lIdx - 1).lOpFlag = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    Property OpPersonNo(ByVal lIdx As Integer) As String
        Get
            OpPersonNo = ""
            If lIdx > 0 And lIdx <= lArrayCount Then
                OpPersonNo = ArrayItem(lIdx - 1).strOpPersonNo
            End If
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strOpPersonNo <> Value Then
                    ArrayItem(lIdx - 1).strOpPersonNo = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    Property OpDate(ByVal lIdx As Integer) As Date
        Get
            ' An out-of-range index assigns nothing, so the getter returns the default Date value.
            If lIdx > 0 And lIdx <= lArrayCount Then
                OpDate = ArrayItem(lIdx - 1).dtOpDate
            End If
        End Get
        Set(ByVal Value As Date)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).dtOpDate <> Value Then
                    ArrayItem(lIdx - 1).dtOpDate = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    Property OpNote(ByVal lIdx As Integer) As String
        Get
            OpNote = ""
            If lIdx > 0 And lIdx <= lArrayCount Then
                OpNote = ArrayItem(lIdx - 1).strOpNote
            End If
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strOpNote <> Value Then
                    ArrayItem(lIdx - 1).strOpNote = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

#End Region

#Region "OBJECT 通用方法"
    ''' <summary>
    ''' With no key the current ID is used; a negative key returns False without touching state.
    ''' Success sets status to SysObjSaved. Any failure, including a missing row, goes to L1, where
    ''' ClearData resets status, ID and note.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '_DESCRIPTION = "加载指定编号的SysLpk对象,成功装入返回 True,否则为False"
        On Error GoTo L1
        Dim bolRet As Boolean
        If lKey < 0 Then
            lKey = lOrderOperateID
        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bolRet = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lOrderOperateID = lKey
                bolRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysConst.SysObjStatusConstants.SysObjSaved
        LoadFromDB = bolRet
        Exit Function
L1:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record: field values are kept, but the ID becomes -1 and
    ''' the status SysObjNotSav, so the next SaveToDB inserts a new row. When the key equals the
    ''' current ID of an already saved object, no database read is made.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '_DESCRIPTION = "加载指定编号的SysLpk对象,成功装入返回 True,否则为False"
        If lKey < 0 Then
            lKey = lOrderOperateID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        Else
            If lKey = lOrderOperateID And lObjStatus = SysConst.SysObjStatusConstants.SysObjSaved Then
                lOrderOperateID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysObjNotSav
                CopyFromDB = True
                Exit Function
            Else
                If LoadFromDB(lKey) Then
                    lOrderOperateID = -1
                    lObjStatus = SysConst.SysObjStatusConstants.SysObjNotSav
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' lBillKey names the SvcOrderBill row that receives the new OrderOperateID after an insert;
    ''' the result of that bill update is not checked, so True is returned even if it fails.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        ' 保存对象,对象状态类型是

        '#通常用在两个,(1)新增数据的领料

        On Error GoTo L1
        Dim bolRet As Boolean
        Dim strSql As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysObjNotSav
                    strSql = GetInsertSQL()
                    ' The returned key is the new row's ID; only a positive value counts as
                    ' success.
                    lOrderOperateID = G_objService.DB_GetInsertID(strSql, False)
                    If lOrderOperateID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjSaved
                        bolRet = True
                        strSql = "Update SvcOrderBill Set OrderOperateID=" & lOrderOperateID & " Where OrderBillID=" & lBillKey
                        G_objService.DB_ExecUpdateSQL(strSql, False)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObjModify
                    strSql = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjSaved
                        bolRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObjSaved
                    ' Nothing changed since the last load or save, so there is nothing to write
                    ' and the call still succeeds.
                    bolRet = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bolRet
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes by key, defaulting to the current ID. On success the status becomes SysObjNotSav and
    ''' ClearData sets the ID to -1, so a later SaveToDB inserts the in-memory values as a new row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '_DESCRIPTION = "从数据库里面删除记录"
        On Error GoTo L1

        Dim bolRet As Boolean
        Dim strSql As String
        If lKey < 0 Then lKey = lOrderOperateID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bolRet = False

        If G_objService.DB_IsConnect Then
            strSql = "Delete From SvcOrderOperate Where OrderOperateID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysObjNotSav
                bolRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bolRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Call ClearData()
        Delete = bolRet
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads Op1 to OpN columns, where N is lArrayCount; a column that does not exist raises an
    ''' error, which L0 turns into False after closing the recordset. An empty result also returns
    ''' False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bolRet As Boolean
        Dim myRs As Recordset
        Dim i As Integer

        myRs = G_objService.DB_ExecSelectSQL("Select * From SvcOrderOperate Where OrderOperateID = " & lKey, False)
        If myRs.EOF Then
            bolRet = False
            myRs.Close()
            Exit Function
        End If
        bolRet = True

        strOperateNote = G_objService.SB_MyTrim(myRs.Fields("OperateNote").Value)

        ' Sizes the slots here in case the object was built before any service was set.
        Call CheckArray()
        For i = 1 To lArrayCount
            ArrayItem(i - 1).lOpFlag = CInt(G_objService.SB_MyVal(myRs.Fields("Op" & i & "Flag").Value))
            ArrayItem(i - 1).strOpPersonNo = G_objService.SB_MyTrim(myRs.Fields("Op" & i & "PersonNo").Value)
            ArrayItem(i - 1).dtOpDate = G_objService.DB_MyDate(myRs.Fields("Op" & i & "Date").Value)
            ArrayItem(i - 1).strOpNote = G_objService.SB_MyTrim(myRs.Fields("Op" & i & "Note").Value)
        Next i
        myRs.Close()
        LoadDataFromDB = bolRet
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not (myRs Is Nothing) Then
            If myRs.State = ObjectStateEnum.adStateOpen Then myRs.Close()
        End If
        LoadDataFromDB = False
    End Function

    Private Function GetUpdateSQL() As String
        Dim strSql As String
        Dim i As Integer

        ' Example with 2 slots and ID 7: "Update SvcOrderOperate Set
        ' OperateNote='..',Op1Flag=0,Op1Date='..',Op1PersonNo='..',Op1Note='..',Op2Flag=..., Where
        ' OrderOperateID=7"; each slot's text starts with a comma because OperateNote always comes
        ' first.
        strSql = "Update SvcOrderOperate Set "

        strSql = strSql & "OperateNote='" & G_objService.SB_FormatSQLString(strOperateNote) & "'"

        Call CheckArray()
        For i = 1 To lArrayCount
            strSql = strSql & ",Op" & i & "Flag=" & ArrayItem(i - 1).lOpFlag
            ' An unset slot's date is 1900-01-01, which is written as "1900-01-01 00:00:00".
            strSql = strSql & ",Op" & i & "Date='" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            strSql = strSql & ",Op" & i & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "'"
            strSql = strSql & ",Op" & i & "Note='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpNote) & "'"
        Next i

        strSql = strSql & " Where OrderOperateID=" & lOrderOperateID

        GetUpdateSQL = strSql
    End Function

    Private Function GetInsertSQL() As String
        '----------------------------------
        ' 取得 数据库 insert String
        '----------------------------------
        Dim strSql As String
        Dim strNames As String
        Dim strValues As String
        Dim i As Integer

        ' Column names and values are built in the same slot order, so the two lists line up;
        ' OperateNote is placed first in both, and every slot part starts with a comma.
        strNames = ""
        strValues = ""
        Call CheckArray()
        For i = 1 To lArrayCount
            strNames = strNames & ",Op" & i & "Flag" & ",Op" & i & "PersonNo" & ",Op" & i & "Date" & ",Op" & i & "Note"
            strValues = strValues & "," & ArrayItem(i - 1).lOpFlag & ",'" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpPersonNo) & "','" & Format(ArrayItem(i - 1).dtOpDate, "yyyy-MM-dd HH:mm:ss") & "','" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strOpNote) & "'"
        Next i

        strSql = "Insert Into SvcOrderOperate ("
        '# 常规设置
        strSql = strSql & "OperateNote" & strNames
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "'" & strValues
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

    ' 新增对象的时候,初始化设置
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '_DESCRIPTION = "设置一个新的成员信息"
        lObjStatus = SysConst.SysObjStatusConstants.SysObjNotSav
        ' Resets only status, ID and note; slot values loaded or set earlier are kept.
        lOrderOperateID = -1
        strOperateNote = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    '********************************************************************************
    '*   修改时,对象状态的修改
    '********************************************************************************
    Private Sub ChangeObjStatus()
        ' Only SysObjSaved moves to SysObjModify; an unsaved object stays SysObjNotSav so it is
        ' still inserted, and SysObjModify and SysObjNew are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysObjNotSav
                Exit Sub
            Case SysConst.SysObjStatusConstants.SysObjModify
                Exit Sub
            Case SysConst.SysObjStatusConstants.SysObjSaved
                lObjStatus = SysConst.SysObjStatusConstants.SysObjModify
            Case SysConst.SysObjStatusConstants.SysObjNew
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Updates one slot directly in the database and does not change the in-memory slots or status.
    ''' With lOver &gt; 0, a blank person defaults to the login number and a blank date to the
    ''' current time; otherwise (the print case) it writes flag 0, a blank person and the date
    ''' 1900-01-01. A key below 1 returns False at once.
    ''' </summary>
    Public Function OverOperate(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal lOver As Integer = 1, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim strSql As String
        Dim rs As Recordset
        Dim strField As String = ""

        If lKey < 1 Then
            OverOperate = False
            Exit Function
        End If

        If lOver > 0 Then '   是打印传来的0 is Print
            If strOpPersonNo = "" Then strOpPersonNo = G_objService.LG_GetParaStr(SysConst.SysParamConstants.SysLoginNo) '#对应e左面的当前操作员
            If strOpDate = "" Then strOpDate = G_objService.SB_GetTimeNow '#对应e左面的当前操作DATE
        Else
            lOver = 0
            strOpPersonNo = ""
            strOpDate = "1900-01-01"
        End If

        ' The join requires a SvcOrderBill row that points at this operate row; without one the
        ' result is empty and the "not found" message is set.
        rs = G_objService.DB_ExecSelectSQL("Select SvcOrderBill.OrderBillID,Op" & CStr(lIndex) & "Flag from SvcOrderBill,SvcOrderOperate Where SvcOrderBill.OrderOperateID=SvcOrderOperate.OrderOperateID And (SvcOrderOperate.OrderOperateID=" & CStr(lKey) & ")", False)
        If Not rs.EOF Then
            '# at first lOver For operate
            If G_objService.SB_MyVal(rs.Fields("Op" & CStr(lIndex) & "Flag").Value) = 0 Then

                ' The slot is written only while its current flag is 0, so a completed slot is
                ' never overwritten.
                strSql = "Update SvcOrderOperate Set "
                strSql = strSql & "Op" & CStr(lIndex) & "Flag=" & CStr(lOver) & ","
                strSql = strSql & "Op" & CStr(lIndex) & "PersonNo='" & G_objService.SB_FormatSQLString(strOpPersonNo) & "',"
                strSql = strSql & "Op" & CStr(lIndex) & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
                strSql = strSql & "Op" & CStr(lIndex) & "Date='" & G_objService.SB_FormatSQLString(strOpDate) & "'"

                ' strField is empty here, so the filter is only the operate key.
                strSql = strSql & " Where OrderOperateID=" & CStr(lKey) & strField

                OverOperate = G_objService.DB_ExecUpdateSQL(strSql, False)

                ' The follow-up procedure runs only after a successful completion (lOver > 0),
                ' receiving the slot index, the operate key and the linked OrderBillID.
                If lOver > 0 And OverOperate = True Then
                    ' 作业金额的更新，由发起者确定计算方式，同时发出指令
                    Call ExecProcedure(G_objService, SysConst.MyProcType.POperateAfterAction, lIndex, lKey, CInt(G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)), "", "")
                End If
            Else
                ' The flag is already nonzero, so no update runs and the function returns False.
                strErrorMsg = "此操作当前状态已完成，不可重复操作!"
            End If
        Else
            strErrorMsg = "未找到对应的SvcOrderOperate!"
        End If
        rs.Close()
    End Function

    Private Sub CheckArray()
        ' Sizes the slots once, and only when a service exists; the count is read from the
        ' SvcOperateCount system value. If that yields 0, the check repeats on every later call.
        If lArrayCount <= 0 And Not (G_objService Is Nothing) Then
            lArrayCount = CInt(G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysConst.ItemDBParameterConstants.SvcOperateCount)))
            ReDim ArrayItem(lArrayCount)
            Dim i As Integer
            For i = 1 To lArrayCount
                ArrayItem(i - 1).lOpFlag = 0
                ArrayItem(i - 1).strOpPersonNo = ""
                ' Same 1900-01-01 value that OverOperate writes when it resets a slot.
                ArrayItem(i - 1).dtOpDate = CDate("1900-01-01")
                ArrayItem(i - 1).strOpNote = ""
            Next
        End If
    End Sub

#End Region
End Class
