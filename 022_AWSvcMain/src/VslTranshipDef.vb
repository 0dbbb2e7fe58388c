Imports AWConManage
Public Class VslTranshipDef
    Inherits CalvoBex.SysBaseCargo
    '定义非属性变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '数据状态。
    ''' <summary>
    ''' Failure paths append to this text instead of replacing it, so after several failed calls it
    ''' can hold more than one message.
    ''' </summary>
    Private strErrorMsg As String                   '出错信息。

    '定义属性变量
    Private lTranshipDefID As Integer                     '   Automatically with DataBase.
    Private lTranshipType As Integer
    Private strLoadingPortNo As String
    Private strDeliveryPortNo As String
    Private lDaysDef As Integer
    Private strTranshipNote As String
    Private strDestAgentNo As String
    Private cFeeLCL As Decimal

    Public Sub New()
        SetDefaultNew()
    End Sub

    'Public Property Get
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a connected service is accepted. On False the previous G_objService is kept, and
        ' every load, save and delete below goes through it, so this must succeed before any of
        ' them is called.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal vNewValue As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing ObjStatus directly skips ChangeObjStatus, so a caller can force an insert or
            ' an update whatever the fields hold.
            If (lObjStatus <> vNewValue) Then
                lObjStatus = vNewValue
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property TranshipDefID() As Integer
        Get
            TranshipDefID = lTranshipDefID
        End Get
        Set(ByVal vNewValue As Integer)
            ' This setter never calls ChangeObjStatus, so a new key alone does not mark the object
            ' modified. It selects the row that a later LoadFromDB() without an argument reads.
            lTranshipDefID = vNewValue
        End Set
    End Property
    Public Property TranshipType() As Integer
    Get
        TranshipType = lTranshipType
    End Get
    Set(ByVal vNewValue As Integer)
        If lTranshipType <> vNewValue Then
            lTranshipType = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property LoadingPortNo() As String
    Get
        LoadingPortNo = strLoadingPortNo
    End Get
    Set(ByVal vNewValue As String)
        ' VB string comparison treats Nothing and an empty string as equal, so replacing one with
        ' the other leaves the status unchanged.
        If strLoadingPortNo <> vNewValue Then
            strLoadingPortNo = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property DeliveryPortNo() As String
    Get
        DeliveryPortNo = strDeliveryPortNo
    End Get
    Set(ByVal vNewValue As String)
        If strDeliveryPortNo <> vNewValue Then
            strDeliveryPortNo = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property DaysDef() As Integer
    Get
        DaysDef = lDaysDef
    End Get
    Set(ByVal vNewValue As Integer)
        ' Example: a stored record with DaysDef 5 stays Stored when 5 is assigned again, and
        ' becomes Modified when 7 is assigned.
        If lDaysDef <> vNewValue Then
            lDaysDef = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property TranshipNote() As String
    Get
        TranshipNote = strTranshipNote
    End Get
    Set(ByVal vNewValue As String)
        If strTranshipNote <> vNewValue Then
            strTranshipNote = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property DestAgentNo() As String
    Get
        DestAgentNo = strDestAgentNo
    End Get
    Set(ByVal vNewValue As String)
        If strDestAgentNo <> vNewValue Then
            strDestAgentNo = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property FeeLCL() As Decimal
    Get
        FeeLCL = cFeeLCL
    End Get
    Set(ByVal vNewValue As Decimal)
        If cFeeLCL <> vNewValue Then
            cFeeLCL = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property

    'Public Method
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo HErr
        ' A negative lKey means reload the current ID. If that is also negative (-1 after
        ' ClearData), the function returns False and changes neither the fields nor ErrorMessage.
        If lKey < 0 Then
            lKey = lTranshipDefID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        Dim bolResult As Boolean = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lTranshipDefID = lKey
                bolResult = True
            Else
                ' A missing row or a read error reaches HErr, which calls ClearData, so a failed
                ' load leaves an empty new object with ID -1 instead of the old values.
                GoTo HErr
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo HErr
        End If

        ' The status is set here directly rather than through the setters, because freshly read
        ' values match the row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
        LoadFromDB = bolResult
        Exit Function
HErr:
        Call ClearData()
        ' ErrorToString() adds the text of the current runtime error, if any, after the message
        ' set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Prepares a copy that SaveToDB inserts as a new row rather than updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lTranshipDefID
        End If
        If lKey < 0 Then
            Return False
        ElseIf lKey = lTranshipDefID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored Then
            lTranshipDefID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            ' After a successful load, setting the ID to -1 detaches the object from its source
            ' row. A failed load has already been cleared inside LoadFromDB.
            lTranshipDefID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo HErr
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            ' Example: after LoadFromDB(12) and a change to FeeLCL, the status is Modified, so
            ' this builds an UPDATE ending in "Where TranshipDefID=12" and returns to Stored on
            ' success.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
                    strSQL = GetInsertSQL()
                    ' The value returned by DB_GetInsertID becomes the key. Any value not above
                    ' zero counts as a failed insert and the status stays New, so calling SaveToDB
                    ' again inserts again.
                    lTranshipDefID = G_objService.DB_GetInsertID(strSQL, False)
                    If lTranshipDefID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo HErr
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.cstObjModified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo HErr
                    End If
                ' An unchanged object returns True without any database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
                    Return True
                ' Catches cstObjDelete or any other value set through the ObjStatus setter.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo HErr
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo HErr
        End If
        Exit Function
HErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo HErr
        If lKey < 0 Then
            lKey = lTranshipDefID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bolResult As Boolean = False
        If G_objService.DB_IsConnect Then
            ' The delete uses only the key, not the object's fields. ClearData still runs
            ' afterwards, even when lKey differs from the ID this object holds.
            Dim strSQL As String = "Delete From VslTranshipDef Where TranshipDefID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
                bolResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo HErr
            End If
            bolResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo HErr
        End If
        ' After a successful delete the object is an empty new record with ID -1, so a later
        ' SaveToDB would insert default values.
        Call ClearData()
        Return bolResult
HErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' Private Method
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo HErr
        Dim bolResult As Boolean
        ' Every column is selected, but only the fields below are copied. TranshipDefID itself is
        ' set by LoadFromDB after this returns True.
        Dim objRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From VslTranshipDef Where TranshipDefID = " & lKey, False)

        With objRs
            ' With no matching row the function returns False and leaves the fields untouched.
            ' LoadFromDB then clears them.
            If .EOF Then
                bolResult = False
                objRs.Close()
                Exit Function
            Else
                bolResult = True
            End If
            ' Numeric columns pass through SB_MyVal and then CInt or CDec. A conversion error
            ' jumps to HErr and returns False.
            lTranshipType = CInt(G_objService.SB_MyVal(.Fields("TranshipType").Value))
            strLoadingPortNo = G_objService.SB_MyTrim(.Fields("LoadingPortNo").Value)
            strDeliveryPortNo = G_objService.SB_MyTrim(.Fields("DeliveryPortNo").Value)
            lDaysDef = CInt(G_objService.SB_MyVal(.Fields("DaysDef").Value))
            strTranshipNote = G_objService.SB_MyTrim(.Fields("TranshipNote").Value)
            strDestAgentNo = G_objService.SB_MyTrim(.Fields("DestAgentNo").Value)
            cFeeLCL = CDec(G_objService.SB_MyVal(.Fields("FeeLCL").Value))
            objRs.Close()
        End With

        LoadDataFromDB = bolResult
        Exit Function
HErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
        Return False
    End Function
    ''' <summary>
    ''' Writes every field back, whether or not it changed, to the row named by lTranshipDefID.
    ''' Example: TranshipType 2 and DaysDef 5 give "TranshipType=2," and "DaysDef=5,", while text
    ''' values are quoted after SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslTranshipDef Set "
        strSQL = strSQL & "TranshipType=" & lTranshipType & ","
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "DaysDef=" & lDaysDef & ","
        strSQL = strSQL & "TranshipNote='" & G_objService.SB_FormatSQLString(strTranshipNote) & "',"
        strSQL = strSQL & "DestAgentNo='" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strSQL = strSQL & "FeeLCL=" & cFeeLCL & ""
        strSQL = strSQL & " Where TranshipDefID=" & lTranshipDefID
        Return strSQL
    End Function
    ''' <summary>
    ''' TranshipDefID is left out because the database assigns it. The column list and the value
    ''' list must keep the same order, with seven entries each.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL, strFields, strValues As String
        strFields = "Insert Into VslTranshipDef ("
        strFields = strFields & "TranshipType,"
        strFields = strFields & "LoadingPortNo,"
        strFields = strFields & "DeliveryPortNo,"
        strFields = strFields & "DaysDef,"
        strFields = strFields & "TranshipNote,"
        strFields = strFields & "DestAgentNo,"
        strFields = strFields & "FeeLCL"
        strFields = strFields & ") Values("

        strValues = lTranshipType & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strValues = strValues & lDaysDef & ","
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strTranshipNote) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
        strValues = strValues & cFeeLCL & ""

        strSQL = strFields & strValues & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Returns the object to the state of a fresh one: status New, ID -1, zero numbers and empty
    ''' strings. The constructor, a failed load and a successful delete all use it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
        lTranshipDefID = -1
        lTranshipType = 0
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        lDaysDef = 0
        strTranshipNote = ""
        strDestAgentNo = ""
        cFeeLCL = 0

    End Sub
    Private Sub SetDefaultNew()

        ClearData()
    End Sub
    ''' <summary>
    ''' Only Stored moves to Modified. New stays New so an unsaved object still inserts, and
    ''' Modified or cstObjDelete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
            Case CalvoBex.SysConst.SysObjStatusConstants.cstObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjModified
            Case CalvoBex.SysConst.SysObjStatusConstants.cstObjDelete
        End Select
    End Sub
End Class
