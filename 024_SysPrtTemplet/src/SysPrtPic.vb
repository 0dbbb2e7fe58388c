' Maps one row of the SysPrtPic table onto an object: the column values sit in private fields
' behind property setters, and LoadFromDB, SaveToDB and Delete move them to and from the database
' through the service in G_objService. lObjStatus tracks the object's state. ClearData sets it to
' ToDB, a successful LoadFromDB sets OnDB, and a setter that really changes a value moves OnDB to
' ToDBChg through ChangeObjStatus. SaveToDB reads that status to choose between an INSERT from
' GetInsertSQL, an UPDATE from GetUpdateSQL, or no write. Failures never raise to the caller; each
' public database method returns False and leaves its text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

Public Class SysPrtPic
    Inherits SysBaseCargo

    '*******
    '系统打印图片表
    '*******
    Dim lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Cleared at the start of LoadFromDB, SaveToDB and Delete, and then built up by appending.
    ''' ClearData does not touch it, so the text survives the reset that follows a failed load.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' -1 marks an object with no row yet. ClearData and CopyFromDB set it, and the insert branch
    ''' of SaveToDB replaces it with the id returned by DB_GetInsertID.
    ''' </summary>
    Dim lSysPrtPicID As Integer
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim strDepartmentNo As String
    Dim strPrtInitFileName As String
    Dim strPrtPicFileName As String
    Dim lOrderIdx As Integer
    Dim lValidFlag As Integer
    Dim strPrtPicNote As String
    Dim lLockFlag As Integer
    Dim lPrtPicType As Integer
    Dim lPrtPicStatus As Integer
    Dim strPrtPicDesc As String
    ''' <summary>
    ''' Delete refuses any row whose stored value is 0. ClearData starts new objects at 1, so a new
    ''' row can be deleted unless this is changed.
    ''' </summary>
    Dim lEditFlag As Integer

    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' When objSvc is not connected, the previously stored service is kept and False is returned,
    ''' so a disconnected server is never stored here.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Assigns the status directly, bypassing the ChangeObjStatus rules, so a caller can force
    ''' which branch SaveToDB takes.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysConst.SysObjStatusConstants)
            If lObjStatus = value Then
                ' do nothing
            Else
                lObjStatus = value
            End If
        End Set
    End Property
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal value As String)
            strErrorMsg = value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the column setters, changing the id leaves lObjStatus alone. The UPDATE from
    ''' GetUpdateSQL uses whatever id is set here in its WHERE clause.
    ''' </summary>
    Public Property SysPrtPicID() As Integer
        Get
            SysPrtPicID = lSysPrtPicID
        End Get
        Set(ByVal value As Integer)
            lSysPrtPicID = value
        End Set
    End Property
    ''' <summary>
    ''' Every column setter follows this pattern. Assigning an equal value does nothing, and only a
    ''' real change calls ChangeObjStatus, so a loaded object stays OnDB until some value differs.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal value As Date)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtInitFileName() As String
        Get
            PrtInitFileName = strPrtInitFileName
        End Get
        Set(ByVal value As String)
            If strPrtInitFileName <> value Then
                strPrtInitFileName = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtPicFileName() As String
        Get
            PrtPicFileName = strPrtPicFileName
        End Get
        Set(ByVal value As String)
            If strPrtPicFileName <> value Then
                strPrtPicFileName = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal value As Integer)
            If lOrderIdx <> value Then
                lOrderIdx = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal value As Integer)
            If lValidFlag <> value Then
                lValidFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtPicNote() As String
        Get
            PrtPicNote = strPrtPicNote
        End Get
        Set(ByVal value As String)
            If strPrtPicNote <> value Then
                strPrtPicNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LockFlag() As Integer
        Get
            LockFlag = lLockFlag
        End Get
        Set(ByVal value As Integer)
            If lLockFlag <> value Then
                lLockFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtPicType() As Integer
        Get
            PrtPicType = lPrtPicType
        End Get
        Set(ByVal value As Integer)
            If lPrtPicType <> value Then
                lPrtPicType = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtPicStatus() As Integer
        Get
            PrtPicStatus = lPrtPicStatus
        End Get
        Set(ByVal value As Integer)
            If lPrtPicStatus <> value Then
                lPrtPicStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrtPicDesc() As String
        Get
            PrtPicDesc = strPrtPicDesc
        End Get
        Set(ByVal value As String)
            If strPrtPicDesc <> value Then
                strPrtPicDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property EditFlag() As Integer
        Get
            EditFlag = lEditFlag
        End Get
        Set(ByVal value As Integer)
            If lEditFlag <> value Then
                lEditFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative lKey falls back to the current id. If that is negative too, as the -1 of a new
    ''' object is, the function returns False at once with ErrorMessage empty. Key 0 is not
    ''' negative, so it is queried like any other key.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        strErrorMsg = ""
        If lKey < 0 Then lKey = lSysPrtPicID
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lSysPrtPicID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only a successful load reaches this line and marks the object OnDB.
        lObjStatus = SysConst.SysObjStatusConstants.OnDB
        Exit Function
' Every failure clears all fields, so a failed load leaves a blank object with id -1 in place of
' the earlier data. The message built so far is kept, including any text appended by
' LoadDataFromDB, and ErrorToString() is added to it.
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Keeps the field values but puts the object into the ToDB status that ClearData gives a new
    ''' object. For the object's own id while it is OnDB, nothing is read again. Any other key loads
    ''' that row first and then resets the id to -1. Example: after loading id 7, CopyFromDB(7)
    ''' queries nothing and keeps id 7, while CopyFromDB(9) loads row 9 and ends with id -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bOK As Boolean
        If lKey < 0 Then lKey = lSysPrtPicID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        If lKey = lSysPrtPicID And lObjStatus = SysConst.SysObjStatusConstants.OnDB Then
            lObjStatus = SysConst.SysObjStatusConstants.ToDB
            CopyFromDB = True
        Else
            bOK = LoadFromDB(lKey)
            If bOK Then
                lSysPrtPicID = -1
                lObjStatus = SysConst.SysObjStatusConstants.ToDB
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' The status decides the statement. Case 0 runs GetInsertSQL and takes the new id from
    ''' DB_GetInsertID, and case 2 runs GetUpdateSQL keyed on the current id. Case 1 writes nothing
    ''' but still returns True, and any other value is an error. After either write the status
    ''' becomes 1, so a second call with no changes in between writes nothing.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        strErrorMsg = ""
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case 0
                    strSQL = GetInsertSQL()
                    lSysPrtPicID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An id of 0 or below from DB_GetInsertID is reported as a failed insert.
                    If lSysPrtPicID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case 2
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = 1
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case 1
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
' Unlike LoadFromDB, a failed save does not clear the fields, and lObjStatus changes only on
' success.
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Loads the row first, which replaces whatever this object held with the row for lKey, and
    ''' refuses when that row's EditFlag is 0. A negative key with no id, a failed load, that
    ''' refusal or a failed delete all return False with a message.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1
        strErrorMsg = ""
        Dim strSQL As String

        If lKey < 0 Then
            lKey = lSysPrtPicID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' A failed LoadFromDB has already cleared the fields, and its message is replaced with
        ' this one.
        If Not LoadFromDB(lKey) Then
            strErrorMsg = "装载数据错误!"
            Exit Function
        End If
        If lEditFlag = 0 Then
            strErrorMsg = "只读图片，不可删除!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysPrtPic Where SysPrtPicID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = 0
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

        ' ClearData runs last, so a successful delete ends with a blank object whose status is
        ' ToDB and whose id is -1, not the 0 set above.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function
    ''' <summary>
    ''' Fills the fields from the row matching lKey. Numbers pass through SB_MyVal and CInt, text
    ''' through SB_MyTrim, and the date through DB_MyDate. When no row matches it returns False and
    ''' leaves the fields as they were. On an error it appends the error text and closes the
    ''' recordset if it is still open. lObjStatus is left for LoadFromDB to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim objRs As Recordset
        Dim strSQL As String

        strSQL = "Select * From SysPrtPic Where SysPrtPicID = " & lKey
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRs.EOF Then
            LoadDataFromDB = True
            lSysPrtPicID = CInt(G_objService.SB_MyVal(objRs.Fields("SysPrtPicID").Value))
            dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
            strPrtInitFileName = G_objService.SB_MyTrim(objRs.Fields("PrtInitFileName").Value)
            strPrtPicFileName = G_objService.SB_MyTrim(objRs.Fields("PrtPicFileName").Value)
            lOrderIdx = CInt(G_objService.SB_MyVal(objRs.Fields("OrderIdx").Value))
            lValidFlag = CInt(G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value))
            strPrtPicNote = G_objService.SB_MyTrim(objRs.Fields("PrtPicNote").Value)
            lLockFlag = CInt(G_objService.SB_MyVal(objRs.Fields("LockFlag").Value))
            lPrtPicType = CInt(G_objService.SB_MyVal(objRs.Fields("PrtPicType").Value))
            lPrtPicStatus = CInt(G_objService.SB_MyVal(objRs.Fields("PrtPicStatus").Value))
            strPrtPicDesc = G_objService.SB_MyTrim(objRs.Fields("PrtPicDesc").Value)
            lEditFlag = CInt(G_objService.SB_MyVal(objRs.Fields("EditFlag").Value))
        Else
            LoadDataFromDB = False
        End If

        objRs.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing Then
            If objRs.State <> ObjectStateEnum.adStateClosed Then objRs.Close()
        End If
        LoadDataFromDB = False

    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes thirteen columns from the current fields, keyed on
    ''' lSysPrtPicID. Text goes through SB_FormatSQLString inside single quotes, integers are
    ''' written bare, and MakingDate as yyyy-MM-dd HH:mm:ss. Example: with id 12, OrderIdx 3 and
    ''' LockFlag 0 the string holds ...OrderIdx=3,...LockFlag=0,... Where SysPrtPicID=12.
    ''' </summary>
    Friend Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update SysPrtPic Set "
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "PrtInitFileName='" & G_objService.SB_FormatSQLString(strPrtInitFileName) & "',"
        strSQL = strSQL & "PrtPicFileName='" & G_objService.SB_FormatSQLString(strPrtPicFileName) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "PrtPicNote='" & G_objService.SB_FormatSQLString(strPrtPicNote) & "',"
        strSQL = strSQL & "LockFlag=" & lLockFlag & ","
        strSQL = strSQL & "PrtPicType=" & lPrtPicType & ","
        strSQL = strSQL & "PrtPicStatus=" & lPrtPicStatus & ","
        strSQL = strSQL & "PrtPicDesc='" & G_objService.SB_FormatSQLString(strPrtPicDesc) & "',"
        strSQL = strSQL & "EditFlag=" & lEditFlag & ""
        strSQL = strSQL & " Where SysPrtPicID=" & lSysPrtPicID

        Return strSQL

    End Function
    ''' <summary>
    ''' Lists the same thirteen columns and then their values in the same order, quoted and
    ''' formatted as in GetUpdateSQL. A new column has to go into both lists at matching positions.
    ''' SysPrtPicID is left out because SaveToDB takes it back from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL1, strSQL2 As String

        strSQL1 = "Insert Into SysPrtPic ("
        strSQL1 = strSQL1 & "MakingDate,"
        strSQL1 = strSQL1 & "MakingPersonNo,"
        strSQL1 = strSQL1 & "DepartmentNo,"
        strSQL1 = strSQL1 & "PrtInitFileName,"
        strSQL1 = strSQL1 & "PrtPicFileName,"
        strSQL1 = strSQL1 & "OrderIdx,"
        strSQL1 = strSQL1 & "ValidFlag,"
        strSQL1 = strSQL1 & "PrtPicNote,"
        strSQL1 = strSQL1 & "LockFlag,"
        strSQL1 = strSQL1 & "PrtPicType,"
        strSQL1 = strSQL1 & "PrtPicStatus,"
        strSQL1 = strSQL1 & "PrtPicDesc,"
        strSQL1 = strSQL1 & "EditFlag"
        strSQL1 = strSQL1 & ") Values("

        strSQL2 = "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strPrtInitFileName) & "',"
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strPrtPicFileName) & "',"
        strSQL2 = strSQL2 & lOrderIdx & ","
        strSQL2 = strSQL2 & lValidFlag & ","
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strPrtPicNote) & "',"
        strSQL2 = strSQL2 & lLockFlag & ","
        strSQL2 = strSQL2 & lPrtPicType & ","
        strSQL2 = strSQL2 & lPrtPicStatus & ","
        strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strPrtPicDesc) & "',"
        strSQL2 = strSQL2 & lEditFlag & ""

        Return strSQL1 & strSQL2 & ")"

    End Function
    ''' <summary>
    ''' Resets every field to the values a new object starts with, including status ToDB and id -1.
    ''' Because Option Strict is Off, the date string is converted to a Date of 1 January 1900.
    ''' strErrorMsg is left as it is.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.ToDB
        lSysPrtPicID = -1
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strDepartmentNo = ""
        strPrtInitFileName = ""
        strPrtPicFileName = ""
        lOrderIdx = 0
        lValidFlag = 0
        strPrtPicNote = ""
        lLockFlag = 0
        lPrtPicType = 0
        lPrtPicStatus = 0
        strPrtPicDesc = ""
        lEditFlag = 1

    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only an OnDB object becomes ToDBChg. ToDB, ToDBChg, ToDBDel and any other value keep their
    ''' status, so editing an object that was never saved does not change its status.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.ToDB
            Case SysConst.SysObjStatusConstants.ToDBChg
            Case SysConst.SysObjStatusConstants.OnDB
                lObjStatus = SysConst.SysObjStatusConstants.ToDBChg
            Case SysConst.SysObjStatusConstants.ToDBDel
        End Select

    End Sub

End Class
