' Keeps one privilege record from the SysPrevilige table in memory: four level fields, an
' object-type field, and an array of integer privilege words that is stored in the database as the
' comma-joined string PrvChar. SetService must be called first, because every database method goes
' through G_objService and that call also sizes the word array. The property setters move a loaded
' object from OK to Update status through ChangeObjStatus, SaveToDB picks INSERT or UPDATE from
' that status, and a successful LoadFromDB puts it back to OK. BitGetPrevilige and
' FormGetPrevilige decode single permissions from the words. The copy routines build SQL batches
' that give another privilege ID the same main row and the same rows in the related permission
' tables.
Option Explicit On

Imports System.Math
Imports ADODB
Imports Fennoza.CalvoBex
Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.AWSysScript

Partial Public Class SysPrevilige
    Inherits SysBaseCargo

    ' *** 对象属性内部变量
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error paths append ErrorToString() to whatever text is already here rather than replacing
    ''' it, and ClearData does not reset it, so messages from earlier failures can remain in front
    ''' of new ones.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' -1 means no record is loaded; ClearData sets it, and LoadFromDB, CopyFromDB and Delete fall
    ''' back to this value when called without a key.
    ''' </summary>
    Private lPreviligeID As Integer
    Private lMessageLevel As Integer
    Private lDocumentLevel As Integer
    Private lOBLStatusLevel As Integer
    Private lObjTypePrv As Integer
    Private strPrvChar As String               '权限串
    ''' <summary>
    ''' Starts at 100, but SetService can replace it with a positive system value and resize
    ''' lArrPrvValue, so every loop and range check uses this field instead of a fixed number.
    ''' </summary>
    Private conPrvCount As Integer = 100        '权限值个数
    ''' <summary>
    ''' Each element is one privilege word whose bits are read by BitGetPrevilige and
    ''' FormGetPrevilige; -1, which has every bit set, is the cleared value written by ClearData and
    ''' MakeDefPrv.
    ''' </summary>
    Private lArrPrvValue(conPrvCount - 1) As Integer '权限个数

    '----------------------------------------------------------
    ' 过程名称: Class_Initialize
    ' 功能描述: 缺省大小
    '----------------------------------------------------------
    Public Sub New()
        ' Resets every field through ClearData, so a new object starts in NewStatus with
        ' PreviligeID -1 and all words at -1.
        SetDefaultNew()
    End Sub

    '----------------------------------------------------------
    ' 过程名称: SetService
    ' 功能描述: 设置对象的Service
    '----------------------------------------------------------
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' When the service is not connected, G_objService is left as it was, the array keeps its
        ' current size, and False is returned.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
            ' *** 设置权限数
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10115)) > 0 Then
                ' Example: a system value of 120 resizes the array to indices 0 to 119. ReDim
                ' without Preserve leaves every element at 0, not the -1 that ClearData writes.
                conPrvCount = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10115))
                ReDim lArrPrvValue(conPrvCount - 1)
            End If
        Else
            SetService = False
        End If
    End Function

    ' *** 对象属性设置
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly does not go through ChangeObjStatus, so a caller can
            ' force any status, such as UpdateStatus, before calling SaveToDB.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    Public ReadOnly Property PreviligeID() As Integer
        Get
            PreviligeID = lPreviligeID
        End Get
    End Property

    Public Property MessageLevel() As Integer
        Get
            MessageLevel = lMessageLevel
        End Get
        Set(Value As Integer)
            ' An equal value returns early, so assigning the current value does not turn an OK
            ' object into an Update object. The other setters below follow the same rule.
            If lMessageLevel = Value Then Exit Property
            lMessageLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property DocumentLevel() As Integer
        Get
            DocumentLevel = lDocumentLevel
        End Get
        Set(Value As Integer)
            If lDocumentLevel = Value Then Exit Property
            lDocumentLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OBLStatusLevel() As Integer
        Get
            OBLStatusLevel = lOBLStatusLevel
        End Get
        Set(Value As Integer)
            If lOBLStatusLevel = Value Then Exit Property
            lOBLStatusLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ObjTypePrv() As Integer
        Get
            ObjTypePrv = lObjTypePrv
        End Get
        Set(Value As Integer)
            If lObjTypePrv = Value Then Exit Property
            lObjTypePrv = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property PrvChar() As String
        Get
            PrvChar = strPrvChar
        End Get
        Set(Value As String)
            If strPrvChar = Value Then Exit Property
            strPrvChar = Value
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Default property, so obj(i) reads or writes word i. Reads outside the range return 0 rather
    ''' than -1, and writes outside it are ignored. Example: with 100 words, obj(100) reads 0 and
    ''' obj(100) = 5 changes nothing.
    ''' </summary>
    Default Public Property PrvValue(ByVal lIdx As Integer) As Integer
        Get
            If lIdx >= 0 And lIdx < conPrvCount Then
                PrvValue = lArrPrvValue(lIdx)
            Else
                PrvValue = 0
            End If
        End Get
        Set(ByVal iValue As Integer)
            If lIdx < 0 Or lIdx >= conPrvCount Then Exit Property
            ' An unchanged word returns early, so it does not mark the object as modified.
            If lArrPrvValue(lIdx) = iValue Then Exit Property
            lArrPrvValue(lIdx) = iValue
            ChangeObjStatus()
        End Set
    End Property


    ' *** 主要数据处理函数
    '----------------------------------------------------------
    ' 过程名称: LoadFromDB
    ' 功能描述: 从数据库中读出该对象
    '----------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' On a failed load the object is cleared and False is returned.
        On Error GoTo L1
        If lKey < 0 Then lKey = lPreviligeID
        ' With no usable key the function returns its default False, and it does not touch the
        ' current data or the error text.
        If lKey < 0 Then Exit Function
        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' A missing row or a read error jumps to L1, and ClearData there wipes the previous
            ' values, so a failed load leaves the object in NewStatus with ID -1 instead of
            ' keeping the old record.
            If LoadDataFromDB(lKey) = False Then GoTo L1
            lPreviligeID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful read; the status is written directly because
        ' LoadDataFromDB fills the fields without going through the setters.
        lObjStatus = SysObjStatusConstants.OKStatus
        Exit Function
L1:
        ClearData()
        ' Appends the description of the current runtime error, if any, to the message set before
        ' the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '----------------------------------------------------------
    ' 过程名称: CopyFromDB
    ' 功能描述: 从数据库中读出该对象到NEW状态
    '----------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPreviligeID
        If lKey < 0 Then Exit Function
        ' If the requested key is already loaded and unchanged, no database read is needed.
        ' Marking the object NewStatus makes the next SaveToDB insert a fresh record under a newly
        ' allocated ID.
        If lKey = lPreviligeID And lObjStatus = SysObjStatusConstants.OKStatus Then
            lObjStatus = SysObjStatusConstants.NewStatus
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lObjStatus = SysObjStatusConstants.NewStatus
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '----------------------------------------------------------
    ' 过程名称: SaveToDB
    ' 功能描述: 把该对象新增或更新到数据库中
    '----------------------------------------------------------
    Public Function SaveToDB() As Boolean
        ' The branch taken depends on lObjStatus. Example: after LoadFromDB and then MessageLevel
        ' = 3, the status is Update, so an UPDATE is sent for lPreviligeID.
        On Error GoTo L2

        If G_objService.DB_IsConnect = True Then
            ' Writes the array into PrvChar before the status is read. The PrvChar setter calls
            ' ChangeObjStatus when the string differs, so a loaded OK object whose stored string
            ' does not match the array becomes Update here.
            ProcessSavePrvChar()
            Select Case lObjStatus
                Case SysObjStatusConstants.NewStatus
                    ' *** 新增上去时要重新设置
                    MakeDefPrv()
                    ' Val turns the text from SB_GetNextIndex into a number. Non-numeric text
                    ' gives 0, which the positive-ID check below rejects.
                    lPreviligeID = Val(G_objService.SB_GetNextIndex("SysPrevilige", "PreviligeID", "", ""))
                    ' Serialized again because MakeDefPrv has just changed the array.
                    ProcessSavePrvChar()
                    Dim strSQL As String = GetInsertSQL()
                    ' Success here depends on the insert succeeding and the allocated ID being positive.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) AndAlso lPreviligeID > 0 Then
                        ' After the insert the object is OK, so later saves write nothing until a
                        ' setter changes a value.
                        lObjStatus = SysObjStatusConstants.OKStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                Case SysObjStatusConstants.UpdateStatus
                    ProcessSavePrvChar()
                    Dim strSQL As String = GetUpdateSQL(lPreviligeID)
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.OKStatus
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' Nothing has changed, so nothing is written and success is reported.
                Case SysObjStatusConstants.OKStatus
                    SaveToDB = True
                ' Any other status, such as RemoveStatus, is reported as an error.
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
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    '----------------------------------------------------------
    ' 过程名称: Delete
    ' 功能描述: 删除数据库中相应的记录
    '----------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lPreviligeID
        ' A negative key replaces the error text instead of appending to it and returns at once,
        ' without touching the database.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' The key can refer to a record other than the one loaded. After a successful delete,
            ' the ClearData below still wipes this object either way.
            strSQL = "Delete SysPrevilige Where PreviligeID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.NewStatus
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
        ' On success the object ends up cleared, in NewStatus with ID -1.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' *** 内部函数
    '----------------------------------------------------------
    ' 过程名称: LoadDataFromDB
    ' 功能描述: 从数据库中读出该对象:不初始化
    '----------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills the fields without clearing them first. The caller, LoadFromDB, sets the ID and
        ' status only after this returns True.
        On Error GoTo L0
        Dim rsTmp As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysPrevilige Where PreviligeID = " & lKey, False)
        ' No matching row returns False without adding any error text, so LoadFromDB records only
        ' whatever ErrorToString() yields.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Fields are assigned directly and not through the setters, so loading does not change
        ' lObjStatus.
        lMessageLevel = G_objService.SB_MyVal(rsTmp("MessageLevel").Value)
        lDocumentLevel = G_objService.SB_MyVal(rsTmp("DocumentLevel").Value)
        lObjTypePrv = G_objService.SB_MyVal(rsTmp("ObjTypePrv").Value)
        lOBLStatusLevel = G_objService.SB_MyVal(rsTmp("OBLStatusLevel").Value)
        strPrvChar = G_objService.SB_MyTrim(rsTmp("PrvChar").Value)
        rsTmp.Close()
        ' Must follow the strPrvChar assignment, because it splits that string into the word
        ' array.
        ProcessLoadPrvChar()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' On a runtime error the recordset is closed only when it was created and is still open.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    '----------------------------------------------------------
    ' 过程名称: GetUpdateSQL
    ' 功能描述: 获取UPDATE的SQL语句
    '----------------------------------------------------------
    Private Function GetUpdateSQL(ByVal lPrvID As Integer) As String
        ' Takes the target ID as a parameter, so CopyPrevilige can write this object's current
        ' values onto another record. Numeric fields are joined into the SQL as they are, and only
        ' PrvChar is escaped by SB_FormatSQLString and quoted.
        Dim strSQL As String
        strSQL = "Update SysPrevilige Set "
        strSQL = strSQL & "MessageLevel=" & lMessageLevel & ","
        strSQL = strSQL & "DocumentLevel=" & lDocumentLevel & ","
        strSQL = strSQL & "ObjTypePrv=" & lObjTypePrv & ","
        strSQL = strSQL & "OBLStatusLevel=" & lOBLStatusLevel & ","
        strSQL = strSQL & "PrvChar='" & G_objService.SB_FormatSQLString(strPrvChar) & "'"
        strSQL = strSQL & " Where PreviligeID=" & lPrvID
        GetUpdateSQL = strSQL
    End Function

    '----------------------------------------------------------
    ' 过程名称: GetInsertSQL
    ' 功能描述: 获取INSERT的SQL语句
    '----------------------------------------------------------
    Private Function GetInsertSQL() As String
        ' The column list and the value list must stay in the same order. Both put OBLStatusLevel
        ' before ObjTypePrv, unlike the field order used in GetUpdateSQL.
        Dim strSQL As String
        strSQL = "Insert Into SysPrevilige ("
        strSQL = strSQL & "PreviligeID,"
        strSQL = strSQL & "MessageLevel,"
        strSQL = strSQL & "DocumentLevel,"
        strSQL = strSQL & "OBLStatusLevel,"
        strSQL = strSQL & "ObjTypePrv,"
        strSQL = strSQL & "PrvChar"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPreviligeID & ","
        strSQL = strSQL & lMessageLevel & ","
        strSQL = strSQL & lDocumentLevel & ","
        strSQL = strSQL & lOBLStatusLevel & ","
        strSQL = strSQL & lObjTypePrv & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrvChar) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '----------------------------------------------------------
    ' 过程名称: ClearData
    ' 功能描述: 初始化数据
    '----------------------------------------------------------
    Public Sub ClearData()
        ' Defaults: ID -1, both levels 0, OBLStatusLevel 50, ObjTypePrv -1, empty PrvChar, and
        ' every word -1.
        lObjStatus = SysObjStatusConstants.NewStatus
        lPreviligeID = -1
        lMessageLevel = 0
        lDocumentLevel = 0
        lOBLStatusLevel = 50
        lObjTypePrv = -1
        strPrvChar = ""
        ' Walks conPrvCount entries, which relies on SetService keeping the array size equal to
        ' conPrvCount.
        For i As Integer = 0 To conPrvCount - 1
            lArrPrvValue(i) = -1
        Next
    End Sub

    '----------------------------------------------------------
    ' 过程名称: SetDefaultNew
    ' 功能描述: 设定缺省值(新增状态)
    '----------------------------------------------------------
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '----------------------------------------------------------
    ' 过程名称: ChangeObjStatus
    ' 功能描述: 改变修改状态
    '----------------------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only OK changes, to Update. A New object stays New so it is still inserted, and Update
        ' and Remove are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.NewStatus
            Case SysObjStatusConstants.UpdateStatus
            Case SysObjStatusConstants.OKStatus
                lObjStatus = SysObjStatusConstants.UpdateStatus
            Case SysObjStatusConstants.RemoveStatus
        End Select
    End Sub


    '----------------------------------------------------------
    ' 过程名称: BitGetPrevilige
    ' 功能描述: 获取权限
    '----------------------------------------------------------
    Public Function BitGetPrevilige(ByVal lValIndex As Integer, ByVal lBitIndex As Integer) As Integer
        Dim lValue As Integer
        ' The word index is range-checked here. The bit index is not checked.
        If lValIndex >= 0 And lValIndex < conPrvCount Then
            lValue = PrvValue(lValIndex)
        Else
            BitGetPrevilige = 0
            ' An out-of-range index is logged through Sys_WriteDebug and counts as no permission.
            G_objService.Sys_WriteDebug("BitGetPrevilige", "超出范围(" & conPrvCount & ") ValIndex=" & lValIndex)
            Exit Function
        End If

        ' Returns 1 when bit lBitIndex is set. Example: a word of 5 (binary 101) gives 1 for bit 2
        ' and 0 for bit 1. A cleared word of -1 gives 1 for every low bit.
        If (lValue And (2 ^ lBitIndex)) <> 0 Then
            BitGetPrevilige = 1
        Else
            BitGetPrevilige = 0
        End If
    End Function

    '----------------------------------------------------------
    ' 过程名称: FormGetPrevilige
    ' 功能描述: 获取页面相应权限
    '----------------------------------------------------------
    Public Function FormGetPrevilige(ByVal lPreviligeIndex As Integer, ByVal lBitIndex As Integer) As Integer
        ' Each page permission takes two adjacent bits of a word, so the result runs from 0 to 3,
        ' or -1 when lBitIndex is too large.
        Dim ll1, ll2 As Integer
        Dim lBitValue As Integer
        Dim lValue As Integer
        ' An out-of-range word index returns 0, with no debug log, unlike BitGetPrevilige.
        If lPreviligeIndex >= 0 And lPreviligeIndex < conPrvCount Then
            lValue = PrvValue(lPreviligeIndex)
        Else
            FormGetPrevilige = 0
            Exit Function
        End If
        ' Slot n uses bits 2n and 2n+1, so slots 0 to 14 reach at most bits 28 and 29.
        If lBitIndex < 15 Then
            ll1 = (lValue And (2 ^ (lBitIndex * 2)))
            ll2 = (lValue And (2 ^ (lBitIndex * 2 + 1)))
            lBitValue = 0
            If ll1 <> 0 Then lBitValue = 1
            ' The low bit adds 1 and the high bit adds 2. Example: word 6 (binary 110) gives slot
            ' 0 = 2 (only bit 1 set) and slot 1 = 1 (only bit 2 set). A word of -1 gives 3 for
            ' every slot.
            If ll2 <> 0 Then lBitValue = 2 + lBitValue
        Else
            lBitValue = -1
        End If
        FormGetPrevilige = lBitValue
    End Function
    '描述: 拷贝权限(源->目的)
    'bUser True: 拷贝简单的Previlige
    '      False:拷贝全部的Previlige
    '----------------------------------------------------------
    Public Function CopyPrevilige(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer, Optional ByVal bUser As Boolean = True) As Boolean
        ' Returns False without doing anything if the destination is negative, or if no source can
        ' be loaded.
        Dim bResult As Boolean = False
        If lDestPrvID < 0 Then
            Return bResult
        End If
        ' *** 获取来源
        Dim lSource As Integer = lSourcePrvID
        If lSource < 0 Then lSource = lPreviligeID
        If lSource < 0 Then
            Return bResult
        End If
        ' *** 加载源
        Dim bOKFlag As Boolean = False
        ' Reuses the loaded data when the source is already current. Otherwise LoadFromDB replaces
        ' this object's contents with the source record, and if that fails it clears them.
        If lSource = lPreviligeID And lObjStatus = SysObjStatusConstants.OKStatus Then
            bOKFlag = True
        Else
            If LoadFromDB(lSource) Then
                bOKFlag = True
            End If
        End If

        ' *** CopyPrevilige
        If bOKFlag = True Then
            ' The batch first overwrites the destination's main row with the source's levels and
            ' PrvChar. Then, for each related table, it deletes the destination's rows and inserts
            ' copies of the source's rows, with all statements joined by line breaks.
            Dim strSQLRun As String = GetUpdateSQL(lDestPrvID) + VBCrLf
            strSQLRun = strSQLRun + CopyPrvAttachSQL(lSource, lDestPrvID)
            strSQLRun = strSQLRun & CopyPrvStatusSQL(lSource, lDestPrvID)
            strSQLRun = strSQLRun & CopyPrvControlSQL(lSource, lDestPrvID)
            ' Passing False adds the two detail tables, which are skipped for the default user
            ' copy.
            If bUser = False Then
                strSQLRun = strSQLRun & CopyPrvAttachDetail(lSource, lDestPrvID)
                strSQLRun = strSQLRun & CopyPrvStatusDetail(lSource, lDestPrvID)
            End If
            ' The whole batch is sent in a single call.
            G_objService.DB_ExecSelectSQL(strSQLRun, False)

            If bUser = False Then
                ' SysPrvAllDetail rows are copied one item at a time through AddToPrvAllDetail
                ' instead of through the generated SQL.
                Dim objPrvDetail As SysPrvAllDetail = New SysPrvAllDetail
                objPrvDetail.SetService(G_objService)
                Dim rsPrvDetail As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPrvAllDetail Where PreviligeID=" & lSource, False)
                While rsPrvDetail.EOF = False
                    objPrvDetail.AddToPrvAllDetail(G_objService.SB_MyVal(rsPrvDetail("PrvAllItemID").Value), lDestPrvID)
                    rsPrvDetail.MoveNext()
                End While
            End If

            ' True once the source was loaded and the batch was sent.
            bResult = True
        End If

        Return bResult
    End Function

    '描述: 拷贝权限的属性
    '----------------------------------------------------------
    Private Function CopyPrvAttachSQL(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer) As String
        ' The delete statement comes first, so the destination ends up with only the rows copied
        ' from the source.
        Dim strResultSQL As String = ""
        '保存属性
        strResultSQL = strResultSQL & "Delete SysPreviligeQrySQL Where PreviligeID=" & lDestPrvID & VBCrLf
        ' Source rows are read when the script is built, so the copy reflects the data at that
        ' moment, not when the batch runs.
        Dim rstTemp As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPreviligeQrySQL Where PreviligeID=" & lSourcePrvID, False)
        While rstTemp.EOF = False
            ' Rows whose SQLString is blank after trimming are not copied.
            If G_objService.SB_MyTrim(rstTemp.Fields("SQLString").Value).Length > 0 Then
                strResultSQL = strResultSQL & GetPrvQryInsertSQL(G_objService, lDestPrvID, rstTemp("FormListIndex").Value, _
                                     G_objService.SB_MyTrim(rstTemp.Fields("SQLString").Value), _
                                     G_objService.SB_MyTrim(rstTemp.Fields("SQLDesc").Value)) & VBCrLf
            End If
            rstTemp.MoveNext()
        End While
        Return strResultSQL
    End Function

    '描述: 拷贝权限的动作权限
    '----------------------------------------------------------
    Private Function CopyPrvStatusSQL(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer) As String
        ' Same delete-then-insert pattern as CopyPrvAttachSQL, but every source row is copied,
        ' with no filter on blank text.
        Dim strResultSQL As String = ""
        '保存属性
        strResultSQL = strResultSQL & "Delete SysPrvStatusSet Where PreviligeID=" & lDestPrvID & VBCrLf

        Dim rstTemp As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPrvStatusSet Where PreviligeID=" & lSourcePrvID, False)
        While rstTemp.EOF = False
            strResultSQL = strResultSQL & GetInsertSQLStatusSet(G_objService, lDestPrvID, rstTemp("FormListIndex").Value, _
                                 G_objService.SB_MyTrim(rstTemp.Fields("PrvAllItems").Value), _
                                 rstTemp("PrvFormOpType").Value, _
                                 G_objService.SB_MyTrim(rstTemp.Fields("PrvStatusDesc").Value)) & VBCrLf
            rstTemp.MoveNext()
        End While
        Return strResultSQL
    End Function

    '描述: 拷贝权限的控件权限
    '----------------------------------------------------------
    Private Function CopyPrvControlSQL(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer) As String
        ' Builds the same kind of script for control-level rows, copying the control name, lock
        ' type and description under the destination ID.
        Dim strResultSQL As String = ""
        '保存属性
        strResultSQL = strResultSQL & "Delete SysPrvControl Where PreviligeID=" & lDestPrvID & VBCrLf

        Dim rstTemp As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPrvControl Where PreviligeID=" & lSourcePrvID, False)
        While rstTemp.EOF = False
            strResultSQL = strResultSQL & GetInsertSQLControl(G_objService, lDestPrvID, rstTemp("FormListIndex").Value, _
                                 G_objService.SB_MyTrim(rstTemp("ControlName").Value), _
                                 rstTemp("LockType").Value, _
                                 G_objService.SB_MyTrim(rstTemp("ControlDesc").Value)) & VBCrLf
            rstTemp.MoveNext()
        End While
        Return strResultSQL
    End Function

    '描述: 拷贝权限的所有权限
    '----------------------------------------------------------
    Private Function CopyPrvAttachDetail(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer) As String
        ' *** 拷贝属性权限
        Dim strResultSQL As String = ""
        ' *** Previlige
        strResultSQL = strResultSQL & "Delete SysPreviligeDetail Where PreviligeID=" & lDestPrvID & VBCrLf

        ' The insert text is built here instead of through a helper. Rows are separated by vbCr
        ' followed by vbLf.
        Dim rstPreviligeValue As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPreviligeDetail Where PreviligeID=" & lSourcePrvID, False)
        strResultSQL = strResultSQL & VBCrLf
        While rstPreviligeValue.EOF = False
            strResultSQL = strResultSQL & "Insert Into SysPreviligeDetail(PreviligeID,PrvItemIndex,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex)"
            ' MyValue is trimmed, escaped and quoted as text, while the index and type columns are
            ' joined into the SQL as they are.
            strResultSQL = strResultSQL & "Values(" & lDestPrvID & "," & rstPreviligeValue("PrvItemIndex").Value & "," & rstPreviligeValue("OperatorType").Value & ",'" & _
              G_objService.SB_FormatSQLString(G_objService.SB_MyTrim(rstPreviligeValue("MyValue").Value)) & "'," & _
              rstPreviligeValue("ValueType").Value & "," & rstPreviligeValue("DBFieldIndex").Value & "," & rstPreviligeValue("FormListIndex").Value & ")" & vbCr & vbLf

            rstPreviligeValue.MoveNext()
        End While
        Return strResultSQL
    End Function

    ''' <summary>
    ''' Copies SysPrvStatusDetail rows to the destination with the same delete-then-insert pattern,
    ''' except that here MyValue is joined unquoted, like the other numeric columns.
    ''' </summary>
    Private Function CopyPrvStatusDetail(ByVal lSourcePrvID As Integer, ByVal lDestPrvID As Integer) As String
        ' *** 拷贝属性权限
        Dim strResultSQL As String = ""
        ' *** Previlige
        strResultSQL = strResultSQL & "Delete SysPrvStatusdetail Where PreviligeID=" & lDestPrvID & VBCrLf
        Dim rstPreviligeValue As Recordset = G_objService.DB_ExecSelectSQL("Select * from SysPrvStatusdetail Where PreviligeID=" & lSourcePrvID, False)
        While rstPreviligeValue.EOF = False

            strResultSQL = strResultSQL & "Insert Into SysPrvStatusDetail(PreviligeID,PrvStatusItemIdx,OperatorType,MyValue,ValueType,DBFieldIndex,FormListIndex)"
            strResultSQL = strResultSQL & "Values(" & lDestPrvID & "," & rstPreviligeValue("PrvStatusItemIdx").Value & "," & rstPreviligeValue("OperatorType").Value & "," & rstPreviligeValue("MyValue").Value & "," & rstPreviligeValue("ValueType").Value & "," & rstPreviligeValue("DBFieldIndex").Value & "," & rstPreviligeValue("FormListIndex").Value & ")" & vbCr & vbLf

            rstPreviligeValue.MoveNext()
        End While
        Return strResultSQL
    End Function
    '----------------------------------------------------------
    Private Sub ProcessSavePrvChar()
        ' Example: words 3, -1 and 0 become "3,-1,0". Left then drops the trailing comma, which
        ' needs at least one word.
        Dim strTmp As String = ""
        For i As Integer = 0 To conPrvCount - 1
            strTmp = strTmp & lArrPrvValue(i) & ","
        Next
        strTmp = Left(strTmp, Len(strTmp) - 1)
        ' Assigned through the property, so a changed string can move the status from OK to
        ' Update.
        PrvChar = strTmp
    End Sub
    '----------------------------------------------------------
    Private Sub ProcessLoadPrvChar()
        ' Word i is taken from position i + 1 of the comma-separated string, so the positions are
        ' 1-based, and each item is converted by SB_MyVal.
        For i As Integer = 0 To conPrvCount - 1
            lArrPrvValue(i) = G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strPrvChar, i + 1, ","))
        Next
    End Sub
    '描述: 导入系统初始化时的系统菜单权限
    '----------------------------------------------------------
    Public Sub MakeDefPrv()
        ' First resets every word to -1, which removes any values set earlier.
        For i As Integer = 0 To conPrvCount - 1
            lArrPrvValue(i) = -1
        Next

        Dim rstTemp As Recordset = G_objService.DB_ExecSelectSQL("Select PvValIndex,PvBitIndex from SysMenuFolder Where ValidFlag=1", False)
        While rstTemp.EOF = False
            ' Only folders with a valid flag of 1 and with both indices zero or greater are
            ' applied.
            If G_objService.SB_MyVal(rstTemp("PvValIndex").Value) >= 0 And G_objService.SB_MyVal(rstTemp("PvBitIndex").Value) >= 0 Then
                ' Passes 0 as the value for the folder's word index and bit index.
                BitSetPrevilige(0, G_objService.SB_MyVal(rstTemp("PvValIndex").Value), G_objService.SB_MyVal(rstTemp("PvBitIndex").Value))
            End If
            rstTemp.MoveNext()
        End While
    End Sub

    '描述: 拷贝权限的所有权限的SQL
    '----------------------------------------------------------
    Public Function PrvGetAllPrvSQL(ByVal lSourcePrvID As Integer, Optional ByVal bUser As Boolean = True) As String
        ' Builds the same script as CopyPrevilige without running it, and without the
        ' SysPrvAllDetail rows. It returns an empty string when no source ID is available or the
        ' source cannot be loaded.
        Dim strResultSQL As String = ""
        Dim bResult As Boolean = False
        Dim lSource As Integer = lSourcePrvID
        If lSource < 0 Then lSource = lPreviligeID
        If lSource < 0 Then
            Return strResultSQL
        End If
        ' *** 加载源
        Dim bOKFlag As Boolean = False
        ' As in CopyPrevilige, loading a different source replaces this object's contents.
        If lSource = lPreviligeID And lObjStatus = SysObjStatusConstants.OKStatus Then
            bOKFlag = True
        Else
            If LoadFromDB(lSource) = True Then
                bOKFlag = True
            End If
        End If

        Dim lDestPrvID As Integer = -88888888
        ' *** CopyPrevilige
        If bOKFlag = True Then
            strResultSQL = GetUpdateSQL(lDestPrvID) & VbCrLf
            strResultSQL = strResultSQL + CopyPrvAttachSQL(lSource, lDestPrvID)
            strResultSQL = strResultSQL & CopyPrvStatusSQL(lSource, lDestPrvID)
            strResultSQL = strResultSQL & CopyPrvControlSQL(lSource, lDestPrvID)
            If bUser = False Then
                strResultSQL = strResultSQL & CopyPrvAttachDetail(lSource, lDestPrvID)
                strResultSQL = strResultSQL & CopyPrvStatusDetail(lSource, lDestPrvID)
            End If

            ' The script is only returned, not run here; its statements use PreviligeID
            ' -88888888 as the destination.


            bResult = True
        End If
        Return strResultSQL
    End Function

    '功能: 创建默认的权限位----
    Public Function MakePrvBit(ByVal lMyPreviligeID As Integer, ByVal lTabType As Integer, _
                               ByVal strKey As String, ByVal lValue As Integer) As Boolean
        ' -1 means the indices were not found; they stay -1 for the module and bar branches, for
        ' unknown types, and when the lookup fails.
        Dim lPvValIdx As Integer = -1
        Dim lPvBitIdx As Integer = -1

        ' Looks up strKey in the object type chosen by lTabType and takes that object's word index
        ' and bit index.
        Select Case lTabType
            Case SysTabStatusConstants.OBJ_SysModule

            Case SysTabStatusConstants.OBJ_SysFolder
                Dim objFolder As SysMenuFolder = New SysMenuFolder()
                objFolder.SetService(G_objService)
                If objFolder.LoadFromDB(strKey) Then
                    lPvValIdx = objFolder.PvValIndex
                    lPvBitIdx = objFolder.PvBitIndex
                End If

            Case SysTabStatusConstants.OBJ_SysMenuItem
                Dim objItem As SysMenuItem = New SysMenuItem
                objItem.SetService(G_objService)
                If objItem.LoadFromDB(strKey) Then
                    lPvValIdx = objItem.PvValIndex
                    lPvBitIdx = objItem.PvBitIndex
                End If

            Case SysTabStatusConstants.OBJ_SysBar

            Case SysTabStatusConstants.OBJ_SysPrvOPItem
                Dim objPrvOpItem As SysPrvOPItem = New SysPrvOPItem
                objPrvOpItem.SetService(G_objService)
                If objPrvOpItem.LoadFromDB(strKey) Then
                    lPvValIdx = objPrvOpItem.PrvOpItemValIdx
                    lPvBitIdx = objPrvOpItem.PrvOpItemBitIdx
                End If

            Case SysTabStatusConstants.OBJ_SysMenuTree
                Dim objTree As SysMenuTree = New SysMenuTree
                objTree.SetService(G_objService)
                If objTree.LoadFromDB(strKey) Then
                    lPvValIdx = objTree.PvValIndex
                    lPvBitIdx = objTree.PvBitIndex
                End If
            Case SysTabStatusConstants.OBJ_SysFormListBtn
                Dim objBtn As SysFormListBtn = New SysFormListBtn
                objBtn.SetService(G_objService)
                If objBtn.LoadFromDB(strKey) Then
                    lPvValIdx = objBtn.PrvBtnValIdx
                    lPvBitIdx = objBtn.PrvBtnBitIdx
                End If
            Case SysTabStatusConstants.OBJ_SysFormTab
                Dim objFormTab As SysFormTab = New SysFormTab
                objFormTab.SetService(G_objService)
                If objFormTab.LoadFromDB(strKey) Then
                    lPvValIdx = objFormTab.PvValIndex
                    lPvBitIdx = objFormTab.PvBitIndex
                End If
        End Select

        ' Rejects the request only when both indices are 0 or less. Example: word 0 with bit 3
        ' passes, while word 0 with bit 0 is rejected.
        If lPvValIdx <= 0 And lPvBitIdx <= 0 Then
            strErrorMsg = "ValIdx和BitIdx未设置!"
            Return False
        End If

        ' Uses a separate instance, so the target privilege is loaded and saved without changing
        ' this object's own fields.
        Dim objPrevilige As SysPrevilige = New SysPrevilige
        objPrevilige.SetService(G_objService)
        If objPrevilige.LoadFromDB(lMyPreviligeID) Then
            ' BitGetPrevilige returns 0 or 1, so for those values of lValue nothing is written
            ' when the bit already matches.
            Dim lReturn As Integer = objPrevilige.BitGetPrevilige(lPvValIdx, lPvBitIdx)
            If lValue <> lReturn Then
                objPrevilige.BitSetPrevilige(lValue, lPvValIdx, lPvBitIdx)
                ' The result of the save is returned directly.
                Return objPrevilige.SaveToDB()
            Else
                Return True
            End If
        Else
            ' Copies the load failure text from the separate instance into this object's error
            ' message.
            strErrorMsg = objPrevilige.ErrorMessage
        End If
        Return False
    End Function
    '----------------------------------------------------------
    Private Sub SubSetTreeRelate()

    End Sub
    '将某人设置的桌面拷贝给相同组的人
    '----------------------------------------------------------
    Public Function MakeCopyDesktop(ByVal lMyPreviligeID As Integer) As Boolean
        Dim strEmployeeNo As String
        Dim rsTemp As Recordset
        '组中的所有成员拷贝
        rsTemp = G_objService.DB_ExecSelectSQL("Select UserGroupNo From MTUserGroup Where PreviligeID=" & lMyPreviligeID, False)
        If rsTemp.EOF = False Then
            Dim strUserGroupNo As String = G_objService.SB_MyTrim(rsTemp("UserGroupNo").Value)
            ' Selects the privilege ID of each member of that group, joining the group membership
            ' table to the employee table on EmployeeNo, with the group number escaped and quoted.
            rsTemp = G_objService.DB_ExecSelectSQL("Select PreviligeID From SysSetUserGroup,MTEmployee Where SysSetUserGroup.EmployeeNo=MTEmployee.EmployeeNo And SysSetUserGroup.UserGroupNo='" & G_objService.SB_FormatSQLString(strUserGroupNo) & "'", False)
            While rsTemp.EOF = False

                rsTemp.MoveNext()
            End While
        Else
            ' No group with this privilege ID gives False and an error message.
            strErrorMsg = "未找到对应的用户组!"
            Return False
        End If

    End Function

End Class
