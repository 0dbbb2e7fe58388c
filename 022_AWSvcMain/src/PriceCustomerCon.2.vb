' Holds one PriCustomerCon row, made of a customer ID, a container type and a count, and loads,
' saves and deletes it through the SysServer passed to SetService. Status rules govern SaveToDB.
' It inserts for StatusNew, does nothing for StatusLoad and updates for StatusEdit, and setters
' that change a value move StatusLoad to StatusEdit. Errors are caught by On Error handlers and
' reported as a False result plus ErrorMessage text.
Imports CalvoBex

Public Class PriceCustomerCon
    Inherits SysBaseCargo

    '系统属性
    Private lObjStatus As SysConst.SysObjStatusConstants  '对象状态

    Private strErrorMsg As String       '错误信息

    ''' <summary>
    ''' Row key, read-only from outside, where -1 means no row. LoadFromDB and a successful insert
    ''' set it, and ClearData resets it.
    ''' </summary>
    Private lPriCustomerConID As Integer

    '主属性
    Private lPriCustomerID As Integer
    Private strContainerTypeNo As String
    Private lContainerCount As Integer

    '对象初始化
    Private Sub Class_Initialize_Renamed()
        SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '设置Server
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' Stores the server only if it is connected; every database method below needs it.
        If objSvc.DB_IsConnect = False Then Return False

        G_objService = objSvc
        Return True
    End Function

    '对象属性
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus = Value Then Return
            lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '主属性
    Public ReadOnly Property PriCustomerConID() As Integer
        Get
            Return lPriCustomerConID
        End Get
    End Property

    Public Property PriCustomerID() As Integer
        Get
            Return lPriCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lPriCustomerID = Value Then Return
            lPriCustomerID = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ContainerTypeNo() As String
        Get
            Return strContainerTypeNo
        End Get
        Set(ByVal Value As String)
            If strContainerTypeNo = Value Then Return
            strContainerTypeNo = Value
            ChangeObjStatus()
        End Set
    End Property

    Public Property ContainerCount() As Integer
        Get
            Return lContainerCount
        End Get
        Set(ByVal Value As Integer)
            If lContainerCount = Value Then Return
            lContainerCount = Value
            ChangeObjStatus()
        End Set
    End Property


    ''' <summary>
    ''' A key of -1 means the current PriCustomerConID, and a key that is still negative returns
    ''' False with no message. A missing row or a read error takes the L1 path, which clears the
    ''' object.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If (lKey < 0) Then lKey = lPriCustomerConID
        If (lKey < 0) Then Return False

        Dim bReturn As Boolean = False

        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                '加载数据成功
                lPriCustomerConID = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
        Return bReturn

L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Marks the loaded values as unsaved so the next SaveToDB inserts a copy. PriCustomerConID
    ''' keeps the source key until that insert replaces it with the new key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If (lKey < 0) Then lKey = lPriCustomerConID
        If (lKey < 0) Then Return False

        '根据输入参数加载数据
        If (lKey = lPriCustomerConID And lObjStatus = SysConst.SysObjStatusConstants.StatusLoad) Then
            ' The same key is already loaded and unchanged, so the database read is skipped.
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        End If

        If LoadFromDB(lKey) = True Then
            lObjStatus = SysConst.SysObjStatusConstants.StatusNew
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Inserts for StatusNew, updates by PriCustomerConID for StatusEdit and does nothing for
    ''' StatusLoad. Success leaves the status at StatusLoad, and any other status is an error.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSQL As String
        Dim bReturn As Boolean

        If G_objService.DB_IsConnect = True Then

            '保存数据
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.StatusNew
                    strSQL = GetInsertSQL()
                    ' The key is assigned before it is checked, so a failed insert leaves the
                    ' non-positive returned value as the key and the status at StatusNew.
                    lPriCustomerConID = G_objService.DB_GetInsertID(strSQL, False)

                    If lPriCustomerConID > 0 Then
                        '新增数据成功
                        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
                        bReturn = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.StatusEdit
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        '更新数据成功
                        lObjStatus = SysConst.SysObjStatusConstants.StatusLoad
                        bReturn = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.StatusLoad
                    bReturn = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bReturn
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Removes the row for the given key, or for the current key when none is given, then clears
    ''' every field whichever key was deleted.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1

        If (lKey < 0) Then lKey = lPriCustomerConID
        ' A missing key replaces ErrorMessage instead of appending to it.
        If (lKey < 0) Then
            Dim bReturn As Boolean = False
            strErrorMsg = "请输入编号!"
            Return bReturn
        End If

        Dim bReturn1 As Boolean
        Dim strSQL As String

        bReturn1 = False

        If G_objService.DB_IsConnect = True Then
            '保存数据
            strSQL = "Delete PriCustomerCon Where PriCustomerConID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                '删除数据成功
                lObjStatus = SysConst.SysObjStatusConstants.StatusNew
                bReturn1 = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            bReturn1 = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ClearData()
        Return bReturn1

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    '加载数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Reads the row by key into the three fields. No matching row returns False with no
        ' message, and the recordset is closed on each path.
        On Error GoTo L0

        Dim rdData As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From PriCustomerCon Where PriCustomerConID = " & lKey
        rdData = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rdData.EOF = True Then
            rdData.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        LoadDataFromDB = True
        lPriCustomerID = G_objService.SB_MyVal(rdData.Fields("PriCustomerID").Value)
        strContainerTypeNo = G_objService.SB_MyTrim(rdData.Fields("ContainerTypeNo").Value)
        lContainerCount = G_objService.SB_MyVal(rdData.Fields("ContainerCount").Value)
        rdData.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        ' Tests the adStateOpen bit of State, so a recordset that never opened or is already
        ' closed is left alone.
        If Not rdData Is Nothing AndAlso (rdData.State And CInt(ADODB.ObjectStateEnum.adStateOpen)) <> 0 Then rdData.Close()

    End Function

    '获取更新语句
    Private Function GetUpdateSQL() As String

        ' The UPDATE targets PriCustomerConID, so that key must name the stored row; the text
        ' column goes through SB_FormatSQLString inside quotes.
        Dim strSQL As String

        strSQL = "Update PriCustomerCon Set "
        strSQL = strSQL & "PriCustomerID=" & lPriCustomerID & ","
        strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & "ContainerCount=" & lContainerCount & ""
        strSQL = strSQL & " Where PriCustomerConID=" & lPriCustomerConID
        GetUpdateSQL = strSQL

    End Function

    '获取新增语句
    Private Function GetInsertSQL() As String

        ' The key column is left out and filled by the database. The value order must match the
        ' column list.
        Dim strSQL As String

        strSQL = "Insert Into PriCustomerCon ("
        strSQL = strSQL & "PriCustomerID,"
        strSQL = strSQL & "ContainerTypeNo,"
        strSQL = strSQL & "ContainerCount"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lPriCustomerID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
        strSQL = strSQL & lContainerCount & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL

    End Function

    '清空对象数据
    Public Sub ClearData()
        ' Resets the object to StatusNew with both IDs at -1, an empty type and a zero count. The
        ' constructor, the failure path of LoadFromDB and the end of Delete all call it.
        lObjStatus = SysConst.SysObjStatusConstants.StatusNew
        lPriCustomerConID = -1
        lPriCustomerID = -1
        strContainerTypeNo = ""
        lContainerCount = 0
    End Sub

    '设置新增对象缺省值
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    '检测对象状态
    Private Sub ChangeObjStatus()
        ' Only StatusLoad moves to StatusEdit; the other statuses keep their value, so a new
        ' object still inserts on save.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.StatusLoad
                lObjStatus = SysConst.SysObjStatusConstants.StatusEdit
            Case SysConst.SysObjStatusConstants.StatusNew
            Case SysConst.SysObjStatusConstants.StatusNull
            Case SysConst.SysObjStatusConstants.StatusEdit
        End Select

    End Sub

End Class
