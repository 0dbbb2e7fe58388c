''' <summary>
''' Each instance holds one WMSUseMaterial row and a status that decides what SaveToDB does.
''' sysUndefine means the row is not in the table yet and will be inserted. sysReady means the
''' fields match the stored row. sysModified means an update is due. G_objService, which SetService
''' assigns, must be connected before any database method runs.
''' </summary>
Public Class WMSUseMaterial
    Inherits CalvoBex.SysBaseCargo

    ' **************************************************************************
    ' *  对象内部变量
    ' **************************************************************************
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants = CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
    ''' <summary>
    ''' No method here resets it, and each failure appends to it, so after two failed calls it holds
    ''' both messages one after the other.
    ''' </summary>
    Private strErrorMsg As String = ""

    ' **************************************************************************
    ' *  对象数据变量
    ' **************************************************************************
    Private lWMSMaterialID As Integer
    Private lMTInnerType As Integer
    Private lMTMainID As Integer
    Private lMTSubID As Integer
    Private strMaterialNo As String
    Private strUserNo As String
    Private cUseCount As Decimal
    Private cUseFee As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strMaterialNote As String
    Private cUnitPrice As Decimal

    ' **************************************************************************
    ' *  对象初始化、终止、设置
    ' **************************************************************************
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when it is already connected; when this returns False, the previous
    ''' G_objService stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' **************************************************************************
    ' *  对象属性
    ' **************************************************************************
    ' 对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Plain assignment with no checks, so callers can force any state, for example
            ' sysModified to make the next SaveToDB run an update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ' 操作信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other data properties, setting the key does not call ChangeObjStatus, so changing
    ''' it alone never marks the object for saving; LoadFromDB and Delete use it as their default
    ''' key.
    ''' </summary>
    Public Property WMSMaterialID() As Integer
        Get
            Return lWMSMaterialID
        End Get
        Set(ByVal Value As Integer)
            lWMSMaterialID = Value
        End Set
    End Property

    Public Property MTInnerType() As Integer
        Get
            Return lMTInnerType
        End Get
        Set(ByVal Value As Integer)
            ' All data properties share this setter pattern. An equal value changes nothing, and a
            ' different value moves a sysReady object to sysModified. For example, after a load,
            ' setting UseFee from 10 to 12 makes the next SaveToDB issue an UPDATE, while setting
            ' it to 10 again leaves the status sysReady.
            If lMTInnerType <> Value Then
                lMTInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTMainID() As Integer
        Get
            Return lMTMainID
        End Get
        Set(ByVal Value As Integer)
            If lMTMainID <> Value Then
                lMTMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTSubID() As Integer
        Get
            Return lMTSubID
        End Get
        Set(ByVal Value As Integer)
            If lMTSubID <> Value Then
                lMTSubID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNo() As String
        Get
            Return strMaterialNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so switching
            ' between the two does not mark the object changed.
            If strMaterialNo <> Value Then
                strMaterialNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UserNo() As String
        Get
            Return strUserNo
        End Get
        Set(ByVal Value As String)
            If strUserNo <> Value Then
                strUserNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseCount() As Decimal
        Get
            Return cUseCount
        End Get
        Set(ByVal Value As Decimal)
            If cUseCount <> Value Then
                cUseCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UseFee() As Decimal
        Get
            Return cUseFee
        End Get
        Set(ByVal Value As Decimal)
            If cUseFee <> Value Then
                cUseFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MaterialNote() As String
        Get
            Return strMaterialNote
        End Get
        Set(ByVal Value As String)
            If strMaterialNote <> Value Then
                strMaterialNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property UnitPrice() As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' **************************************************************************
    ' *  对象方法
    ' **************************************************************************
    ' 功能：从数据库中加载对象
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, such as a missing column, jumps to L1, which clears all fields and
        ' returns False.
        On Error GoTo L1

        ' A negative argument means the object's own key is used; if that is also negative, for
        ' example -1 after ClearData, the call returns False without touching the error message.
        If lKey < 0 Then lKey = Me.lWMSMaterialID
        If lKey < 0 Then Return False

        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False both when no row matches and when it trapped an error;
            ' either way the object is cleared below.
            If LoadDataFromDB(lKey) = True Then
                Me.lWMSMaterialID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only a successful load gets here, so loaded data starts in sysReady and later property
        ' changes turn it into sysModified.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysReady
        Exit Function
L1:
        ' ClearData resets the key to -1 and the status to sysUndefine, so after a failed load the
        ' object is empty and a SaveToDB would insert it as a new row.
        Call ClearData()
        ' Appends the text of the current runtime error to any message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares a duplicate. The fields of row lKey stay in memory but the status becomes
    ''' sysUndefine, so the next SaveToDB inserts them as a new row and replaces the key with the
    ''' new id.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = Me.lWMSMaterialID
        If lKey < 0 Then
            Return False
        Else
            ' When the requested row is already loaded and unchanged, the fields are reused
            ' without a database read; the key drops to -1 and the status changes.
            If lKey = Me.lWMSMaterialID And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysReady Then
                Me.lWMSMaterialID = -1
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
                Return True
            Else
                If LoadFromDB(lKey) = True Then
                    ' LoadFromDB has just set the key to lKey; resetting it keeps the copy from
                    ' pointing at the source row.
                    Me.lWMSMaterialID = -1
                    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
                    Return True
                Else
                    Return False
                End If
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo L1

        strErrorMsg = ""
        If G_objService.DB_IsConnect = True Then
            ' The status picks the statement: sysUndefine inserts, sysModified updates by key,
            ' sysReady needs no work, and any other state, such as sysCreating, is reported as an
            ' error.
            Select Case Me.lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
                    strSQL = Me.GetInsertSQL
                    ' DB_GetInsertID runs the INSERT and its result is taken as the new key; a
                    ' result of 0 or below is treated as a failed insert.
                    Me.lWMSMaterialID = G_objService.DB_GetInsertID(strSQL, False)
                    If Me.lWMSMaterialID > 0 Then
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysReady
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysModified
                    strSQL = Me.GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' After a successful update the stored row matches the fields again, so
                        ' further saves do nothing until a property changes.
                        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysReady
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.sysReady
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
        ' On failure the status is left as it was, so calling SaveToDB again repeats the same
        ' insert or update.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 功能：从数据库中删除指定记录
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo L1

        ' As in LoadFromDB, a negative argument falls back to the object's key; the key passed in
        ' need not be the one that is loaded.
        If lKey < 0 Then lKey = Me.lWMSMaterialID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The key is concatenated into the statement, so key 15 gives "Delete From
            ' WMSUseMaterial Where WMSMaterialID= 15", which removes every row with that key.
            strSQL = "Delete From WMSUseMaterial Where WMSMaterialID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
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

        ' Reached only after a successful delete; the in-memory fields are cleared even when lKey
        ' named a different row from the loaded one.
        Call ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' **************************************************************************
    ' *  对象内部方法
    ' **************************************************************************
    ' 从数据库中加载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRs As ADODB.Recordset
        Dim bFound As Boolean
        ' The key is concatenated into the query, and all columns of the matching row are read.
        objRs = G_objService.DB_ExecSelectSQL("Select * From WMSUseMaterial Where WMSMaterialID = " & lKey, False)
        With objRs
            ' When no row matches, Exit Function returns the function's default result, False, and
            ' no fields are changed.
            If .EOF = True Then
                bFound = False
                .Close()
                Exit Function
            Else
                bFound = True
            End If

            ' Values go straight into the fields rather than through the properties, so loading
            ' never triggers ChangeObjStatus; the service's SB_ and DB_ helpers convert each
            ' column value for its field.
            Me.lMTInnerType = G_objService.SB_MyVal(.Fields("MTInnerType").Value)
            Me.lMTMainID = G_objService.SB_MyVal(.Fields("MTMainID").Value)
            Me.lMTSubID = G_objService.SB_MyVal(.Fields("MTSubID").Value)
            Me.strMaterialNo = G_objService.SB_MyTrim(.Fields("MaterialNo").Value)
            Me.strUserNo = G_objService.SB_MyTrim(.Fields("UserNo").Value)
            Me.cUseCount = G_objService.SB_MyVal(.Fields("UseCount").Value)
            Me.cUseFee = G_objService.SB_MyVal(.Fields("UseFee").Value)
            Me.dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
            Me.strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
            Me.strMaterialNote = G_objService.SB_MyTrim(.Fields("MaterialNote").Value)
            Me.cUnitPrice = G_objService.SB_MyVal(.Fields("UnitPrice").Value)
        End With
        objRs.Close()
        Return bFound

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        Return False
    End Function

    ' Update SQL
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSUseMaterial Set "

        strSQL = strSQL & "MTInnerType=" & Me.lMTInnerType & ","
        strSQL = strSQL & "MTMainID=" & Me.lMTMainID & ","
        strSQL = strSQL & "MTSubID=" & Me.lMTSubID & ","
        strSQL = strSQL & "MaterialNo='" & G_objService.SB_FormatSQLString(Me.strMaterialNo) & "',"
        strSQL = strSQL & "UserNo='" & G_objService.SB_FormatSQLString(Me.strUserNo) & "',"
        strSQL = strSQL & "UseCount=" & Me.cUseCount & ","
        strSQL = strSQL & "UseFee=" & Me.cUseFee & ","
        ' The date is written as quoted text in year-month-day, 24-hour form; GetInsertSQL uses
        ' the same pattern, so both statements store times alike.
        strSQL = strSQL & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "MaterialNote='" & G_objService.SB_FormatSQLString(Me.strMaterialNote) & "',"
        strSQL = strSQL & "UnitPrice=" & Me.cUnitPrice & ""

        strSQL = strSQL & " Where WMSMaterialID=" & Me.lWMSMaterialID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. WMSMaterialID is left out
    ''' because SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSUseMaterial ("

        strSQL = strSQL & "MTInnerType,"
        strSQL = strSQL & "MTMainID,"
        strSQL = strSQL & "MTSubID,"
        strSQL = strSQL & "MaterialNo,"
        strSQL = strSQL & "UserNo,"
        strSQL = strSQL & "UseCount,"
        strSQL = strSQL & "UseFee,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MaterialNote,"
        strSQL = strSQL & "UnitPrice"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & Me.lMTInnerType & ","
        strSQL = strSQL & Me.lMTMainID & ","
        strSQL = strSQL & Me.lMTSubID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMaterialNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strUserNo) & "',"
        strSQL = strSQL & Me.cUseCount & ","
        strSQL = strSQL & Me.cUseFee & ","
        strSQL = strSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMaterialNote) & "',"
        strSQL = strSQL & Me.cUnitPrice & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ' 清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
        lWMSMaterialID = -1
        lMTInnerType = 0
        lMTMainID = -1
        lMTSubID = -1
        strMaterialNo = ""
        strUserNo = ""
        cUseCount = 0
        cUseFee = 0
        ' The string is converted to a Date when it is assigned.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strMaterialNote = ""
        cUnitPrice = 0
    End Sub

    ' 设置默认值
    Private Sub SetDefaultNew()
        ' The constructor relies on this, so a new object has key -1 and is inserted on its first
        ' save.
        Call ClearData()
    End Sub

    ' 改变对象状态
    Private Sub ChangeObjStatus()
        ' Only sysReady moves to sysModified. sysUndefine stays, so an unsaved object keeps the
        ' insert path; sysModified and sysCreating are also left unchanged.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.sysUndefine
            Case CalvoBex.SysConst.SysObjStatusConstants.sysModified
            Case CalvoBex.SysConst.SysObjStatusConstants.sysReady
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.sysModified
            Case CalvoBex.SysConst.SysObjStatusConstants.sysCreating
        End Select
    End Sub

End Class
