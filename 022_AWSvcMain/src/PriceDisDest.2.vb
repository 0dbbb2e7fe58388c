' Keeps one row of the PriceDisDest table in memory: a port ID and a discharge ID, keyed by
' PriDisDestID, read and written through G_objService. A status field drives what SaveToDB does.
' The constructor, ClearData and Delete set it to NEW, and a successful load or save sets it to
' LOADED. Changing the port or discharge ID on a loaded object moves it to ALTED through
' ChangeObjStatus. A connected service must be in G_objService before any load, save or delete,
' and failures are reported through ErrorMessage and a False result.
Option Strict Off
Option Explicit On


Public Class PriceDisDest
    Inherits CalvoBex.SysBaseCargo

    '运费的目的港
    '
    '***********************
    '* G_objService       *'
    '* G_objPrivilege     *'
    '* G_objStartup       *'
    '***********************


    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Each failure path appends its own text plus ErrorToString() to this field, and nothing in
    ''' this class empties it, so messages from earlier calls stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    'Tpdisdestid
    Private lPriDisDestID As Integer
    '港口Tpportid
    Private lPriPortID As Integer
    '目的港Tpdischargeid
    Private lPriDischargeID As Integer

    Private Sub Class_Initialize_Renamed()
        SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' The service is stored only when its connection is open; otherwise G_objService keeps its
    ''' previous value and False is returned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '对象的状态
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                '只在发生改变时才修改(VB好像没有进行判断，导致改变了ITEM而被程序重置)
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
    ''' Unlike the other two ID setters, this one does not call ChangeObjStatus, so assigning a key
    ''' alone never marks the object for update.
    ''' </summary>
    Public Property PriDisDestID() As Integer
        Get
            PriDisDestID = lPriDisDestID
        End Get

        Set(ByVal Value As Integer)
            lPriDisDestID = Value
        End Set
    End Property
    Public Property PriPortID() As Integer
        Get
            PriPortID = lPriPortID
        End Get

        Set(ByVal Value As Integer)
            ' Only a real change counts: assigning the same port ID to a LOADED object keeps it
            ' LOADED, so SaveToDB skips the update, while a different value makes it ALTED.
            If lPriPortID <> Value Then
                lPriPortID = Value
                '修改对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriDischargeID() As Integer
        Get
            PriDischargeID = lPriDischargeID
        End Get

        Set(ByVal Value As Integer)
            If lPriDischargeID <> Value Then
                lPriDischargeID = Value
                '修改对象状态
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' An omitted or negative key falls back to the held ID; if that is also negative, as after
    ''' ClearData, it returns False without touching any field. Every other failure goes through
    ''' ClearData, so the object ends up empty and NEW.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lPriDisDestID
        If lKey < 0 Then Return False

        Dim bResult As Boolean = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The ID is taken only after the row has been read, so a failed load never leaves
                ' a key that does not match the fields.
                lPriDisDestID = lKey
                bResult = True
            Else
                GoTo ErrorHandle
            End If
        Else '未连接数据库
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED

        Return bResult

ErrorHandle:
        ClearData()

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bResult As Boolean

        '读入数据
        If lKey < 0 Then lKey = lPriDisDestID

        ' When the key is the row already loaded, the data is not read again. As on the reload path,
        ' the ID drops to -1 and the status becomes NEW, so the next SaveToDB inserts these values
        ' as a new row.
        If lKey < 0 Then
            Return False
        ElseIf lKey = lPriDisDestID _
            And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED Then
            '当前数据已装入 不必再装入
            lPriDisDestID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

            Return True
        Else
            ' Reached for any other key, or for the held key when the object is not LOADED; a
            ' failed read leaves the object cleared by LoadFromDB.
            bResult = LoadFromDB(lKey)

            If bResult = True Then
                '设为NEW
                lPriDisDestID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                Return True
            Else
                Return False
            End If
        End If

    End Function

    ''' <summary>
    ''' The status picks the action: NEW inserts and takes the new ID, ALTED updates the row with
    ''' the held ID, LOADED writes nothing but still succeeds, and any other status, such as NONE,
    ''' fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        Dim bResult As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then
            '保存此对象
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    '新增
                    strSQL = GetInsertSQL()
                    lPriDisDestID = G_objService.DB_GetInsertID(strSQL, False)
                    ' An ID of 0 or less counts as a failed insert; the status then stays NEW and
                    ' the field keeps that returned value.
                    If lPriDisDestID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_ALTED
                    '修改
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
                        bResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
                    '无需保存
                    bResult = True
                Case Else
                    '其他出错信息
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else '未连接数据库
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        Return bResult

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' The key falls back to the held ID. After a successful delete, ClearData resets every field
    ''' to -1, even when lKey named a different row from the one held.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        Dim bResult As Boolean

        If lKey < 0 Then lKey = lPriDisDestID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        bResult = False
        Dim strSQL As String

        If G_objService.DB_IsConnect = True Then

            ' For key 12 this builds "Delete PriceDisDest Where PriDisDestID= 12".
            strSQL = "Delete " & "PriceDisDest" & " Where " & "PriDisDestID" & "= " & CStr(lKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If

            bResult = True

        Else '未连接数据库
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ClearData()

        Return bResult

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills only the port and discharge IDs, each passed through SB_MyVal; the caller sets the
    ''' key. An empty result closes the recordset and returns False, which LoadFromDB treats as a
    ''' failure.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandle

        Dim bResult As Boolean

        Dim strSQL As String
        Dim rsData As ADODB.Recordset

        strSQL = "Select * From " & "PriceDisDest" _
                    & " Where " & "PriDisDestID" & " = " & CStr(lKey)

        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsData.EOF = True Then
            rsData.Close()
            bResult = False
            Exit Function
        End If

        bResult = True

        '查询数据输出
        lPriPortID = G_objService.SB_MyVal(rsData.Fields("PriPortID").Value)
        lPriDischargeID = G_objService.SB_MyVal(rsData.Fields("PriDischargeID").Value)

        rsData.Close()

        Return bResult
    ErrorHandle:
        ' The recordset is closed only if it is still open, so the handler works whether the error
        ' came before or after the normal Close.
        If Not rsData Is Nothing Then
            If (rsData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsData.Close()
        End If
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    ''' <summary>
    ''' With port 3, discharge 5 and ID 12 this gives "Update PriceDisDest Set
    ''' PriPortID=3,PriDischargeID=5 Where PriDisDestID=12".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update " & "PriceDisDest" & " Set "

        strSQL = strSQL & "PriPortID" & "=" & CStr(lPriPortID) & ","
        strSQL = strSQL & "PriDischargeID" & "=" & CStr(lPriDischargeID) & ""

        strSQL = strSQL & " Where " & "PriDisDestID" & "=" & CStr(lPriDisDestID)

        Return strSQL
    End Function

    '产生插入数据SQL
    Private Function GetInsertSQL() As String
        ' The key column is left out, and SaveToDB reads the new ID back from DB_GetInsertID; port
        ' 3 and discharge 5 give "Insert Into PriceDisDest (PriPortID,PriDischargeID)
        ' Values(3,5)".
        Dim strSQL As String

        strSQL = "Insert Into " & "PriceDisDest" & " ("

        strSQL = strSQL & "PriPortID" & ","
        strSQL = strSQL & "PriDischargeID"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & CStr(lPriPortID) & ","
        strSQL = strSQL & CStr(lPriDischargeID) & ""

        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Sets every ID to -1, which LoadFromDB, CopyFromDB and Delete treat as having no key, and
    ''' sets NEW, so the next SaveToDB inserts.
    ''' </summary>
    Public Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW

        lPriDisDestID = -1
        lPriPortID = -1
        lPriDischargeID = -1
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only LOADED moves to ALTED. NEW stays NEW so an unsaved object is still inserted, and ALTED
    ''' and NONE are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '修改对象状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_ALTED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_ALTED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NONE
        End Select
    End Sub
End Class
