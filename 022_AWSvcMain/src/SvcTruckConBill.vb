' Keeps one row of the SvcTruckConBill table in memory and moves it to and from the database
' through the G_objService connection, which SetService must set before any database call.
' LoadFromDB fills the fields from the row and sets the status to Browse. Each property setter
' that changes a value calls ChangeObjStatus, which moves Browse to Edit. SaveToDB then picks an
' INSERT for New or an UPDATE for Edit from that status. CopyFromDB reuses a loaded row as a New
' object so the next save inserts a copy, and Delete removes a row and resets the fields with
' ClearData.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports ADODB

Public Class SvcTruckConBill
    Inherits SysBaseCargo

    ''' <summary>
    ''' SaveToDB chooses its statement from this value, and ChangeObjStatus moves it from Browse to
    ''' Edit.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants  ' Local copy 
    ''' <summary>
    ''' The failure paths append ErrorToString() to this text rather than replacing it, so messages
    ''' from earlier calls stay at the front until a caller resets ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String   ' Local copy 


    ''' <summary>
    ''' Holds -1 when no row is loaded or after a copy. The positive ID that DB_GetInsertID returns
    ''' is stored here after an insert, and it is the WHERE key for updates and for Delete with no
    ''' argument.
    ''' </summary>
    Private lSvcTruckConBillID As Integer ' Local copy 
    Private lTruckBillID As Integer ' Local copy 
    Private lOrderBillID As Integer ' Local copy 
    Private lConBillID As Integer ' Local copy 
    Private lTruckConBillQty As Integer ' Local copy 
    Private cTruckConBillWt As Decimal ' Local copy 
    Private cTruckConBillVol As Decimal ' Local copy 
    Private lTruckConBillArriQty As Integer ' Local copy 
    Private cTruckConBillArriWt As Decimal ' Local copy 
    Private cTruckConBillArriVol As Decimal ' Local copy 
    Private lTruckConBillStatus As Integer ' Local copy 
    Private dtMakingDate As Date ' Local copy 
    Private strMakingPersonNo As String ' Local copy 

    Public Sub New()
        SetDefaultNew()
    End Sub

    '共使用本接口的组件必须符合接口所定义的Property
    '1.设置服务器
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' When the connection is down, the function returns False and leaves G_objService as it
        ' was.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    '2.得到和设定对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' The status is assigned directly with no check, so a caller can force New or Edit and
            ' choose what the next SaveToDB does.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property


    '3.得到和设定错误信息
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property


    '4.得到和设定属性值
    Public Property SvcTruckConBillID() As Integer
        Get
            SvcTruckConBillID = lSvcTruckConBillID
        End Get
        Set(ByVal Value As Integer)
            ' This setter, unlike the others, does not call ChangeObjStatus, so changing only the
            ' key leaves a Browse object in Browse and SaveToDB then writes nothing.
            lSvcTruckConBillID = Value
        End Set
    End Property


    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ' In Browse this turns the object to Edit; New and Edit stay unchanged.
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillQty() As Integer
        Get
            TruckConBillQty = lTruckConBillQty
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillQty <> Value Then
                lTruckConBillQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillWt() As Decimal
        Get
            TruckConBillWt = cTruckConBillWt
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillWt <> Value Then
                cTruckConBillWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillVol() As Decimal
        Get
            TruckConBillVol = cTruckConBillVol
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillVol <> Value Then
                cTruckConBillVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillArriQty() As Integer
        Get
            TruckConBillArriQty = lTruckConBillArriQty
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillArriQty <> Value Then
                lTruckConBillArriQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillArriWt() As Decimal
        Get
            TruckConBillArriWt = cTruckConBillArriWt
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillArriWt <> Value Then
                cTruckConBillArriWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillArriVol() As Decimal
        Get
            TruckConBillArriVol = cTruckConBillArriVol
        End Get
        Set(ByVal Value As Decimal)
            If cTruckConBillArriVol <> Value Then
                cTruckConBillArriVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TruckConBillStatus() As Integer
        Get
            TruckConBillStatus = lTruckConBillStatus
        End Get
        Set(ByVal Value As Integer)
            If lTruckConBillStatus <> Value Then
                lTruckConBillStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '5.下面六个函数提供和数据库的接口
    '从数据库眼中读取数据，该函数完成实际的查询
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        '出错容错代码
        On Error GoTo L1

        ' With no argument the current key is used; for example, with lSvcTruckConBillID = 57 the
        ' query reads row 57. Only negative keys are rejected, so 0 reaches the query.
        If lKey < 0 Then lKey = lSvcTruckConBillID
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB returns False both for a missing row and for a read error, and both
            ' cases end at L1.
            If LoadDataFromDB(lKey) Then
                lSvcTruckConBillID = lKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set only after the fields are filled, so the loaded values do not turn the
        ' object to Edit.
        lObjStatus = SysObjStatusConstants.SysObjStatusBrowse

        Return bResult

L1:
        ' Any failure wipes the fields through ClearData, so after a failed load the object holds
        ' default values, not the previously loaded row.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lSvcTruckConBillID
        If lKey < 0 Then Return False

        ' Same key already loaded and unchanged: the fields in memory already match the row, so
        ' they are reused without a second read; as on the reload path, the key drops to -1 and
        ' the status to New.
        If lKey = lSvcTruckConBillID And _
           lObjStatus = SysObjStatusConstants.SysObjStatusBrowse Then
            lSvcTruckConBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        ElseIf LoadFromDB(lKey) Then
            lSvcTruckConBillID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            Return False
        End If

    End Function

    '保存数据，该函数完成实际的插入和保存
    Public Function SaveToDB() As Boolean

        '容错代码
        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new row's key, and only a
                    ' value above 0 counts as success. A failed insert leaves its result in the
                    ' key field, since it is assigned before the check.
                    lSvcTruckConBillID = G_objService.DB_GetInsertID(strSQL, False)
                    If lSvcTruckConBillID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusEdit
                    ' The UPDATE targets the row named by lSvcTruckConBillID, so a changed key
                    ' makes the update go to that other row.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusBrowse
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A Browse object has no unsaved changes, so the call succeeds without touching
                ' the database.
                Case SysObjStatusConstants.SysObjStatusBrowse
                    Return True
                ' Reached for Delete or any other status, including the raw 0 that ClearData
                ' stores unless 0 matches New or Edit.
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
        Return False

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '容错代码
        On Error GoTo L1

        If lKey < 0 Then lKey = lSvcTruckConBillID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            Dim strSQL As String

            ' The key is concatenated as a number, and the delete runs for whichever key is given,
            ' even if it differs from the loaded row.
            strSQL = "Delete From SvcTruckConBill Where SvcTruckConBillID= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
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

        ' The fields are cleared after any successful delete, including one for another key. This
        ' sets the key to -1 and overwrites the New status set above with 0.
        ClearData()
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function


    '内部函数,用于完成实际的工作

    '从数据库中读取数据，到各个属性中
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        '容错代码
        On Error GoTo L0

        ' The key is concatenated into the query, and the recordset comes back from
        ' DB_ExecSelectSQL, which the error path below closes if it is still open.
        Dim rs As Recordset = G_objService.DB_ExecSelectSQL( _
            "Select * From SvcTruckConBill Where SvcTruckConBillID = " & lKey, False)
        ' An empty result means no row has this key. False is returned without an error message,
        ' and the fields keep their old values until LoadFromDB clears them.
        If rs.EOF Then
            rs.Close()
            Return False
        End If
        LoadDataFromDB = True

        ' Each column goes through SB_MyVal, DB_MyDate or SB_MyTrim, and Option Strict Off lets
        ' the results convert implicitly to the field types.
        lSvcTruckConBillID = G_objService.SB_MyVal(rs.Fields("SvcTruckConBillID").Value)
        lTruckBillID = G_objService.SB_MyVal(rs.Fields("TruckBillID").Value)
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        lConBillID = G_objService.SB_MyVal(rs.Fields("ConBillID").Value)
        lTruckConBillQty = G_objService.SB_MyVal(rs.Fields("TruckConBillQty").Value)
        cTruckConBillWt = G_objService.SB_MyVal(rs.Fields("TruckConBillWt").Value)
        cTruckConBillVol = G_objService.SB_MyVal(rs.Fields("TruckConBillVol").Value)
        lTruckConBillArriQty = G_objService.SB_MyVal(rs.Fields("TruckConBillArriQty").Value)
        cTruckConBillArriWt = G_objService.SB_MyVal(rs.Fields("TruckConBillArriWt").Value)
        cTruckConBillArriVol = G_objService.SB_MyVal(rs.Fields("TruckConBillArriVol").Value)
        lTruckConBillStatus = G_objService.SB_MyVal(rs.Fields("TruckConBillStatus").Value)
        dtMakingDate = G_objService.DB_MyDate(rs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rs.Fields("MakingPersonNo").Value)
        rs.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The open-state check is there because the error can come after rs.Close or before rs was
        ' assigned.
        If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
        Return False

    End Function

    '产生一条更新语句
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Every column except the key is written from the current fields. For example, with key 12
        ' the statement ends in "Where SvcTruckConBillID=12", so the key must be set before this
        ' runs.
        strSQL = "Update SvcTruckConBill Set "
        strSQL = strSQL & "TruckBillID=" & CStr(lTruckBillID) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "ConBillID=" & CStr(lConBillID) & ","
        strSQL = strSQL & "TruckConBillQty=" & CStr(lTruckConBillQty) & ","
        strSQL = strSQL & "TruckConBillWt=" & CStr(cTruckConBillWt) & ","
        strSQL = strSQL & "TruckConBillVol=" & CStr(cTruckConBillVol) & ","
        strSQL = strSQL & "TruckConBillArriQty=" & CStr(lTruckConBillArriQty) & ","
        strSQL = strSQL & "TruckConBillArriWt=" & CStr(cTruckConBillArriWt) & ","
        strSQL = strSQL & "TruckConBillArriVol=" & CStr(cTruckConBillArriVol) & ","
        strSQL = strSQL & "TruckConBillStatus=" & CStr(lTruckConBillStatus) & ","
        ' The date is written as quoted text in yyyy-MM-dd HH:mm:ss form. MakingPersonNo goes
        ' through SB_FormatSQLString before being quoted, while the numeric columns are
        ' concatenated as written by CStr.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"


        strSQL = strSQL & " Where SvcTruckConBillID=" & CStr(lSvcTruckConBillID)

        GetUpdateSQL = strSQL

    End Function

    '产生一条插入语句
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        ' The key column is left out so the database assigns it, and SaveToDB reads it back
        ' through DB_GetInsertID.
        strSQL = "Insert Into SvcTruckConBill ("

        ' The order of this column list must match the order of the values added below, one for
        ' one.
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "TruckConBillQty,"
        strSQL = strSQL & "TruckConBillWt,"
        strSQL = strSQL & "TruckConBillVol,"
        strSQL = strSQL & "TruckConBillArriQty,"
        strSQL = strSQL & "TruckConBillArriWt,"
        strSQL = strSQL & "TruckConBillArriVol,"
        strSQL = strSQL & "TruckConBillStatus,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo"

        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lTruckBillID) & ","
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(lConBillID) & ","
        strSQL = strSQL & CStr(lTruckConBillQty) & ","
        strSQL = strSQL & CStr(cTruckConBillWt) & ","
        strSQL = strSQL & CStr(cTruckConBillVol) & ","
        strSQL = strSQL & CStr(lTruckConBillArriQty) & ","
        strSQL = strSQL & CStr(cTruckConBillArriWt) & ","
        strSQL = strSQL & CStr(cTruckConBillArriVol) & ","
        strSQL = strSQL & CStr(lTruckConBillStatus) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    '6.清除数据并设定为默认值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Status becomes the raw value 0 rather than a named constant, so the object is in neither
        ' New nor Edit unless 0 is one of them, and setters change it only if 0 is Browse.
        lObjStatus = 0


        ' -1 marks the key and the three links as unset. LoadFromDB, CopyFromDB and Delete treat a
        ' negative key as no key.
        lSvcTruckConBillID = -1

        lTruckBillID = -1

        lOrderBillID = -1

        lConBillID = -1

        lTruckConBillQty = 0

        cTruckConBillWt = 0

        cTruckConBillVol = 0

        lTruckConBillArriQty = 0

        cTruckConBillArriWt = 0

        cTruckConBillArriVol = 0

        lTruckConBillStatus = 0

        ' Under Option Strict Off this string converts implicitly to a Date and acts as the
        ' empty-date value written on save.
        dtMakingDate = "1900-01-01"

        strMakingPersonNo = ""

    End Sub

    '内部函数

    '*.清除所有数据并设置缺省值
    Private Sub SetDefaultNew()


        '清除属性设定
        ClearData()

    End Sub

    '改变对象的状态，一般在调用Property LET语句时被调用
    Private Sub ChangeObjStatus()

        ' Only Browse changes, to Edit. New stays New so it is still inserted, and Edit stays
        ' Edit.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew '新建状态:以后保持新建状态不变
            Case SysObjStatusConstants.SysObjStatusEdit '编辑状态:以后保持编辑状态不变
            Case SysObjStatusConstants.SysObjStatusBrowse
                lObjStatus = SysObjStatusConstants.SysObjStatusEdit '浏览状态:编辑以后进入编辑状态
            Case SysObjStatusConstants.SysObjStatusDelete '删除状态:暂不支持
        End Select

    End Sub

End Class
