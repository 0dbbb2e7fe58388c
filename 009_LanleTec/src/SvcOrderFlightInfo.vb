' Maps one row of the SvcOrderFlightInfo table to an object, and keeps a status that decides what
' SaveToDB sends. A new or cleared object is Created. LoadFromDB reads a row by FlightInfoID and
' marks the object Loaded, and any setter that changes a value moves a Loaded object to Updated
' through ChangeObjStatus. SaveToDB then inserts for Created, updates for Updated and does nothing
' for Loaded, returning to Loaded on success. SetService must supply a connected service first,
' because every database step goes through G_objService.
Option Strict Off
Option Explicit On

Public Class SvcOrderFlightInfo
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice of INSERT, UPDATE or nothing; set by loads, saves, ClearData and
    ''' ChangeObjStatus.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Set only by SaveToDB and Delete, and never cleared on success, so after a successful call it
    ''' can still hold an earlier message.
    ''' </summary>
    Dim strErrorMsg As String

    'Value of property
    Dim lFlightInfoID As Integer
    Dim lOrderBillID As Integer
    Dim lHBillID As Integer
    Dim strVessleName As String
    Dim strVoyageNumber As String
    Dim dtShippingDate As DateTime
    Dim dtArriveDate As DateTime
    Dim lVoyageType As Integer
    Dim strLoadingPortNo As String
    Dim strDeliveryPortNo As String
    Dim lVoyageSituation As Integer
    Dim strVoyageNote As String
    Dim strLatestPersonNo As String
    Dim dtLatestDate As DateTime

    Public Sub New()
        ' A new object starts as Created with FlightInfoID -1, so saving it without a load inserts
        ' a row.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a connection; otherwise G_objService keeps
    ''' whatever it held, and the caller must check the False result before any load, save or
    ''' delete.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the data setters, this does not go through ChangeObjStatus, so a caller can
            ' force any status, for example Updated to make SaveToDB write an unchanged row.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the key does not mark the object Updated, yet GetUpdateSQL uses it in its WHERE
    ''' clause, so a new key only takes effect on the next UPDATE that some other change triggers.
    ''' </summary>
    Public Property FlightInfoID() As Integer
        Get
            Return lFlightInfoID
        End Get
        Set(ByVal value As Integer)
            lFlightInfoID = value
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            ' Each data setter follows this pattern: assigning the same value (e.g. 5 over 5)
            ' leaves the status alone, while a different value on a Loaded object makes it
            ' Updated.
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal value As String)
            ' VB string comparison treats Nothing as equal to "", so setting Nothing on an empty
            ' field counts as no change and leaves the status as it was.
            If strVessleName <> value Then
                strVessleName = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageNumber() As String
        Get
            Return strVoyageNumber
        End Get
        Set(ByVal value As String)
            If strVoyageNumber <> value Then
                strVoyageNumber = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As DateTime
        Get
            Return dtShippingDate
        End Get
        Set(ByVal value As DateTime)
            ' Dates compare to the tick, so a value that differs only in its time part still marks
            ' the object changed.
            If dtShippingDate <> value Then
                dtShippingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArriveDate() As DateTime
        Get
            Return dtArriveDate
        End Get
        Set(ByVal value As DateTime)
            If dtArriveDate <> value Then
                dtArriveDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageType() As Integer
        Get
            Return lVoyageType
        End Get
        Set(ByVal value As Integer)
            If lVoyageType <> value Then
                lVoyageType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal value As String)
            If strLoadingPortNo <> value Then
                strLoadingPortNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            Return strDeliveryPortNo
        End Get
        Set(ByVal value As String)
            If strDeliveryPortNo <> value Then
                strDeliveryPortNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageSituation() As Integer
        Get
            Return lVoyageSituation
        End Get
        Set(ByVal value As Integer)
            If lVoyageSituation <> value Then
                lVoyageSituation = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyageNote() As String
        Get
            Return strVoyageNote
        End Get
        Set(ByVal value As String)
            If strVoyageNote <> value Then
                strVoyageNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As DateTime
        Get
            Return dtLatestDate
        End Get
        Set(ByVal value As DateTime)
            If dtLatestDate <> value Then
                dtLatestDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument the current FlightInfoID is used; after ClearData that is -1, so the call
    ''' returns False without touching the database.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lFlightInfoID
        End If
        If lKey < 0 Then
            Return False
        End If
        If LoadDataFromDB(lKey) = True Then
            lFlightInfoID = lKey
            ' After a load the status is Loaded, so the next SaveToDB issues no UPDATE unless a
            ' property was changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded
            Return True
        End If
        ' A failed read may already have overwritten some fields, so the whole object is reset to
        ' an empty Created record, including FlightInfoID -1.
        ClearData(False)
        Return False
    End Function

    ''' <summary>
    ''' Produces an unsaved copy of a row: the data is kept but the key becomes -1 and the status
    ''' Created, so the next SaveToDB inserts a new row instead of updating the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lFlightInfoID
        End If
        If lKey < 0 Then
            Return False
        End If
        ' The same key in Loaded state already holds that row's data, so no second read is needed.
        ' The old FlightInfoID is cleared as on the load path.
        If lKey = lFlightInfoID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded Then
            lFlightInfoID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
            Return True
        End If
        ' On a failed read LoadFromDB has already cleared the object, so the caller gets False and
        ' an empty record.
        If LoadFromDB(lKey) = True Then
            lFlightInfoID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Exceptions from the service are caught, and their message goes into ErrorMessage instead of
    ''' propagating.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
                    strSQL = GetInsertSQL()
                    ' The key of the new row comes back from the service; a value of 0 or less is
                    ' treated as a failed insert, and lFlightInfoID keeps that value.
                    lFlightInfoID = G_objService.DB_GetInsertID(strSQL, False)
                    If lFlightInfoID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Updated
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                ' A Loaded object has nothing pending, so this reports success without any SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded
                    Return True
                ' Covers Blank and any other status, which SaveToDB refuses to write.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' Keeps the status unchanged, so a retry issues the same INSERT or UPDATE again.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Deletes by the given key or, when none is given, by this object's own key; deleting another
    ''' key leaves this object's fields and status untouched.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty

        If lKey < 0 Then
            lKey = lFlightInfoID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read into a second object before deleting, so a missing key fails here and
        ' the current fields stay.
        Dim objChk As New SvcOrderFlightInfo
        objChk.SetService(G_objService)
        If objChk.LoadFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key is concatenated as an integer, so the statement matches at most the rows sharing
        ' that FlightInfoID.
        strSQL = "Delete From SvcOrderFlightInfo" & " Where FlightInfoID= " & lKey
        Try
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' After deleting its own row, the object is reset to an empty Created record with
                ' FlightInfoID -1.
                If lKey = lFlightInfoID Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
                    ClearData(False)
                End If
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Fills the fields from the first row returned for lKey, assigning the private fields directly
    ''' so that no setter moves the status to Updated during the load.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim tbRes As DataTable

        Try
            tbRes = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderFlightInfo Where FlightInfoID= " & lKey, False)
            If tbRes Is Nothing Then
                Return False
            End If
            If tbRes.Rows.Count = 0 Then
                Return False
            End If
            ' Only row 0 is read; any further rows with the same key are ignored.
            lOrderBillID = G_objService.SB_MyVal(tbRes.Rows(0).Item("OrderBillID"))
            lHBillID = G_objService.SB_MyVal(tbRes.Rows(0).Item("HBillID"))
            strVessleName = G_objService.SB_MyTrim(tbRes.Rows(0).Item("VessleName"))
            strVoyageNumber = G_objService.SB_MyTrim(tbRes.Rows(0).Item("VoyageNumber"))
            dtShippingDate = G_objService.DB_MyDate(tbRes.Rows(0).Item("ShippingDate"))
            dtArriveDate = G_objService.DB_MyDate(tbRes.Rows(0).Item("ArriveDate"))
            lVoyageType = G_objService.SB_MyVal(tbRes.Rows(0).Item("VoyageType"))
            strLoadingPortNo = G_objService.SB_MyTrim(tbRes.Rows(0).Item("LoadingPortNo"))
            strDeliveryPortNo = G_objService.SB_MyTrim(tbRes.Rows(0).Item("DeliveryPortNo"))
            lVoyageSituation = G_objService.SB_MyVal(tbRes.Rows(0).Item("VoyageSituation"))
            strVoyageNote = G_objService.SB_MyTrim(tbRes.Rows(0).Item("VoyageNote"))
            strLatestPersonNo = G_objService.SB_MyTrim(tbRes.Rows(0).Item("LatestPersonNo"))
            dtLatestDate = G_objService.DB_MyDate(tbRes.Rows(0).Item("LatestDate"))
            Return True
        Catch ex As Exception
            ' Errors are only written to the debug log and not to ErrorMessage, so LoadFromDB
            ' callers see just a False result.
            G_objService.Sys_WriteDebug("SvcOrderFlightInfo.LoadDataFromDB", ex.Message)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Writes every column, not only the changed ones, for the row matching the current
    ''' lFlightInfoID; string fields pass through SB_FormatSQLString inside single quotes, and
    ''' integers go in unquoted.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderFlightInfo Set "
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "VessleName ='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "VoyageNumber ='" & G_objService.SB_FormatSQLString(strVoyageNumber) & "',"
        ' Dates are written with a 24-hour clock, e.g. the cleared value 1900-01-01 becomes
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "ShippingDate ='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate ='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VoyageType =" & lVoyageType & ","
        strSQL = strSQL & "LoadingPortNo ='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPortNo ='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "VoyageSituation =" & lVoyageSituation & ","
        strSQL = strSQL & "VoyageNote ='" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & " Where FlightInfoID =" & lFlightInfoID

        Return strSQL
    End Function

    ''' <summary>
    ''' FlightInfoID is left out of the column list; SaveToDB takes the new key from DB_GetInsertID
    ''' instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderFlightInfo ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "VoyageNumber,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "VoyageType,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "VoyageSituation,"
        strSQL = strSQL & "VoyageNote,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate"
        strSQL = strSQL & ") Values("
        ' The values must follow the same order as the column list above, since they are matched
        ' by position.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNumber) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lVoyageType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lVoyageSituation & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets both the data and the identity: the status becomes Created and the key -1, so a later
    ''' SaveToDB inserts and a later LoadFromDB without a key fails.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
        lFlightInfoID = -1
        lOrderBillID = -1
        lHBillID = -1
        strVessleName = ""
        strVoyageNumber = ""
        ' Empty dates are held as 1900-01-01, not as a null, and are saved in that form.
        dtShippingDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        lVoyageType = 0
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        lVoyageSituation = 0
        strVoyageNote = ""
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only a Loaded object changes here, becoming Updated; Created stays Created so edits before
    ''' the first save still lead to an INSERT, and Updated needs no change.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Created
            Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Updated
            Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Loaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Updated
            ' A Blank object stays Blank after edits, so SaveToDB keeps rejecting it with a status
            ' error.
            Case CalvoBex.SysConst.SysObjStatusConstants.G_Sys_ObjStatus_Blank
        End Select
    End Sub

End Class
