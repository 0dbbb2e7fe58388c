' Holds one row of the SvcOrderArrive table in memory and reads, copies, saves and deletes it
' through the shared G_objService connection that SetService assigns. lObjStatus records how the
' fields relate to the stored row. ClearData and CopyFromDB mark the object as new, LoadFromDB and
' a successful save mark it as stored, and property setters move a stored object to modified.
' SaveToDB uses that status to choose between an insert, an update or no write. Database methods
' report failure by returning False and appending text to strErrorMsg rather than raising.
Imports CalvoBex

Public Class SvcOrderArrive
    Inherits SysBaseCargo
    '基本属性
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text and nothing here resets it, so messages from earlier
    ''' failures accumulate; only Delete's missing-key path overwrites it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' -1 means no stored row. LoadFromDB sets it from the key, and SaveToDB sets it from the ID
    ''' the insert returns.
    ''' </summary>
    Private lOrderArriveID As Integer '抵运订单ID OrderArriveID 
    Private lOrderBillID As Integer '原始订单编号 OrderBillID 
    Private lHBillID As Integer '提单号 HBillID 
    Private lArrQuantity As Integer '箱数 ArrQuantity 
    Private strFromPortNo As String '起点港 FromPortNo 
    Private strToPortNo As String '终点港 ToPortNo 
    Private strArrVoyage As String '航次 ArrVoyage 
    Private dtArrShippingDate As Date '开船时间 ArrShippingDate 
    Private dtArrArriveDate As Date '到港时间 ArrArriveDate 
    Private strArrNote As String '状态说明 ArrNote 

    Public Sub New()
        SetDefaultNew()
    End Sub

#Region "设置服务信息"
    ''' <summary>
    ''' A server that is not connected is refused and G_objService keeps whatever it held before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        '设置指定的操作服务器
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "基本属性"
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return Me.lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writes the status directly without ChangeObjStatus, so a caller can force any
            ' status, including one SaveToDB rejects.
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            '返回最后一次错误信息
            Return Me.strErrorMsg
        End Get
    End Property
#End Region

    Public Property OrderArriveID() As Integer
        Get
            Return lOrderArriveID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not mark the object modified. On a modified
            ' object, the next update targets whatever ID is set here.
            lOrderArriveID = Value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Status changes only when the value really differs, so assigning the loaded value
            ' back keeps a stored object stored and SaveToDB writes nothing.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrQuantity() As Integer
        Get
            Return lArrQuantity
        End Get
        Set(ByVal Value As Integer)
            If lArrQuantity <> Value Then
                lArrQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FromPortNo() As String
        Get
            Return strFromPortNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to "", so assigning Nothing over an
            ' empty string does not mark the object modified.
            If strFromPortNo <> Value Then
                strFromPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ToPortNo() As String
        Get
            Return strToPortNo
        End Get
        Set(ByVal Value As String)
            If strToPortNo <> Value Then
                strToPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrVoyage() As String
        Get
            Return strArrVoyage
        End Get
        Set(ByVal Value As String)
            If strArrVoyage <> Value Then
                strArrVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrShippingDate() As Date
        Get
            Return dtArrShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtArrShippingDate <> Value Then
                dtArrShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrArriveDate() As Date
        Get
            Return dtArrArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArrArriveDate <> Value Then
                dtArrArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArrNote() As String
        Get
            Return strArrNote
        End Get
        Set(ByVal Value As String)
            If strArrNote <> Value Then
                strArrNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default -1 means use the current ID. If that is also negative, it returns False without
    ''' touching the data or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从数据库中读取数据
        Dim bRet As Boolean

        On Error GoTo Err_Rtn
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then Return False
        bRet = False

        If G_objService.DB_IsConnect Then
            ' Only a successful read sets the ID and the stored status. A missing row jumps to
            ' Err_Rtn, which wipes all fields.
            If LoadDataFromDB(lKey) Then
                lOrderArriveID = lKey
                bRet = True
            Else
                GoTo Err_Rtn
            End If
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If
        lObjStatus = SysConst.SysObjStatusConstants.SS_CONSTDB
        Return bRet
' Reached by runtime errors and by the explicit jumps. ClearData leaves the object new with ID -1,
' so a failed reload discards any previously held values.
Err_Rtn:
        Me.ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record: the object ends with ID -1 and new status, so
    ''' the next SaveToDB inserts a second row with the same values.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '从另一个数据读取数据
        Dim bRet As Boolean

        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then Return False

        ' When this object already holds the stored row for lKey, nothing is reread; the ID becomes
        ' -1 and the status new. The insert leaves out OrderArriveID, and SaveToDB sets the ID
        ' the database returns.
        If lKey = lOrderArriveID And lObjStatus = SysConst.SysObjStatusConstants.SS_CONSTDB Then
            '已经是本数据，关联的数据保留，其他数据全部清空
            lOrderArriveID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SS_NEWOBJ
            Return True
        End If

        ' If this load fails, LoadFromDB has already cleared every field, so the object is left
        ' empty rather than holding its earlier values.
        bRet = LoadFromDB(lKey)
        If bRet Then
            lOrderArriveID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SS_NEWOBJ
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        '保存数据到数据库中，返回是否已经增加
        On Error GoTo Err_Rtn
        Dim bRet As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SS_NEWOBJ
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored before it is checked. After a result of 0 or less,
                    ' lOrderArriveID holds that value and the status stays new.
                    lOrderArriveID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderArriveID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SS_CONSTDB
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo Err_Rtn
                    End If
                Case SysConst.SysObjStatusConstants.SS_MODIFYED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SS_CONSTDB
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo Err_Rtn
                    End If
                ' Nothing changed since the last load or save, so it succeeds without SQL.
                Case SysConst.SysObjStatusConstants.SS_CONSTDB
                    bRet = True '不需要存储
                ' SS_COPYDB has no case of its own and lands here, so an object in that status
                ' cannot be saved.
                Case Else '状态设置错误，不能保存
                    strErrorMsg = "当前对象状态错误!"
                    GoTo Err_Rtn
            End Select
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If
        Return bRet
Err_Rtn:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes by the given key even when it differs from this object's ID, yet clears this
    ''' object's fields either way on success.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '删除数据
        Dim bRet As Boolean
        Dim strSQL As String

        On Error GoTo Err_Rtn
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then
            Delete = False
            ' Assigns rather than appends, so this message replaces any earlier error text.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bRet = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete SvcOrderArrive Where OrderArriveID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SS_NEWOBJ
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Err_Rtn
            End If
            bRet = True
        Else '没有数据库联结
            strErrorMsg = "没有数据库联结!"
            GoTo Err_Rtn
        End If
        ' Resets every field and the ID to -1, so the object holds nothing of the deleted row and
        ' a later SaveToDB inserts only what is set afterwards.
        Me.ClearData()
        Return bRet
Err_Rtn:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the data fields from the first matching row but leaves the ID and status to
    ''' LoadFromDB. Returns False without setting an error message when no row matches.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        '从数据库中装载数据
        On Error GoTo Err_Rtn
        Dim snapTemp As ADODB.Recordset
        Dim bRet As Boolean

        ' The key is concatenated into the SQL as an integer, so no quoting is needed.
        snapTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderArrive Where OrderArriveID = " & lKey, False)
        If snapTemp.EOF Then
            snapTemp.Close()
            Return False
        Else
            bRet = True
        End If
        '初始装入数据
        lOrderBillID = G_objService.SB_MyVal(snapTemp.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(snapTemp.Fields("HBillID").Value)
        lArrQuantity = G_objService.SB_MyVal(snapTemp.Fields("ArrQuantity").Value)
        strFromPortNo = G_objService.SB_MyTrim(snapTemp.Fields("FromPortNo").Value)
        strToPortNo = G_objService.SB_MyTrim(snapTemp.Fields("ToPortNo").Value)
        strArrVoyage = G_objService.SB_MyTrim(snapTemp.Fields("ArrVoyage").Value)
        dtArrShippingDate = G_objService.DB_MyDate(snapTemp.Fields("ArrShippingDate").Value)
        dtArrArriveDate = G_objService.DB_MyDate(snapTemp.Fields("ArrArriveDate").Value)
        strArrNote = G_objService.SB_MyTrim(snapTemp.Fields("ArrNote").Value)
        snapTemp.Close()
        Return bRet
Err_Rtn:
        ' The recordset is closed only if it exists and is still open, because the error may come
        ' before or after the Close call in the normal path.
        If Not snapTemp Is Nothing AndAlso snapTemp.State = ADODB.ObjectStateEnum.adStateOpen Then snapTemp.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column, not just the changed ones. Text goes through SB_FormatSQLString
    ''' inside single quotes, numbers are concatenated as they are, and dates use a 24-hour format
    ''' with seconds.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderArrive Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "ArrQuantity=" & lArrQuantity & ","
        strSQL = strSQL & "FromPortNo='" & G_objService.SB_FormatSQLString(strFromPortNo) & "',"
        strSQL = strSQL & "ToPortNo='" & G_objService.SB_FormatSQLString(strToPortNo) & "',"
        strSQL = strSQL & "ArrVoyage='" & G_objService.SB_FormatSQLString(strArrVoyage) & "',"
        strSQL = strSQL & "ArrShippingDate='" & Format(dtArrShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrArriveDate='" & Format(dtArrArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrNote='" & G_objService.SB_FormatSQLString(strArrNote) & "'"
        ' The WHERE clause uses the current lOrderArriveID, so the object must hold the stored
        ' row's ID for the update to reach it.
        strSQL = strSQL & " Where OrderArriveID=" & lOrderArriveID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are built separately and must keep the same order. Adding
    ''' a column means adding it at the same position in both.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strField As String
        Dim strValues As String
        Dim strSQL As String

        strField = "Insert Into SvcOrderArrive ("
        strField = strField & "OrderBillID,"
        strField = strField & "HBillID,"
        strField = strField & "ArrQuantity,"
        strField = strField & "FromPortNo,"
        strField = strField & "ToPortNo,"
        strField = strField & "ArrVoyage,"
        strField = strField & "ArrShippingDate,"
        strField = strField & "ArrArriveDate,"
        strField = strField & "ArrNote"
        strField = strField & ") Values("

        strValues = ""
        strValues = strValues & lOrderBillID & ","
        strValues = strValues & lHBillID & ","
        strValues = strValues & lArrQuantity & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strFromPortNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strToPortNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strArrVoyage) & "',"
        ' Dates are formatted the same way as in GetUpdateSQL, so an unchanged default date is
        ' written as 1900-01-01 00:00:00.
        strValues = strValues & "'" & Format(dtArrShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & Format(dtArrArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strArrNote) & "'"
        strValues = strValues & ")"

        strSQL = strField & strValues

        Return strSQL
    End Function

    ''' <summary>
    ''' Also used after a failed load and a delete. It does not clear strErrorMsg, so the error text
    ''' survives the reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '初始化数据
        lObjStatus = SysConst.SysObjStatusConstants.SS_NEWOBJ
        lOrderArriveID = -1 '抵运订单ID OrderArriveID 
        ' -1 marks both linked IDs as unset. A new object saved without setting them inserts -1
        ' into those columns.
        lOrderBillID = -1 '原始订单编号 OrderBillID 
        lHBillID = -1 '提单号 HBillID 
        lArrQuantity = 0 '箱数 ArrQuantity 
        strFromPortNo = "" '起点港 FromPortNo 
        strToPortNo = "" '终点港 ToPortNo 
        strArrVoyage = "" '航次 ArrVoyage 
        ' The string literal is converted to a Date. This placeholder is what SaveToDB writes when
        ' no date has been set.
        dtArrShippingDate = "1900-01-01" '开船时间 ArrShippingDate 
        dtArrArriveDate = "1900-01-01" '到港时间 ArrArriveDate 
        strArrNote = "" '状态说明 ArrNote 
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a stored object becomes modified. A new object stays new, so its edits go out in the
    ''' insert, and a copied object stays copied.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变状态
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SS_CONSTDB
                lObjStatus = SysConst.SysObjStatusConstants.SS_MODIFYED
            Case SysConst.SysObjStatusConstants.SS_COPYDB
                'do nothing
            Case SysConst.SysObjStatusConstants.SS_NEWOBJ
                'do nothing
            Case SysConst.SysObjStatusConstants.SS_MODIFYED
                'do nothing
        End Select
    End Sub

End Class
