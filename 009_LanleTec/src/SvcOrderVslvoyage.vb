' Keeps one SvcOrderVslvoyage row in memory as typed fields and moves it to and from the database
' through G_objService, which SetService must supply before any load, save or delete. LoadFromDB
' reads a row by OrderVslvoyageID, SaveToDB writes it with SQL text built by GetInsertSQL or
' GetUpdateSQL, and Delete removes it. A status field steers SaveToDB: New inserts, Loaded
' updates, and Saved does nothing. Each property setter that really changes a value calls
' ChangeObjStatus, which moves a Saved object back to Loaded so the edit is written on the next
' save. ClearData resets every field to the unsaved defaults, with -1 as the no-row ID.
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class SvcOrderVslvoyage
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB to choose between insert, update and no-op; LoadFromDB,
    ''' SaveToDB, Delete, ClearData and ChangeObjStatus all move it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of the row this object mirrors; -1 after ClearData, and any negative value makes
    ''' LoadFromDB, CopyFromDB and Delete treat the object as having no key.
    ''' </summary>
    Private lOrderVslvoyageID As Integer
    Private strAgentNo As String
    Private strVessleName As String
    Private strVoyage As String
    ''' <summary>
    ''' Both dates hold 1900-01-01 after ClearData and are written to SQL in the yyyy-MM-dd HH:mm:ss
    ''' form.
    ''' </summary>
    Private dtShippingDate As DateTime
    Private dtArriveDate As DateTime
    Private strLinerNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    Private strAirCarrierCode As String
    Private strMBLCode As String
    Private strVessleNameC As String
    ''' <summary>
    ''' Stored and written as plain numbers, unquoted in the generated SQL, and 0 after ClearData.
    ''' </summary>
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lWholePartType As Integer
    Private strVessleNo As String
    Private strVessleCode As String

#Region  "公共函数"
    Public Sub New()
        ' Starts every instance as a new, empty record: status New, ID -1, empty strings, 0 codes
        ' and 1900-01-01 dates.
        SetDefaultNew()
    End Sub

    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' An unconnected server is refused and not stored, so any service set earlier stays in use
        ' and the caller gets False.
        If objSvc.DB_IsConnect() = False Then
            Return False
        End If

        G_objService = objSvc
        Return True
    End Function
#End Region

#Region "属性"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Assigns the status directly without calling ChangeObjStatus, so callers can force
            ' New, Loaded or Saved and thereby pick what the next SaveToDB does.
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OrderVslvoyageID() As Integer
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal value As Integer)
            ' No equality check and no status change; setting, say, 42 on a Loaded object makes
            ' the next SaveToDB update the row with ID 42, since GetUpdateSQL uses this field in
            ' its WHERE clause.
            lOrderVslvoyageID = value
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal value As String)
            ' Assigning the value already held exits early, so a Saved object stays Saved and
            ' SaveToDB stays a no-op; every setter below follows the same pattern.
            If strAgentNo = value Then Exit Property
            strAgentNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal value As String)
            If strVessleName = value Then Exit Property
            strVessleName = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal value As String)
            If strVoyage = value Then Exit Property
            strVoyage = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ShippingDate() As DateTime
        Get
            Return dtShippingDate
        End Get
        Set(ByVal value As DateTime)
            If dtShippingDate = value Then Exit Property
            dtShippingDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ArriveDate() As DateTime
        Get
            Return dtArriveDate
        End Get
        Set(ByVal value As DateTime)
            If dtArriveDate = value Then Exit Property
            dtArriveDate = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal value As String)
            If strLinerNo = value Then Exit Property
            strLinerNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal value As String)
            If strCarrierNo = value Then Exit Property
            strCarrierNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal value As String)
            If strOrderAgentNo = value Then Exit Property
            strOrderAgentNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property AirCarrierCode() As String
        Get
            Return strAirCarrierCode
        End Get
        Set(ByVal value As String)
            If strAirCarrierCode = value Then Exit Property
            strAirCarrierCode = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            Return strMBLCode
        End Get
        Set(ByVal value As String)
            If strMBLCode = value Then Exit Property
            strMBLCode = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            Return strVessleNameC
        End Get
        Set(ByVal value As String)
            If strVessleNameC = value Then Exit Property
            strVessleNameC = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal value As Integer)
            If lAirSeaType = value Then Exit Property
            lAirSeaType = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal value As Integer)
            If lImExType = value Then Exit Property
            lImExType = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal value As Integer)
            If lWholePartType = value Then Exit Property
            lWholePartType = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal value As String)
            If strVessleNo = value Then Exit Property
            strVessleNo = value
            ChangeObjStatus()
        End Set
    End Property

    Public Property VessleCode() As String
        Get
            Return strVessleCode
        End Get
        Set(ByVal value As String)
            If strVessleCode = value Then Exit Property
            strVessleCode = value
            ChangeObjStatus()
        End Set
    End Property
#End Region

#Region "公共方法"
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With no argument, or a negative one, the current ID is used; a still-negative key means
        ' no record to read.
        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then Return False
        If LoadDataFromDB(lKey) = True Then
            ' The ID and the Loaded status are set only after the read succeeds, so a following
            ' SaveToDB issues an UPDATE for this key.
            lOrderVslvoyageID = lKey
            lObjStatus = SysObjStatusConstants.ObjStatus_Loaded
            Return True
        Else
            ' On failure the object is reset, so ID becomes -1 and status New, and earlier field
            ' values are lost.
            ClearData()
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses an existing row as a template for a new one: fields are filled from the row, then the
    ''' ID and status are reset so saving inserts a copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then Return False
        ' A record this object has just saved is not read again. As on the reload path, the ID is
        ' dropped and the status switched to New, so the next SaveToDB inserts a new row.
        If lKey = lOrderVslvoyageID And lObjStatus = SysObjStatusConstants.ObjStatus_Saved Then
            lOrderVslvoyageID = -1
            lObjStatus = SysObjStatusConstants.ObjStatus_New
            Return True
        End If

        ' If LoadFromDB fails it has already cleared the object, so a False here leaves an empty
        ' New record.
        If LoadFromDB(lKey) = True Then
            lOrderVslvoyageID = -1
            lObjStatus = SysObjStatusConstants.ObjStatus_New   '设置为初始状态，使得可以插入数据库
            Return True
        End If

        Return False
    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Dim bResult As Boolean

        Try
            ' New inserts, Loaded updates, Saved returns True with no database call, and any other
            ' status, such as Init, is reported as an error.
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The value returned for the insert becomes the ID, whatever it is; a result
                    ' of 0 or below is kept in the field while the status stays New.
                    lOrderVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderVslvoyageID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjStatus_Saved
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.ObjStatus_Loaded
                    ' The UPDATE targets the current lOrderVslvoyageID, so the ID must still match
                    ' the stored row.
                    strSQL = GetUpdateSQL()
                    bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
                    If bResult = True Then
                        lObjStatus = SysObjStatusConstants.ObjStatus_Saved
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If

                Case SysObjStatusConstants.ObjStatus_Saved
                    Return True

                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select

        Catch ex As Exception
            ' Errors thrown by the SQL builders or the database calls end here; the message goes
            ' to ErrorMessage and the status is left as it was.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Removes the row for the given key, or for the current ID when none is passed; ErrorMessage
    ''' tells which step failed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        Dim bResult As Boolean

        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        ' Reads the row first, which overwrites this object's fields with the stored values; a
        ' missing row stops the delete before any SQL runs.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        strSQL = "Delete From SvcOrderVslvoyage Where OrderVslvoyageID= " & lKey

        Try
            bResult = G_objService.DB_ExecUpdateSQL(strSQL, False)
            If bResult = True Then
                lObjStatus = SysObjStatusConstants.ObjStatus_New   '设置为新建状态
                ' ClearData also sets ID to -1, so the object no longer points at the deleted row
                ' and a later SaveToDB would insert.
                ClearData()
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
#End Region

#Region "私有方法"
    ''' <summary>
    ''' Fills the fields from the first row returned for the key; it sets neither the ID nor the
    ''' status, leaving that to LoadFromDB, and Delete calls it only to check that the row exists.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objTable As DataTable

        Try
            objTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderVslvoyage Where OrderVslvoyageID= " & lKey, False)
            If objTable Is Nothing Then Return False
            ' An empty result counts as not found, the same as a Nothing table.
            If objTable.Rows.Count = 0 Then Return False

            ' Each column goes through the service's conversion helper for its type: SB_MyTrim for
            ' text, DB_MyDate for dates, SB_MyVal then CInt for the type codes.
            strAgentNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("AgentNo"))
            strVessleName = G_objService.SB_MyTrim(objTable.Rows(0).Item("VessleName"))
            strVoyage = G_objService.SB_MyTrim(objTable.Rows(0).Item("Voyage"))
            dtShippingDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ShippingDate"))
            dtArriveDate = G_objService.DB_MyDate(objTable.Rows(0).Item("ArriveDate"))
            strLinerNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("LinerNo"))
            strCarrierNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("CarrierNo"))
            strOrderAgentNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("OrderAgentNo"))
            strAirCarrierCode = G_objService.SB_MyTrim(objTable.Rows(0).Item("AirCarrierCode"))
            strMBLCode = G_objService.SB_MyTrim(objTable.Rows(0).Item("MBLCode"))
            strVessleNameC = G_objService.SB_MyTrim(objTable.Rows(0).Item("VessleNameC"))
            lAirSeaType = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("AirSeaType")))
            lImExType = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("ImExType")))
            lWholePartType = CInt(G_objService.SB_MyVal(objTable.Rows(0).Item("WholePartType")))
            strVessleNo = G_objService.SB_MyTrim(objTable.Rows(0).Item("VessleNo"))
            strVessleCode = G_objService.SB_MyTrim(objTable.Rows(0).Item("VessleCode"))

            Return True

        Catch ex As Exception
            ' The exception is logged through the service rather than rethrown; fields assigned
            ' before the failure keep their new values.
            G_objService.Sys_WriteDebug("SvcOrderVslvoyage.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one UPDATE statement from the current fields; every column except the key is
    ''' rewritten, whether or not it changed.
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderVslvoyage Set "
        ' Text values pass through SB_FormatSQLString and are wrapped in single quotes.
        strSQL = strSQL & "AgentNo ='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "VessleName ='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        ' Dates are sent as quoted text; a cleared date becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "ShippingDate ='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate ='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo ='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo ='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo ='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "AirCarrierCode ='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "MBLCode ='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "VessleNameC ='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        ' Integer codes are concatenated unquoted, so AirSeaType 2 appears as AirSeaType =2.
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
        strSQL = strSQL & "ImExType =" & lImExType & ","
        strSQL = strSQL & "WholePartType =" & lWholePartType & ","
        strSQL = strSQL & "VessleNo ='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleCode ='" & G_objService.SB_FormatSQLString(strVessleCode) & "'"
        ' The WHERE clause uses lOrderVslvoyageID; with -1 the statement matches no row.
        strSQL = strSQL & " Where OrderVslvoyageID =" & lOrderVslvoyageID
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT statement; OrderVslvoyageID is left out of the column list, and SaveToDB
    ''' takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        ' The column list and the Values list must stay in the same order, sixteen entries each,
        ' since values are matched by position.
        strSQL = "Insert Into SvcOrderVslvoyage ("
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "AirCarrierCode,"
        strSQL = strSQL & "MBLCode,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleCode"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "'"
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the object to the state of a fresh instance; used by the constructor, by LoadFromDB
    ''' on failure, and by Delete on success.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.ObjStatus_New
        ' -1 is the no-row marker that the key checks in LoadFromDB, CopyFromDB and Delete rely
        ' on.
        lOrderVslvoyageID = -1
        strAgentNo = ""
        strVessleName = ""
        strVoyage = ""
        ' 1900-01-01 serves as the empty date, so an unfilled record is saved with that value
        ' instead of a null.
        dtShippingDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        strLinerNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        strAirCarrierCode = ""
        strMBLCode = ""
        strVessleNameC = ""
        lAirSeaType = 0
        lImExType = 0
        lWholePartType = 0
        strVessleNo = ""
        strVessleCode = ""
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every data setter after a real change; only a Saved object changes, moving to
    ''' Loaded so the next SaveToDB writes an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStatus_New
            Case SysObjStatusConstants.ObjStatus_Loaded
            Case SysObjStatusConstants.ObjStatus_Saved
                ' New stays New, so edits to an unsaved record still lead to an insert, and Loaded
                ' and Init keep their status.
                lObjStatus = SysObjStatusConstants.ObjStatus_Loaded
            Case SysObjStatusConstants.ObjStatus_Init
        End Select
    End Sub
#End Region

End Class
