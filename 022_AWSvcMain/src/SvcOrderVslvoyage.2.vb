' Keeps one SvcOrderVslvoyage row in private fields and moves it between memory and the database
' through G_objService, which SetService must set to a connected service before any load, save or
' delete. Each property setter that stores a different value calls ChangeObjStatus, so a READY
' object becomes CHANGED while a NEW one stays NEW. SaveToDB reads that status to choose between
' an INSERT built by GetInsertSQL, an UPDATE built by GetUpdateSQL, or no work. LoadFromDB fills
' the fields through LoadDataFromDB and marks the object READY. ClearData resets it to NEW with ID
' -1, and CopyFromDB uses that reset to turn a loaded row into a template for a new row.
Option Strict Off
Option Explicit On

Imports System
Imports ADODB
Imports System.Runtime.InteropServices

Imports CalvoBex.SysConst


Public Class SvcOrderVslvoyage
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, CHANGED updates and READY does nothing. Any other value,
    ''' including NO_CHANGE, fails with an error.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text read through ErrorMessage. Error paths append to it and nothing in this class
    ''' resets it, so messages from earlier failed calls stay in front of newer ones.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' -1 means no stored row. It is the default key for LoadFromDB, CopyFromDB and Delete, and the
    ''' Where key in GetUpdateSQL.
    ''' </summary>
    Private lOrderVslvoyageID As Int32
    Private strAgentNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private dtArriveDate As Date
    Private strLinerNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    Private strAirCarrierCode As String
    Private strMBLCode As String
    Private strVessleNameC As String
    Private lAirSeaType As Int32
    Private lImExType As Int32
    Private lWholePartType As Int32
    Private strVessleNo As String
    Private strVessleCode As String

    ''' <summary>
    ''' Starts every instance as NEW with ID -1 and blank fields, so the first SaveToDB inserts.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when its database is connected. On False, the service set earlier,
    ''' if any, stays in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Because ChangeObjStatus runs before the new value is stored, setting READY through this
    ''' property ends as READY.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                ChangeObjStatus()
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OrderVslvoyageID() As Int32
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal Value As Int32)
            ' Changing the ID on a READY object marks it CHANGED. Since GetUpdateSQL filters on
            ' this field, the next SaveToDB writes these values to the row with the new ID.
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to an empty string, so assigning
            ' Nothing over "" leaves the status unchanged. The same holds for every string setter
            ' below.
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            ' Date comparison includes the time of day, so a value on the same date but at another
            ' time still counts as a change.
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ArriveDate() As Date
        Get
            Return dtArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            Return strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal Value As String)
            If strOrderAgentNo <> Value Then
                strOrderAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirCarrierCode() As String
        Get
            Return strAirCarrierCode
        End Get
        Set(ByVal Value As String)
            If strAirCarrierCode <> Value Then
                strAirCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MBLCode() As String
        Get
            Return strMBLCode
        End Get
        Set(ByVal Value As String)
            If strMBLCode <> Value Then
                strMBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNameC() As String
        Get
            Return strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirSeaType() As Int32
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Int32)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Int32
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Int32)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholePartType() As Int32
        Get
            Return lWholePartType
        End Get
        Set(ByVal Value As Int32)
            If lWholePartType <> Value Then
                lWholePartType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal Value As String)
            If strVessleNo <> Value Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleCode() As String
        Get
            Return strVessleCode
        End Get
        Set(ByVal Value As String)
            If strVessleCode <> Value Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no argument it reloads the current ID. After ClearData that ID is -1, so the call
    ''' returns False without touching strErrorMsg. Any later failure goes to L1, which wipes all
    ''' fields and resets the object to NEW, so a failed reload also discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then Return False

        Dim bFlag As Boolean = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB fills only the data fields, so the key is recorded here. The
                ' status becomes READY only after both steps succeed.
                lOrderVslvoyageID = lKey
                bFlag = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_READY
        Return bFlag
L1:
        ' Reached both by raised errors and by explicit GoTo. ErrorToString adds the text of the
        ' current error number after any message set above.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then Return False

        ' If this record is already loaded and unedited, it is reused without another read.
        ' ClearData(True) sets NEW and ID -1, so the next SaveToDB inserts a second row with the
        ' same values. A CHANGED object falls through to LoadFromDB, which replaces its edits with
        ' the stored row.
        If lKey = lOrderVslvoyageID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_READY Then
            ClearData(True)
            Return True
        End If

        If LoadFromDB(lKey) Then
            ClearData(True)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' lFromType and lBillKey are used only on insert, to write the new ID into the related bill
    ''' through the statement from GetSetIDsString.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As CalvoBex.SysConst.SvcTabShareTypeConstants, ByVal lBillKey As Int32) As Boolean
        On Error GoTo L1

        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.CONST_NEW
                    strSQL = GetInsertSQL()
                    ' A result of zero or less counts as failure. The field keeps that value and
                    ' the status stays NEW.
                    lOrderVslvoyageID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderVslvoyageID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_READY
                        SaveToDB = True
                        ' A negative lFromType skips linking the new ID to the order bill.
                        If Not (lFromType < 0) Then
                            ' The link runs after the status is already READY. If it fails, the
                            ' row stays inserted, and a second SaveToDB returns True through the
                            ' READY case without retrying the link.
                            If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, CalvoBex.SysConst.SvcIDOrderBillConstants.CONST_OrderVslvoyageID, lBillKey, lOrderVslvoyageID), False) Then
                                strErrorMsg = "关联单据错误!"
                                GoTo L1
                            End If
                        End If
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.CONST_CHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_READY
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Nothing to write, so returning True lets callers save without first checking the
                ' status.
                Case CalvoBex.SysConst.SysObjStatusConstants.CONST_READY
                    SaveToDB = True

                ' Covers NO_CHANGE and any unknown status, and no SQL runs.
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
    ''' Deletes by the given key or the current ID. A negative key fails with a prompt message and,
    ''' unlike the other failures, appends no error text. On success ClearData wipes this object
    ''' even when lKey named a different row than the one loaded.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderVslvoyageID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            strSQL = "Delete SvcOrderVslvoyage Where OrderVslvoyageID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData below sets NEW again, resets the ID to -1 and blanks the data fields.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_NEW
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
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Returns False without changing any field when no row matches. On a match it overwrites every
    ''' data field but leaves the ID and status for the caller. Each column passes through a
    ''' G_objService helper by type: SB_MyTrim for text, DB_MyDate for the two dates and SB_MyVal
    ''' for the three integer types.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        On Error GoTo L0

        Dim bFlag As Boolean = False

        Dim rsTemp As ADODB.Recordset
        rsTemp = G_objService.DB_ExecSelectSQL("Select * From SvcOrderVslvoyage Where OrderVslvoyageID = " & lKey, False)

        If rsTemp.EOF Then
            rsTemp.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        bFlag = True

        strAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("AgentNo").Value)
        strVessleName = G_objService.SB_MyTrim(rsTemp.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsTemp.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsTemp.Fields("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(rsTemp.Fields("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(rsTemp.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rsTemp.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("OrderAgentNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(rsTemp.Fields("AirCarrierCode").Value)
        strMBLCode = G_objService.SB_MyTrim(rsTemp.Fields("MBLCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(rsTemp.Fields("VessleNameC").Value)
        lAirSeaType = G_objService.SB_MyVal(rsTemp.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsTemp.Fields("ImExType").Value)
        lWholePartType = G_objService.SB_MyVal(rsTemp.Fields("WholePartType").Value)
        strVessleNo = G_objService.SB_MyTrim(rsTemp.Fields("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(rsTemp.Fields("VessleCode").Value)
        rsTemp.Close()
        Return bFlag
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The state is tested as a bitmask because ADO can combine adStateOpen with other state
        ' flags. Closing is skipped when the error came before rsTemp was assigned or after it was
        ' already closed.
        If Not rsTemp Is Nothing AndAlso (rsTemp.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Writes every data column from the current fields, not only the edited ones. Text passes
    ''' through SB_FormatSQLString inside single quotes, dates go in as quoted text, such as
    ''' '1900-01-01 00:00:00' for a cleared date, and the three integer types go in unquoted.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderVslvoyage Set "
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "AirCarrierCode='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "MBLCode='" & G_objService.SB_FormatSQLString(strMBLCode) & "',"
        strSQL = strSQL & "VessleNameC='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "AirSeaType=" & lAirSeaType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "WholePartType=" & lWholePartType & ","
        strSQL = strSQL & "VessleNo='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleCode='" & G_objService.SB_FormatSQLString(strVessleCode) & "'"

        ' With ID -1 this clause matches no row. When the object reached CHANGED through a setter
        ' from READY, the ID came from a load or an insert.
        strSQL = strSQL & " Where OrderVslvoyageID=" & lOrderVslvoyageID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the Values list are built in the same order, so a column added to one
    ''' must go at the same position in the other. The ID column is left out because SaveToDB gets
    ''' it back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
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
    ''' Always sets NEW and ID -1. With bCopy True the data fields are kept, which is how CopyFromDB
    ''' turns a loaded row into an unsaved copy. bCopy is ByRef but is never assigned here.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_NEW
        lOrderVslvoyageID = -1
        If Not bCopy Then
            strAgentNo = ""
            strVessleName = ""
            strVoyage = ""
            ' Option Strict Off lets the string convert to a Date at midnight of that day, which
            ' GetInsertSQL writes as '1900-01-01 00:00:00'.
            dtShippingDate = "1900-01-01"
            dtArriveDate = "1900-01-01"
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
        End If
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only READY moves, to CHANGED. NEW stays NEW, so edits before the first save still insert.
    ''' NO_CHANGE stays as it is, and SaveToDB then rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.CONST_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.CONST_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.CONST_READY
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.CONST_CHANGED
            Case CalvoBex.SysConst.SysObjStatusConstants.CONST_NO_CHANGE
        End Select
    End Sub
End Class
