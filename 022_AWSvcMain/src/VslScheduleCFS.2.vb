' Maps one row of the VslScheduleCFS table, keyed by ScheduleCFSID, onto an object that loads,
' inserts, updates and deletes that row through the service handed to SetService. Each data setter
' moves an Open object to Dirty. SaveToDB uses that status to choose an INSERT for New, an UPDATE
' for Dirty or no statement for Open, and returns to Open on success. LoadFromDB sets Open, while
' a failed load resets the fields to New with ID -1. After each successful insert, update or
' delete, ExecProcedure is called with 8, an action code of 0, 1 or 2, and the ScheduleIndex.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports System.Math
Imports System.Data.SqlClient

Public Class  VslScheduleCFS
Inherits CalvoBex.SysBaseCargo

'Class VslScheduleCFS Define
'2007/08/21 To add,delete,update,getdata
#Region "Class VslScheduleCFS DEF"
    'Class VslScheduleCFS Define

            Private lObjStatus As SysObjStatusConstants '对象状态
            ''' <summary>
            ''' Each failure path appends to this text rather than replacing it, and nothing here
            ''' resets it, so ErrorMessage can hold messages from several failed calls.
            ''' </summary>
            Private strErrorMsg As String    '最后一次错误信息

            'Attribute Define, And Get Property  
        Private lScheduleCFSID As Integer
        ''' <summary>
        ''' Unlike the other properties, assigning the key does not call ChangeObjStatus, so the
        ''' status stays as it is. LoadFromDB() and Delete() with no argument use this value as
        ''' their key.
        ''' </summary>
        Public Property ScheduleCFSID() As Integer
            Get
                Return lScheduleCFSID
            End Get
            Set(ByVal Value As Integer)
                lScheduleCFSID= Value
            End Set
        End Property
        Private lScheduleIndex As Integer
        Public Property ScheduleIndex() As Integer
            Get
                Return lScheduleIndex
            End Get
            Set(ByVal Value As Integer)
                ' An equal value is ignored, so re-setting a loaded field to what it already holds
                ' keeps the object Open, and SaveToDB then issues no UPDATE.
                If lScheduleIndex<>Value Then 
                    lScheduleIndex= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private strStockCompanyNo As String
        Public Property StockCompanyNo() As String
            Get
                Return strStockCompanyNo
            End Get
            Set(ByVal Value As String)
                If strStockCompanyNo<>Value Then 
                    strStockCompanyNo= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private dtStockCutDate As Date
        Public Property StockCutDate() As Date
            Get
                Return dtStockCutDate
            End Get
            Set(ByVal Value As Date)
                If dtStockCutDate<>Value Then 
                    dtStockCutDate= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property
        Private strStockCutTime As String
        Public Property StockCutTime() As String
            Get
                Return strStockCutTime
            End Get
            Set(ByVal Value As String)
                If strStockCutTime<>Value Then 
                    strStockCutTime= Value
                    ChangeObjStatus()
                End If
            End Set
        End Property

    ''' <summary>
    ''' Starts as a New record with ID -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only while it reports a connection; otherwise it returns False and
    ''' G_objService keeps whatever it held. Load, save and delete all call through G_objService, so
    ''' this has to succeed first.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
#End Region

'Class VslScheduleCFS Status
#Region "Class VslScheduleCFS Status"
    ''' <summary>
    ''' The status is stored directly, without touching the fields. Setting Dirty makes the next
    ''' SaveToDB run an UPDATE for the current ID, and setting New makes it insert.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
            Get
                ObjStatus = lObjStatus
            End Get
            Set(ByVal Value As SysObjStatusConstants)
                If lObjStatus <> Value Then 
                    lObjStatus = Value
                End If
            End Set
        End Property

        Public ReadOnly Property ErrorMessage() As String
            Get
                ErrorMessage = strErrorMsg
            End Get
        End Property
#End Region

'Class VslScheduleCFS Define
'2007/08/21 To add,delete,update,getdata
#Region "Class VslScheduleCFS DATA Operation"
    ''' <summary>
    ''' Reads the row for lKey, or for the current ScheduleCFSID when lKey is omitted or negative. A
    ''' negative key returns False at once, without clearing anything or setting ErrorMessage. For
    ''' example, a fresh object (ID -1) calling LoadFromDB() just returns False. Every other
    ''' failure, including a missing row, clears the object back to New with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bOK As Boolean
        If lKey < 0 Then lKey = lScheduleCFSID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect = True Then
            bOK = LoadDataFromDB(lKey)
            If bOK = True Then
                lScheduleCFSID = lKey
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
        ClearData(False) '出错清除对象数据
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template. The fields stay loaded, but the object becomes New with
    ''' ID -1, so the next SaveToDB inserts a copy under a new key and leaves the source row alone.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lScheduleCFSID
        If lKey < 0 Then Return False

        ' The row is already loaded and unchanged, so it is not read again. As on the reload
        ' path, the ID drops to -1.
        If lKey = lScheduleCFSID And lObjStatus = SysObjStatusConstants.lObjStatusOpen Then
            lScheduleCFSID = -1
            lObjStatus = SysObjStatusConstants.lObjStatusNew '新的记录状态
            Return True
        End If
        If LoadFromDB(lKey) Then
            lScheduleCFSID = -1
            lObjStatus = SysObjStatusConstants.lObjStatusNew '新的记录状态
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Acts on lObjStatus, and any status other than New, Dirty or Open fails. For example, load ID
    ''' 5 and change ScheduleIndex from 3 to 4: the status goes from Open to Dirty, SaveToDB runs
    ''' the UPDATE for ID 5, and the object is Open again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bOK As Boolean

        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysObjStatusConstants.lObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The key column is not part of the INSERT; the new ID comes back from this
                    ' call, and a value of 0 or less counts as a failed insert.
                    lScheduleCFSID = G_objService.DB_GetInsertID(strSQL, False)
                    If lScheduleCFSID > 0 Then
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
                        ' Action code 1 follows an update, just as 0 follows an insert and 2 a
                        ' delete; each call passes the current ScheduleIndex.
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


    ''' <summary>
    ''' The row is loaded first only so that its ScheduleIndex is known for ExecProcedure, and the
    ''' load's result is not checked. If the load fails, the index is cleared to 0, so the delete
    ''' still runs but the procedure call is skipped. On success the object ends up cleared to New
    ''' with ID -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        Dim bOK As Boolean, strSQL As String
        If lKey < 0 Then lKey = lScheduleCFSID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            LoadFromDB(lKey)

            strSQL = "Delete From VslScheduleCFS Where ScheduleCFSID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                 lObjStatus = SysObjStatusConstants.lObjStatusNew
                bOK = True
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
        ClearData(False) '清除对象数据
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function
#End Region

'Class VslScheduleCFS Define
'2007/08/21 To add,delete,update,getdata
#Region "Class VslScheduleCFS DATA Load And store Method"
    ''' <summary>
    ''' Copies the four columns through SB_MyVal, SB_MyTrim and DB_MyDate. When no row matches, it
    ''' returns False with the fields unchanged. On an error it closes the recordset if it is still
    ''' open. It sets neither the ID nor the status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRs As ADODB.Recordset
        Dim bNoRecord As Boolean
        Dim strSQL As String
        strSQL = "Select * From VslScheduleCFS Where ScheduleCFSID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF Then
            LoadDataFromDB = bNoRecord
            objRs.Close()
            Exit Function
        End If
        lScheduleIndex = G_objService.SB_MyVal(objRs.Fields("ScheduleIndex").Value)
        strStockCompanyNo = G_objService.SB_MyTrim(objRs.Fields("StockCompanyNo").Value)
        dtStockCutDate = G_objService.DB_MyDate(objRs.Fields("StockCutDate").Value)
        strStockCutTime = G_objService.SB_MyTrim(objRs.Fields("StockCutTime").Value)
        objRs.Close()
        LoadDataFromDB = True
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Strings pass through SB_FormatSQLString, and the date is written in quotes as yyyy-MM-dd
    ''' HH:mm:ss. For ScheduleIndex 12 and ID 5, the text starts "Update VslScheduleCFS Set
    ''' ScheduleIndex=12," and ends " Where ScheduleCFSID=5".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update VslScheduleCFS Set "
        strSQL = strSQL & "ScheduleIndex=" & lScheduleIndex & ","
        strSQL = strSQL & "StockCompanyNo='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL & "StockCutDate='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StockCutTime='" & G_objService.SB_FormatSQLString(strStockCutTime) & "'"
        strSQL = strSQL & " Where ScheduleCFSID=" & lScheduleCFSID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list are built in the same order. A new column has to go into
    ''' both, and into GetUpdateSQL, LoadDataFromDB and ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into VslScheduleCFS ("
        strSQL = strSQL + "ScheduleIndex,"
        strSQL = strSQL + "StockCompanyNo,"
        strSQL = strSQL + "StockCutDate,"
        strSQL = strSQL + "StockCutTime"
        strSQL = strSQL + ") Values("
        strSQL = strSQL & lScheduleIndex & ","
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
        strSQL = strSQL + "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL + "'" & G_objService.SB_FormatSQLString(strStockCutTime) & "'"
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL
    End Function
#End Region

'Class VslScheduleCFS Define
'Private and Public method
#Region "Class VslScheduleCFS Status Method"
    ''' <summary>
    ''' Used by the constructor, by failed loads and after a successful delete. The date default is
    ''' 1900-01-01.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.lObjStatusNew
        lScheduleCFSID = -1
        lScheduleIndex = 0
        strStockCompanyNo = ""
        dtStockCutDate = CDate("1900-01-01")
        strStockCutTime = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only Open becomes Dirty. New stays New, so a changed new record is still inserted rather
    ''' than updated.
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
