Imports CalvoBex
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Public Class AdvKeyWord1
    Inherits SysBaseCargo
    '唯一序號KeyWord1ID
    Public Property KeyWord1ID() As Integer
        Get
            Return lKeyWord1ID
        End Get
        Set(ByVal Value As Integer)
            lKeyWord1ID = Value
        End Set
    End Property
    '关键字名称KeyWord1Name
    Public Property KeyWord1Name() As String
        Get
            Return strKeyWord1Name
        End Get
        Set(ByVal Value As String)
            If strKeyWord1Name <> Value Then
                strKeyWord1Name = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '关键字种类代号KeyWordMstType
    Public Property KeyWordMstType() As String
        Get
            Return strKeyWordMstType
        End Get
        Set(ByVal Value As String)
            If strKeyWordMstType <> Value Then
                strKeyWordMstType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '关键字备注说明KeyWord1Note
    Public Property KeyWord1Note() As String
        Get
            Return strKeyWord1Note
        End Get
        Set(ByVal Value As String)
            If strKeyWord1Note <> Value Then
                strKeyWord1Note = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
#Region " 属性 "
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
#End Region
#Region " 变量 "
    Private lObjStatus As SysConst.SysObjStatusConstants
    Private strErrorMsg As String
    Private lKeyWord1ID As Integer
    Private strKeyWord1Name As String
    Private strKeyWordMstType As String
    Private strKeyWord1Note As String
#End Region

#Region " 接口函数 "
    Public Sub New()
        Me.SetDefaultNew()
    End Sub
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        If lKey < 0 Then lKey = lKeyWord1ID
        If lKey < 0 Then Return False

        Dim bolResult As Boolean
        bolResult = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lKeyWord1ID = lKey
                bolResult = True
            Else
                GoTo ErrHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
        Return bolResult
ErrHandler:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bolResult As Boolean
        If lKey < 0 Then lKey = lKeyWord1ID
        If lKey < 0 Then Return False
        If lKey = lKeyWord1ID And lObjStatus = SysConst.SysObjStatusConstants.smIsLoad Then
            lKeyWord1ID = -1
            lObjStatus = SysConst.SysObjStatusConstants.smIsNull
            Return True
        End If
        bolResult = LoadFromDB(lKey)
        If bolResult = True Then
            lKeyWord1ID = -1
            lObjStatus = SysConst.SysObjStatusConstants.smIsNull
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrHandler
        Dim bolResult As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.smIsNull
                    strSQL = GetInsertSQL()
                    lKeyWord1ID = G_objService.DB_GetInsertID(strSQL, False)
                    If lKeyWord1ID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
                        bolResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandler
                    End If
                Case SysConst.SysObjStatusConstants.smIsModify
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.smIsLoad
                        bolResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandler
                    End If
                Case SysConst.SysObjStatusConstants.smIsLoad
                    bolResult = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandler
        Dim strSQL As String
        If lKey < 0 Then lKey = lKeyWord1ID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Dim bolResult As Boolean
        bolResult = False
        If G_objService.DB_IsConnect Then
            strSQL = "Delete From " & "AdvKeyWord1" & " Where KeyWord1ID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.smIsNull
                bolResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandler
            End If
            bolResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandler
        End If
        ClearData()
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region

#Region " 私有函数 "
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo ErrHandler
        Dim rsData As Recordset
        Dim bolResult As Boolean
        rsData = G_objService.DB_ExecSelectSQL("Select * From " & "AdvKeyWord1" & " Where KeyWord1ID = " & lKey, False)
        If rsData.EOF Then
            bolResult = False
            rsData.Close()
            Exit Function
        End If
        bolResult = True
        lKeyWord1ID = G_objService.SB_MyVal(rsData.Fields("KeyWord1ID").Value)
        strKeyWord1Name = G_objService.SB_MyTrim(rsData.Fields("KeyWord1Name").Value)
        strKeyWordMstType = G_objService.SB_MyTrim(rsData.Fields("KeyWordMstType").Value)
        strKeyWord1Note = G_objService.SB_MyTrim(rsData.Fields("KeyWord1Note").Value)
        rsData.Close()
        Return bolResult
ErrHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        Return False
    End Function
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update AdvKeyWord1 Set "
        strSQL &= "KeyWord1Name='" & G_objService.SB_FormatSQLString(strKeyWord1Name) & "',"
        strSQL &= "KeyWordMstType='" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL &= "KeyWord1Note='" & G_objService.SB_FormatSQLString(strKeyWord1Note) & "'"
        strSQL &= " Where KeyWord1ID=" & lKeyWord1ID
        Return strSQL
    End Function
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into AdvKeyWord1 ("
        strSQL &= "KeyWord1Name,"
        strSQL &= "KeyWordMstType,"
        strSQL &= "KeyWord1Note"
        strSQL &= ") Values("
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyWord1Name) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyWordMstType) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strKeyWord1Note) & "'"
        strSQL &= ")"
        Return strSQL
    End Function
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysConst.SysObjStatusConstants.smIsNull
        lKeyWord1ID = -1
        strKeyWord1Name = ""
        strKeyWordMstType = ""
        strKeyWord1Note = ""
    End Sub
    Private Sub SetDefaultNew()
        Me.ClearData()
    End Sub
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.smIsNull
            Case SysConst.SysObjStatusConstants.smIsModify
            Case SysConst.SysObjStatusConstants.smIsLoad
                lObjStatus = SysConst.SysObjStatusConstants.smIsModify
            Case SysConst.SysObjStatusConstants.smIsCreateNew
        End Select
    End Sub

#End Region

End Class
