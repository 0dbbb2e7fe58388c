' Maps one row of VslSchedulePort, keyed by SchedulePortID, onto an object holding the port's
' dates, type codes, agent, region and order index. Loading, inserting, updating and deleting go
' through the service given to SetService. Data setters move an Open object to Dirty; SaveToDB
' turns New into an INSERT and Dirty into an UPDATE, leaves Open alone, and ends in Open. The key
' is assigned only inside the class, by LoadFromDB, the insert in SaveToDB and ClearData. Failures
' append to ErrorMessage, and each successful write is followed by ExecProcedure with 8, an action
' code and the ScheduleIndex.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports System.Math
Imports System.Data.SqlClient

Public Class  VslSchedulePort
Inherits CalvoBex.SysBaseCargo

'Class VslSchedulePort Define
'2007/08/16 To add,delete,update,getdata
#Region "Class VslSchedulePort DEF"
    'Class VslSchedulePort Define

            Private lObjStatus As SysObjStatusConstants '对象状态
            ''' <summary>
            ''' Failure paths append to this rather than overwrite it; nothing shown resets it
            ''' between calls.
            ''' </summary>
            Private strErrorMsg As String    '最后一次错误信息

            'Attribute Define, And Get Property  
            '11 Attributes 

        Private lSchedulePortID As Integer
        ''' <summary>
        ''' A caller picks a row by passing a key to LoadFromDB, CopyFromDB or Delete. The value is
        ''' -1 while no row is loaded or after a clear.
        ''' </summary>
        Public ReadOnly Property SchedulePortID() As Integer
            Get
                Return lSchedulePortID
            End Get
        End Property
        Private lScheduleIndex As Integer
        Public Property ScheduleIndex() As Integer
            Get
                Return lScheduleIndex
            End Get
            Set(ByVal Value As Integer)
                ' Every setter follows this pattern. For example, after loading a row with
                ' DirectType 1, setting DirectType to 1 changes nothing, while setting it to 2
                ' makes the status Dirty.
                If lScheduleIndex<>Value Then 
                    lScheduleIndex= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private strDischargePortNo As String
        Public Property DischargePortNo() As String
            Get
                Return strDischargePortNo
            End Get
            Set(ByVal Value As String)
                If strDischargePortNo<>Value Then 
                    strDischargePortNo= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        ''' <summary>
        ''' ReachDate and LeaveDate both default to 1900-01-01 and are written to SQL in quotes as
        ''' yyyy-MM-dd HH:mm:ss.
        ''' </summary>
        Private dtReachDate As Date
        Public Property ReachDate() As Date
            Get
                Return dtReachDate
            End Get
            Set(ByVal Value As Date)
                If dtReachDate<>Value Then 
                    dtReachDate= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private lDirectType As Integer
        Public Property DirectType() As Integer
            Get
                Return lDirectType
            End Get
            Set(ByVal Value As Integer)
                If lDirectType<>Value Then 
                    lDirectType= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        'PortNote is  Note of Port
        Private strPortNote As String
        Public Property PortNote() As String
            Get
                Return strPortNote
            End Get
            Set(ByVal Value As String)
                If strPortNote<>Value Then 
                    strPortNote= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        '1='Reach and Leave Port',2='Reach Port only ',3='Leave Port only'
        Private lPortType As Integer
        Public Property PortType() As Integer
            Get
                Return lPortType
            End Get
            Set(ByVal Value As Integer)
                If lPortType<>Value Then 
                    lPortType= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        '0 or Null =None,1=Laden,2=Ballast
        Private lSchedulePortType As Integer
        Public Property SchedulePortType() As Integer
            Get
                Return lSchedulePortType
            End Get
            Set(ByVal Value As Integer)
                If lSchedulePortType<>Value Then 
                    lSchedulePortType= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private strAgentNo As String
        Public Property AgentNo() As String
            Get
                Return strAgentNo
            End Get
            Set(ByVal Value As String)
                If strAgentNo<>Value Then 
                    strAgentNo= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private dtLeaveDate As Date
        Public Property LeaveDate() As Date
            Get
                Return dtLeaveDate
            End Get
            Set(ByVal Value As Date)
                If dtLeaveDate<>Value Then 
                    dtLeaveDate= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        'PortRegion
        Private strPortRegionNo As String
        Public Property PortRegionNo() As String
            Get
                Return strPortRegionNo
            End Get
            Set(ByVal Value As String)
                If strPortRegionNo<>Value Then 
                    strPortRegionNo= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        'Add OrderIdx
        Private lOrderIdx As Integer
        Public Property OrderIdx() As Integer
            Get
                Return lOrderIdx
            End Get
            Set(ByVal Value As Integer)
                If lOrderIdx<>Value Then 
                    lOrderIdx= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The parameter is never reassigned, so ByRef leaves the caller's variable as it was. When the
    ''' service is not connected, this returns False and G_objService keeps its previous value.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
#End Region

'Class VslSchedulePort Status
#Region "Class VslSchedulePort Status"
    ''' <summary>
    ''' Any status other than New is stored without touching the fields or the database. Setting
    ''' Dirty, for example, makes the next SaveToDB run an UPDATE for the current ID.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
            Get
                ObjStatus = lObjStatus
            End Get
            Set(ByVal Value As SysObjStatusConstants)
                ' Assigning New wipes every field and sets the ID to -1. Assigning the current
                ' status does nothing.
                If lObjStatus <> Value Then 
                    ChangeObjStatus()
                    lObjStatus = Value
                    If lObjStatus = SysObjStatusConstants.lObjStatusNew Then
                        Call SetDefaultNew()
                    End If
                End If
            End Set
        End Property

        Public ReadOnly Property ErrorMessage() As String
            Get
                ErrorMessage = strErrorMsg
            End Get
        End Property
#End Region

'Class VslSchedulePort Define
'2007/08/16 To add,delete,update,getdata
#Region "Class VslSchedulePort DATA Operation"
    ''' <summary>
    ''' The key defaults to the current SchedulePortID, and a negative key returns False without
    ''' clearing anything. A missing row, a lost connection or a runtime error all end in ClearData,
    ''' so the object is New with ID -1. Only success reaches the Open status below.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bOK As Boolean
        If lKey < 0 Then lKey = lSchedulePortID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            bOK = LoadDataFromDB(lKey)
            If bOK = True Then
                lSchedulePortID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.lObjStatusOpen '数据库记录打开状态
        Exit Function
L1:
        ClearData() '出错清除对象数据
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Unlike a plain reload, SchedulePortID still holds the source key afterwards while the status
    ''' is New. SaveToDB then inserts a new row and replaces the ID with the returned key, leaving
    ''' the source row untouched. When lKey already names the loaded, unchanged row, nothing is read
    ''' again.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lSchedulePortID
        If lKey < 0 Then Return False

        If lKey = lSchedulePortID And lObjStatus = SysObjStatusConstants.lObjStatusOpen Then
            lObjStatus = SysObjStatusConstants.lObjStatusNew '新的记录状态
            Return True
        End If
        If LoadFromDB(lKey) Then
            lObjStatus = SysObjStatusConstants.lObjStatusNew '新的记录状态
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' For example, set PortType to 3 on a row loaded as ID 7: the status goes from Open to Dirty,
    ''' the UPDATE is written for ID 7, and the object returns to Open. Saving an Open object issues
    ''' no statement and returns True. Status None reaches Case Else and fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bOK As Boolean

        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.lObjStatusNew
                    strSQL = GetInsertSQL()
                    ' SchedulePortID is not inserted; the key comes back from this call, and a
                    ' value of 0 or less counts as a failed insert.
                    lSchedulePortID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSchedulePortID > 0 Then
                        lObjStatus = SysObjStatusConstants.lObjStatusOpen '数据库记录打开状态
                        bOK = True
                        'Add Mapi Schedule
                            Call ExecProcedure(G_objService, 8, 0, lScheduleIndex, 0, "", "")
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.lObjStatusDirty
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                         lObjStatus = SysObjStatusConstants.lObjStatusOpen '数据库记录打开状态
                        bOK = True
                        ' Action code 1 follows an update, 0 an insert and 2 a delete, each with
                        ' the current ScheduleIndex.
                        Call ExecProcedure(G_objService, 8, 1, lScheduleIndex, 0, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.lObjStatusOpen
                    bOK = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bOK
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function


    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bOK As Boolean, strSQL As String
        If lKey < 0 Then lKey = lSchedulePortID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' The load only fills ScheduleIndex for the procedure call below, and its result is
            ' not checked. If it fails, ClearData sets the index to 0 and the check below skips
            ' the call, yet the delete still runs.
            LoadFromDB(lKey)

            strSQL = "Delete VslSchedulePort Where SchedulePortID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                 lObjStatus = SysObjStatusConstants.lObjStatusNew
                bOK = True
                'Add Mapi Schedule
                If lScheduleIndex>0 Then
                    Call ExecProcedure(G_objService, 8, 2, lScheduleIndex, 0, "", "")
                End If
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful delete, so the object is left New with ID -1.
        ClearData() '清除对象数据
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function
#End Region

'Class VslSchedulePort Define
'2007/08/16 To add,delete,update,getdata
#Region "Class VslSchedulePort DATA Load And store Method"
    ''' <summary>
    ''' Copies all eleven data columns through SB_MyVal, SB_MyTrim and DB_MyDate. When no row
    ''' matches, it returns False with the fields unchanged, and an error closes a still-open
    ''' recordset. The ID and the status are left to LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim objRs As ADODB.Recordset
        Dim bNoRecord As Boolean
        Dim strSQL As String

        strSQL = "Select * From VslSchedulePort Where SchedulePortID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

        If objRs.EOF Then
            LoadDataFromDB = bNoRecord
            objRs.Close()
            Exit Function
        End If

        lScheduleIndex = G_objService.SB_MyVal(objRs.Fields("ScheduleIndex").Value)
        strDischargePortNo = G_objService.SB_MyTrim(objRs.Fields("DischargePortNo").Value)
        dtReachDate = G_objService.DB_MyDate(objRs.Fields("ReachDate").Value)
        lDirectType = G_objService.SB_MyVal(objRs.Fields("DirectType").Value)
        strPortNote = G_objService.SB_MyTrim(objRs.Fields("PortNote").Value)
        lPortType = G_objService.SB_MyVal(objRs.Fields("PortType").Value)
        lSchedulePortType = G_objService.SB_MyVal(objRs.Fields("SchedulePortType").Value)
        strAgentNo = G_objService.SB_MyTrim(objRs.Fields("AgentNo").Value)
        dtLeaveDate = G_objService.DB_MyDate(objRs.Fields("LeaveDate").Value)
        strPortRegionNo = G_objService.SB_MyTrim(objRs.Fields("PortRegionNo").Value)
        lOrderIdx = G_objService.SB_MyVal(objRs.Fields("OrderIdx").Value)
        objRs.Close()
        LoadDataFromDB = True
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Numbers go in unquoted, while strings pass through SB_FormatSQLString and are quoted. For ID
    ''' 7 with PortType 2 and OrderIdx 3, the text contains "PortType=2," and ends "OrderIdx=3 Where
    ''' SchedulePortID=7".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslSchedulePort Set "
        strSQL = strSQL & "ScheduleIndex=" & lScheduleIndex & ","
        strSQL = strSQL & "DischargePortNo='" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL & "ReachDate='" & Format(dtReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DirectType=" & lDirectType & ","
        strSQL = strSQL & "PortNote='" & G_objService.SB_FormatSQLString(strPortNote) & "',"
        strSQL = strSQL & "PortType=" & lPortType & ","
        strSQL = strSQL & "SchedulePortType=" & lSchedulePortType & ","
        strSQL = strSQL & "AgentNo='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "LeaveDate='" & Format(dtLeaveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ""
        strSQL = strSQL & " Where SchedulePortID=" & lSchedulePortID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The eleven columns and their values are appended in the same order, so a new field has to go
    ''' into both lists at the same position, and also into GetUpdateSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String 
        Dim strSQL As String
        strSQL = "Insert Into VslSchedulePort ("
        strSQL = strSQL + "ScheduleIndex,"
        strSQL = strSQL + "DischargePortNo,"
        strSQL = strSQL + "ReachDate,"
        strSQL = strSQL + "DirectType,"
        strSQL = strSQL + "PortNote,"
        strSQL = strSQL + "PortType,"
        strSQL = strSQL + "SchedulePortType,"
        strSQL = strSQL + "AgentNo,"
        strSQL = strSQL + "LeaveDate,"
        strSQL = strSQL + "PortRegionNo,"
        strSQL = strSQL + "OrderIdx"
        strSQL = strSQL + ") Values("
        strSQL = strSQL & lScheduleIndex & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strDischargePortNo) & "',"
        strSQL = strSQL + "'" & Format(dtReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lDirectType & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPortNote) & "',"
        strSQL = strSQL & lPortType & ","
        strSQL = strSQL & lSchedulePortType & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL + "'" & Format(dtLeaveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & lOrderIdx & ""
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function
#End Region

'Class VslSchedulePort Define
'Private and Public method
#Region "Class VslSchedulePort Status Method"
    ''' <summary>
    ''' Called by the constructor, by the ObjStatus setter when New is assigned, after a failed load
    ''' and after a successful delete.
    ''' </summary>
    Private Sub ClearData()
        lObjStatus = SysObjStatusConstants.lObjStatusNew
        lSchedulePortID = -1
        lScheduleIndex = 0
        strDischargePortNo = ""
        dtReachDate = CDate("1900-01-01")
        lDirectType = 0
        strPortNote = ""
        lPortType = 0
        lSchedulePortType = 0
        strAgentNo = ""
        dtLeaveDate = CDate("1900-01-01")
        strPortRegionNo = ""
        lOrderIdx = 0
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Open becomes Dirty; New stays New so that a changed new record is still inserted. None
    ''' is left as is, and SaveToDB rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.lObjStatusNew
                'Do Nothing
            Case SysObjStatusConstants.lObjStatusDirty
                'Do Nothing
            Case SysObjStatusConstants.lObjStatusOpen
                lObjStatus = SysObjStatusConstants.lObjStatusDirty
            Case SysObjStatusConstants.lObjStatusNone
                'do nothing
        End Select
    End Sub
#End Region
End Class
