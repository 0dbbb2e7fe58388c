Imports AWConManage
''' <summary>
''' Holds one VslvoyagePort row, a vessel's voyage call at a port with its dates and carrier,
''' together with a state flag. SaveToDB turns that flag into an INSERT, an UPDATE or no action. All
''' database work goes through G_objService, which SetService must supply first.
''' </summary>
Public Class VslvoyagePort
    Inherits CalvoBex.SysBaseCargo
    '定义非属性变量
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '数据状态。
    ''' <summary>
    ''' Each failure adds to this text rather than replacing it, so it can hold messages from
    ''' several failed calls.
    ''' </summary>
    Private strErrorMsg As String                   '出错信息。

    '定义属性变量
    Private lVslvoyagePortID As Integer                     '   Automatically with DataBase.
    Private strVessleNameE As String
    Private strVessleNameC As String
    Private strVoyage As String
    Private strIMOCode As String
    Private strVessleCode As String
    ''' <summary>
    ''' ClearData sets all five dates to 1900-01-01, and SaveToDB writes that value out like any
    ''' other date.
    ''' </summary>
    Private dtPortOpenDate As Date
    Private dtPortCutDate As Date
    Private dtAnchorDate As Date
    Private dtETDDate As Date
    Private dtATDDate As Date
    Private strPortReginNo As String
    Private strPortReginName As String
    Private strCarrierNo As String
    Private strCarrierCode As String
    Private strBKAgentName As String

    Public Sub New()
        SetDefaultNew()
    End Sub

    'Public Property Get
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' A service without a live connection is rejected and G_objService is left as it was.
        ' Later calls assume it is set and connected.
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
            ' Assigning ObjStatus directly skips ChangeObjStatus, so it can force the next
            ' SaveToDB to insert, update or skip.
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
    Public Property VslvoyagePortID() As Integer
        Get
            VslvoyagePortID = lVslvoyagePortID
        End Get
        Set(ByVal vNewValue As Integer)
            lVslvoyagePortID = vNewValue
        End Set
    End Property
    Public Property VessleNameE() As String
    Get
        VessleNameE = strVessleNameE
    End Get
    Set(ByVal vNewValue As String)
        ' Nothing and an empty string compare as equal in VB, so swapping one for the other does
        ' not mark the record modified.
        If strVessleNameE <> vNewValue Then
            strVessleNameE = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property VessleNameC() As String
    Get
        VessleNameC = strVessleNameC
    End Get
    Set(ByVal vNewValue As String)
        If strVessleNameC <> vNewValue Then
            strVessleNameC = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property Voyage() As String
    Get
        Voyage = strVoyage
    End Get
    Set(ByVal vNewValue As String)
        If strVoyage <> vNewValue Then
            strVoyage = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property IMOCode() As String
    Get
        IMOCode = strIMOCode
    End Get
    Set(ByVal vNewValue As String)
        If strIMOCode <> vNewValue Then
            strIMOCode = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property VessleCode() As String
    Get
        VessleCode = strVessleCode
    End Get
    Set(ByVal vNewValue As String)
        If strVessleCode <> vNewValue Then
            strVessleCode = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property PortOpenDate() As Date
    Get
        PortOpenDate = dtPortOpenDate
    End Get
    Set(ByVal vNewValue As Date)
        ' Date comparison includes the time, so moving only the hour of a stored record still
        ' turns it from Stored into Modified.
        If dtPortOpenDate <> vNewValue Then
            dtPortOpenDate = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property PortCutDate() As Date
    Get
        PortCutDate = dtPortCutDate
    End Get
    Set(ByVal vNewValue As Date)
        If dtPortCutDate <> vNewValue Then
            dtPortCutDate = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property AnchorDate() As Date
    Get
        AnchorDate = dtAnchorDate
    End Get
    Set(ByVal vNewValue As Date)
        If dtAnchorDate <> vNewValue Then
            dtAnchorDate = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property ETDDate() As Date
    Get
        ETDDate = dtETDDate
    End Get
    Set(ByVal vNewValue As Date)
        If dtETDDate <> vNewValue Then
            dtETDDate = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property ATDDate() As Date
    Get
        ATDDate = dtATDDate
    End Get
    Set(ByVal vNewValue As Date)
        If dtATDDate <> vNewValue Then
            dtATDDate = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property PortReginNo() As String
    Get
        PortReginNo = strPortReginNo
    End Get
    Set(ByVal vNewValue As String)
        If strPortReginNo <> vNewValue Then
            strPortReginNo = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property PortReginName() As String
    Get
        PortReginName = strPortReginName
    End Get
    Set(ByVal vNewValue As String)
        If strPortReginName <> vNewValue Then
            strPortReginName = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property CarrierNo() As String
    Get
        CarrierNo = strCarrierNo
    End Get
    Set(ByVal vNewValue As String)
        If strCarrierNo <> vNewValue Then
            strCarrierNo = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property CarrierCode() As String
    Get
        CarrierCode = strCarrierCode
    End Get
    Set(ByVal vNewValue As String)
        If strCarrierCode <> vNewValue Then
            strCarrierCode = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property
    Public Property BKAgentName() As String
    Get
        BKAgentName = strBKAgentName
    End Get
    Set(ByVal vNewValue As String)
        If strBKAgentName <> vNewValue Then
            strBKAgentName = vNewValue
            Call ChangeObjStatus()
        End If
    End Set
End Property

    'Public Method
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo HErr
        ' A negative lKey falls back to the current ID. If both are negative, the function returns
        ' False with no error text and no change to the fields.
        If lKey < 0 Then
            lKey = lVslvoyagePortID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        Dim bolResult As Boolean = False
        If G_objService.DB_IsConnect Then
            ' Any failure, including a missing row, goes to HErr, where ClearData wipes the fields
            ' and resets the ID to -1.
            If LoadDataFromDB(lKey) Then
                lVslvoyagePortID = lKey
                bolResult = True
            Else
                GoTo HErr
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo HErr
        End If

        ' Loaded values match the row, so the status is set to Stored without going through the
        ' setters.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
        LoadFromDB = bolResult
        Exit Function
HErr:
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Produces an unsaved copy of a row: the next SaveToDB inserts it under a new ID and leaves
    ''' the source row as it is.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lVslvoyagePortID
        End If
        If lKey < 0 Then
            Return False
        ElseIf lKey = lVslvoyagePortID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjStored Then
            lVslvoyagePortID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            ' Clearing the ID after a successful load makes the object refer to no row until it is
            ' inserted.
            lVslvoyagePortID = -1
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
            ' Example: a record loaded with ID 40 whose Voyage is then edited is Modified, so the
            ' UPDATE ends in "Where VslvoyagePortID=40" and the status returns to Stored.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
                    strSQL = GetInsertSQL()
                    ' The insert returns the new key. Zero or a negative value is treated as
                    ' failure, and the status stays New so a retry inserts again.
                    lVslvoyagePortID = G_objService.DB_GetInsertID(strSQL, False)
                    If lVslvoyagePortID > 0 Then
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
                ' Nothing has changed since the last load or save, so the function reports success
                ' without a database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.cstObjStored
                    Return True
                ' Reached by cstObjDelete or any other value written through the ObjStatus setter.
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
            lKey = lVslvoyagePortID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Dim bolResult As Boolean = False
        If G_objService.DB_IsConnect Then
            ' Removes the row by key alone. This object is cleared afterwards even when lKey named
            ' some other row.
            Dim strSQL As String = "Delete From VslvoyagePort Where VslvoyagePortID= " & lKey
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
        ' After a successful delete the object holds defaults with ID -1 and status New, so saving
        ' it again would insert those defaults.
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
        ' Every column is selected, but only those named below are copied. The key is stored by
        ' LoadFromDB once this returns True.
        Dim objRs As ADODB.Recordset = G_objService.DB_ExecSelectSQL("Select * From VslvoyagePort Where VslvoyagePortID = " & lKey, False)

        With objRs
            ' No row means False with the fields as they were; LoadFromDB clears them next.
            If .EOF Then
                bolResult = False
                objRs.Close()
                Exit Function
            Else
                bolResult = True
            End If
            ' Text columns go through SB_MyTrim. An error raised while reading any field jumps to
            ' HErr and returns False.
            strVessleNameE = G_objService.SB_MyTrim(.Fields("VessleNameE").Value)
            strVessleNameC = G_objService.SB_MyTrim(.Fields("VessleNameC").Value)
            strVoyage = G_objService.SB_MyTrim(.Fields("Voyage").Value)
            strIMOCode = G_objService.SB_MyTrim(.Fields("IMOCode").Value)
            strVessleCode = G_objService.SB_MyTrim(.Fields("VessleCode").Value)
            ' The five date columns are read through DB_MyDate rather than SB_MyTrim.
            dtPortOpenDate = G_objService.DB_MyDate(.Fields("PortOpenDate").Value)
            dtPortCutDate = G_objService.DB_MyDate(.Fields("PortCutDate").Value)
            dtAnchorDate = G_objService.DB_MyDate(.Fields("AnchorDate").Value)
            dtETDDate = G_objService.DB_MyDate(.Fields("ETDDate").Value)
            dtATDDate = G_objService.DB_MyDate(.Fields("ATDDate").Value)
            strPortReginNo = G_objService.SB_MyTrim(.Fields("PortReginNo").Value)
            strPortReginName = G_objService.SB_MyTrim(.Fields("PortReginName").Value)
            strCarrierNo = G_objService.SB_MyTrim(.Fields("CarrierNo").Value)
            strCarrierCode = G_objService.SB_MyTrim(.Fields("CarrierCode").Value)
            strBKAgentName = G_objService.SB_MyTrim(.Fields("BKAgentName").Value)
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
    ''' Writes all fifteen fields back, changed or not, to the row whose key is lVslvoyagePortID.
    ''' Text values are quoted after passing through SB_FormatSQLString.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslvoyagePort Set "
        strSQL = strSQL & "VessleNameE='" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "IMOCode='" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        strSQL = strSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        ' Dates go out as quoted text with a 24-hour clock and whole seconds, so any fraction of a
        ' second is dropped. The 1900-01-01 default, for example, is written as '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "PortOpenDate='" & Format(dtPortOpenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortCutDate='" & Format(dtPortCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AnchorDate='" & Format(dtAnchorDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ETDDate='" & Format(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATDDate='" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortReginNo='" & G_objService.SB_FormatSQLString(strPortReginNo) & "',"
        strSQL = strSQL & "PortReginName='" & G_objService.SB_FormatSQLString(strPortReginName) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "CarrierCode='" & G_objService.SB_FormatSQLString(strCarrierCode) & "',"
        ' The last assignment has no trailing comma, because the WHERE clause follows directly.
        strSQL = strSQL & "BKAgentName='" & G_objService.SB_FormatSQLString(strBKAgentName) & "'"
        strSQL = strSQL & " Where VslvoyagePortID=" & lVslvoyagePortID
        Return strSQL
    End Function
    ''' <summary>
    ''' The key column is left out because the database assigns it. Fields and values must stay in
    ''' the same order, fifteen each, or values land in the wrong columns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL, strFields, strValues As String
        strFields = "Insert Into VslvoyagePort ("
        strFields = strFields & "VessleNameE,"
        strFields = strFields & "VessleNameC,"
        strFields = strFields & "Voyage,"
        strFields = strFields & "IMOCode,"
        strFields = strFields & "VessleCode,"
        strFields = strFields & "PortOpenDate,"
        strFields = strFields & "PortCutDate,"
        strFields = strFields & "AnchorDate,"
        strFields = strFields & "ETDDate,"
        strFields = strFields & "ATDDate,"
        strFields = strFields & "PortReginNo,"
        strFields = strFields & "PortReginName,"
        strFields = strFields & "CarrierNo,"
        strFields = strFields & "CarrierCode,"
        strFields = strFields & "BKAgentName"
        strFields = strFields & ") Values("

        ' Every text value is wrapped in single quotes after SB_FormatSQLString. Only the final
        ' value has no trailing comma, because the closing parenthesis is added when the two lists
        ' are joined.
        strValues = "'" & G_objService.SB_FormatSQLString(strVessleNameE) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strIMOCode) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        ' Uses the same date text as GetUpdateSQL, so an inserted row and an updated row hold the
        ' same precision.
        strValues = strValues & "'" & Format(dtPortOpenDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & Format(dtPortCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & Format(dtAnchorDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & Format(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & Format(dtATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strPortReginNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strPortReginName) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCarrierCode) & "',"
        strValues = strValues & "'" & G_objService.SB_FormatSQLString(strBKAgentName) & "'"

        strSQL = strFields & strValues & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets the object to a fresh, unsaved record: status New, ID -1, empty strings and
    ''' 1900-01-01 dates. The constructor, a failed load and a successful delete all use it.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.cstObjNew
        lVslvoyagePortID = -1
        strVessleNameE = ""
        strVessleNameC = ""
        strVoyage = ""
        strIMOCode = ""
        strVessleCode = ""
        ' CDate parses the text "1900-01-01" as midnight of that day, so all five dates default to
        ' the same value.
        dtPortOpenDate = CDate("1900-01-01")
        dtPortCutDate = CDate("1900-01-01")
        dtAnchorDate = CDate("1900-01-01")
        dtETDDate = CDate("1900-01-01")
        dtATDDate = CDate("1900-01-01")
        strPortReginNo = ""
        strPortReginName = ""
        strCarrierNo = ""
        strCarrierCode = ""
        strBKAgentName = ""

    End Sub
    Private Sub SetDefaultNew()

        ClearData()
    End Sub
    ''' <summary>
    ''' Only Stored becomes Modified. A New record stays New so it is still inserted, and Modified
    ''' or cstObjDelete are left unchanged.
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
