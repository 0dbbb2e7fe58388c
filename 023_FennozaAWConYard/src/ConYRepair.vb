' Holds one row of the ConYRepair table in memory and moves it to and from the database through
' G_objService, which SetService installs and every database method here uses. Property setters
' record edits by calling ChangeObjStatus, which moves lObjStatus from OB_LOADED to OB_CHANGED.
' SaveToDB then picks INSERT, UPDATE or nothing from that status. LoadFromDB reads a row by key
' through LoadDataFromDB and marks the object loaded. CopyFromDB reuses that load but detaches the
' key so the next save inserts a new row, and Delete removes a row and resets the object when it
' removes its own. ClearData defines the empty state (key -1, OB_UNLOAD, dates 1900-01-01) that
' construction and failed loads return to.
Imports CalvoBex

Public Class ConYRepair
    Inherits SysBaseCargo

    '错误信息：
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the last failure, exposed by ErrorMessage. LoadFromDB, SaveToDB and Delete
    ''' set it and then append ErrorToString() at their error labels, so it is only meaningful right
    ''' after one of them returns False.
    ''' </summary>
    Private strErrorMsg As String

    '基本属性定义
    Private lConYRepairID As Integer   '唯一编号,
    Private lConYRepairType As Integer     '检修测试类型, '1-出租检修,2-进场检修,3-出场检修,4-堆场检修
    ''' <summary>
    ''' ClearData sets every date field to 1900-01-01, and the SQL builders write that value like
    ''' any other. An unset date therefore reaches the table as '1900-01-01 00:00:00' rather than
    ''' being left out.
    ''' </summary>
    Private dtMakingDate As Date     '受理日期,
    Private strMakingPersonNo As String      '接受报修人员,
    Private lRepairOverFlag As Integer       '是否完工,
    Private dtRepairOverDate As Date   '完工日期,
    Private strRepairOverPersonNo As String     '结算人,
    ''' <summary>
    ''' ClearData resets this field to -1, while the other integer fields reset to 0.
    ''' </summary>
    Private lConYInOutID As Integer  '返修指令,
    Private cTotalFeeAmount As Decimal '检修费用,
    Private lCurrencyType As Integer '币种
    Private lRepairStatus As Integer      '检修状态,
    Private strConYRepairCode As String      '检修/测试单号,
    Private lConfirmFlag As Integer    '确认
    Private dtConfirmDate As Date    '确认日期,
    Private strConfirmPersonNo As String        '确认人


    '扩展属性定义
    Private dtRepairStartDate As Date     '检修开始日期,
    Private dtRepairEndDate As Date       '检修结束日期,
    Private strRepairPersonNo As String      '检修人员,


    Public Sub New()
        '初始化对象：
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Installs objSvc only when its connection is open. On False the previous G_objService stays
    ''' in place, and the database methods keep using it.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    '基本属性


    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            ' This setter writes the status directly, without ChangeObjStatus. For example, a
            ' caller can set OB_CHANGED on a loaded object to make the next SaveToDB run an
            ' UPDATE.
            If lObjStatus = value Then
                Exit Property
            End If
            lObjStatus = value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property


    ''' <summary>
    ''' Unlike the other setters, this one does not touch the status. Assigning it only changes
    ''' which row GetUpdateSQL targets and which key LoadFromDB, CopyFromDB and Delete use by
    ''' default.
    ''' </summary>
    Public Property ConYRepairID As Integer
        Get
            Return lConYRepairID
        End Get
        Set(value As Integer)
            lConYRepairID = value
        End Set
    End Property
    Public Property ConYRepairType As Integer
        Get
            Return lConYRepairType
        End Get
        Set(value As Integer)
            ' Every data setter follows this pattern: it writes and calls ChangeObjStatus only
            ' when the value really differs. Assigning an equal value keeps a loaded object at
            ' OB_LOADED, so SaveToDB writes nothing.
            If lConYRepairType <> value Then
                lConYRepairType = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)
            ' Date comparison includes the time part, so changing only the hour of a date still
            ' marks the object changed.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            ' VB string <> treats Nothing and "" as equal, so setting Nothing over an empty field
            ' does not change the status.
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairOverFlag As Integer
        Get
            Return lRepairOverFlag
        End Get
        Set(value As Integer)
            If lRepairOverFlag <> value Then
                lRepairOverFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairOverDate As Date
        Get
            Return dtRepairOverDate
        End Get
        Set(value As Date)
            If dtRepairOverDate <> value Then
                dtRepairOverDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairOverPersonNo As String
        Get
            Return strRepairOverPersonNo
        End Get
        Set(value As String)
            If strRepairOverPersonNo <> value Then
                strRepairOverPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConYInOutID As Integer
        Get
            Return lConYInOutID
        End Get
        Set(value As Integer)
            If lConYInOutID <> value Then
                lConYInOutID = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalFeeAmount As Decimal
        Get
            Return cTotalFeeAmount
        End Get
        Set(value As Decimal)   '检修费用,
            ' Example: a row loaded with fee 100 goes to OB_CHANGED when set to 120. Setting 100
            ' back leaves it OB_CHANGED, because no setter ever restores OB_LOADED.
            If cTotalFeeAmount <> value Then
                cTotalFeeAmount = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property CurrencyType As Integer
        Get
            Return lCurrencyType
        End Get
        Set(value As Integer)
            If lCurrencyType <> value Then
                lCurrencyType = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RepairStatus As Integer
        Get
            Return lRepairStatus
        End Get
        Set(value As Integer)
            If lRepairStatus <> value Then
                lRepairStatus = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConYRepairCode As String    '检修/测试单号,
        Get
            Return strConYRepairCode
        End Get
        Set(value As String)
            If strConYRepairCode <> value Then
                strConYRepairCode = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag As Integer    '确认
        Get
            Return lConfirmFlag
        End Get
        Set(value As Integer)
            If lConfirmFlag <> value Then
                lConfirmFlag = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate As Date '确认日期,
        Get
            Return dtConfirmDate
        End Get
        Set(value As Date)
            If dtConfirmDate <> value Then
                dtConfirmDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo As String  '确认人
        Get
            Return strConfirmPersonNo
        End Get
        Set(value As String)
            If strConfirmPersonNo <> value Then
                strConfirmPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairStartDate As Date
        Get
            Return dtRepairStartDate
        End Get
        Set(value As Date)
            If dtRepairStartDate <> value Then
                dtRepairStartDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairEndDate As Date
        Get
            Return dtRepairEndDate
        End Get
        Set(value As Date)
            If dtRepairEndDate <> value Then
                dtRepairEndDate = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property RepairPersonNo As String
        Get
            Return strRepairPersonNo
        End Get
        Set(value As String)
            If strRepairPersonNo <> value Then
                strRepairPersonNo = value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    '用户行为，方法
    Public Function LoadFromDB(Optional lKey As Integer = -1) As Boolean
        Dim bRet As Boolean

        On Error GoTo LoadDB_Error

        '参数检查：
        '如果默认lKey=-1时, 则采用缺省的ID，否则采用指定的ID：
        '如果缺省或指定的ID小于零(没有默认值)，则退出并返回错误
        If lKey < 0 Then
            lKey = lConYRepairID
        End If

        ' Example: a fresh object (key -1) calling LoadFromDB() with no argument returns False
        ' here, before any database access, and leaves ErrorMessage unchanged.
        If lKey < 0 Then
            Return False
        End If

        bRet = False

        '从数据库读取数据：
        If G_objService.DB_IsConnect() Then
            '开始读取数据:
            If Not Me.LoadDataFromDB(lKey) Then
                ' Whichever way LoadDataFromDB failed, its own error text is replaced here by the
                ' service's message.
                strErrorMsg = G_objService.ErrorMessage
                GoTo LoadDB_Error
            End If

            '调整ID, 否则拷贝两份以上的时候，会导致保存冲突：
            lConYRepairID = lKey

            '读取成功：
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadDB_Error
        End If

        '装入完成，设置状态：
        lObjStatus = SysConst.SysObjStatusConstants.OB_LOADED

        ' The status is set only after the fields were filled through backing fields. The load
        ' therefore never passes through ChangeObjStatus, and the object starts unmodified.
        Return bRet

' Failures after the key checks land here. ClearData wipes all fields, the key and the status, so
' a failed load leaves neither half a row nor the previously held row in the object.
LoadDB_Error:
        '装入失败, 则初始对象：
        ClearData()

        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' 从一个已经存在的数据中克隆一个新的数据:
    ''' 应用方法:
    ''' 1. 创建一个新定义,
    ''' 3. 然后调用copyFromDB, 传入源代码ID
    ''' </summary>
    ''' <param name="lKey"></param>
    ''' <returns></returns>
    Public Function CopyFromDB(Optional lKey As Integer = -1) As Boolean
        '如果默认lKey=-1时, 则采用缺省的ID，否则采用指定的ID：
        '如果缺省或指定的ID小于零(没有默认值)，则退出并返回错误
        If lKey < 0 Then
            lKey = lConYRepairID
        End If

        If lKey < 0 Then
            ' A negative key after defaulting means neither the caller nor the object has one, as
            ' with a fresh object whose key ClearData set to -1.
            Return False
        ElseIf lKey = lConYRepairID And lObjStatus = SysConst.SysObjStatusConstants.OB_LOADED Then
            '如果相同, 并状态为已装入的情况下，则可认为成功:
            lConYRepairID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OB_UNLOAD
            ' Same key and already loaded means the fields already hold the source row, so nothing
            ' is re-read. As on the reload path, the ID is reset and the status flips to OB_UNLOAD.
            Return True
        ElseIf Me.LoadFromDB(lKey) Then
            ' After a load from another key, the values are kept but the key is dropped and the
            ' status set to OB_UNLOAD. SaveToDB will then insert them as a new row. Example:
            ' CopyFromDB(57) followed by SaveToDB creates a duplicate of row 57 under a new key.
            lConYRepairID = -1
            lObjStatus = SysConst.SysObjStatusConstants.OB_UNLOAD
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo SaveDB_Error
        '根据状态决定是否写入数据库：
        If G_objService.DB_IsConnect() Then
            ' The status picks the statement: OB_UNLOAD inserts, OB_CHANGED updates, and OB_LOADED
            ' writes nothing. Any other value, OB_NEW included, is reported as an error.
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.OB_UNLOAD
                    '新生成，则插入数据
                    strSQL = Me.GetInsertSQL
                    ' DB_GetInsertID runs the INSERT and returns the new key. Only a positive
                    ' value counts as success, and the field takes whatever came back either way.
                    lConYRepairID = G_objService.DB_GetInsertID(strSQL, False)
                    If lConYRepairID > 0 Then
                        '使用实际插入的记录ID进行后续操作：
                        lObjStatus = SysConst.SysObjStatusConstants.OB_LOADED
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveDB_Error
                    End If
                Case SysConst.SysObjStatusConstants.OB_CHANGED
                    '已经改变，更新数据库：
                    strSQL = Me.GetUpdateSQL
                    ' The UPDATE's WHERE uses lConYRepairID, so it hits the row last loaded or
                    ' inserted, or whatever key was assigned through ConYRepairID.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.OB_LOADED
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveDB_Error
                    End If
                Case SysConst.SysObjStatusConstants.OB_LOADED
                    'OB_LOADED, 已经存储，则不执行任何操作:
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveDB_Error
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveDB_Error
        End If

' Reached by GoTo or by a runtime error. The status is left as it was, so a failed insert stays
' OB_UNLOAD and a failed update stays OB_CHANGED, and calling SaveToDB again retries the same
' statement.
SaveDB_Error:

        strErrorMsg = strErrorMsg + ErrorToString()

        Return False

    End Function

    Public Function Delete(Optional lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bRet As Boolean

        On Error GoTo Delete_Error

        '参数检查：
        '如果默认lKey=-1时, 则采用缺省的ID，否则采用指定的ID：
        '如果缺省或指定的ID小于零(没有默认值)，则退出并返回错误
        If lKey < 0 Then
            lKey = lConYRepairID
        End If

        ' Example: Delete() on an object holding key 57 deletes row 57. Delete(12) on the same
        ' object deletes row 12 and leaves the object's fields and status alone.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        bRet = False

        '从数据库删除数据：
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From ConYRepair Where ConYRepairID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only when the deleted row is this object's own does the object drop to OB_UNLOAD
                ' and, below, get cleared to key -1. A second Delete() with no argument then stops
                ' at the key check.
                If lKey = lConYRepairID Then lObjStatus = SysConst.SysObjStatusConstants.OB_UNLOAD
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Error
            End If

            '删除成功, 或对象本身没有保存到数据库就结束：
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Error
        End If

        '没有从数据库删除数据中的什么情况下，退出时初始数据：
        If lKey = lConYRepairID Then ClearData()

        Return bRet

' Runtime errors and failed statements both end here with False. The object's status is not
' changed, so a failed delete leaves a loaded object as it was.
Delete_Error:

        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '内部操作
    Private Function LoadDataFromDB(lKey As Integer) As Boolean
        Dim rs As ADODB.Recordset

        On Error GoTo LoadData_Error

        ' Only the current first record of the result is read, so the key is expected to name a
        ' single row.
        rs = G_objService.DB_ExecSelectSQL("Select * From ConYRepair Where ConYRepairID = " & lKey, False)

        '判断有没有记录：
        If rs.EOF Then
            ' An empty result returns False without setting strErrorMsg. LoadFromDB supplies the
            ' message from the service.
            rs.Close()
            Return False
        End If

        '读取数据：
        LoadDataFromDB = True

        '检修测试类型, 
        ' 1-出租检修,2-进场检修,3-出场检修,4-堆场检修,5-定期检修
        lConYRepairType = G_objService.SB_MyVal(rs.Fields("ConYRepairType").Value)


        '受理日期,
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        '接受报修人员,   strMakingPersonNo
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)

        '是否完工,   lRepairOverFlag
        lRepairOverFlag = G_objService.SB_MyVal(rs.Fields("RepairOverFlag").Value)

        '完工日期,
        dtRepairOverDate = G_objService.DB_MyDate(rs.Fields("RepairOverDate").Value)

        '结算人,
        strRepairOverPersonNo = G_objService.SB_MyTrim(rs.Fields("RepairOverPersonNo").Value)


        'Asc NAME=IN_OUTSID
        lConYInOutID = G_objService.SB_MyVal(rs.Fields("ConYInOutID").Value)

        '检修费用,
        cTotalFeeAmount = G_objService.SB_MyVal(rs.Fields("TotalFeeAmount").Value)

        '币种
        lCurrencyType = G_objService.SB_MyVal(rs.Fields("CurrencyType").Value)


        '检修状态,
        lRepairStatus = G_objService.SB_MyVal(rs.Fields("RepairStatus").Value)

        '检修/测试单号,
        strConYRepairCode = G_objService.SB_MyTrim(rs.Fields("ConYRepairCode").Value)

        '确认状态    ConfirmFlag
        lConfirmFlag = G_objService.SB_MyVal(rs.Fields("ConfirmFlag").Value)

        '确认日期,
        dtConfirmDate = G_objService.DB_MyDate(rs.Fields("ConfirmDate").Value)

        '确认人
        strConfirmPersonNo = G_objService.SB_MyTrim(rs.Fields("ConfirmPersonNo").Value)

        '检修开始日期,
        dtRepairStartDate = G_objService.DB_MyDate(rs.Fields("RepairStartDate").Value)

        '检修结束日期,
        dtRepairEndDate = G_objService.DB_MyDate(rs.Fields("RepairEndDate").Value)

        '检修人员,
        strRepairPersonNo = G_objService.SB_MyTrim(rs.Fields("RepairPersonNo").Value)

        ' The values above go straight into backing fields, not properties, so reading never calls
        ' ChangeObjStatus. The column names here must match those used in GetInsertSQL and
        ' GetUpdateSQL.
        rs.Close()

        Exit Function

LoadData_Error:

        strErrorMsg = ErrorToString()
        ' rs is still Nothing if DB_ExecSelectSQL itself failed, so it is checked before closing.
        If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then
            rs.Close()
        End If
        Return False

    End Function

    ''' <summary>
    ''' Builds one UPDATE that rewrites every column from the fields, not only the changed ones.
    ''' Strings are quoted after SB_FormatSQLString, dates are quoted as yyyy-MM-dd HH:mm:ss, and
    ''' numbers are appended bare. Example: fee 150.5 and key 57 give ...TotalFeeAmount=150.5,...
    ''' Where ConYRepairID=57.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Each SET item ends with a comma except the last one. A new column must keep that shape
        ' and also be added to GetInsertSQL, LoadDataFromDB and ClearData.
        strSQL = "Update ConYRepair Set "

        '检修测试类型, 
        ' 1-出租检修,2-进场检修,3-出场检修,4-堆场检修,5-定期检修
        strSQL = strSQL & "ConYRepairType=" & lConYRepairType & ","

        '受理日期,
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '接受报修人员,strMakingPersonNo
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        '是否完工,    lRepairOverFlag
        strSQL = strSQL & "RepairOverFlag=" & lRepairOverFlag & ","

        '完工日期,
        strSQL = strSQL & "RepairOverDate='" & Format(dtRepairOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '结算人,
        strSQL = strSQL & "RepairOverPersonNo='" & G_objService.SB_FormatSQLString(strRepairOverPersonNo) & "',"

        'Asc NAME=IN_OUTSID
        strSQL = strSQL & "ConYInOutID=" & lConYInOutID & ","

        '检修费用,
        strSQL = strSQL & "TotalFeeAmount=" & cTotalFeeAmount & ","

        '币种
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","


        '检修状态,
        strSQL = strSQL & "RepairStatus=" & lRepairStatus & ","

        '检修/测试单号,
        strSQL = strSQL & "ConYRepairCode='" & G_objService.SB_FormatSQLString(strConYRepairCode) & "',"

        '确认状态
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","

        '确认日期, 
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '确认人      strConfirmPersonNo
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"


        '检修开始日期,
        strSQL = strSQL & "RepairStartDate='" & Format(dtRepairStartDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '检修结束日期,
        strSQL = strSQL & "RepairEndDate='" & Format(dtRepairEndDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '检修人员,
        strSQL = strSQL & "RepairPersonNo='" & G_objService.SB_FormatSQLString(strRepairPersonNo) & "'"

        '重构条件语句
        strSQL = strSQL & " Where ConYRepairID=" & lConYRepairID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds an INSERT naming every column except ConYRepairID, with values formatted the same way
    ''' as in GetUpdateSQL. SaveToDB takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into ConYRepair ("

        '检修测试类型, 
        strSQL = strSQL & "ConYRepairType,"

        '受理日期,
        strSQL = strSQL & "MakingDate,"

        '接受报修人员,
        strSQL = strSQL & "MakingPersonNo,"

        '是否完工,
        strSQL = strSQL & "RepairOverFlag,"

        '完工日期,
        strSQL = strSQL & "RepairOverDate,"

        '结算人,
        strSQL = strSQL & "RepairOverPersonNo,"


        'Asc NAME=IN_OUTSID
        strSQL = strSQL & "ConYInOutID,"

        '检修费用,
        strSQL = strSQL & "TotalFeeAmount,"

        '币种
        strSQL = strSQL & "CurrencyType,"

        '检修状态,
        strSQL = strSQL & "RepairStatus,"

        '检修/测试单号,
        strSQL = strSQL & "ConYRepairCode,"

        '确认
        strSQL = strSQL & "ConfirmFlag,"

        '确认日期, 
        strSQL = strSQL & "ConfirmDate,"

        '确认人
        strSQL = strSQL & "ConfirmPersonNo,"

        '检修开始日期,
        strSQL = strSQL & "RepairStartDate,"

        '检修结束日期,
        strSQL = strSQL & "RepairEndDate,"

        '检修人员,
        strSQL = strSQL & "RepairPersonNo"

        ' The value list below must follow the column list above item for item, 17 of each. A
        ' missing or reordered entry would put values into the wrong columns or make the counts
        ' differ.
        strSQL = strSQL & ") Values("

        '检修测试类型, 
        ' 1-出租检修,2-进场检修,3-出场检修,4-堆场检修,5-定期检修
        strSQL = strSQL & lConYRepairType & ","

        '受理日期,
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '接受报修人员,
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        '是否完工,
        strSQL = strSQL & lRepairOverFlag & ","

        '完工日期, 
        strSQL = strSQL & "'" & Format(dtRepairOverDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '结算人,
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairOverPersonNo) & "',"

        'Asc NAME=IN_OUTSID
        strSQL = strSQL & lConYInOutID & ","

        '检修费用,
        strSQL = strSQL & cTotalFeeAmount & ","

        '币种
        strSQL = strSQL & lCurrencyType & ","

        '检修状态,   lRepairStatus
        strSQL = strSQL & lRepairStatus & ","

        '检修/测试单号,
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConYRepairCode) & "',"


        '确认
        strSQL = strSQL & lConfirmFlag & ","


        '确认日期, 
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '确认人
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"


        '检修开始日期
        strSQL = strSQL & "'" & Format(dtRepairStartDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '检修结束日期,
        strSQL = strSQL & "'" & Format(dtRepairEndDate, "yyyy-MM-dd HH:mm:ss") & "',"

        '检修人员,
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRepairPersonNo) & "'"

        ' Example: a cleared object produces values that begin 0,'1900-01-01
        ' 00:00:00','',0,'1900-01-01 00:00:00','',-1,0,...
        strSQL = strSQL & ")"


        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Writes the backing fields directly, so no setter runs. The object ends at OB_UNLOAD with key
    ''' -1, which makes the next SaveToDB insert and makes key-defaulting calls return False.
    ''' </summary>
    Public Sub ClearData(Optional bCopy As Boolean = False)

        '设置初始状态，清空装入的数据：
        lObjStatus = SysConst.SysObjStatusConstants.OB_UNLOAD

        '唯一编号
        lConYRepairID = -1

        '检修测试类型
        lConYRepairType = 0

        '受理日期
        dtMakingDate = CDate("1900-01-01")

        '接受报修人员,
        strMakingPersonNo = ""

        '是否完工,
        lRepairOverFlag = 0

        '完工日期,  
        dtRepairOverDate = CDate("1900-01-01")

        '结算人,
        strRepairOverPersonNo = ""

        'Asc NAME=IN_OUTSID
        lConYInOutID = -1

        '检修费用,
        cTotalFeeAmount = 0

        '币种
        lCurrencyType = 0

        '检修状态,
        lRepairStatus = 0

        '检修/测试单号,
        strConYRepairCode = ""

        '确认
        lConfirmFlag = 0

        '确认日期
        dtConfirmDate = CDate("1900-01-01")

        '确认人
        strConfirmPersonNo = ""

        '检修开始日期, 检修结束日期
        dtRepairStartDate = CDate("1900-01-01")
        dtRepairEndDate = CDate("1900-01-01")

        '检修人员 
        strRepairPersonNo = ""

    End Sub

    ''' <summary>
    ''' Called by the constructor, so a new object is in exactly the state ClearData leaves.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设置新增的默认值：
        ClearData()

    End Sub

    ''' <summary>
    ''' Only OB_LOADED moves, to OB_CHANGED. OB_UNLOAD stays so a new object still inserts, and
    ''' OB_CHANGED stays. OB_NEW also stays, and SaveToDB then rejects it as an invalid state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '*****************************************************
        '功能：管理状态的变更
        '*****************************************************
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.OB_UNLOAD
                'Pass' 未装入，新生成
            Case SysConst.SysObjStatusConstants.OB_CHANGED
                'Do nothing
            Case SysConst.SysObjStatusConstants.OB_LOADED
                '从"已装入"到"已改变";
                lObjStatus = SysConst.SysObjStatusConstants.OB_CHANGED
            Case SysConst.SysObjStatusConstants.OB_NEW
                'Pass
        End Select
    End Sub

End Class
