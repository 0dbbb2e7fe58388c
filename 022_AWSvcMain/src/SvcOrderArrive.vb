Imports ADODB
Imports CalvoBex.SysFunction
Imports CalvoBex.SysConst

Public Class SvcOrderArrive
    Inherits CalvoBex.SysBaseCargo

    '****************************
    '类(出货码头表: Cargo)
    '    --G_objService     --数据源
    '    --new()            --SysCargo
    '    --SetService()     --设定数据库联结
    '--定义属性
    '    --ObjStatus        --对象的状态
    '    --ErrorMessage     --对象的错误数据
    '--定义方法
    '    --LoadFromDB()     --选择数据
    '    --CopyFromDB()     --复制数据
    '    --SaveToDB()       --更新数据
    '    --Delete()         --删除数据
    '****************************
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Holds the last failure text. Fixed messages replace it, but LoadFromDB, SaveToDB, Delete and
    ''' LoadDataFromDB append ErrorToString() with &amp;=. A failed load can therefore add text
    ''' twice, once in LoadDataFromDB and again in LoadFromDB.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Goes through SetDefaultNew to ClearData. A fresh object starts as SysNew with OrderArriveID
    ''' -1, both bill IDs -1, quantity 0, empty strings and 1900-01-01 dates.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when it reports a live connection. Otherwise G_objService keeps its
    ''' previous value and False is returned. Load, copy, save and delete all go through
    ''' G_objService, so this must succeed first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '数据库联结检查
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the state with no checks. A caller can force SysNew or SysChanged to
    ''' decide which statement SaveToDB will run.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' These fields mirror the SvcOrderArrive columns of the same names. LoadDataFromDB fills them,
    ''' and GetInsertSQL and GetUpdateSQL write them back.
    ''' </summary>
    Private lOrderArriveID As Int32
    Private lOrderBillID As Int32
    Private lHBillID As Int32
    Private lArrQuantity As Int32
    Private strFromPortNo As String
    Private strToPortNo As String
    Private strArrVoyage As String
    Private dtArrShippingDate As Date
    Private dtArrArriveDate As Date
    Private strArrNote As String

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so changing only the key
    ''' leaves the state as it is. GetUpdateSQL uses this value in its Where clause.
    ''' </summary>
    Public Property OrderArriveID() As Int32
        Get
            Return lOrderArriveID
        End Get
        Set(ByVal Value As Int32)
            lOrderArriveID = Value
        End Set
    End Property

    Public Property OrderBillID() As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            ' An equal value exits early, so assigning the same value again never marks the object
            ' dirty. Otherwise ChangeObjStatus turns SysUnChange into SysChanged. Each setter
            ' below repeats this pattern.
            If lOrderBillID = Value Then Exit Property
            lOrderBillID = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property HBillID() As Int32
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID = Value Then Exit Property
            lHBillID = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ArrQuantity() As Int32
        Get
            Return lArrQuantity
        End Get
        Set(ByVal Value As Int32)
            If lArrQuantity = Value Then Exit Property
            lArrQuantity = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property FromPortNo() As String
        Get
            Return strFromPortNo
        End Get
        Set(ByVal Value As String)
            ' VB string = treats Nothing and "" as equal, so replacing Nothing with "" does not
            ' count as a change.
            If strFromPortNo = Value Then Exit Property
            strFromPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ToPortNo() As String
        Get
            Return strToPortNo
        End Get
        Set(ByVal Value As String)
            If strToPortNo = Value Then Exit Property
            strToPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ArrVoyage() As String
        Get
            Return strArrVoyage
        End Get
        Set(ByVal Value As String)
            If strArrVoyage = Value Then Exit Property
            strArrVoyage = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ArrShippingDate() As Date
        Get
            Return dtArrShippingDate
        End Get
        Set(ByVal Value As Date)
            ' Date equality compares the full value including the time of day, so a new time on
            ' the same day counts as a change.
            If dtArrShippingDate = Value Then Exit Property
            dtArrShippingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ArrArriveDate() As Date
        Get
            Return dtArrArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArrArriveDate = Value Then Exit Property
            dtArrArriveDate = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Property ArrNote() As String
        Get
            Return strArrNote
        End Get
        Set(ByVal Value As String)
            If strArrNote = Value Then Exit Property
            strArrNote = Value
            Call ChangeObjStatus()
        End Set
    End Property


    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ' A negative lKey means the current OrderArriveID is used. If that is also negative, for
        ' example -1 after ClearData, the function returns False before touching any state or
        ' error text.
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then Return False
        LoadFromDB = False
        '数据库联结检查
        If G_objService.DB_IsConnect() Then
            ' On success the key is stored and the state becomes SysUnChange. This matters because
            ' LoadDataFromDB's ClearData has just reset both.
            If LoadDataFromDB(lKey) Then
                lOrderArriveID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.SysUnChange
        Exit Function
L1:
        ' Any failure clears every field back to the defaults, so a failed load wipes whatever the
        ' object held before.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Turns a stored record into an unsaved copy, so the next SaveToDB inserts a new row instead
    ''' of updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        '由数据库复制
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then Return False
        ' If the object already holds this key and is unchanged, the database read is skipped.
        ' OrderArriveID becomes -1 and the state SysNew, as after a reload; GetInsertSQL does not use
        ' the ID and SaveToDB sets it after the insert.
        If lKey = lOrderArriveID And lObjStatus = SysObjStatusConstants.SysUnChange Then
            lOrderArriveID = -1
            lObjStatus = SysObjStatusConstants.SysNew
            Return True
        End If
        If LoadFromDB(lKey) Then
            ' Drops the key so the copy no longer points at the source row until SaveToDB assigns
            ' a new one.
            lOrderArriveID = -1
            lObjStatus = SysObjStatusConstants.SysNew
            Return True
        Else
            Return False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        '数据库联结检查
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The state picks the action. SysNew inserts, SysChanged updates by OrderArriveID, and
            ' SysUnChange succeeds without any database work. SysDeleted or any other value fails
            ' with an error message.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysNew
                    strSQL = Me.GetInsertSQL()
                    ' The returned key is stored before it is checked. A result of 0 or less
                    ' counts as a failed insert, and lOrderArriveID keeps that value with the
                    ' state still SysNew.
                    lOrderArriveID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderArriveID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysUnChange
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysChanged
                    strSQL = Me.GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysUnChange
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysUnChange
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return True

L1:
        ' Unlike LoadFromDB, a failure here keeps the field values and the state, so the caller
        ' can retry the same save.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1

        ' The key defaults to the current OrderArriveID. A negative result sets a message and
        ' returns False without touching the database.
        If lKey < 0 Then lKey = lOrderArriveID
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If
        '数据库联结检查
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' lKey is an Int32, so it is appended as plain digits. For example, key 42 gives
            ' "Delete SvcOrderArrive Where OrderArriveID= 42".
            strSQL = "Delete SvcOrderArrive Where OrderArriveID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysNew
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
        ' On success ClearData blanks the object into a new SysNew record. This happens even when
        ' lKey named a different row from the one the object held.
        Call ClearData()
        Exit Function
L1:
        ' On failure the object's fields and state are left as they were.
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Reads one row by key. An empty result returns False before ClearData runs, leaving the
    ''' clearing to LoadFromDB's error path.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Int32) As Boolean
        On Error GoTo L0

        Dim San As Recordset
        San = G_objService.DB_ExecSelectSQL("Select * From SvcOrderArrive Where OrderArriveID = " & lKey, False)
        If San.EOF Then
            Call San.Close()
            Return False
        End If
        ' ClearData runs only once a row is found. It also resets lOrderArriveID to -1 and the
        ' state to SysNew, which LoadFromDB sets back after a True result.
        Call ClearData()
        ' Each raw field passes through a G_objService helper before use. A missing column or a
        ' CInt overflow raises an error, and L0 catches it.
        lOrderBillID = CInt(G_objService.SB_MyVal(San.Fields("OrderBillID").Value))
        lHBillID = CInt(G_objService.SB_MyVal(San.Fields("HBillID").Value))
        lArrQuantity = CInt(G_objService.SB_MyVal(San.Fields("ArrQuantity").Value))
        strFromPortNo = G_objService.SB_MyTrim(San.Fields("FromPortNo").Value)
        strToPortNo = G_objService.SB_MyTrim(San.Fields("ToPortNo").Value)
        strArrVoyage = G_objService.SB_MyTrim(San.Fields("ArrVoyage").Value)
        dtArrShippingDate = G_objService.DB_MyDate(San.Fields("ArrShippingDate").Value)
        dtArrArriveDate = G_objService.DB_MyDate(San.Fields("ArrArriveDate").Value)
        strArrNote = G_objService.SB_MyTrim(San.Fields("ArrNote").Value)

        Call San.Close()
        LoadDataFromDB = True
        Exit Function

L0:
        If Not San Is Nothing AndAlso (San.State And CInt(ObjectStateEnum.adStateOpen)) <> 0 Then Call San.Close()
        strErrorMsg &= ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' Builds one Update covering all nine data columns, keyed by lOrderArriveID. Numbers are
    ''' written bare, strings are quoted after SB_FormatSQLString, and dates are written as text.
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
        ' The format uses 24-hour HH. The ClearData default 1900-01-01 is written as '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "ArrShippingDate='" & Format(dtArrShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrArriveDate='" & Format(dtArrArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArrNote='" & G_objService.SB_FormatSQLString(strArrNote) & "'"
        strSQL = strSQL & " Where OrderArriveID=" & lOrderArriveID
        GetUpdateSQL = strSQL
    End Function


    ''' <summary>
    ''' The column list leaves out OrderArriveID, so the database supplies the key and SaveToDB
    ''' reads it back through DB_GetInsertID. The column list and the value list below must stay in
    ''' the same order.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String
        strSQL = "Insert Into SvcOrderArrive ("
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
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field and sets the state to SysNew. The value -1 is the "no key" marker that
    ''' LoadFromDB, CopyFromDB and Delete test with &lt; 0.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysNew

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
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only SysUnChange moves to SysChanged. A SysNew object stays new after edits, so it is still
    ''' inserted. SysDeleted is left unchanged, and SaveToDB then rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysUnChange
                lObjStatus = SysObjStatusConstants.SysChanged
            Case SysObjStatusConstants.SysNew

            Case SysObjStatusConstants.SysChanged

            Case SysObjStatusConstants.SysDeleted

        End Select
    End Sub

End Class
