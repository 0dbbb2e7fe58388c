' Maps one row of the TsNominate table onto an object and tracks an object status that decides
' what SaveToDB does. The constructor resets every field through ClearData, so a new object holds
' NominateID -1 with status NEW. SetService must first give it a connected service, because every
' database method goes through G_objService. Loading sets the status to LOADED, and any property
' setter that changes a value turns LOADED into UPDATED through ChangeObjStatus. SaveToDB then
' inserts for NEW, updates for UPDATED, and does nothing for LOADED. Failures are collected in
' strErrorMsg and read through ErrorMessage.
Option Strict Off
Option Explicit On
Imports CalvoBex

Public Class TsNominate
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB and CopyFromDB; only ChangeObjStatus, the load, save and
    ''' delete paths, ClearData and the ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Specific failure messages replace this text, and each error handler then appends
    ''' ErrorToString() to whatever it already holds.
    ''' </summary>
    Private strErrorMsg As String

    '---Define Local variables
    Private lNominateID As Integer
    ''' <summary>
    ''' Row key: -1 means no database row, which ClearData and CopyFromDB set; LoadFromDB,
    ''' CopyFromDB and Delete fall back to it when called without a key.
    ''' </summary>
    Private strCustomerNo As String
    Private strConsigneeNo As String
    Private strAgentNo As String
    Private strDeliveryPortNo As String
    Private lValidFlag As Integer
    Private strShipperNo As String
    Private strDischargePortNo As String
    Private lImExType As Integer
    Private strNomiNote As String
    Private lBLAgentFlag As Integer
    Private lBLNoteFlag As Integer

    '---Define Constructor
    Public Sub New()
        ' Puts the object into the same NEW state with default values that ClearData produces.
        SetDefaultNew()
    End Sub

    '---Set Service to current object
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        ' The service is replaced only when the new one is connected; on False the previously
        ' assigned service, if any, stays in use.
        If (objSvc.DB_IsConnect()) Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    '---Define Properties

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Assigns the status directly without going through ChangeObjStatus, so a caller can
            ' force any state, including one SaveToDB will reject.
            If (lObjStatus = Value) Then
                Exit Property
            End If
            '已经打开,已经打开且更新过,已经关上
            lObjStatus = Value
        End Set
    End Property

    ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the other setters this does not call ChangeObjStatus, so changing the key alone never
    ''' marks the object UPDATED, yet GetUpdateSQL targets whatever key it holds.
    ''' </summary>
    Public Property NominateID() As Integer
        Get
            NominateID = lNominateID
        End Get
        Set(ByVal Value As Integer)
            lNominateID = Value
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            ' Only a real change marks the object dirty; VB string comparison treats Nothing and
            ' "" as equal, so assigning Nothing over "" leaves the status as it was.
            If (strCustomerNo <> Value) Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If (strConsigneeNo <> Value) Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If (strAgentNo <> Value) Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If (strDeliveryPortNo <> Value) Then
                strDeliveryPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to 1 by default.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If (lValidFlag <> Value) Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            ShipperNo = strShipperNo
        End Get
        Set(ByVal Value As String)
            If (strShipperNo <> Value) Then
                strShipperNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DischargePortNo() As String
        Get
            DischargePortNo = strDischargePortNo
        End Get
        Set(ByVal Value As String)
            If (strDischargePortNo <> Value) Then
                strDischargePortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to 0 by default, unlike the three flags, which default to 1.
    ''' </summary>
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If (lImExType <> Value) Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NomiNote() As String
        Get
            NomiNote = strNomiNote
        End Get
        Set(ByVal Value As String)
            If (strNomiNote <> Value) Then
                strNomiNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLAgentFlag() As Integer
        Get
            BLAgentFlag = lBLAgentFlag
        End Get
        Set(ByVal Value As Integer)
            If (lBLAgentFlag <> Value) Then
                lBLAgentFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLNoteFlag() As Integer
        Get
            BLNoteFlag = lBLNoteFlag
        End Get
        Set(ByVal Value As Integer)
            If (lBLNoteFlag <> Value) Then
                lBLNoteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '---Select Object from DB
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A negative key means use the current NominateID; if that is also negative (a new object
        ' holds -1), the function returns False and leaves fields, status and message untouched.
        On Error GoTo ErrorHandle

        If (lKey < 0) Then
            lKey = lNominateID
        End If

        If (lKey < 0) Then
            Exit Function
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' A missing row and a read error both end in ErrorHandle, which clears every field and
            ' resets the ID to -1 and the status to NEW.
            If LoadDataFromDB(lKey) Then
                lNominateID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Set only on success, after the key has been stored, so a LOADED object always holds the
        ' key it was read with.
        lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED

        Exit Function

ErrorHandle:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '---Copy Object from DB
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Turns the object into an unsaved copy with ID -1 and status NEW, so the next SaveToDB
        ' inserts a new row. Example: loaded as 42 and unchanged, CopyFromDB(42) skips the query;
        ' if edited (UPDATED), it reloads row 42 and drops the edits.
        If (lKey < 0) Then
            lKey = lNominateID
        End If

        If (lKey < 0) Then
            CopyFromDB = False
        ElseIf (lKey = lNominateID And lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED) Then
            lNominateID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW
            CopyFromDB = True
        Else
            ' On failure LoadFromDB has already cleared the fields, so the object is left empty
            ' and NEW.
            If (LoadFromDB(lKey)) Then
                lNominateID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If

    End Function

    '---Save Object to DB
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        ' Any error, or any failure branch, ends at ErrorHandle and the function returns its
        ' default False, with the status left unchanged.
        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then

            '---Select case Object Status
            Select Case lObjStatus

                'Insert Object Data
                Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The ID is assigned before the check, so a failed insert leaves the returned
                    ' value (for example 0) here instead of -1.
                    lNominateID = G_objService.DB_GetInsertID(strSQL, False)
                    If (lNominateID > 0) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                    'Update Object Data
                Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_UPDATED
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets the current lNominateID, so the object must still hold
                    ' the key it was loaded or inserted with.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' Nothing is pending, so no SQL is sent and the call counts as a success.
                Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED
                    SaveToDB = True

                ' Any other status, such as DELETED, is refused.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function

    '---Delete Object From DB
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String

        On Error GoTo ErrorHandle

        ' The key may differ from the loaded ID; either way, a successful delete falls through to
        ' Final and clears this object. Example: holding 42, Delete(7) removes row 7 and also
        ' resets this object to ID -1.
        If (lKey < 0) Then
            lKey = lNominateID
        End If

        If (lKey < 0) Then
            ' No database call is made, and the object keeps its data.
            strErrorMsg = "请输入编号!"
            Return False
        Else
            Delete = False
        End If

        'Delete Status Codes
        If G_objService.DB_IsConnect Then

            strSQL = "Delete From TsNominate Where NominateID= " & lKey
            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                ' ClearData below also sets NEW, so after a delete a later SaveToDB inserts only
                ' the default values.
                lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

Final:
        ClearData(False)
        Exit Function
ErrorHandle:
        ' A failed delete skips ClearData, so the object keeps its fields and status.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '---Load Detail data from DB
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo ErrorHandle
        Dim rsTemp As ADODB.Recordset
        ' Only the first returned row is read; an empty result returns False without touching any
        ' field.
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From TsNominate Where NominateID = " & lKey, False)

        If (rsTemp.EOF) Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        Else
            ' Set before the fields are read; if a read fails, the handler returns False, and
            ' LoadFromDB then clears whatever was partly overwritten.
            LoadDataFromDB = True
        End If

        ' Each column is passed through SB_MyTrim for text or SB_MyVal for numbers, and the column
        ' names must match the table exactly.
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsTemp.Fields("ConsigneeNo").Value)
        strAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("AgentNo").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(rsTemp.Fields("DeliveryPortNo").Value)
        lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
        strShipperNo = G_objService.SB_MyTrim(rsTemp.Fields("ShipperNo").Value)
        strDischargePortNo = G_objService.SB_MyTrim(rsTemp.Fields("DischargePortNo").Value)
        lImExType = G_objService.SB_MyVal(rsTemp.Fields("ImExType").Value)
        strNomiNote = G_objService.SB_MyTrim(rsTemp.Fields("NomiNote").Value)
        lBLAgentFlag = G_objService.SB_MyVal(rsTemp.Fields("BLAgentFlag").Value)
        lBLNoteFlag = G_objService.SB_MyVal(rsTemp.Fields("BLNoteFlag").Value)
        rsTemp.Close()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The guard covers a failure inside DB_ExecSelectSQL, where rsTemp is still Nothing, as
        ' well as a recordset that was already closed.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
        Return False

    End Function

    '---Create SQL for Object Updating
    Private Function GetUpdateSQL() As String

        Dim strSQL As String
        ' String columns are quoted after going through SB_FormatSQLString, and integers go in as
        ' bare numbers. Example: "Update TsNominate Set CustomerNo='C1',...,BLAgentFlag=1 Where
        ' NominateID=42".
        strSQL = "Update TsNominate Set "
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "ShipperNo='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "NomiNote='" & G_objService.SB_FormatSQLString(strNomiNote) & "',"
        strSQL = strSQL & "BLNoteFlag=" & lBLNoteFlag & ","
        strSQL = strSQL & "BLAgentFlag=" & lBLAgentFlag & ""
        strSQL = strSQL & " Where NominateID=" & lNominateID

        GetUpdateSQL = strSQL

    End Function

    '---Create SQL for Object Inserting
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        ' NominateID is not listed, because the database assigns it and SaveToDB reads it back
        ' through DB_GetInsertID. The eleven columns and the eleven values must stay in the same
        ' order, including BLNoteFlag before BLAgentFlag.
        strSQL = "Insert Into TsNominate ("
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "ShipperNo,"
        strSQL = strSQL & "DischargePortNo,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "NomiNote,"
        strSQL = strSQL & "BLNoteFlag,"
        strSQL = strSQL & "BLAgentFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNomiNote) & "',"
        strSQL = strSQL & lBLNoteFlag & ","
        strSQL = strSQL & lBLAgentFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    '---Set All properties to default value for new status
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Writes the fields directly instead of through the properties, so no status change is
        ' triggered; it also drops the key to -1, so the object no longer refers to any row.
        lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW

        '---Init local variables
        lNominateID = -1
        strCustomerNo = ""
        strConsigneeNo = ""
        strAgentNo = ""
        strDeliveryPortNo = ""
        lValidFlag = 1
        strShipperNo = ""
        strDischargePortNo = ""
        lImExType = 0
        strNomiNote = ""
        lBLNoteFlag = 1
        lBLAgentFlag = 1

    End Sub

    '---Set All properties to default value for new
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub

    '---Change  Object Status
    Private Sub ChangeObjStatus()

        ' Only LOADED becomes UPDATED. A NEW object stays NEW, so it is still inserted, and
        ' DELETED is left as it is, so SaveToDB keeps rejecting it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_NEW
            Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_UPDATED
            Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_LOADED
                lObjStatus = SysConst.SysObjStatusConstants.SM_OBJSTATUS_UPDATED
            Case SysConst.SysObjStatusConstants.SM_OBJSTATUS_DELETED
        End Select

    End Sub

End Class
