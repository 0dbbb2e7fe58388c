' Holds one VslScheduleVoy table row in private fields and keeps a status that tells SaveToDB
' whether to insert, update or do nothing. LoadFromDB reads a row by ScheduleVoyID through
' LoadDataFromDB and marks the object Load. Each data setter that receives a new value calls
' ChangeObjStatus, which turns Load into Modify. SaveToDB then runs the SQL built by GetInsertSQL
' or GetUpdateSQL and returns the object to Load. All database work goes through G_objService,
' which SetService assigns only when the given server reports a connection, and failures return
' False with text appended to ErrorMessage.
Imports CalvoBex
Imports CalvoBex.SysConst


Public Class VslScheduleVoy
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle flag: ClearData sets New, a successful load or save sets Load, and ChangeObjStatus
    ''' moves Load to Modify; SaveToDB branches on it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' No method here clears this text, so a new failure appends to whatever earlier failures left
    ''' behind.
    ''' </summary>
    Private strErrorMsg As String


     ''' <summary>
     ''' A value of -1 means no stored row: ClearData sets it, and CopyFromDB sets it so the next
     ''' save inserts. On insert it takes the value DB_GetInsertID returns, and GetUpdateSQL and
     ''' Delete use it as the row key.
     ''' </summary>
     Private lScheduleVoyID As Integer
    Private lScheduleIndex As Integer
    Private strVoyageCode As String
    Private strVoyDays As String
    Private strShippingTime As String
    Private strDischargeNote As String
    Private strVoyNote As String
    Private strLdPortNo As String
    Private strDisPortNo As String
    Private strDelPortNo As String
    Private lPlaneType As Integer
    Private strPlaneModeName As String
    Private strSubVoyageCode As String
    Private strSubCarrierNo As String
    Private strShippingHour As String
    Private lPlaneModeType As Integer
    Private lVilidFlag As Integer
    Private lVoyDaysIdx As Integer
    Private strDeliveryNo As String


    ''' <summary>
    ''' Starts every instance blank, in New status with ID -1, so the first SaveToDB inserts.
    ''' </summary>
    Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When the server is not connected, G_objService keeps its earlier value and the caller only
    ''' gets False.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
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
            ' Assigns the status directly and bypasses ChangeObjStatus, so a caller can force any
            ' state, including one that SaveToDB rejects.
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
    ''' This setter does not call ChangeObjStatus, so changing the ID alone on a loaded object
    ''' leaves it in Load status and SaveToDB writes nothing.
    ''' </summary>
    Public Property ScheduleVoyID() As Integer
        Get
            Return lScheduleVoyID
        End Get
        Set(ByVal Value As Integer)
            lScheduleVoyID = Value
        End Set
    End Property

    Public Property ScheduleIndex() As Integer
        Get
            Return lScheduleIndex
        End Get
        Set(ByVal Value As Integer)
            ' Assigning an equal value exits early, so the status stays the same; for example,
            ' after a load, setting ScheduleIndex to its current value keeps status Load and
            ' SaveToDB returns True without SQL.
            If lScheduleIndex = Value Then Exit Property
            lScheduleIndex = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VoyageCode() As String
        Get
            Return strVoyageCode
        End Get
        Set(ByVal Value As String)
            If strVoyageCode = Value Then Exit Property
            strVoyageCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VoyDays() As String
        Get
            Return strVoyDays
        End Get
        Set(ByVal Value As String)
            If strVoyDays = Value Then Exit Property
            strVoyDays = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShippingTime() As String
        Get
            Return strShippingTime
        End Get
        Set(ByVal Value As String)
            If strShippingTime = Value Then Exit Property
            strShippingTime = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DischargeNote() As String
        Get
            Return strDischargeNote
        End Get
        Set(ByVal Value As String)
            If strDischargeNote = Value Then Exit Property
            strDischargeNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VoyNote() As String
        Get
            Return strVoyNote
        End Get
        Set(ByVal Value As String)
            If strVoyNote = Value Then Exit Property
            strVoyNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LdPortNo() As String
        Get
            Return strLdPortNo
        End Get
        Set(ByVal Value As String)
            If strLdPortNo = Value Then Exit Property
            strLdPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DisPortNo() As String
        Get
            Return strDisPortNo
        End Get
        Set(ByVal Value As String)
            If strDisPortNo = Value Then Exit Property
            strDisPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DelPortNo() As String
        Get
            Return strDelPortNo
        End Get
        Set(ByVal Value As String)
            If strDelPortNo = Value Then Exit Property
            strDelPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PlaneType() As Integer
        Get
            Return lPlaneType
        End Get
        Set(ByVal Value As Integer)
            If lPlaneType = Value Then Exit Property
            lPlaneType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PlaneModeName() As String
        Get
            Return strPlaneModeName
        End Get
        Set(ByVal Value As String)
            If strPlaneModeName = Value Then Exit Property
            strPlaneModeName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SubVoyageCode() As String
        Get
            Return strSubVoyageCode
        End Get
        Set(ByVal Value As String)
            If strSubVoyageCode = Value Then Exit Property
            strSubVoyageCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SubCarrierNo() As String
        Get
            Return strSubCarrierNo
        End Get
        Set(ByVal Value As String)
            If strSubCarrierNo = Value Then Exit Property
            strSubCarrierNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShippingHour() As String
        Get
            Return strShippingHour
        End Get
        Set(ByVal Value As String)
            If strShippingHour = Value Then Exit Property
            strShippingHour = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PlaneModeType() As Integer
        Get
            Return lPlaneModeType
        End Get
        Set(ByVal Value As Integer)
            If lPlaneModeType = Value Then Exit Property
            lPlaneModeType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VilidFlag() As Integer
        Get
            Return lVilidFlag
        End Get
        Set(ByVal Value As Integer)
            If lVilidFlag = Value Then Exit Property
            lVilidFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VoyDaysIdx() As Integer
        Get
            Return lVoyDaysIdx
        End Get
        Set(ByVal Value As Integer)
            If lVoyDaysIdx = Value Then Exit Property
            lVoyDaysIdx = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryNo() As String
        Get
            Return strDeliveryNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryNo = Value Then Exit Property
            strDeliveryNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' The key defaults to -1, which means the object's own ScheduleVoyID; if that is also
    ''' negative, nothing is read and the fields are left alone.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bResult As Boolean

        If lKey < 0 Then lKey = lScheduleVoyID
        If lKey < 0 Then Return False

        bResult = False
        ' Any failure past this point, including a missing row, jumps to L1, which clears every
        ' field back to New with ID -1.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields directly, not through the setters, so loading never
            ' marks the object Modify.
            If LoadDataFromDB(lKey) Then
                lScheduleVoyID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only on the success path, after the ID has been stored, so a saved object will be
        ' updated rather than inserted.
        lObjStatus = SysObjStatusConstants.SysObjLoad

        Return bResult
L1:
        ' ErrorToString() appends the text of the current runtime error state to any message set
        ' above.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        ' A negative key falls back to the current ID, the same way LoadFromDB does.
        bResult = (lKey < 0)
        If bResult Then lKey = lScheduleVoyID

        bResult = (lKey < 0)
        If bResult Then Return False

        ' If that same row is already loaded, no reread is needed. As on the reload path, the ID
        ' drops to -1 and the status flips.
        bResult = (lKey = lScheduleVoyID And lObjStatus = SysObjStatusConstants.SysObjLoad)
        ' Example: an object loaded with ID 17 calls CopyFromDB(17), and no query runs; with ID -1
        ' and status New, the next SaveToDB inserts a second row with the same values.
        If bResult Then
            lScheduleVoyID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        End If

        ' A failed load has already cleared the fields inside LoadFromDB, so on False the object
        ' is blank, not a partial copy.
        bResult = LoadFromDB(lKey)
        If bResult Then
            lScheduleVoyID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' New inserts, Modify updates, Load writes nothing and succeeds, and any other status,
            ' such as SysObjNull, fails.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjNew
                    strSQL = GetInsertSQL()
                    ' The returned value is stored even when it is not positive, so after a failed
                    ' insert the ID holds that value and the status stays New.
                    lScheduleVoyID = G_objService.DB_GetInsertID(strSQL, False)
                    If lScheduleVoyID > 0 Then
                        ' Moving to Load means a repeated SaveToDB without edits does nothing
                        ' instead of inserting again.
                        lObjStatus = SysObjStatusConstants.SysObjLoad
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' The UPDATE targets lScheduleVoyID, so the ID must still be the key of the loaded
                ' row.
                Case SysObjStatusConstants.SysObjModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjLoad
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjLoad
                    bResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bResult
' Unlike LoadFromDB, the failure path keeps all field values, so a caller can read ErrorMessage
' and call SaveToDB again.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bResult As Boolean
        Dim strSQL As String

        ' Passing an explicit key deletes that row, yet this object's own fields are still cleared
        ' afterwards.
        If lKey < 0 Then lKey = lScheduleVoyID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so concatenating it puts only a number into the WHERE clause.
            strSQL = "Delete From VslScheduleVoy" & _
                     " Where ScheduleVoyID= " & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                lObjStatus = SysObjStatusConstants.SysObjNew
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Clearing resets the ID to -1 and the status to New, so a later SaveToDB on this object
        ' inserts its values as a new row.
        Call ClearData()

        Return bResult
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Returns True only when a row with that key exists; the fields change only in that case, or
    ''' partly when a read fails halfway.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rsTable As ADODB.Recordset
        Dim bResult As Boolean
        Dim strSQL As String

        strSQL = "Select * From VslScheduleVoy Where ScheduleVoyID = " & lKey

        rsTable = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' When no row matches, the recordset is closed and the function exits with its default
        ' False, which makes LoadFromDB clear the object.
        If rsTable.EOF Then
            bResult = False
            rsTable.Close()
            Exit Function
        Else
            bResult = True
        End If

        ' Numeric columns pass through SB_MyVal and CInt and text columns through SB_MyTrim, so
        ' the fields get the same Integer and String types the setters use.
        lScheduleIndex = CInt(G_objService.SB_MyVal(rsTable.Fields("ScheduleIndex").Value))
        strVoyageCode = G_objService.SB_MyTrim(rsTable.Fields("VoyageCode").Value)
        strVoyDays = G_objService.SB_MyTrim(rsTable.Fields("VoyDays").Value)
        strShippingTime = G_objService.SB_MyTrim(rsTable.Fields("ShippingTime").Value)
        strDischargeNote = G_objService.SB_MyTrim(rsTable.Fields("DischargeNote").Value)
        strVoyNote = G_objService.SB_MyTrim(rsTable.Fields("VoyNote").Value)
        strLdPortNo = G_objService.SB_MyTrim(rsTable.Fields("LdPortNo").Value)
        strDisPortNo = G_objService.SB_MyTrim(rsTable.Fields("DisPortNo").Value)
        strDelPortNo = G_objService.SB_MyTrim(rsTable.Fields("DelPortNo").Value)
        lPlaneType = CInt(G_objService.SB_MyVal(rsTable.Fields("PlaneType").Value))
        strPlaneModeName = G_objService.SB_MyTrim(rsTable.Fields("PlaneModeName").Value)
        strSubVoyageCode = G_objService.SB_MyTrim(rsTable.Fields("SubVoyageCode").Value)
        strSubCarrierNo = G_objService.SB_MyTrim(rsTable.Fields("SubCarrierNo").Value)
        strShippingHour = G_objService.SB_MyTrim(rsTable.Fields("ShippingHour").Value)
        lPlaneModeType = CInt(G_objService.SB_MyVal(rsTable.Fields("PlaneModeType").Value))
        lVilidFlag = CInt(G_objService.SB_MyVal(rsTable.Fields("VilidFlag").Value))
        lVoyDaysIdx = CInt(G_objService.SB_MyVal(rsTable.Fields("VoyDaysIdx").Value))
        strDeliveryNo = G_objService.SB_MyTrim(rsTable.Fields("DeliveryNo").Value)
        ' Closed on success here, and on the error path below only if it exists and is still open.
        rsTable.Close()
        Return bResult
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTable is Nothing when the query call itself failed, so the check comes before State is
        ' read.
        If Not rsTable Is Nothing AndAlso rsTable.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTable.Close()
        Return False
    End Function

    ''' <summary>
    ''' Integer fields go in as bare numbers, and text fields pass through SB_FormatSQLString inside
    ''' single quotes; for example, ScheduleIndex 3 and VoyageCode V01 start the SQL as "Update
    ''' VslScheduleVoy Set ScheduleIndex=3,VoyageCode='V01',".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update VslScheduleVoy Set "
        strSQL = strSQL & "ScheduleIndex=" & lScheduleIndex & ","
        strSQL = strSQL & "VoyageCode='" & G_objService.SB_FormatSQLString(strVoyageCode) & "',"
        strSQL = strSQL & "VoyDays='" & G_objService.SB_FormatSQLString(strVoyDays) & "',"
        strSQL = strSQL & "ShippingTime='" & G_objService.SB_FormatSQLString(strShippingTime) & "',"
        strSQL = strSQL & "DischargeNote='" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "VoyNote='" & G_objService.SB_FormatSQLString(strVoyNote) & "',"
        strSQL = strSQL & "LdPortNo='" & G_objService.SB_FormatSQLString(strLdPortNo) & "',"
        strSQL = strSQL & "DisPortNo='" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strSQL = strSQL & "DelPortNo='" & G_objService.SB_FormatSQLString(strDelPortNo) & "',"
        strSQL = strSQL & "PlaneType=" & lPlaneType & ","
        strSQL = strSQL & "PlaneModeName='" & G_objService.SB_FormatSQLString(strPlaneModeName) & "',"
        strSQL = strSQL & "SubVoyageCode='" & G_objService.SB_FormatSQLString(strSubVoyageCode) & "',"
        strSQL = strSQL & "SubCarrierNo='" & G_objService.SB_FormatSQLString(strSubCarrierNo) & "',"
        strSQL = strSQL & "ShippingHour='" & G_objService.SB_FormatSQLString(strShippingHour) & "',"
        strSQL = strSQL & "PlaneModeType=" & lPlaneModeType & ","
        strSQL = strSQL & "VilidFlag=" & lVilidFlag & ","
        strSQL = strSQL & "VoyDaysIdx=" & lVoyDaysIdx & ","
        strSQL = strSQL & "DeliveryNo='" & G_objService.SB_FormatSQLString(strDeliveryNo) & "'"
        ' The key comes from the object, so SaveToDB updates whichever row the current
        ' ScheduleVoyID names.
        strSQL = strSQL & " Where ScheduleVoyID=" & lScheduleVoyID
        Return strSQL
    End Function

    ''' <summary>
    ''' ScheduleVoyID is left out of the column list because SaveToDB takes the new key from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the value list below must stay in the same order and count, since
        ' values are matched by position.
        strSQL = "Insert Into VslScheduleVoy ("
        strSQL = strSQL & "ScheduleIndex,"
        strSQL = strSQL & "VoyageCode,"
        strSQL = strSQL & "VoyDays,"
        strSQL = strSQL & "ShippingTime,"
        strSQL = strSQL & "DischargeNote,"
        strSQL = strSQL & "VoyNote,"
        strSQL = strSQL & "LdPortNo,"
        strSQL = strSQL & "DisPortNo,"
        strSQL = strSQL & "DelPortNo,"
        strSQL = strSQL & "PlaneType,"
        strSQL = strSQL & "PlaneModeName,"
        strSQL = strSQL & "SubVoyageCode,"
        strSQL = strSQL & "SubCarrierNo,"
        strSQL = strSQL & "ShippingHour,"
        strSQL = strSQL & "PlaneModeType,"
        strSQL = strSQL & "VilidFlag,"
        strSQL = strSQL & "VoyDaysIdx,"
        strSQL = strSQL & "DeliveryNo"
        ' A column added to the table must be added in both lists here, in GetUpdateSQL, in
        ' LoadDataFromDB and in ClearData to stay in step.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lScheduleIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyDays) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShippingTime) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLdPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDelPortNo) & "',"
        strSQL = strSQL & lPlaneType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPlaneModeName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubVoyageCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShippingHour) & "',"
        strSQL = strSQL & lPlaneModeType & ","
        strSQL = strSQL & lVilidFlag & ","
        strSQL = strSQL & lVoyDaysIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryNo) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets status to New and ID to -1 as well as the data, so a cleared object is treated as
    ''' unsaved; ErrorMessage is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjNew
        lScheduleVoyID = -1
        lScheduleIndex = 0
        strVoyageCode = ""
        strVoyDays = ""
        strShippingTime = ""
        strDischargeNote = ""
        strVoyNote = ""
        strLdPortNo = ""
        strDisPortNo = ""
        strDelPortNo = ""
        lPlaneType = 0
        strPlaneModeName = ""
        strSubVoyageCode = ""
        strSubCarrierNo = ""
        strShippingHour = ""
        lPlaneModeType = 0
        lVilidFlag = 0
        lVoyDaysIdx = 0
        strDeliveryNo = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Called by the data setters after a real change: only Load becomes Modify, so a New object
    ''' still inserts, a Modify stays, and a Null status is left for SaveToDB to reject.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew
            Case SysObjStatusConstants.SysObjModify
            Case SysObjStatusConstants.SysObjLoad
                lObjStatus = SysObjStatusConstants.SysObjModify
            Case SysObjStatusConstants.SysObjNull
        End Select
    End Sub

End Class
