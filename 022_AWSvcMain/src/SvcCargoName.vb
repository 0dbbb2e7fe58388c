Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports AWConManage

''' <summary>
''' Holds one TsCargoName row in memory and keeps lObjStatus in step with it. Loading sets sysLoad,
''' a real property change moves sysLoad to sysChange, and SaveToDB chooses insert or update from
''' that status. SetService must succeed before any database method, because they all go through
''' g_objService.
''' </summary>
Public Class SvcCargoName
    Inherits SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: sysNew inserts, sysChange updates, sysLoad writes nothing, and any other
    ''' value is rejected as an error.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text is appended here, never replaced, so after several failed calls it holds every
    ''' message in order; callers read it through ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    '************************************************************************
    '*                          Property                                    *
    '************************************************************************

    Private lCargoNameID As Integer
    ''' <summary>
    ''' Text columns of TsCargoName, one field per column. Each is filled by LoadDataFromDB and
    ''' written by both SQL builders in the same column order.
    ''' </summary>
    Private strRemberCode As String
    Private strCargoNameNo As String
    Private strCargoNameC As String
    Private strCargoName As String
    Private strMark As String
    Private strCustomerNo As String
    Private strConsigneeNo As String
    '***********************************************************************

    Public Sub New()
        MyBase.New()

        ' Starts the object as a blank new record with key -1 and status sysNew, so a first
        ' SaveToDB inserts.
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Only a connected service is accepted. When given a disconnected one, g_objService is left as
    ''' it was and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then

            g_objService = objSvc

            SetService = True
        Else

            SetService = False
        End If

    End Function

    '************************************************************************
    '*                          Property                                    *
    '************************************************************************
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus

        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)

            ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force
            ' sysChange to make SaveToDB update, or sysNew to make it insert.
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

    ''' <summary>
    ''' Setting the key does not mark the record changed; set it, then call LoadFromDB or Delete to
    ''' work on another row. SaveToDB in sysNew overwrites it with the ID the insert returns.
    ''' </summary>
    Public Property CargoNameID() As Integer
        Get
            CargoNameID = lCargoNameID
        End Get
        Set(ByVal Value As Integer)

            lCargoNameID = Value
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)

            ' The status changes only when the value really differs, so writing back the loaded
            ' text leaves a sysLoad record with nothing to save.
            If strRemberCode <> Value Then

                strRemberCode = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property CargoNameNo() As String
        Get
            CargoNameNo = strCargoNameNo
        End Get
        Set(ByVal Value As String)

            If strCargoNameNo <> Value Then

                strCargoNameNo = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Value As String)

            If strCargoNameC <> Value Then

                strCargoNameC = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)

            If strCargoName <> Value Then

                strCargoName = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property Mark() As String
        Get
            Mark = strMark
        End Get
        Set(ByVal Value As String)

            If strMark <> Value Then

                strMark = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)

            If strCustomerNo <> Value Then

                strCustomerNo = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)

            If strConsigneeNo <> Value Then

                strConsigneeNo = Value

                Call ChangeObjStatus()

            End If

        End Set
    End Property


    '************************************************************************
    '*                          Method                                      *
    '************************************************************************

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bRtn As Boolean

        On Error GoTo ErrorHandle

        ' With no argument the current key is used. A fresh object has -1 here, so it gets False
        ' with no error message and its fields are not cleared.
        If (lKey < 0) Then lKey = lCargoNameID
        If (lKey < 0) Then Return False

        bRtn = False

        If g_objService.DB_IsConnect Then

            ' LoadDataFromDB fills the fields itself, and the key is adopted only when it returns
            ' True. On failure, ClearData below resets the key to -1 instead.
            If LoadDataFromDB(lKey) Then
                lCargoNameID = lKey
                bRtn = True
            Else
                GoTo ErrorHandle
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' Set only after a successful read, so later property changes move the record to
        ' sysChange.
        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

        LoadFromDB = bRtn
        Exit Function

ErrorHandle:
        ' Any failure, including a missing row, wipes the fields and leaves a blank sysNew record,
        ' so half-loaded values never remain.
        Call ClearData(False)

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns a stored row into a new unsaved record, so the next SaveToDB inserts it again under
    ''' the ID the insert returns.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If (lKey < 0) Then lKey = lCargoNameID

        If (lKey < 0) Then

            CopyFromDB = False

        ElseIf (lKey = lCargoNameID And lObjStatus = SysConst.SysObjStatusConstants.sysLoad) Then

            ' The object already holds that row unchanged, so it is not reread. The key drops to -1
            ' as below, until SaveToDB inserts and sets it.
            lCargoNameID = -1
            lObjStatus = SysConst.SysObjStatusConstants.sysNew

            CopyFromDB = True

        ElseIf LoadFromDB(lKey) Then

            ' For another key, e.g. 7 while holding 42, row 7 is read and its values kept. The key
            ' then drops to -1, so the record no longer points at row 7.
            lCargoNameID = -1

            lObjStatus = SysConst.SysObjStatusConstants.sysNew

            CopyFromDB = True

        Else

            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo ErrorHandle

        If g_objService.DB_IsConnect Then

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.sysNew
                    'Insert
                    strSQL = GetInsertSQL()

                    ' DB_GetInsertID runs the insert and its result becomes the key. A result not
                    ' above zero counts as a failed insert: the key keeps that value and the
                    ' status stays sysNew.
                    lCargoNameID = g_objService.DB_GetInsertID(strSQL, False)

                    If lCargoNameID > 0 Then

                        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysConst.SysObjStatusConstants.sysChange
                    'Update
                    strSQL = GetUpdateSQL()

                    ' The UPDATE targets lCargoNameID, so a record put into sysChange must carry a
                    ' valid key. On success the status returns to sysLoad.
                    If g_objService.DB_ExecUpdateSQL(strSQL, False) Then

                        lObjStatus = SysConst.SysObjStatusConstants.sysLoad

                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                ' Nothing has changed since the last load or save, so no SQL runs and the call
                ' still succeeds.
                Case SysConst.SysObjStatusConstants.sysLoad

                    SaveToDB = True

                ' Reached for sysDelete or any other status set through ObjStatus.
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
        SaveToDB = False

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        Dim bRtn As Boolean

        On Error GoTo ErrorHandle

        ' As in LoadFromDB, an omitted key falls back to the current one. With no key at all the
        ' call stops with a message and nothing is cleared.
        If (lKey < 0) Then lKey = lCargoNameID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If

        bRtn = False

        If g_objService.DB_IsConnect Then
            strSQL = "Delete TsCargoName Where CargoNameID= " & lKey
            If g_objService.DB_ExecUpdateSQL(strSQL, False) Then

                lObjStatus = SysConst.SysObjStatusConstants.sysNew

                bRtn = True
            Else
                strErrorMsg = "删除数据错误!"

                GoTo ErrorHandle
            End If

            bRtn = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ' After a successful delete the object is reset to a blank sysNew record, even when the
        ' deleted key was not its own. For example, Delete(5) while holding 42 also empties the
        ' in-memory values of row 42.
        Call ClearData(False)

        Delete = bRtn
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        Dim rsSQL As Recordset

        On Error GoTo ErrorHandle

        ' An empty result returns False with no error text, and LoadFromDB then clears the object.
        ' Otherwise only the row at the cursor is read.
        rsSQL = g_objService.DB_ExecSelectSQL("Select * From TsCargoName Where CargoNameID = " & lKey, False)
        With rsSQL
            If .EOF Then
                LoadDataFromDB = False

                .Close()
                Exit Function
            Else
                LoadDataFromDB = True
            End If

            ' Each column is read by name and passed through SB_MyTrim before it is stored, so
            ' column order in the table does not matter here.
            strRemberCode = g_objService.SB_MyTrim(.Fields("RemberCode").Value)
            strCargoNameNo = g_objService.SB_MyTrim(.Fields("CargoNameNo").Value)
            strCargoNameC = g_objService.SB_MyTrim(.Fields("CargoNameC").Value)
            strCargoName = g_objService.SB_MyTrim(.Fields("CargoName").Value)
            strMark = g_objService.SB_MyTrim(.Fields("Mark").Value)
            strCustomerNo = g_objService.SB_MyTrim(.Fields("CustomerNo").Value)
            strConsigneeNo = g_objService.SB_MyTrim(.Fields("ConsigneeNo").Value)
            .Close()

        End With
        Exit Function
ErrorHandle:

        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsSQL Is Nothing AndAlso rsSQL.State <> ObjectStateEnum.adStateClosed Then rsSQL.Close()

        LoadDataFromDB = False

    End Function

    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsCargoName Set "

        ' All seven columns are rewritten, not only the changed ones, so the row ends up matching
        ' every in-memory value.
        strSQL = strSQL & "RemberCode='" & g_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "CargoNameNo='" & g_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & "CargoNameC='" & g_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "CargoName='" & g_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "Mark='" & g_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "CustomerNo='" & g_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "ConsigneeNo='" & g_objService.SB_FormatSQLString(strConsigneeNo) & "'"


        ' The WHERE clause uses the in-memory key; with -1 no row would match.
        strSQL = strSQL & " Where CargoNameID=" & lCargoNameID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. A new field has to be added
    ''' to both, to GetUpdateSQL and to LoadDataFromDB. The key column is omitted, so its value
    ''' comes from the database.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsCargoName ("

        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "CargoNameNo,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "ConsigneeNo"


        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCargoNameNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strConsigneeNo) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Returns the object to the state the constructor gives it. Also used after failed loads and
    ''' after deletes.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.sysNew

        lCargoNameID = -1

        strRemberCode = ""

        strCargoNameNo = ""

        strCargoNameC = ""

        strCargoName = ""

        strMark = ""

        strCustomerNo = ""

        strConsigneeNo = ""
    End Sub

    Private Sub SetDefaultNew()

        Call ClearData(False)

    End Sub

    ''' <summary>
    ''' Only sysLoad moves, to sysChange. A sysNew record stays new so it is still inserted, and
    ''' sysChange and sysDelete are left unchanged.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case SysConst.SysObjStatusConstants.sysNew

            Case SysConst.SysObjStatusConstants.sysChange

            Case SysConst.SysObjStatusConstants.sysLoad

                lObjStatus = SysConst.SysObjStatusConstants.sysChange

            Case SysConst.SysObjStatusConstants.sysDelete

        End Select

    End Sub

End Class
