Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst


''' <summary>
''' Holds one MTMatType row keyed by MatTypeNo and keeps lObjStatus in step with edits:
''' ClearData starts it at NEW, a successful load or save sets LOADED, and setters move LOADED
''' to CHANGED. That status decides whether SaveToDB inserts, updates or writes nothing.
''' </summary>
Public Class MTMatType : Inherits SysBaseCargo

#Region "Private Field"
    ''' <summary>
    ''' Read by SaveToDB to choose insert, update or no action. It is set to NEW by ClearData
    ''' and Delete, to LOADED after a load or save, and to CHANGED by ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants     ' 对象状态

    ' Error Message

    Private strErrorMsg As String

    ' Entity Property Field

    Private strMatTypeNo As String      ' 货物编码
    Private strMatTypeNameC As String       ' 货物名称
    Private strMatTypeNameE As String       ' 英文名称
    Private strRemberCode As String     ' 助记代码
    Private lLargeClassFlag As Int32        ' 最大类别标志
    Private lValidFlag As Int32     ' 有效标志, 0 - 无效 ; < > 0 有效
    Private lDeleteFlag As Int32        ' 删除标志, 0: 正常 ; <> 0 已删除
    Private strNote As String       ' 备注
    Private strFatherNo As String       ' 上级类别编号
    Private strMakingPersonNo As String     ' 建档人
    ''' <summary>
    ''' Holds 1900-01-01 after ClearData, and is written into SQL as yyyy-MM-dd HH:mm:ss text.
    ''' </summary>
    Private dtMakingDate As Date        ' 建档日期
    Private cMatAmount As Decimal      ' 数额



#End Region

#Region "Class Method"

    ''' <summary>
    ''' A new object starts empty and in the NEW state through SetDefaultNew, so the first
    ''' SaveToDB on it inserts.
    ''' </summary>
    Public Sub New()

        ' ** 装入默认值

        SetDefaultNew()


    End Sub

    ' Description: 设置服务器对象供应用

    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' Only a connected server is kept; on False the G_objService already held stays in
        ' place. Every database method here calls through G_objService, so a connected service
        ' must be in place before any of them run.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


#End Region

#Region "Class Property"

    ''' <summary>
    ''' Assigning ObjStatus directly bypasses ChangeObjStatus, so the caller decides which
    ''' branch the next SaveToDB takes. For example, setting LOADED makes it return True without
    ''' writing.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        '** 获取当前对象的状态
        Get


            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)


            ' ** 改变新的状态和原来的状态不一样

            If lObjStatus = value Then Exit Property

            lObjStatus = value

        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        '** 获取最后一次操作的错误信息标志
        Get

            ' The error handlers append to strErrorMsg, and the plain failure branches
            ' overwrite it. None of these methods clears it on success, so check the Boolean
            ' result before reading it.
            ErrorMessage = strErrorMsg
        End Get
    End Property

#End Region

#Region "Entity Property Set / Get"

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the
    ''' number leaves the status as it was. The number is also the key that GetUpdateSQL puts in
    ''' its WHERE clause.
    ''' </summary>
    Public Property MatTypeNo() As String
        Get

            '  ** 返回货物编码

            MatTypeNo = strMatTypeNo
        End Get
        Set(ByVal value As String)


            ' ** 设置货物编码

            strMatTypeNo = value
        End Set
    End Property

    Public Property MatTypeNameC() As String
        Get

            ' ** 获取货物名称

            MatTypeNameC = strMatTypeNameC
        End Get
        Set(ByVal value As String)

            ' ** 设置货物名称

            If strMatTypeNameC = value Then Exit Property

            ' The setters share one pattern. An equal value exits early, so a no-op assignment
            ' never marks the record changed; otherwise the field is stored and
            ' ChangeObjStatus moves LOADED to CHANGED.
            strMatTypeNameC = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MatTypeNameE() As String
        Get

            '  ** 获取英文名称

            MatTypeNameE = strMatTypeNameE
        End Get
        Set(ByVal value As String)


            ' ** 设置英文名称

            If strMatTypeNameE = value Then Exit Property

            strMatTypeNameE = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property RemberCode() As String
        Get

            ' ** 获取助记代码

            RemberCode = strRemberCode
        End Get
        Set(ByVal value As String)


            ' ** 设置助记代码

            If strRemberCode = value Then Exit Property

            strRemberCode = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LargeClassFlag() As Int32
        Get

            ' ** 获取最大类别标志

            LargeClassFlag = lLargeClassFlag
        End Get
        Set(ByVal value As Int32)


            ' ** 设置最大类别标志

            If lLargeClassFlag = value Then Exit Property

            lLargeClassFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ValidFlag() As Int32
        Get

            ' ** 获取有效标志

            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Int32)


            ' ** 设置有效标志

            If lValidFlag = value Then Exit Property

            lValidFlag = value

            ChangeObjStatus()

        End Set
    End Property

    Public Property DeleteFlag() As Int32
        Get

            ' ** 获取删除标志

            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal value As Int32)


            ' ** 设置删除标志

            If lDeleteFlag = value Then Exit Property

            lDeleteFlag = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get

            ' ** 获取备注

            Note = strNote
        End Get
        Set(ByVal value As String)


            ' ** 设置备注

            If strNote = value Then Exit Property

            strNote = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property FatherNo() As String
        Get

            ' ** 获取上级类别编号

            FatherNo = strFatherNo
        End Get
        Set(ByVal value As String)


            ' ** 设置上级类别编号
            If strFatherNo = value Then Exit Property

            strFatherNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get


            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)


            ' ** 建档人

            If strMakingPersonNo = value Then Exit Property

            strMakingPersonNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get


            ' ** 建档日期

            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)


            ' ** 建档日期

            If dtMakingDate = value Then Exit Property

            ' Dates compare by their full value including the time, so the same day with a
            ' different time still marks the record changed.
            dtMakingDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MatAmount() As Decimal
        Get

            MatAmount = cMatAmount
        End Get
        Set(ByVal value As Decimal)


            ' Decimal equality ignores trailing zeros, so setting 1.50 over 1.5 exits here and
            ' leaves the status unchanged.
            If cMatAmount = value Then Exit Property

            cMatAmount = value
            ChangeObjStatus()
        End Set
    End Property

#End Region

#Region "Function Interface"


    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error in this method jumps to L1, which resets every field and the
        ' status to NEW through ClearData and returns False.
        On Error GoTo L1

        ' 目的: 从数据库中装载数据;

        ' ** 如果没有输入/传入编号，则采用数据对象编号

        If strKey = "" Then strKey = strMatTypeNo

        ' ** 如果仍然没有KEY，返回False

        If strKey = "" Then Return False


        ' The result is set only after the empty-key checks, so those early returns give False
        ' directly.
        LoadFromDB = False

        ' ** 检查数据库连接，然后执行查询;

        If G_objService.DB_IsConnect Then

            ' ** 从数据库提取数据

            If LoadDataFromDB(strKey) = True Then

                ' LoadDataFromDB fills every field except the number, so the key is stored
                ' here only after a row was found. For example, LoadFromDB("A01") on an empty
                ' object ends with MatTypeNo = A01 and status LOADED.
                strMatTypeNo = strKey
                LoadFromDB = True

            Else

                ' A missing row returns False before any field is assigned, so the object
                ' keeps its previous values and status. Errors inside LoadDataFromDB are
                ' caught there and also end here without ClearData.
                Exit Function

            End If

        Else

            strErrorMsg = "没有数据库联结!"
            Exit Function

        End If

        ' ** 执行成功后，将数据对象的状态转化为LOADED;

        lObjStatus = SysObjStatusConstants.STAUS_LOADED

        Exit Function
L1:
        ' ** 发生错误，清空数据Cargo

        ClearData()
        ' The runtime error text is appended to any message already held, after ClearData has
        ' emptied the fields.
        strErrorMsg = strErrorMsg & ErrorToString()

    End Function

    '　Description: Copy数据库对象到当前对象

    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '目的：  将数据拸贝到新的模块，

        '   1. 输入- 目标KEY，

        '   2. 保存方式为NEW; 这里应该有前提条件，复拸和LOADED状态，则无需再次从数据库读取数，只需改变OBJ STATUS;

        If strKey = "" Then strKey = strMatTypeNo
        If strKey = "" Then Return False

        ' ** 如果显示原来的数据对象，则不再从数据库读取，只修改对象状态即可

        If strKey = strMatTypeNo And lObjStatus = SysObjStatusConstants.STAUS_LOADED Then
            ' The record already loaded is reused without a database read, and only the status
            ' flips to NEW so the next SaveToDB inserts. That insert checks MatTypeNo with
            ' CheckKeyExist, so the caller must assign a new number first or the save fails
            ' with the already-exists message.
            lObjStatus = SysObjStatusConstants.STAUS_NEW
            Return True
        End If

        ' ** 否则，重新从数据库读出，修改状态

        If LoadFromDB(strKey) = True Then

            ' LoadFromDB has already set the number and LOADED; this turns the status to NEW
            ' for the same insert path.
            lObjStatus = SysObjStatusConstants.STAUS_NEW
            Return True

        Else

            Return False
        End If

    End Function

    '　Description: 保存Cargo对象成员到数据库

    Public Function SaveToDB() As Boolean
        ' Any runtime error, including one raised inside CheckKeyExist, which has no handler
        ' of its own, lands at L1. There the message is appended and False returned.
        On Error GoTo L1

        ' DESC: 保存对象到数据库，包括新增和更新;
        '   1. 不能忽略对象状态，注意控制(if not changed, not do anything; if not LOADED, not update ;
        '   2. 在更新前，要检查是否有KEY存在;

        ' ** 检查数据库连接，然后执行查询;

        If G_objService.DB_IsConnect Then

            Dim sSql As String
            ' The status picks the action: NEW inserts, CHANGED updates, and LOADED writes
            ' nothing.
            Select Case lObjStatus

                Case SysObjStatusConstants.STAUS_NEW

                    ' ** 增加前需要检查KEY是否重复，重复则失败

                    If CheckKeyExist(strMatTypeNo) Then

                        ' The check runs before the insert is built, so a duplicate number
                        ' returns False without touching the table.
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return False

                    End If

                    ' ** 新增语句

                    sSql = GetInsertSQL()

                    If G_objService.DB_ExecUpdateSQL(sSql, False) Then

                        ' Becoming LOADED means a second SaveToDB without edits returns True
                        ' and sends no further insert.
                        lObjStatus = SysObjStatusConstants.STAUS_LOADED
                        SaveToDB = True

                    Else

                        strErrorMsg = "新增数据错误! "
                        Exit Function

                    End If

                Case SysObjStatusConstants.STAUS_CHANGED

                    ' ** 更新处理

                    sSql = GetUpdateSQL()

                    ' The UPDATE writes every column, not only the edited ones, and finds the
                    ' row by the current MatTypeNo.
                    If G_objService.DB_ExecUpdateSQL(sSql, False) Then

                        lObjStatus = SysObjStatusConstants.STAUS_LOADED
                        SaveToDB = True

                    Else

                        strErrorMsg = "更新数据错误! "

                        Exit Function

                    End If

                Case SysObjStatusConstants.STAUS_LOADED

                    ' Nothing is pending, so this succeeds with no database call.
                    SaveToDB = True

                Case Else

                    ' Any other state, such as STAUS_INITIAL, is rejected with False.
                    strErrorMsg = "当前对象状态错误!"
                    Exit Function

            End Select

        Else

            strErrorMsg = "没有数据库联结!"
            Exit Function

        End If

        Exit Function
L1:
        ' **** 发生错误，需要处理

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    '　检查该编码是否已经存在

    Private Function CheckKeyExist(ByVal strNo As String) As Boolean

        ' FUNC: 检查编号是否已存在;

        Dim rs As Recordset
        ' One returned row is enough for the key to count as taken. The number passes through
        ' SB_FormatSQLString before it is quoted into the query.
        rs = G_objService.DB_ExecSelectSQL("Select MatTypeNo From MTMatType Where MatTypeNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

        If rs.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        rs.Close()

    End Function

    '　Description: 删除指定编码的记录

    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        ' Runtime errors jump to L1, which appends the error text and returns False without
        ' clearing the fields.
        On Error GoTo L1
        '目的： 删除指定编码的记录

        '   1. 如果输入参数，则按输入参数删除，（完成后不改变对象状态）
        '   2. 如果没有输入参数，则删除当前记录, 完成后状态变化为-删除DELETE（如何实现？清空不？） ，应该使用OBJ STATUS LOADED来判断是否删除成功；如果该状态为INITIAL或DELETE，均不允许删除，
        '   3. 应该有个前提条件，就是已经装入; initial 状态不允许删除;
        '   4. 删除成功后，还需要清空当前数据，类似STAUS_INITIAL一样，这样保证和系统其他地方一致，不会出现错误情况，如果要到DB进行二次确认，则在应用层面来处理，不增加API复杂度和出现不同效果，

        ' ** 1 check input 

        If strKey = "" Then strKey = strMatTypeNo

        If strKey.Length = 0 Then

            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        ' ** 2  Check connection 检查数据库连接，然后执行查询

        If G_objService.DB_IsConnect Then

            ' ** 直接删除指定的记录，不管是否存在

            Dim sSql As String
            ' As in LoadFromDB and CopyFromDB, an empty strKey has already been replaced by
            ' strMatTypeNo. No existence check runs before the DELETE.
            sSql = "Delete MTMatType Where MatTypeNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

            If G_objService.DB_ExecUpdateSQL(sSql, False) Then

                lObjStatus = SysObjStatusConstants.STAUS_NEW
                Delete = True

            Else

                strErrorMsg = "删除数据错误!"
                Exit Function

            End If

            Delete = True

        Else

            strErrorMsg = "没有数据库联结!"
            Exit Function

        End If

        ' After a successful delete every field is cleared and the status is NEW, even when
        ' strKey named a different record from the one held. The failure branches exit before
        ' this line and keep the fields.
        ClearData()
        Exit Function
L1:

        ' **** 发生错误，需要处理
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    '　Description: 从数据库中检索指定编号的数据到当前对象

    Private Function LoadDataFromDB(ByVal strkey As String) As Boolean

        ' DESC : 从数据库中检索数据到对象，
        '   1. 在检索成功后，将状态设置为LOADED,
        '   2. 检索数据不成功时，应该调用ClearData 清空数据

        ' ** From DB in _Recordset object

        On Error GoTo L0

        Dim rs As Recordset = Nothing
        ' Columns are read by name below, so their order in the table does not matter. Each
        ' named column must exist, though, or the error jumps to L0.
        rs = G_objService.DB_ExecSelectSQL("Select * From MTMatType Where MatTypeNo = '" & G_objService.SB_FormatSQLString(strkey) & "'", False)

        If rs.EOF Then

            LoadDataFromDB = False
            rs.Close()

            Exit Function

        Else
            LoadDataFromDB = True
        End If

        ' ** 抽取记录集中的字段值到对象，注意处理空字段(Null filed);

        strMatTypeNameC = G_objService.SB_MyTrim(rs.Fields("MatTypeNameC").Value)
        strMatTypeNameE = G_objService.SB_MyTrim(rs.Fields("MatTypeNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rs.Fields("RemberCode").Value)
        ' Numeric columns pass through SB_MyVal and then CInt or CDec. CInt rounds halves to
        ' even, so 2.5 becomes 2 and 3.5 becomes 4.
        lLargeClassFlag = CInt(G_objService.SB_MyVal(rs.Fields("LargeClassFlag").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rs.Fields("ValidFlag").Value))
        lDeleteFlag = CInt(G_objService.SB_MyVal(rs.Fields("DeleteFlag").Value))
        strNote = G_objService.SB_MyTrim(rs.Fields("Note").Value)
        strFatherNo = G_objService.SB_MyTrim(rs.Fields("FatherNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        cMatAmount = CDec(G_objService.SB_MyVal(rs.Fields("MatAmount").Value))
        rs.Close()


        Exit Function
L0:
        ' **** 发生错误，需要处理

        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rs Is Nothing AndAlso rs.State = ObjectStateEnum.adStateOpen Then rs.Close()
        ' No ClearData runs here, so fields assigned before the failing line keep their new
        ' values and the rest keep their old ones; LoadFromDB then returns False.
        Return False
    End Function

    '　Description: 获取更新的SQL语句，

    Friend Function GetUpdateSQL() As String
        ' Text columns are passed through SB_FormatSQLString and wrapped in single quotes,
        ' while the flags and the amount are appended unquoted.
        Dim strSQL As String = "Update MTMatType Set "

        strSQL &= "MatTypeNameC='" & G_objService.SB_FormatSQLString(strMatTypeNameC) & "',"
        strSQL &= "MatTypeNameE='" & G_objService.SB_FormatSQLString(strMatTypeNameE) & "',"
        strSQL &= "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL &= "LargeClassFlag=" & lLargeClassFlag & ","
        strSQL &= "ValidFlag=" & lValidFlag & ","
        strSQL &= "DeleteFlag=" & lDeleteFlag & ","
        strSQL &= "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL &= "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The 24-hour HH pattern keeps the time, so 2:05 PM is written as 14:05:00 after the
        ' date.
        strSQL &= "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MatAmount=" & cMatAmount & ""

        ' Because the WHERE clause uses the current strMatTypeNo, changing the number on a
        ' loaded record makes the update target the row with the new number.
        strSQL &= " Where MatTypeNo=  '" & G_objService.SB_FormatSQLString(strMatTypeNo) & "'"

        GetUpdateSQL = strSQL

    End Function

    '　Description: 获取增加的语句

    Friend Function GetInsertSQL() As String

        ' 描述: 增加时需要检查KEY重复

        Dim strSQL As String = "Insert Into MTMatType ("

        ' The column names here and the values below must stay in the same order. A new column
        ' also needs changes in GetUpdateSQL, LoadDataFromDB and ClearData.
        strSQL &= "MatTypeNo,"
        strSQL &= "MatTypeNameC,"
        strSQL &= "MatTypeNameE,"
        strSQL &= "RemberCode,"
        strSQL &= "LargeClassFlag,"
        strSQL &= "ValidFlag,"
        strSQL &= "DeleteFlag,"
        strSQL &= "Note,"
        strSQL &= "FatherNo,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "MatAmount"
        strSQL &= ") Values("

        strSQL &= "'" & G_objService.SB_FormatSQLString(strMatTypeNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMatTypeNameC) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMatTypeNameE) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL &= lLargeClassFlag & ","
        strSQL &= lValidFlag & ","
        strSQL &= lDeleteFlag & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Same date text as GetUpdateSQL, so inserted and updated rows store the time the same
        ' way.
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "" & cMatAmount & ""

        strSQL &= ")"

        GetInsertSQL = strSQL

    End Function

    '　Description: 清空数据到默认值

    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting the status as well as the fields is why LoadFromDB's error path and Delete
        ' leave the object ready for an insert.
        lObjStatus = SysObjStatusConstants.STAUS_NEW

        strMatTypeNo = ""
        strMatTypeNameC = ""
        strMatTypeNameE = ""
        strRemberCode = ""
        lLargeClassFlag = 0
        lValidFlag = 0
        lDeleteFlag = 0
        strNote = ""
        strFatherNo = ""
        strMakingPersonNo = ""
        ' An empty object carries this fixed date, so saving one without setting MakingDate
        ' writes 1900-01-01 00:00:00.
        dtMakingDate = CDate("1900-01-01")
        cMatAmount = 0

    End Sub

    '　Description: 设置缺省值

    Private Sub SetDefaultNew()

        ClearData()

    End Sub

    '　Description: 根据对象状态改变的信息修改后置状态
    '  原理:STAUS_LOADED -> STAUS_CHANGED

    Private Sub ChangeObjStatus()

        ' NEW stays NEW, so edits to an unsaved record still insert, and CHANGED stays
        ' CHANGED. Only LOADED moves to CHANGED; STAUS_INITIAL and any other value leave the
        ' status as it is.
        Select Case lObjStatus
            Case SysObjStatusConstants.STAUS_NEW
                Exit Sub
            Case SysObjStatusConstants.STAUS_CHANGED
                Exit Sub
            Case SysObjStatusConstants.STAUS_LOADED
                lObjStatus = SysObjStatusConstants.STAUS_CHANGED
            Case SysObjStatusConstants.STAUS_INITIAL
        End Select

    End Sub

#End Region

End Class
