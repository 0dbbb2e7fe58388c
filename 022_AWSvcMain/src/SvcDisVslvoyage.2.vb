' Holds one row of table SvcOrderDisVslvoyage in memory and moves it to and from the database
' through the shared G_objService, which SetService must install before any load, save or delete.
' A status field drives saving: ClearData makes the object New, LoadFromDB makes it Load, any
' property setter that really changes a value moves Load to Changed through ChangeObjStatus, and
' SaveToDB picks insert, update or nothing from that status. An insert also links the new row ID
' to an order bill through modOrderBill. Failures fill ErrorMessage and return False instead of
' raising.
Imports CalvoBex
Imports ADODB

Public Class SvcDisVslvoyage
    Inherits SysBaseCargo

    ''' <summary>
    ''' Persistence state checked by SaveToDB and moved by ChangeObjStatus; the code uses New, Load,
    ''' Changed and Deleted.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Only assigned or appended on failure and never cleared on success, so read it only after a
    ''' method has returned False.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key; -1 means the object has no row yet (set by ClearData and CopyFromDB), a positive
    ''' value comes from the insert or a load.
    ''' </summary>
    Private lOrderDisVslvoyageID As Integer
    Private strDischargePortNo As String
    Private strDischargePortName As String
    Private strDischargeAgentNo As String
    Private dtDisArriveDate As Date
    Private dtDisShippingDate As Date
    Private strDisVessleName As String
    Private strDisVoyage As String
    Private dtDesArriveDate As Date
    Private dtDesCanGetDate As Date
    Private dtDesReleaseDate As Date
    Private lDesReleaseFlag As Integer
    Private strDesFeeNote As String
    Private strDisVslNote As String
    Private strDisCarrierNo As String

    ''' <summary>
    ''' Starts through SetDefaultNew and ClearData, so a fresh object is New with key -1 and every
    ''' date at 1900-01-01.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it reports a live connection; otherwise any earlier service
    ''' stays in place and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the status directly and skips the Load-to-Changed rule, so a caller can
    ''' force an insert or update path.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lStatus As SysConst.SysObjStatusConstants)
            If lObjStatus <> lStatus Then
                lObjStatus = lStatus
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data properties this setter does not call ChangeObjStatus; setting the key is how
    ''' callers pick the row for LoadFromDB or Delete with no argument.
    ''' </summary>
    Public Property OrderDisVslvoyageID() As Integer
        Get
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal lKeyValue As Integer)
            lOrderDisVslvoyageID = lKeyValue
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal strNewValue As String)
            ' Each data setter marks the object only on a real change: from Load, setting "A" over
            ' "A" stays Load, while "A" to "B" becomes Changed.
            If strDischargePortNo <> strNewValue Then
                strDischargePortNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortName() As String
        Get
            DischargePortName = strDischargePortName
        End Get
        Set(ByVal strNewValue As String)
            If strDischargePortName <> strNewValue Then
                strDischargePortName = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargeAgentNo() As String
        Get
            DischargeAgentNo = strDischargeAgentNo
        End Get
        Set(ByVal strNewValue As String)
            If strDischargeAgentNo <> strNewValue Then
                strDischargeAgentNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisArriveDate() As Date
        Get
            DisArriveDate = dtDisArriveDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtDisArriveDate <> dtNewValue Then
                dtDisArriveDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisShippingDate() As Date
        Get
            DisShippingDate = dtDisShippingDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtDisShippingDate <> dtNewValue Then
                dtDisShippingDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVessleName() As String
        Get
            DisVessleName = strDisVessleName
        End Get
        Set(ByVal strNewValue As String)
            If strDisVessleName <> strNewValue Then
                strDisVessleName = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVoyage() As String
        Get
            DisVoyage = strDisVoyage
        End Get
        Set(ByVal strNewValue As String)
            If strDisVoyage <> strNewValue Then
                strDisVoyage = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesArriveDate() As Date
        Get
            DesArriveDate = dtDesArriveDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtDesArriveDate <> dtNewValue Then
                dtDesArriveDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesCanGetDate() As Date
        Get
            DesCanGetDate = dtDesCanGetDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtDesCanGetDate <> dtNewValue Then
                dtDesCanGetDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseDate() As Date
        Get
            DesReleaseDate = dtDesReleaseDate
        End Get
        Set(ByVal dtNewValue As Date)
            If dtDesReleaseDate <> dtNewValue Then
                dtDesReleaseDate = dtNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesReleaseFlag() As Integer
        Get
            DesReleaseFlag = lDesReleaseFlag
        End Get
        Set(ByVal lNewValue As Integer)
            If lDesReleaseFlag <> lNewValue Then
                lDesReleaseFlag = lNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DesFeeNote() As String
        Get
            DesFeeNote = strDesFeeNote
        End Get
        Set(ByVal strNewValue As String)
            If strDesFeeNote <> strNewValue Then
                strDesFeeNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisVslNote() As String
        Get
            DisVslNote = strDisVslNote
        End Get
        Set(ByVal strNewValue As String)
            If strDisVslNote <> strNewValue Then
                strDisVslNote = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisCarrierNo() As String
        Get
            DisCarrierNo = strDisCarrierNo
        End Get
        Set(ByVal strNewValue As String)
            If strDisCarrierNo <> strNewValue Then
                strDisCarrierNo = strNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Loads the row for lKey, or for the current key when no argument is given, and returns True
    ''' with status Load. On any failure the fields are wiped by ClearData, so a failed load never
    ''' leaves a half-filled object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        ' With no usable key the function leaves before any work and returns the default False,
        ' touching neither data nor ErrorMessage.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the row was found, so a missing row keeps the old
                ' key until ClearData at L1 resets it to -1.
                lOrderDisVslvoyageID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Load status is set last, after LoadDataFromDB wrote the fields straight into the members
        ' without the setters, so the load itself never counts as a change.
        lObjStatus = SysConst.SysObjStatusConstants.sosStatusLoad
        Exit Function
L1:
        ' LoadDataFromDB may have filled some fields before it failed; clearing here drops that
        ' partial state and makes the object New.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns the object into an unsaved copy of a stored row, so the next SaveToDB inserts a new
    ''' row. Example: row 15 is loaded, CopyFromDB(15) skips the database, sets key -1 and status
    ''' New and keeps every field.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        If lKey = lOrderDisVslvoyageID And lObjStatus = SysConst.SysObjStatusConstants.sosStatusLoad Then
            lOrderDisVslvoyageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sosStatusNew
            CopyFromDB = True
            Exit Function
        End If

        ' Any other key, or an object not in Load state, is read fresh first; a failed load has
        ' already cleared the data and set the message.
        If LoadFromDB(lKey) Then
            lOrderDisVslvoyageID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sosStatusNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status; lFromType and lBillKey are used only to link a
    ''' newly inserted row to its order bill.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus

                Case SysConst.SysObjStatusConstants.sosStatusNew
                    ' Fills a blank port name from the port number before the SQL is built, so the
                    ' looked-up name is stored too.
                    Call CheckPortName()
                    strSQL = GetInsertSQL()
                    ' A key of zero or less from DB_GetInsertID is treated as a failed insert.
                    lOrderDisVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderDisVslvoyageID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.sosStatusLoad

                        ' The result is True before linking; if linking fails, L1 makes it False,
                        ' but the row stays inserted and the status stays Load, so a later
                        ' SaveToDB takes the Load case and writes nothing.
                        SaveToDB = True
                        ' The order is linked only after the new ID is known.
                        If Not G_objService.DB_ExecUpdateSQL(modOrderBill.GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.svcOrderDisVslvoyageID, lBillKey, lOrderDisVslvoyageID), False) Then
                            strErrorMsg = "关联单据错误!"
                            GoTo L1
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.sosStatusChanged
                    Call CheckPortName()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.sosStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing changed since the load or the last save, so there is nothing to write
                ' and the call succeeds.
                Case SysConst.SysObjStatusConstants.sosStatusLoad
                    SaveToDB = True

                ' Deleted or any other status cannot be saved.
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
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for lKey or the current key; on success the object is cleared to a New
    ''' record with key -1. A missing key fails at once with a prompt message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderDisVslvoyageID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            Dim strSQL As String = "Delete SvcOrderDisVslvoyage Where OrderDisVslvoyageID= " & lKey
            ' Success depends only on DB_ExecUpdateSQL's result, not on a check that a row matched
            ' the key.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.sosStatusNew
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

        ' ClearData with no argument also empties the discharge port and agent fields, so the
        ' object is then a blank New record.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row into the fields and returns True, or returns False when no row matches (the
    ''' fields stay as they were). Conversions of the raw values go through the service helpers
    ''' SB_MyTrim, DB_MyDate and SB_MyVal.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRec As Recordset
        objRec = G_objService.DB_ExecSelectSQL("Select * From SvcOrderDisVslvoyage Where OrderDisVslvoyageID = " & lKey, False)

        If objRec.EOF Then
            LoadDataFromDB = False
            objRec.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        strDischargePortNo = G_objService.SB_MyTrim(objRec.Fields("DischargePortNo").Value)
        strDischargePortName = G_objService.SB_MyTrim(objRec.Fields("DischargePortName").Value)
        strDischargeAgentNo = G_objService.SB_MyTrim(objRec.Fields("DischargeAgentNo").Value)
        dtDisArriveDate = G_objService.DB_MyDate(objRec.Fields("DisArriveDate").Value)
        dtDisShippingDate = G_objService.DB_MyDate(objRec.Fields("DisShippingDate").Value)
        strDisVessleName = G_objService.SB_MyTrim(objRec.Fields("DisVessleName").Value)
        strDisVoyage = G_objService.SB_MyTrim(objRec.Fields("DisVoyage").Value)
        dtDesArriveDate = G_objService.DB_MyDate(objRec.Fields("DesArriveDate").Value)
        dtDesCanGetDate = G_objService.DB_MyDate(objRec.Fields("DesCanGetDate").Value)
        dtDesReleaseDate = G_objService.DB_MyDate(objRec.Fields("DesReleaseDate").Value)
        lDesReleaseFlag = CInt(G_objService.SB_MyVal(objRec.Fields("DesReleaseFlag").Value))
        strDesFeeNote = G_objService.SB_MyTrim(objRec.Fields("DesFeeNote").Value)
        strDisVslNote = G_objService.SB_MyTrim(objRec.Fields("DisVslNote").Value)
        strDisCarrierNo = G_objService.SB_MyTrim(objRec.Fields("DisCarrierNo").Value)
        objRec.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' objRec is Nothing when the select itself failed, and may be already closed; the check
        ' avoids a second error inside the handler.
        If Not objRec Is Nothing AndAlso objRec.State <> CInt(ObjectStateEnum.adStateClosed) Then objRec.Close()
    End Function

    ''' <summary>
    ''' Builds the update for the current key. Strings pass through SB_FormatSQLString inside
    ''' quotes, dates are quoted in yyyy-MM-dd HH:mm:ss, so a cleared date becomes '1900-01-01
    ''' 00:00:00', and the flag goes in unquoted. The key column itself is never in the Set list.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcOrderDisVslvoyage Set "
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "DischargePortName='" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strSQL = strSQL & "DischargeAgentNo='" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        strSQL = strSQL & "DisArriveDate='" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DisShippingDate='" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DisVessleName='" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strSQL = strSQL & "DisVoyage='" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strSQL = strSQL & "DesArriveDate='" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DesCanGetDate='" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DesReleaseDate='" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DesReleaseFlag=" & lDesReleaseFlag & ","
        strSQL = strSQL & "DesFeeNote='" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strSQL = strSQL & "DisVslNote='" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strSQL = strSQL & "DisCarrierNo='" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"
        strSQL = strSQL & " Where OrderDisVslvoyageID=" & lOrderDisVslvoyageID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the insert with the 14 data columns and their values in the same order; the key
    ''' column is left out, and its value comes back through DB_GetInsertID. A new field must be
    ''' added to both lists here, to GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderDisVslvoyage ("

        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "DischargePortName,"
        strSQL = strSQL & "DischargeAgentNo,"
        strSQL = strSQL & "DisArriveDate,"
        strSQL = strSQL & "DisShippingDate,"
        strSQL = strSQL & "DisVessleName,"
        strSQL = strSQL & "DisVoyage,"
        strSQL = strSQL & "DesArriveDate,"
        strSQL = strSQL & "DesCanGetDate,"
        strSQL = strSQL & "DesReleaseDate,"
        strSQL = strSQL & "DesReleaseFlag,"
        strSQL = strSQL & "DesFeeNote,"
        strSQL = strSQL & "DisVslNote,"
        strSQL = strSQL & "DisCarrierNo"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargeAgentNo) & "',"
        strSQL = strSQL & "'" & Format(dtDisArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDisShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtDesArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDesCanGetDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDesReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lDesReleaseFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDesFeeNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisVslNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisCarrierNo) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a New record with key -1, empty strings, flag 0 and 1900-01-01 dates.
    ''' With bCopy True the discharge port number, port name and agent number are kept so they carry
    ''' over into the next record.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If Not bCopy Then
            strDischargePortNo = ""
            strDischargeAgentNo = ""
            strDischargePortName = ""
        End If

        lObjStatus = SysConst.SysObjStatusConstants.sosStatusNew

        lOrderDisVslvoyageID = -1
        dtDisArriveDate = CDate("1900-01-01")
        dtDisShippingDate = CDate("1900-01-01")
        strDisVessleName = ""
        strDisVoyage = ""
        dtDesArriveDate = CDate("1900-01-01")
        dtDesCanGetDate = CDate("1900-01-01")
        dtDesReleaseDate = CDate("1900-01-01")
        lDesReleaseFlag = 0
        strDesFeeNote = ""
        strDisVslNote = ""
        strDisCarrierNo = ""

    End Sub
    ''' <summary>
    ''' Shared by the constructor so a new object starts in the same state as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Load moves to Changed. New stays New so the pending save still inserts, Changed stays
    ''' Changed, and Deleted is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.sosStatusNew
            Case SysConst.SysObjStatusConstants.sosStatusChanged
            Case SysConst.SysObjStatusConstants.sosStatusLoad
                lObjStatus = SysConst.SysObjStatusConstants.sosStatusChanged
            Case SysConst.SysObjStatusConstants.sosStatusDeleted
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the port name only when the name is blank and a port number is set; a name that is
    ''' already filled is kept even if the number has since changed.
    ''' </summary>
    Private Sub CheckPortName()
        If strDischargePortName = "" And strDischargePortNo <> "" Then
            strDischargePortName = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.mtTypePort, strDischargePortNo)
        End If
    End Sub

End Class
