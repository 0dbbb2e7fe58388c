' Keeps one row of the SvcOrderArrive table in memory and moves it to and from the database
' through the service object that SetService installs, which must be connected before any load,
' save or delete. Property setters call ChangeObjStatus to track edits in lObjStatus, and SaveToDB
' reads that status to run the SQL from GetInsertSQL, run the SQL from GetUpdateSQL, or do
' nothing. LoadFromDB and Delete both read the row through LoadDataFromDB, and ClearData resets
' every field to the -1, zero, empty and 1900-01-01 defaults of an unloaded object. CopyFromDB
' turns a stored row into the template for a new insert.
Imports CalvoBex.SysConst
''' <summary>
''' Date:2014-06-26
''' </summary>
Public Class SvcOrderArrive
    Inherits CalvoBex.SysBaseCargo
    '///////////////////////////////////////////////////////////////////////////////////
    '// user define interface

#Region "  user define interface"
    '基本属性
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Holds the last failure text from SaveToDB or Delete; it is not cleared on success, so it is
    ''' only meaningful after a False return.
    ''' </summary>
    Private strErrorMsg As String

    Public Sub New()
        ' Starting from ClearData puts the object in enuNoData with key -1, so its first SaveToDB
        ' inserts a row.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is replaced only when the given one reports a live connection; on False the
        ' service stored earlier, if any, stays in use.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting the status directly skips ChangeObjStatus, so callers can force SaveToDB
            ' into insert, update or no-op mode.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' 发货情况
    ''' </summary>
    Private lOrderArriveID As Integer
    ''' <summary>
    ''' Unlike the data setters this one does not call ChangeObjStatus; the key is what GetUpdateSQL
    ''' puts in its Where clause and what LoadFromDB, CopyFromDB and Delete fall back to when called
    ''' without an argument.
    ''' </summary>
    Public Property OrderArriveID() As Integer
        Get
            Return lOrderArriveID
        End Get
        Set(ByVal Value As Integer)
            lOrderArriveID = Value
        End Set
    End Property
    ''' <summary>
    ''' 出货单ID
    ''' </summary>
    Private lOrderBillID As Integer
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter writes and flags a change only when the value differs, so assigning
            ' the same value leaves a ready object ready.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 仓库发货ID
    ''' </summary>
    Private lHBillID As Integer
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
    ''' <summary>
    ''' 实到货物件数
    ''' </summary>
    Private lArrQuantity As Integer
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
    ''' <summary>
    ''' 起运地No
    ''' </summary>
    Private strFromPortNo As String
    Public Property FromPortNo() As String
        Get
            Return strFromPortNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing to a field holding "" counts as no change and the field stays "".
            If strFromPortNo <> Value Then
                strFromPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' 目的地No
    ''' </summary>
    Private strToPortNo As String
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
    ''' <summary>
    ''' 航次
    ''' </summary>
    Private strArrVoyage As String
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
    ''' <summary>
    ''' 实际起运时间
    ''' </summary>
    Private dtArrShippingDate As Date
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
    ''' <summary>
    ''' 实到地时间
    ''' </summary>
    Private dtArrArriveDate As Date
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
    ''' <summary>
    ''' 到货备注
    ''' </summary>
    Private strArrNote As String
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
    ''' 加载数据
    ''' </summary>
    ''' <param name="lKey">单据号</param>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '检查主键
        If lKey < 0 Then lKey = lOrderArriveID
        ' Both the argument and the stored key can be -1, the ClearData default, so a fresh object
        ' called without a key returns False without touching the database.
        If lKey < 0 Then Return False
        '提取本表数据
        If LoadDataFromDB(lKey) Then
            '设置单据号
            lOrderArriveID = lKey
            ' The status is set to changed rather than ready, so a SaveToDB right after a load
            ' issues an update of the same values instead of returning early.
            lObjStatus = SysObjStatusConstants.enuDataChanged
            '成功返回
            Return True
        Else
            '失败返回
            ClearData()
            ' ClearData also resets the key to -1, so after a failed load the object no longer
            ' holds the row it held before the call.
            Return False
        End If
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '检查主键
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then Return False
        '查询拷贝状态
        If lKey = lOrderArriveID And lObjStatus = SysObjStatusConstants.enuDataReady Then
            ' Same key and already saved: the fields are kept; as on the reload path, the key is
            ' dropped and the status drops to no-data, so the next SaveToDB inserts them as a new
            ' row.
            lOrderArriveID = -1
            lObjStatus = SysObjStatusConstants.enuNoData
            Return True
        Else
            ' A different key, or the same key with a status other than ready, reloads from the
            ' database first, so unsaved edits are replaced by the stored row before the key is
            ' dropped.
            If LoadFromDB(lKey) Then
                lOrderArriveID = -1
                lObjStatus = SysObjStatusConstants.enuNoData
                Return True
            Else
                ' A failed load has already run ClearData inside LoadFromDB, so the object is left
                ' empty with key -1.
                Return False
            End If
        End If
    End Function
    Public Function SaveToDB() As Boolean
        '定义变量
        Dim strSQL As String = String.Empty
        Try
            '检查对象状态
            Select Case lObjStatus
                Case SysObjStatusConstants.enuNoData
                    '写入新数据
                    strSQL = GetInsertSQL()
                    '添加主表新记录
                    lOrderArriveID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderArriveID > 0 Then
                        lObjStatus = SysObjStatusConstants.enuDataReady
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.enuDataChanged
                    '更新主表记录
                    strSQL = GetUpdateSQL()
                    ' The update is matched through lOrderArriveID in its Where clause, so the key
                    ' must still point at the stored row.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.enuDataReady
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case SysObjStatusConstants.enuDataReady
                    Return True
                ' enuDataNew and any other status land here; ChangeObjStatus never moves an object
                ' out of enuDataNew, so it stays unsaveable until ObjStatus, LoadFromDB or
                ' ClearData sets another status.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch E As Exception
            strErrorMsg = E.Message
            Return False
        End Try
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '定义变量
        Dim strSQL As String = String.Empty
        Dim E As Exception

        '检查主键
        If lKey < 0 Then lKey = lOrderArriveID
        ' With no usable key the error text is set and nothing is sent to the database.
        If lKey < 0 Then strErrorMsg = "请输入删除编号!" : Return False
        '加载数据
        If Not LoadDataFromDB(lKey) Then
            ' The row is read first so that a missing key fails here; the read overwrites this
            ' object's fields with that row's values even when lKey differs from the stored key.
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        '删除本类中数据
        strSQL = "Delete From SvcOrderArrive Where OrderArriveID= " & lKey
        Try
            '执行SQL
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '设置对象状态
                lObjStatus = SysObjStatusConstants.enuNoData
                '成功清除数据
                ClearData()
                ' ClearData resets the key to -1, so a second Delete without an argument fails at
                ' the key check instead of reaching the database.
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch E
            strErrorMsg = E.Message
            Return False
        End Try
    End Function
    '内部操作
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '定义变量
        Dim strTmp As String = "Select * From SvcOrderArrive"
        Dim objTable As DataTable
        Dim E As Exception
        ' The key is an Integer, so concatenation yields only digits, e.g. key 42 gives "Select *
        ' From SvcOrderArrive Where OrderArriveID= 42".
        strTmp = strTmp & " Where OrderArriveID= " & lKey
        '加载数据
        Try
            objTable = G_objService.DB_ExecSelectSQLTable(strTmp, False)
            If objTable Is Nothing Then Return False
            ' A Nothing table and an empty result both return False before any field is touched.
            If objTable.Rows.Count = 0 Then Return False
            '数据存在，加载主表数据
            lOrderBillID = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("OrderBillID")))
            lHBillID = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("HBillID")))
            lArrQuantity = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("ArrQuantity")))
            strFromPortNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("FromPortNo"))
            strToPortNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("ToPortNo"))
            strArrVoyage = G_objService.SB_MyTrim(objTable.Rows(0).Item("ArrVoyage"))
            dtArrShippingDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ArrShippingDate"))
            dtArrArriveDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ArrArriveDate"))
            strArrNote = G_objService.SB_MyTrim(objTable.Rows(0).Item("ArrNote"))
            Return True
        Catch E
            ' Exceptions are logged through the service and turned into False; strErrorMsg is not
            ' set here, so a failed LoadFromDB leaves no message.
            G_objService.Sys_WriteDebug("SvcOrderArrive.LoadDataFromDB", E.Message)
            Return False
        End Try
    End Function
    Public Function GetUpdateSQL() As String
        '定义变量
        Dim strSQL As String = "Update SvcOrderArrive Set "

        ' Integer fields are concatenated unquoted and text fields go through SB_FormatSQLString
        ' inside single quotes; all nine data columns are written whether or not they changed.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "ArrQuantity =" & lArrQuantity & ","
        strSQL = strSQL & "FromPortNo ='" & G_objService.SB_FormatSQLString(strFromPortNo) & "',"
        strSQL = strSQL & "ToPortNo ='" & G_objService.SB_FormatSQLString(strToPortNo) & "',"
        strSQL = strSQL & "ArrVoyage ='" & G_objService.SB_FormatSQLString(strArrVoyage) & "',"
        ' Dates are written as text in yyyy-MM-dd HH:mm:ss form, so a cleared date becomes
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "ArrShippingDate ='" & Format(dtArrShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrArriveDate ='" & Format(dtArrArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrNote ='" & G_objService.SB_FormatSQLString(strArrNote) & "'"
        strSQL = strSQL & " Where OrderArriveID =" & lOrderArriveID
        Return strSQL
    End Function
    ''' <summary>
    ''' The column list leaves out OrderArriveID, so the database supplies the key that SaveToDB
    ''' takes from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        '定义变量
        Dim strSQL As String = "Insert Into SvcOrderArrive ("

        ' Column names and values are appended in the same order; a new field has to be added in
        ' step to both lists here and to GetUpdateSQL and LoadDataFromDB.
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "ArrQuantity,"
        strSQL = strSQL & "FromPortNo,"
        strSQL = strSQL & "ToPortNo,"
        strSQL = strSQL & "ArrVoyage,"
        strSQL = strSQL & "ArrShippingDate,"
        strSQL = strSQL & "ArrArriveDate,"
        strSQL = strSQL & "ArrNote"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lArrQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFromPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtArrShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArrArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strArrNote) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' enuNoData plus key -1 makes the next SaveToDB insert; the -1 IDs, zero quantity and
        ' 1900-01-01 dates are what a new object writes through GetInsertSQL unless they are set
        ' first.
        lObjStatus = SysObjStatusConstants.enuNoData
        lOrderArriveID = -1
        lOrderBillID = -1
        lHBillID = -1
        lArrQuantity = 0
        strFromPortNo = ""
        strToPortNo = ""
        strArrVoyage = ""
        dtArrShippingDate = CDate("1900-01-01")
        dtArrArriveDate = CDate("1900-01-01")
        strArrNote = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        ' Only a ready object becomes changed; an enuNoData object stays in insert mode through
        ' edits, and enuDataChanged and enuDataNew are left as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.enuNoData
            Case SysObjStatusConstants.enuDataChanged
            Case SysObjStatusConstants.enuDataReady
                lObjStatus = SysObjStatusConstants.enuDataChanged
            Case SysObjStatusConstants.enuDataNew
        End Select
    End Sub
#End Region
End Class
