' Maps one row of the SysPrvOPItem table, keyed by PrvOpItemIdx, to an object that can be loaded,
' copied, saved and deleted through the database service held in G_objService. Data property
' setters call ChangeObjStatus to mark a loaded object Modified. SaveToDB uses lObjStatus to
' choose between an INSERT and an UPDATE, and returns the status to Nothing on success. LoadFromDB
' fills the fields through LoadDataFromDB. CopyFromDB loads a row and then resets the key and
' status, so the next save inserts a new row. The service must report a connection before any
' database call, and failures return False with text appended to ErrorMessage.
Option Strict Off
Option Explicit On 

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex
Imports Microsoft.VisualBasic

Public Class SysPrvOPItem
    Inherits SysBaseCargo

#Region "实体属性定义"
    ''' <summary>
    ''' Lifecycle state read by SaveToDB: New means insert, Modified means update, and Nothing means
    ''' the fields match the database. ReadOnly, or any other value, makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text built up by the database methods; it is only appended to and never reset here, so
    ''' messages from earlier failures stay in front of later ones.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Row key. It is set from the ID returned on insert, reset to -1 by CopyFromDB and reset to 0
    ''' by ClearData.
    ''' </summary>
    Private lPrvOpItemIdx As Integer
    Private strPrvOpItemName As String
    Private lPrvOpItemValIdx As Integer
    Private lPrvOpItemBitIdx As Integer
    Private lValidFlag As Integer
    Private lEditFlag As Integer
    Private lOrderIndex As Integer
    Private lFrameIndex As Integer
    Private lPrvShowFlag As Integer
#End Region
    Public Sub New()
        MyBase.New()

        '设置缺省值
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a connection; otherwise the previously held service
    ''' is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

#Region "实体公有属性定义"
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' No transition check is made, so a caller can force any state; for example, setting
            ' Nothing makes the next SaveToDB do nothing.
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
    ''' Unlike the data setters, changing the key does not call ChangeObjStatus, so a key change
    ''' alone never marks the object Modified, though a later update targets the new key.
    ''' </summary>
    Public Property PrvOpItemIdx() As Integer
        Get
            PrvOpItemIdx = lPrvOpItemIdx
        End Get
        Set(ByVal Value As Integer)
            lPrvOpItemIdx = Value
        End Set
    End Property

    Public Property PrvOpItemName() As String
        Get
            PrvOpItemName = strPrvOpItemName
        End Get
        Set(ByVal Value As String)
            ' Each data setter assigns and calls ChangeObjStatus only when the value really
            ' differs, so assigning the same value leaves a loaded object in the Nothing state.
            If strPrvOpItemName <> Value Then
                strPrvOpItemName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvOpItemValIdx() As Integer
        Get
            PrvOpItemValIdx = lPrvOpItemValIdx
        End Get
        Set(ByVal Value As Integer)
            If lPrvOpItemValIdx <> Value Then
                lPrvOpItemValIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvOpItemBitIdx() As Integer
        Get
            PrvOpItemBitIdx = lPrvOpItemBitIdx
        End Get
        Set(ByVal Value As Integer)
            If lPrvOpItemBitIdx <> Value Then
                lPrvOpItemBitIdx = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EditFlag() As Integer
        Get
            EditFlag = lEditFlag
        End Get
        Set(ByVal Value As Integer)
            If lEditFlag <> Value Then
                lEditFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderIndex() As Integer
        Get
            OrderIndex = lOrderIndex
        End Get
        Set(ByVal Value As Integer)
            If lOrderIndex <> Value Then
                lOrderIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FrameIndex() As Integer
        Get
            FrameIndex = lFrameIndex
        End Get
        Set(ByVal Value As Integer)
            If lFrameIndex <> Value Then
                lFrameIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrvShowFlag() As Integer
        Get
            PrvShowFlag = lPrvShowFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrvShowFlag <> Value Then
                lPrvShowFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Loads the row for lKey, or for the current key when lKey is omitted or negative. On success
    ''' the status becomes Nothing. On any failure ClearData resets every field and sets the status
    ''' to New, so a failed load discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LoadFromDB_Err

        ' A key that is still negative returns False with no error text. After ClearData the key
        ' is 0, not negative, so a call with no argument then queries key 0.
        If lKey < 0 Then lKey = lPrvOpItemIdx
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' A missing row and an ADO error both arrive here. For a missing row nothing is
            ' pending, so ErrorToString() adds no text.
            If Not LoadDataFromDB(lKey) Then GoTo LoadFromDB_Err
            lPrvOpItemIdx = lKey

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
        Exit Function

LoadFromDB_Err:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Turns this object into a template for a new row: the fields come from lKey's row, then the
    ''' key becomes -1 and the status New, so SaveToDB inserts a copy rather than updating the
    ''' source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lPrvOpItemIdx
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lPrvOpItemIdx And lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing Then
            lPrvOpItemIdx = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then

            lPrvOpItemIdx = -1

            lObjStatus = SysObjStatusConstants.SysObjStatus_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        On Error GoTo SaveToDB_Err

        SaveToDB = False
        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the key. A value of 0 or less counts as failure;
                    ' that value stays in the key and the status stays New.
                    lPrvOpItemIdx = G_objService.DB_GetInsertID(strSQL, False)
                    If lPrvOpItemIdx > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.SysObjStatus_Modified
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDB_Err
                    End If
                Case SysObjStatusConstants.SysObjStatus_Nothing
                    SaveToDB = True
                ' ReadOnly lands here, so an object in that state can never be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDB_Err
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If
        Exit Function

SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Unlike LoadFromDB, a negative key here sets an error message. On success ClearData wipes the
    ''' fields; on failure the fields are kept.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo Delete_Err

        If lKey < 0 Then lKey = lPrvOpItemIdx
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete From SysPrvOPItem Where PrvOpItemIdx= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' This status is overwritten by the ClearData call below, which leaves the object
                ' New.
                lObjStatus = SysObjStatusConstants.SysObjStatus_Nothing
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        Call ClearData(False)

        Exit Function

Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one row into the fields and returns False, with no message, when no row matches. The
    ''' recordset is closed on every path; the error handler first checks that it exists and is
    ''' still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoRS As Recordset
        Dim strSQL As String

        On Error GoTo LoadDataFromDB_Error

        strSQL = "Select * From SysPrvOPItem Where PrvOpItemIdx = " & lKey
        adoRS = G_objService.DB_ExecSelectSQL(strSQL, False)
        If adoRS.EOF Then
            LoadDataFromDB = False
            adoRS.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        lPrvOpItemIdx = G_objService.SB_MyVal(adoRS.Fields("PrvOpItemIdx").Value)
        strPrvOpItemName = G_objService.SB_MyTrim(adoRS.Fields("PrvOpItemName").Value)
        lPrvOpItemValIdx = G_objService.SB_MyVal(adoRS.Fields("PrvOpItemValIdx").Value)
        lPrvOpItemBitIdx = G_objService.SB_MyVal(adoRS.Fields("PrvOpItemBitIdx").Value)
        lValidFlag = G_objService.SB_MyVal(adoRS.Fields("ValidFlag").Value)
        lEditFlag = G_objService.SB_MyVal(adoRS.Fields("EditFlag").Value)
        lOrderIndex = G_objService.SB_MyVal(adoRS.Fields("OrderIndex").Value)
        lFrameIndex = G_objService.SB_MyVal(adoRS.Fields("FrameIndex").Value)
        lPrvShowFlag = G_objService.SB_MyVal(adoRS.Fields("PrvShowFlag").Value)
        adoRS.Close()

        Exit Function

LoadDataFromDB_Error:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not adoRS Is Nothing AndAlso adoRS.State <> ObjectStateEnum.adStateClosed Then adoRS.Close()
        LoadDataFromDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Builds an UPDATE of all eight data columns for the current key. Only the name is quoted and
    ''' passed through SB_FormatSQLString. For example, name A, every number 1 and key 5 give Update
    ''' SysPrvOPItem Set PrvOpItemName='A',PrvOpItemValIdx=1,...,PrvShowFlag=1 Where PrvOpItemIdx=5.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPrvOPItem Set "
        strSQL = strSQL & "PrvOpItemName='" & G_objService.SB_FormatSQLString(strPrvOpItemName) & "',"
        strSQL = strSQL & "PrvOpItemValIdx=" & lPrvOpItemValIdx & ","
        strSQL = strSQL & "PrvOpItemBitIdx=" & lPrvOpItemBitIdx & ","
        strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
        strSQL = strSQL & "EditFlag=" & lEditFlag & ","
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "FrameIndex=" & lFrameIndex & ","
        strSQL = strSQL & "PrvShowFlag=" & lPrvShowFlag & ""
        strSQL = strSQL & " Where PrvOpItemIdx=" & lPrvOpItemIdx

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. The key column is left out,
    ''' and SaveToDB takes the new key from DB_GetInsertID instead.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPrvOPItem ("
        strSQL = strSQL & "PrvOpItemName,"
        strSQL = strSQL & "PrvOpItemValIdx,"
        strSQL = strSQL & "PrvOpItemBitIdx,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "EditFlag,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "FrameIndex,"
        strSQL = strSQL & "PrvShowFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrvOpItemName) & "',"
        strSQL = strSQL & lPrvOpItemValIdx & ","
        strSQL = strSQL & lPrvOpItemBitIdx & ","
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lEditFlag & ","
        strSQL = strSQL & lOrderIndex & ","
        strSQL = strSQL & lFrameIndex & ","
        strSQL = strSQL & lPrvShowFlag & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field and sets the status to New, so the next SaveToDB inserts. The key becomes
    ''' 0, which the negative-key checks in LoadFromDB and Delete do not treat as missing.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysObjStatusConstants.SysObjStatus_New

        lPrvOpItemIdx = 0
        strPrvOpItemName = ""
        lPrvOpItemValIdx = 0
        lPrvOpItemBitIdx = 0
        lValidFlag = 0
        lEditFlag = 0
        lOrderIndex = 0
        lFrameIndex = 0
        lPrvShowFlag = 0

    End Sub

    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Nothing moves to Modified. A New object stays New so it is still inserted, Modified
    ''' stays as it is, and editing does not change ReadOnly.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New

            Case SysObjStatusConstants.SysObjStatus_Modified

            Case SysObjStatusConstants.SysObjStatus_Nothing
                lObjStatus = SysObjStatusConstants.SysObjStatus_Modified
            Case SysObjStatusConstants.SysObjStatus_ReadOnly

        End Select
    End Sub
End Class
