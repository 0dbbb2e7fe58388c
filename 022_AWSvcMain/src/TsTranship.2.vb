' Maps one TsTranship row onto an object that tracks whether it is new, edited or in step with the
' database. The row is keyed by an integer TsTranshpID that the database gives out on insert, and
' it holds three port codes, flags, counts, a liner code, an order index, a distance and a
' frequency. SetService hands over a connected service, LoadFromDB fills the fields and marks the
' object NORMAL, setters move NORMAL to UPDATE through ChangeObjStatus, and SaveToDB inserts or
' updates by status. An ID of -1 means no stored row, and each method that defaults its key treats
' any negative key as absent. Errors give False and append text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Public Class TsTranship
Inherits CalvoBex.SysBaseCargo
    
    '对象状态变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants   '对象状态
Private strErrorMsg As String   '错误讯息
    '属性变量
    Private lTsTranshpID As Integer   'TsTranshpID
Private strLoadingPortNo As String   '启运点
Private strDischargePortNo As String   '中转点
Private strDeliveryPortNo As String   '送达点
Private lDefaultFlag As Integer   '默认标示
Private lNetCount As Integer   '网络个数
Private lValidFlag As Integer   '有效
Private strLinerNo As String   'LinerNo
Private lOrderIdx As Integer   'OrderIdx
Private cKMS As Decimal   '公里数
Private cTimes As Decimal   '次/天
    
    
    Public Sub New()
MyBase.New()
        Call Me.SetDefaultNew()
End Sub
    
    '设置服务缺省参数
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc   '数据库对象
            SetService = True
        Else
            SetService = False
        End If
    End Function
    
    '对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg  '最后一条错误讯息
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters this one does not call ChangeObjStatus, so assigning an ID neither
    ''' marks the object as changed nor loads anything. The ID alone picks the row for UPDATE and is
    ''' the default key for LoadFromDB, CopyFromDB and Delete.
    ''' </summary>
    Public Property TsTranshpID() As Integer
        Get
            TsTranshpID = lTsTranshpID
        End Get
        Set(ByVal Value As Integer)
            lTsTranshpID = Value
        End Set
    End Property
    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If strDischargePortNo <> Value Then
                strDischargePortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefaultFlag() As Integer
        Get
            DefaultFlag = lDefaultFlag
        End Get
        Set(ByVal Value As Integer)
            If lDefaultFlag <> Value Then
                lDefaultFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property NetCount() As Integer
        Get
            NetCount = lNetCount
        End Get
        Set(ByVal Value As Integer)
            If lNetCount <> Value Then
                lNetCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
                lOrderIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property KMS() As Decimal
        Get
            KMS = cKMS
        End Get
        Set(ByVal Value As Decimal)
            If cKMS <> Value Then
                cKMS = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Times() As Decimal
        Get
            Times = cTimes
        End Get
        Set(ByVal Value As Decimal)
            If cTimes <> Value Then
                cTimes = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative argument, including the default -1, falls back to the current ID, and if that is
    ''' negative too the call returns False at once; zero is accepted as a key. On failure ClearData
    ''' resets the object, so the ID goes back to -1 and the status to NEW.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        
        On Error GoTo L1
        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                lTsTranshpID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL   '不管最后结果如何，先设置为 Common
        Exit Function
L1: 
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    
    ''' <summary>
    ''' Makes the loaded or named row a template for a new one: the data stays, the ID becomes -1
    ''' and the status NEW, so SaveToDB inserts it and gets a fresh ID. Example: after LoadFromDB(7)
    ''' succeeds, CopyFromDB() finds key 7 equal and NORMAL and skips the reload, while
    ''' CopyFromDB(9) loads row 9 first. If that load fails, the object is cleared and False is
    ''' returned.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        
        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then
            Exit Function
        ElseIf lKey = lTsTranshpID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL Then
            lTsTranshpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Return True
        ElseIf LoadFromDB(lKey) Then
            '将状态设置为更新（等于新增）
            lTsTranshpID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' For NEW, the INSERT runs through DB_GetInsertID, and the returned value is stored in
    ''' TsTranshpID before it is checked; only a value above zero counts as success. UPDATE targets
    ''' the current ID, NORMAL returns True with no SQL, and any other status fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        
        On Error GoTo L1
        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
                    strSQL = GetInsertSQL()
                    lTsTranshpID = G_objService.DB_GetInsertID(strSQL, False)  '返回新增加ID
                    If lTsTranshpID > 0 Then '保存
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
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
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    
    ''' <summary>
    ''' Deletes by the given key, or by the current ID when the argument is negative; with no usable
    ''' key it returns False with a prompt message. After success ClearData resets the ID to -1 and
    ''' all fields, even when lKey named another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        
        On Error GoTo L1
        If lKey < 0 Then lKey = lTsTranshpID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The key is an Integer, so it is added unquoted, without SB_FormatSQLString.
            strSQL = "Delete From TsTranship Where TsTranshpID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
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
        Call ClearData(False)
        Exit Function
L1: 
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    
    ''' <summary>
    ''' Copies each column except the ID from the first row with TsTranshpID equal to lKey. Text
    ''' columns go through SB_MyTrim and numeric ones through SB_MyVal, then CInt or CDec, so a
    ''' value that CInt cannot hold raises an error that lands in L0. The caller sets the ID and the
    ''' status.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        
        On Error GoTo L0
        Dim rrTemp As Recordset
        rrTemp = G_objService.DB_ExecSelectSQL("Select * From TsTranship Where TsTranshpID = " & lKey, False)
        If rrTemp.EOF Then
            LoadDataFromDB = False
            rrTemp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strLoadingPortNo = G_objService.SB_MyTrim(rrTemp.Fields("LoadingPortNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(rrTemp.Fields("DischargePortNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rrTemp.Fields("DeliveryPortNo").Value)
        lDefaultFlag = CInt(G_objService.SB_MyVal(rrTemp.Fields("DefaultFlag").Value))
        lNetCount = CInt(G_objService.SB_MyVal(rrTemp.Fields("NetCount").Value))
        lValidFlag = CInt(G_objService.SB_MyVal(rrTemp.Fields("ValidFlag").Value))
        strLinerNo = G_objService.SB_MyTrim(rrTemp.Fields("LinerNo").Value)
        lOrderIdx = CInt(G_objService.SB_MyVal(rrTemp.Fields("OrderIdx").Value))
        cKMS = CDec(G_objService.SB_MyVal(rrTemp.Fields("KMS").Value))
        cTimes = CDec(G_objService.SB_MyVal(rrTemp.Fields("Times").Value))
        rrTemp.Close()
        Exit Function
L0: 
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it exists and is still open, so an error from
        ' DB_ExecSelectSQL itself, which leaves rrTemp as Nothing, is handled too.
        If Not rrTemp Is Nothing AndAlso rrTemp.State <> ObjectStateEnum.adStateClosed Then rrTemp.Close()
        Return False
    End Function

    
    ''' <summary>
    ''' Numeric fields are appended unquoted, using the default string conversion of Integer and
    ''' Decimal, and text fields are quoted and passed through SB_FormatSQLString. A field must
    ''' appear here and in GetInsertSQL to be saved on both paths.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update TsTranship Set "
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "DefaultFlag=" & lDefaultFlag & ","
        strSQL = strSQL & "NetCount=" & lNetCount & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "KMS=" & cKMS & ","
        strSQL = strSQL & "Times=" & cTimes & ""
        strSQL = strSQL & " Where TsTranshpID=" & lTsTranshpID
        GetUpdateSQL = strSQL
    End Function

    
    ''' <summary>
    ''' TsTranshpID is left out of the column list because SaveToDB gets it back from
    ''' DB_GetInsertID. The column list and the value list must stay in the same order, ten entries
    ''' each.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into TsTranship ("
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "DefaultFlag,"
        strSQL = strSQL & "NetCount,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "OrderIdx,"
        strSQL = strSQL & "KMS,"
        strSQL = strSQL & "Times"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "" & lDefaultFlag & ","
        strSQL = strSQL & "" & lNetCount & ","
        strSQL = strSQL & "" & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "" & lOrderIdx & ","
        strSQL = strSQL & "" & cKMS & ","
        strSQL = strSQL & "" & cTimes & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Sets the blank NEW state, with ID -1, empty strings and zeroed numbers; strErrorMsg is kept.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '清除对象数据
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
        lTsTranshpID = -1
        strLoadingPortNo = ""
        strDischargePortNo = ""
        strDeliveryPortNo = ""
        lDefaultFlag = 0
        lNetCount = 0
        lValidFlag = 0
        strLinerNo = ""
        lOrderIdx = 0
        cKMS = 0
        cTimes = 0
    End Sub
    
    Private Sub SetDefaultNew()
        '设置对象的缺省值
        Call Me.ClearData(False)
    End Sub
    
    ''' <summary>
    ''' Only NORMAL moves, to UPDATE; NEW stays NEW so an edited unsaved object still inserts, and
    ''' UPDATE and LOST stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '改变对象状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_NORMAL
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_UPDATE
            Case CalvoBex.SysConst.SysObjStatusConstants.TS_OJB_LOST
                '出错：不可能有状态的变更
        End Select
    End Sub
    
End Class
