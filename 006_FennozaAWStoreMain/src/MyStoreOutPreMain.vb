' Holds one row of the MyStoreOutPreMain table in memory and tracks whether it still has to be
' inserted, updated or left alone. ClearData starts an object as soCreate with ID -1, and
' LoadFromDB fills it from the database and marks it soLoad. Any property setter that changes a
' value moves soLoad to soChange, and SaveToDB then picks INSERT, UPDATE or nothing from that
' status. Every database call goes through G_objService, so SetService with a connected service
' must come before loading, saving or deleting. MakeToStoreOutMain loads a row, builds a
' MyStoreOutMain from it and converts each linked MyStoreOutPreItem row under the new main ID.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports Microsoft.VisualBasic

Public Class MyStoreOutPreMain
    ''' <summary>
    ''' Drives SaveToDB: soCreate inserts, soChange updates, soLoad skips, and any other value, such
    ''' as soCopy, is treated as an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants                    '对象状态变量
    ''' <summary>
    ''' Error paths append ErrorToString to whatever text is already here, and ClearData does not
    ''' reset it, so messages from earlier calls can stay in front of new ones.
    ''' </summary>
    Private strErrorMsg As String                       '错误信息
    '
    Private lMyOutPreMainID As Integer		'自增KEY
    ''' <summary>
    ''' Left empty before an insert so SetFlowNo can fill it; CopyFromDB clears it for the same
    ''' reason.
    ''' </summary>
    Private strPreStoreOutCode As String		'流水号
    ''' <summary>
    ''' ClearData sets this and the other two Date fields to 1900-01-01, so a saved row gets that
    ''' date instead of an empty value; the SQL builders write only yyyy-MM-dd, so any time part is
    ''' dropped.
    ''' </summary>
    Private dtPreStoreOutDate As Date		'预出库日期
    ''' <summary>
    ''' Kept as free text, separate from PreStoreOutDate, and written to SQL as a quoted string.
    ''' </summary>
    Private strPreStoreOutTime As String		'出库时间
    Private strPreStoreOutPersonNo As String		'出库经办
    Private strDeparmentNo As String		'领用部门
    Private lPreStoreOutQuantity As Integer		'预出货件数
    Private lPreStoreOutStatus As Integer		'预出状态(草稿/完成)
    Private strPreBadOutNote As String			'现有残次品库存情况
    Private strPreCargoOutNote As String			'现有库存数量
    Private lPreStkOutType As Integer			'出库类型(内)
    Private lCommitFlag As Integer			'提交标志
    Private dtCommitDate As Date			'提交日期
    Private strCommitPersonNo As String			'提交人员
    Private lConfirmFlag As Integer			'主管确认标志
    Private dtConfirmDate As Date			'主管确认日期
    Private strConfirmPersonNo As String			'主管确认人员
    Private lPreStautsType As Integer			'出库类型
    Private strBuyerNo As String			'采购方
    ''' <summary>
    ''' The table column can be recomputed from item rows by CaculateTotalFee, which changes only
    ''' the database and not this field.
    ''' </summary>
    Private cBuyerFee As Decimal			'采购方总出库金额
    Private strWareHouseNo As String			'仓库编号

    ''' <summary>
    ''' A fresh object is therefore in soCreate with ID -1, and its first SaveToDB inserts.
    ''' </summary>
    Sub New()
        Call SetDefaultNew()        '初始化一个新物件
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False the previously stored
    ''' G_objService stays in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    '定义对象状态属性
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Sets the status directly without ChangeObjStatus, so a caller can force a state, for
            ' example soChange to make SaveToDB issue an UPDATE for an unchanged object.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '只读属性，错误信息读取
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property MyOutPreMainID() As Integer
        Get
            Return lMyOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' No ChangeObjStatus here: changing the ID only redirects the default key of
            ' LoadFromDB, CopyFromDB and Delete and the Where clause of the next UPDATE.
            lMyOutPreMainID = Value
        End Set
    End Property

    Public Property PreStoreOutCode() As String
        Get
            Return strPreStoreOutCode
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the object dirty, so assigning the same value to a loaded
            ' object keeps soLoad and SaveToDB then writes nothing; every other data setter below
            ' follows this pattern.
            If strPreStoreOutCode <> Value Then
                strPreStoreOutCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreOutDate() As Date
        Get
            Return dtPreStoreOutDate
        End Get
        Set(ByVal Value As Date)
            If dtPreStoreOutDate <> Value Then
                dtPreStoreOutDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreOutTime() As String
        Get
            Return strPreStoreOutTime
        End Get
        Set(ByVal Value As String)
            If strPreStoreOutTime <> Value Then
                strPreStoreOutTime = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreOutPersonNo() As String
        Get
            Return strPreStoreOutPersonNo
        End Get
        Set(ByVal Value As String)
            If strPreStoreOutPersonNo <> Value Then
                strPreStoreOutPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeparmentNo() As String
        Get
            Return strDeparmentNo
        End Get
        Set(ByVal Value As String)
            If strDeparmentNo <> Value Then
                strDeparmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreOutQuantity() As Integer
        Get
            Return lPreStoreOutQuantity
        End Get
        Set(ByVal Value As Integer)
            If lPreStoreOutQuantity <> Value Then
                ' For example, a loaded object with quantity 5 assigned 5 stays soLoad, while
                ' assigning 6 makes it soChange and the next SaveToDB rewrites the whole row.
                lPreStoreOutQuantity = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStoreOutStatus() As Integer
        Get
            Return lPreStoreOutStatus
        End Get
        Set(ByVal Value As Integer)
            If lPreStoreOutStatus <> Value Then
                lPreStoreOutStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreBadOutNote() As String
        Get
            Return strPreBadOutNote
        End Get
        Set(ByVal Value As String)
            If strPreBadOutNote <> Value Then
                strPreBadOutNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreCargoOutNote() As String
        Get
            Return strPreCargoOutNote
        End Get
        Set(ByVal Value As String)
            If strPreCargoOutNote <> Value Then
                strPreCargoOutNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStkOutType() As Integer
        Get
            Return lPreStkOutType
        End Get
        Set(ByVal Value As Integer)
            If lPreStkOutType <> Value Then
                lPreStkOutType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitFlag() As Integer
        Get
            Return lCommitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCommitFlag <> Value Then
                lCommitFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitDate() As Date
        Get
            Return dtCommitDate
        End Get
        Set(ByVal Value As Date)
            If dtCommitDate <> Value Then
                dtCommitDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            Return strCommitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCommitPersonNo <> Value Then
                strCommitPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(ByVal Value As Integer)
            If lConfirmFlag <> Value Then
                lConfirmFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As Date
        Get
            Return dtConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtConfirmDate <> Value Then
                dtConfirmDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(ByVal Value As String)
            If strConfirmPersonNo <> Value Then
                strConfirmPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreStautsType() As Integer
        Get
            Return lPreStautsType
        End Get
        Set(ByVal Value As Integer)
            If lPreStautsType <> Value Then
                lPreStautsType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyerNo() As String
        Get
            Return strBuyerNo
        End Get
        Set(ByVal Value As String)
            If strBuyerNo <> Value Then
                strBuyerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyerFee() As Decimal
        Get
            Return cBuyerFee
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison: 10 and 10.00 are equal here, so that assignment does not mark
            ' the object changed.
            If cBuyerFee <> Value Then
                cBuyerFee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            Return strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '公共方法,加载数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, or a missing row, jumps to MyError, which clears the whole object, so
        ' a failed load also wipes data that was loaded before.
        On Error GoTo MyError
        Dim MyReturn As Boolean
        If lKey < 0 Then
            lKey = lMyOutPreMainID
        End If
        ' Returns False without touching the fields or the error text when neither the argument
        ' nor the current ID is a usable key.
        If lKey < 0 Then
            MyReturn = False
            Exit Function
        End If
        MyReturn = False
        With G_objService
            If .DB_IsConnect() Then
                ' LoadDataFromDB returns False without setting a message when the row does not
                ' exist, so the handler only appends ErrorToString to the current text.
                If LoadDataFromDB(lKey) Then
                    lMyOutPreMainID = lKey
                    MyReturn = True
                Else
                    GoTo MyError
                End If
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo MyError
            End If
        End With
        ' Reached only on success; setting soLoad after the field assignments matters because
        ' those bypass the setters and would otherwise leave the old status.
        lObjStatus = SysConst.SysObjStatusConstants.soLoad
        LoadFromDB = MyReturn
        Exit Function

MyError:
        ' ClearData resets the status to soCreate and the ID to -1, so a failed load leaves a
        ' blank object that would insert on save.
        Call ClearData(False)   '装载出错则初始化该对象
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '拷贝(赋值)一个物件
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative argument means use the current ID; if that is negative too, the function
        ' exits and returns the default False.
        If lKey < 0 Then
            lKey = lMyOutPreMainID
        End If
        If lKey < 0 Then
            Exit Function
        End If
        ' When this key is already loaded, no reload is needed. Dropping the ID, switching to
        ' soCreate and clearing the serial is enough.
        If lKey = lMyOutPreMainID And lObjStatus = SysConst.SysObjStatusConstants.soLoad Then
            lMyOutPreMainID = -1
            lObjStatus = SysConst.SysObjStatusConstants.soCreate
            strPreStoreOutCode = ""
            Return True
        End If
        '加载一个实例
        If LoadFromDB(lKey) Then
            ' Setting the ID to -1 after loading makes the next SaveToDB insert a new row instead
            ' of updating the source row. The copied PreStoreOutCode is cleared, so SetFlowNo
            ' assigns a fresh serial.
            lMyOutPreMainID = -1                                        '重新指定为新对象
            strPreStoreOutCode = ""
            lObjStatus = SysConst.SysObjStatusConstants.soCreate
            Return True
        Else
            ' LoadFromDB has already cleared the object on failure, so the caller gets a blank new
            ' object rather than the previous data.
            Return False
        End If
    End Function

    '对象保存
    Public Function SaveToDB() As Boolean
        On Error GoTo MyError
        Dim MyReturn As Boolean
        Dim StrSQL As String
        With G_objService
            If .DB_IsConnect() Then
                Select Case lObjStatus
                    Case SysConst.SysObjStatusConstants.soCreate     '新增对象
                        ' Must run before GetInsertSQL so that a generated serial goes into the
                        ' INSERT statement.
                        Call SetFlowNo()            '设置流水号
                        StrSQL = GetInsertSQL()
                        ' The service runs the INSERT and returns the new key; a value above 0
                        ' counts as success. For example, a return of 57 sets the ID to 57 and
                        ' soLoad, so a later property change makes the next save an UPDATE of row
                        ' 57.
                        lMyOutPreMainID = .DB_GetInsertID(StrSQL, False)
                        If lMyOutPreMainID > 0 Then
                            lObjStatus = SysConst.SysObjStatusConstants.soLoad
                            MyReturn = True
                        Else
                            strErrorMsg = "新增数据错误!"
                            GoTo MyError
                        End If
                    Case SysConst.SysObjStatusConstants.soChange    '修改的对象
                        ' GetUpdateSQL writes every column from memory, not only the changed ones,
                        ' keyed by the current ID.
                        StrSQL = GetUpdateSQL()
                        If .DB_ExecUpdateSQL(StrSQL, False) Then
                            lObjStatus = SysConst.SysObjStatusConstants.soLoad
                            MyReturn = True
                        Else
                            strErrorMsg = "更新数据错误!"
                            GoTo MyError
                        End If
                    ' Nothing was changed since the last load or save, so no SQL runs and the call
                    ' still succeeds.
                    Case SysConst.SysObjStatusConstants.soLoad      '已经保存
                        MyReturn = True
                    ' soCopy, which here only the ObjStatus setter can produce, and any unknown
                    ' status end as a failure.
                    Case Else  '默认出错
                        strErrorMsg = "当前对象状态错误!"
                        GoTo MyError
                End Select
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo MyError
            End If
        End With
        SaveToDB = MyReturn
        Exit Function

MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '删除物件
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo MyError
        Dim StrSQL As String
        Dim MyReturn As Boolean
        ' Without an argument the current ID is used; a negative key sets a prompt message and
        ' returns before any SQL runs.
        If lKey < 0 Then
            lKey = lMyOutPreMainID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        MyReturn = False
        With G_objService
            If .DB_IsConnect() Then
                StrSQL = "Delete From MyStoreOutPreMain Where MyOutPreMainID= " & CStr(lKey)
                If .DB_ExecUpdateSQL(StrSQL, False) Then
                    ' After a successful delete, ClearData below resets this object to a blank
                    ' soCreate state even when the deleted key was not the loaded one.
                    lObjStatus = SysConst.SysObjStatusConstants.soCreate
                    MyReturn = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo MyError
                End If
                MyReturn = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo MyError
            End If
        End With
        Call ClearData(False)
        Delete = MyReturn
        Exit Function

MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '私有的方法
    '数据装载
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo MyError
        Dim MyReturn As Boolean
        Dim objRst As ADODB.Recordset
        With G_objService
            ' Select * by key; the column names read below must match the table, and a missing
            ' column raises a runtime error that reaches MyError.
            objRst = .DB_ExecSelectSQL("Select * From MyStoreOutPreMain Where MyOutPreMainID = " & CStr(lKey), False)
            ' A missing row is not a runtime error, so it returns False directly with the
            ' recordset closed.
            If objRst.EOF Then  '没找到相关记录，则返回错误
                objRst.Close()
                LoadDataFromDB = False
                Exit Function
            End If
            MyReturn = True
            ' Each column passes through a service helper that matches its type: SB_MyTrim for
            ' text, SB_MyVal for numbers and DB_MyDate for dates. The fields are assigned
            ' directly, so the status is not changed here; LoadFromDB sets it afterwards.
            strPreStoreOutCode = .SB_MyTrim(objRst.Fields("PreStoreOutCode").Value)		'流水号
            dtPreStoreOutDate = .DB_MyDate(objRst.Fields("PreStoreOutDate").Value)		'预出库日期
            strPreStoreOutTime = .SB_MyTrim(objRst.Fields("PreStoreOutTime").Value)		'出库时间
            strPreStoreOutPersonNo = .SB_MyTrim(objRst.Fields("PreStoreOutPersonNo").Value)		'出库经办
            strDeparmentNo = .SB_MyTrim(objRst.Fields("DeparmentNo").Value)		'领用部门
            lPreStoreOutQuantity = .SB_MyVal(objRst.Fields("PreStoreOutQuantity").Value)		'预出货件数
            lPreStoreOutStatus = .SB_MyVal(objRst.Fields("PreStoreOutStatus").Value)		'预出状态(草稿/完成)
            strPreBadOutNote = .SB_MyTrim(objRst.Fields("PreBadOutNote").Value)			'现有残次品库存情况
            strPreCargoOutNote = .SB_MyTrim(objRst.Fields("PreCargoOutNote").Value)			'现有库存数量
            lPreStkOutType = .SB_MyVal(objRst.Fields("PreStkOutType").Value)			'出库类型(内)
            lCommitFlag = .SB_MyVal(objRst.Fields("CommitFlag").Value)			'提交标志
            dtCommitDate = .DB_MyDate(objRst.Fields("CommitDate").Value)			'提交日期
            strCommitPersonNo = .SB_MyTrim(objRst.Fields("CommitPersonNo").Value)			'提交人员
            lConfirmFlag = .SB_MyVal(objRst.Fields("ConfirmFlag").Value)			'主管确认标志
            dtConfirmDate = .DB_MyDate(objRst.Fields("ConfirmDate").Value)			'主管确认日期
            strConfirmPersonNo = .SB_MyTrim(objRst.Fields("ConfirmPersonNo").Value)			'主管确认人员
            lPreStautsType = .SB_MyVal(objRst.Fields("PreStautsType").Value)			'出库类型
            strBuyerNo = .SB_MyTrim(objRst.Fields("BuyerNo").Value)			'采购方
            cBuyerFee = .SB_MyVal(objRst.Fields("BuyerFee").Value)			'采购方总出库金额
            strWareHouseNo = .SB_MyTrim(objRst.Fields("WareHouseNo").Value)			'仓库编号
            objRst.Close()

        End With
        LoadDataFromDB = MyReturn
        Exit Function

MyError:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it was opened, so an error raised before or during the
        ' query does not cause a second error here.
        If Not objRst Is Nothing AndAlso objRst.State = ADODB.ObjectStateEnum.adStateOpen Then objRst.Close()
        LoadDataFromDB = False
    End Function


    '生成修改记录的SQL语法
    Private Function GetUpdateSQL() As String
        ' Text values pass through SB_FormatSQLString inside single quotes, numbers through CStr,
        ' and dates through Format in yyyy-MM-dd. The last column has no trailing comma, so a
        ' column added at the end must move that comma.
        Dim MyUpdateSQL As String
        MyUpdateSQL = "Update MyStoreOutPreMain Set "
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutCode='" & G_objService.SB_FormatSQLString(strPreStoreOutCode) & "',"		'流水号
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutDate='" & Format(dtPreStoreOutDate, "yyyy-MM-dd") & "',"		'预出库日期
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutTime='" & G_objService.SB_FormatSQLString(strPreStoreOutTime) & "',"		'出库时间
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutPersonNo='" & G_objService.SB_FormatSQLString(strPreStoreOutPersonNo) & "',"		'出库经办
        MyUpdateSQL = MyUpdateSQL & "DeparmentNo='" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"		'领用部门
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutQuantity=" & CStr(lPreStoreOutQuantity) & ","		'预出货件数
        MyUpdateSQL = MyUpdateSQL & "PreStoreOutStatus=" & CStr(lPreStoreOutStatus) & ","		'预出状态(草稿/完成)
        MyUpdateSQL = MyUpdateSQL & "PreBadOutNote='" & G_objService.SB_FormatSQLString(strPreBadOutNote) & "',"			'现有残次品库存情况
        MyUpdateSQL = MyUpdateSQL & "PreCargoOutNote='" & G_objService.SB_FormatSQLString(strPreCargoOutNote) & "',"			'现有库存数量
        MyUpdateSQL = MyUpdateSQL & "PreStkOutType=" & CStr(lPreStkOutType) & ","			'出库类型(内)
        MyUpdateSQL = MyUpdateSQL & "CommitFlag=" & CStr(lCommitFlag) & ","			'提交标志
        MyUpdateSQL = MyUpdateSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd") & "',"			'提交日期
        MyUpdateSQL = MyUpdateSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"			'提交人员
        MyUpdateSQL = MyUpdateSQL & "ConfirmFlag=" & CStr(lConfirmFlag) & ","			'主管确认标志
        MyUpdateSQL = MyUpdateSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"			'主管确认日期
        MyUpdateSQL = MyUpdateSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"			'主管确认人员
        MyUpdateSQL = MyUpdateSQL & "PreStautsType=" & CStr(lPreStautsType) & ","			'出库类型
        MyUpdateSQL = MyUpdateSQL & "BuyerNo='" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"			'采购方
        MyUpdateSQL = MyUpdateSQL & "BuyerFee=" & CStr(cBuyerFee) & ","			'采购方总出库金额
        MyUpdateSQL = MyUpdateSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"			'仓库编号

        ' For ID 57 the statement ends "...WareHouseNo='...' Where MyOutPreMainID=57"; with ID -1
        ' it matches no row.
        MyUpdateSQL = MyUpdateSQL & " Where MyOutPreMainID=" & CStr(lMyOutPreMainID)
        GetUpdateSQL = MyUpdateSQL
    End Function

    '生成增加新记录的SQL语法
    Private Function GetInsertSQL() As String
        ' MyOutPreMainID is left out of both lists because SaveToDB takes the generated key from
        ' DB_GetInsertID. The 20 column names and the 20 values must stay in the same order; a new
        ' column also needs a field, a property, a line in LoadDataFromDB, GetUpdateSQL and
        ' ClearData.
        Dim StrSQL As String
        StrSQL = "Insert Into MyStoreOutPreMain ("
        StrSQL = StrSQL & "PreStoreOutCode,"
        StrSQL = StrSQL & "PreStoreOutDate,"
        StrSQL = StrSQL & "PreStoreOutTime,"
        StrSQL = StrSQL & "PreStoreOutPersonNo,"
        StrSQL = StrSQL & "DeparmentNo,"
        StrSQL = StrSQL & "PreStoreOutQuantity,"
        StrSQL = StrSQL & "PreStoreOutStatus,"
        StrSQL = StrSQL & "PreBadOutNote,"
        StrSQL = StrSQL & "PreCargoOutNote,"
        StrSQL = StrSQL & "PreStkOutType,"
        StrSQL = StrSQL & "CommitFlag,"
        StrSQL = StrSQL & "CommitDate,"
        StrSQL = StrSQL & "CommitPersonNo,"
        StrSQL = StrSQL & "ConfirmFlag,"
        StrSQL = StrSQL & "ConfirmDate,"
        StrSQL = StrSQL & "ConfirmPersonNo,"
        StrSQL = StrSQL & "PreStautsType,"
        StrSQL = StrSQL & "BuyerNo,"
        StrSQL = StrSQL & "BuyerFee,"
        StrSQL = StrSQL & "WareHouseNo"
        ' From here the values follow the column list one for one, quoted and formatted the same
        ' way as in GetUpdateSQL.
        StrSQL = StrSQL & ") Values("
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreOutCode) & "',"                 '流水号
        StrSQL = StrSQL & "'" & Format(dtPreStoreOutDate, "yyyy-MM-dd") & "',"                 '预出库日期
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreOutTime) & "',"                 '出库时间
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strPreStoreOutPersonNo) & "',"                 '出库经办
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strDeparmentNo) & "',"                 '领用部门
        StrSQL = StrSQL & "" & CStr(lPreStoreOutQuantity) & ","                 '预出货件数
        StrSQL = StrSQL & "" & CStr(lPreStoreOutStatus) & ","                 '预出状态(草稿/完成)
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strPreBadOutNote) & "',"                   '现有残次品库存情况
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strPreCargoOutNote) & "',"                   '现有库存数量
        StrSQL = StrSQL & "" & CStr(lPreStkOutType) & ","                   '出库类型(内)
        StrSQL = StrSQL & "" & CStr(lCommitFlag) & ","                   '提交标志
        StrSQL = StrSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd") & "',"                   '提交日期
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"                   '提交人员
        StrSQL = StrSQL & "" & CStr(lConfirmFlag) & ","                   '主管确认标志
        StrSQL = StrSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd") & "',"                   '主管确认日期
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"                   '主管确认人员
        StrSQL = StrSQL & "" & CStr(lPreStautsType) & ","                   '出库类型
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strBuyerNo) & "',"                   '采购方
        StrSQL = StrSQL & "" & CStr(cBuyerFee) & ","                   '采购方总出库金额
        StrSQL = StrSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'"                   '仓库编号

        StrSQL = StrSQL & ")"
        GetInsertSQL = StrSQL
    End Function

    '初始化对象
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the status along with every field, so after this call SaveToDB inserts a new row,
        ' and Delete, CopyFromDB and a failed LoadFromDB rely on that.
        lObjStatus = SysConst.SysObjStatusConstants.soCreate
        '初始化对象为新建状态
        lMyOutPreMainID = -1		'自增KEY
        strPreStoreOutCode = ""		'流水号
        ' Option Strict Off lets the string literal convert to a Date implicitly.
        dtPreStoreOutDate = "1900-01-01"		'预出库日期
        strPreStoreOutTime = ""		'出库时间
        strPreStoreOutPersonNo = ""		'出库经办
        strDeparmentNo = ""		'领用部门
        lPreStoreOutQuantity = 0		'预出货件数
        lPreStoreOutStatus = 0		'预出状态(草稿/完成)
        strPreBadOutNote = ""			'现有残次品库存情况
        strPreCargoOutNote = ""			'现有库存数量
        lPreStkOutType = 0			'出库类型(内)
        lCommitFlag = 0			'提交标志
        dtCommitDate = "1900-01-01"			'提交日期
        strCommitPersonNo = ""			'提交人员
        lConfirmFlag = 0			'主管确认标志
        dtConfirmDate = "1900-01-01"			'主管确认日期
        strConfirmPersonNo = ""			'主管确认人员
        lPreStautsType = 0			'出库类型
        strBuyerNo = ""			'采购方
        cBuyerFee = 0.0			'采购方总出库金额
        strWareHouseNo = ""			'仓库编号

    End Sub

    '初始化一个新对象
    Private Sub SetDefaultNew()
        Call ClearData(False)
    End Sub

    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only soLoad moves to soChange. An unsaved soCreate object stays soCreate so it is still
        ' inserted, and soChange and soCopy are left as they are.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.soCreate
                '新增状态保持不变
            Case SysConst.SysObjStatusConstants.soChange
                '已经处于修改
            Case SysConst.SysObjStatusConstants.soLoad
                lObjStatus = SysConst.SysObjStatusConstants.soChange
            Case SysConst.SysObjStatusConstants.soCopy
                '新增状态保持不变
        End Select
    End Sub

    Private Sub SetFlowNo()
        ' Only an empty code gets a generated serial. A code set by the caller is kept. If the
        ' generator returns an empty string, the row is saved with an empty code.
        If strPreStoreOutCode = "" Then
            Dim strFlowNo As String
            ' The generator is called with 1256 and an empty second argument, and only a non-empty
            ' result replaces the code.
            strFlowNo = G_objService.FL_GenerateFlowNo(1256, "") '流水号
            If strFlowNo <> "" Then
                strPreStoreOutCode = strFlowNo
            End If
        End If
    End Sub

    '核算预出库总金额
    Public Function CaculateTotalFee(Optional ByVal lMainID As Integer = -1) As Boolean
        Dim strSQL As String
        ' Unlike the other methods, 0 is also treated as "no argument" here; with no positive key
        ' the function returns the default False and runs no SQL.
        If lMainID <= 0 Then lMainID = lMyOutPreMainID
        If lMainID <= 0 Then Exit Function
        ' A correlated subquery sets the row's BuyerFee to the sum of OutAmountPrice over its
        ' MyStoreOutPreItem rows; with no item rows, SQL SUM yields NULL. Only the table changes,
        ' so reload this object to see the new total, because saving it in soChange would write
        ' the old in-memory cBuyerFee back.
        strSQL = "Update MyStoreOutPreMain Set BuyerFee=(Select Sum(OutAmountPrice) From MyStoreOutPreItem Where MyStoreOutPreItem.MyOutPreMainID=MyStoreOutPreMain.MyOutPreMainID) Where MyStoreOutPreMain.MyOutPreMainID=" & lMainID.ToString
        CaculateTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function


    '将预出库转化为出库
    Public Function MakeToStoreOutMain(ByVal lMainID As Integer) As Integer
        Dim objOutMain As MyStoreOutMain
        Dim objOutItem As MyStoreOutPreItem
        Dim objRst As ADODB.Recordset
        Dim strSQL As String
        'LoadFromDB
        If LoadFromDB(lMainID) = False Then
            strErrorMsg = "装载lMainID错误!"
            MakeToStoreOutMain = -1
            Exit Function
        End If

        '创建新对象Main
        objOutMain = New MyStoreOutMain
        objOutMain.SetService(G_objService)
        objOutMain.StoreOutDate = Today
        objOutMain.StoreOutPersonNo = G_objService.LG_GetParaStr(101)
        objOutMain.DeparmentNo = strDeparmentNo
        objOutMain.StoreOutQuantity = lPreStoreOutQuantity
        objOutMain.BadOutNote = strPreBadOutNote
        objOutMain.CargoOutNote = strPreCargoOutNote
        objOutMain.BuyerNo = strBuyerNo
        objOutMain.WareHouseNo = strWareHouseNo
        ' Item rows are converted only when the new main row was inserted, because each item needs
        ' objOutMain.MyOutMainID as its parent key.
        If objOutMain.SaveToDB() Then
            '创建新的Item
            objOutItem = New MyStoreOutPreItem
            objOutItem.SetService(G_objService)
            strSQL = "Select MyOutPreItemID From MyStoreOutPreItem Where MyOutPreMainID=" & lMainID.ToString
            objRst = G_objService.DB_ExecSelectSQL(strSQL, False)
            While objRst.EOF = False
                objOutItem.ClearData(False)
                ' Each pre-item ID is passed with the new main's ID, so the converted items hang
                ' under the new outbound record.
                objOutItem.MakeToStoreInItem(objRst.Fields("MyOutPreItemID").Value, objOutMain.MyOutMainID)
                objRst.MoveNext()
            End While
            objRst.Close()
        End If
        ' Recomputes the new main's total after all items exist, and its ID becomes the return
        ' value.
        objOutMain.CaculateTotalFee(-1)
        MakeToStoreOutMain = objOutMain.MyOutMainID
    End Function

End Class
