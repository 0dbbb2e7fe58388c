' Holds one row of the SysListDetail table in memory and moves it to and from the database through
' the service object given to SetService. Loading fills the private fields from a SELECT and marks
' the object saved; each property setter that changes a value turns a saved object into an update
' one, and SaveToDB picks INSERT, UPDATE or nothing from that status. CopyFromDB and Delete work
' on the same fields and status, where ID -1 with status new means no row is bound. SetService
' must succeed before any database method runs; failures return False and append the reason to
' ErrorMessage.
Option Strict Off
Option Explicit On 
Imports ADODB
Imports Fennoza.AWSysScript
Imports CalvoBex

Public Class SysListDetail
    Inherits SysBaseCargo

#Region "Private Data"
    ''' <summary>
    ''' Drives SaveToDB: new inserts, update runs an UPDATE, saved does nothing, and any other value
    ''' is reported as an error.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only appended to by the error paths and never reset here, so after several failures it holds
    ''' every message in turn.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' The row key; -1 means the object is not bound to a row, which ClearData sets and CopyFromDB
    ''' uses to force an insert.
    ''' </summary>
    Private lListDetailID As Integer
    Private lFormListIndex As Integer
    Private lDBFieldIndex As Integer
    Private lOrderIndex As Integer
    Private lWidth As Integer
    Private lDeleteFlag As Integer
    Private lSQLOperator As Integer
    Private strDefaultSet As String
    Private strSubComponent As String
    Private strAttachSQL As String
    Private lBracketLeft As Integer
    Private lBracketRight As Integer
    Private lConditionType As Integer
    Private lColorType As Integer
    Private strColorScript As String
#End Region

#Region "Constructor"
    ''' <summary>
    ''' The object starts cleared, so a new instance has ID -1 and status new until it is loaded.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is stored only when it already reports a connection; on False any service stored
    ''' earlier stays in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
#End Region

#Region "Public Interface"
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Unlike the data setters this assigns the status directly without ChangeObjStatus, so
            ' a caller can force, for example, an UPDATE on the next SaveToDB.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property ListDetailID() As Integer
        Get
            ListDetailID = lListDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not mark the object dirty, so a saved object with a new ID
            ' still saves as a no-op.
            lListDetailID = Value
        End Set
    End Property

    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            ' Each data setter changes state only on a real change: assigning the current value
            ' leaves a saved object saved, while a different value makes SaveToDB issue an UPDATE.
            If lFormListIndex <> Value Then
                lFormListIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DBFieldIndex() As Integer
        Get
            DBFieldIndex = lDBFieldIndex
        End Get
        Set(ByVal Value As Integer)
            If lDBFieldIndex <> Value Then
                lDBFieldIndex = Value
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

    Public Property Width() As Integer
        Get
            Width = lWidth
        End Get
        Set(ByVal Value As Integer)
            If lWidth <> Value Then
                lWidth = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SQLOperator() As Integer
        Get
            SQLOperator = lSQLOperator
        End Get
        Set(ByVal Value As Integer)
            If lSQLOperator <> Value Then
                lSQLOperator = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefaultSet() As String
        Get
            DefaultSet = strDefaultSet
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them does
            ' not mark the object changed.
            If strDefaultSet <> Value Then
                strDefaultSet = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubComponent() As String
        Get
            SubComponent = strSubComponent
        End Get
        Set(ByVal Value As String)
            If strSubComponent <> Value Then
                strSubComponent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AttachSQL() As String
        Get
            AttachSQL = strAttachSQL
        End Get
        Set(ByVal Value As String)
            If strAttachSQL <> Value Then
                strAttachSQL = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BracketLeft() As Integer
        Get
            BracketLeft = lBracketLeft
        End Get
        Set(ByVal Value As Integer)
            If lBracketLeft <> Value Then
                lBracketLeft = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BracketRight() As Integer
        Get
            BracketRight = lBracketRight
        End Get
        Set(ByVal Value As Integer)
            If lBracketRight <> Value Then
                lBracketRight = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConditionType() As Integer
        Get
            ConditionType = lConditionType
        End Get
        Set(ByVal Value As Integer)
            If lConditionType <> Value Then
                lConditionType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ColorType() As Integer
        Get
            ColorType = lColorType
        End Get
        Set(ByVal Value As Integer)
            If lColorType <> Value Then
                lColorType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ColorScript() As String
        Get
            ColorScript = strColorScript
        End Get
        Set(ByVal Value As String)
            If strColorScript <> Value Then
                strColorScript = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo SysError

        ' Without a key the object reloads its own row; a fresh or cleared object has ID -1, so
        ' LoadFromDB() returns False without touching ErrorMessage.
        If lKey < 0 Then lKey = lListDetailID
        If lKey < 0 Then LoadFromDB = False : Exit Function

        LoadFromDB = False

        If G_objService.DB_IsConnect = True Then
            ' A missing row makes LoadDataFromDB return False with no message of its own, so the
            ' error path is reached with only ErrorToString text appended.
            If LoadDataFromDB(lKey) = False Then GoTo SysError
            lListDetailID = lKey
            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SysError
        End If
        ' Marked saved only after every field is read, so setters called afterwards switch it to
        ' update.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved
        Exit Function

SysError:
        ' Any failure, including a missing row, wipes the fields and resets the object to new with
        ' ID -1 rather than leaving a half-loaded row.
        Call ClearData(bCopy:=False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key defaulting as LoadFromDB: with no key and no bound row the copy fails at once.
        If lKey < 0 Then lKey = lListDetailID
        If lKey < 0 Then CopyFromDB = False : Exit Function

        ' The fields already match that row, so they are reused without a reload. As on the
        ' reload path, the ID is dropped and the status flips to new.
        If lKey = lListDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved Then
            lListDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
            CopyFromDB = True
            Exit Function
        End If

        ' Example: CopyFromDB(7) on an object holding row 3 loads row 7, then drops the ID so the
        ' next SaveToDB inserts a second row with the same values.
        If LoadFromDB(lKey) Then
            lListDetailID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo SysError

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' The chosen branch comes entirely from lObjStatus, which the setters, LoadFromDB,
            ' CopyFromDB and Delete maintain.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
                    strSQL = GetInsertSQL()
                    ' The new key comes back from the service; only a positive value counts as
                    ' success, and on failure the ID it returned stays in lListDetailID.
                    lListDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lListDetailID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SysError
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_update
                    ' The UPDATE is keyed by lListDetailID, so the object must hold the ID of an
                    ' existing row when its status is update.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SysError
                    End If

                ' Nothing has changed since the last load or save, so no SQL is sent and the call
                ' still succeeds.
                Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved
                    SaveToDB = True

                ' Covers the deleted status and any other value the ObjStatus property may have
                ' been set to.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SysError
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SysError
        End If
        Exit Function

SysError:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo SysError

        ' The key may name a row other than the one held; on success the held data is cleared
        ' either way.
        If lKey < 0 Then lKey = lListDetailID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function

        Delete = False

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' The key is an Integer, so its text is only digits and an optional sign when
            ' concatenated.
            strSQL = "Delete From SysListDetail Where ListDetailID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo SysError
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SysError
        End If
        ' Reached only after a successful delete: the fields reset and the status is new with ID
        ' -1, so saving again would insert the values cleared here, not the deleted ones.
        Call ClearData(bCopy:=False)
        Exit Function

SysError:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo SysError

        Dim aRec As Recordset
        ' The key is concatenated as a number; at most the first returned row is read.
        aRec = G_objService.DB_ExecSelectSQL("Select * From SysListDetail Where ListDetailID = " & lKey, False)

        If aRec.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            ' Numeric columns pass through SB_MyVal before CInt; a value outside the Integer range
            ' raises an error that lands in SysError and returns False.
            lListDetailID = CInt(G_objService.SB_MyVal(aRec.Fields("ListDetailID").Value))
            lFormListIndex = CInt(G_objService.SB_MyVal(aRec.Fields("FormListIndex").Value))
            lDBFieldIndex = CInt(G_objService.SB_MyVal(aRec.Fields("DBFieldIndex").Value))
            lOrderIndex = CInt(G_objService.SB_MyVal(aRec.Fields("OrderIndex").Value))
            lWidth = CInt(G_objService.SB_MyVal(aRec.Fields("Width").Value))
            lDeleteFlag = CInt(G_objService.SB_MyVal(aRec.Fields("DeleteFlag").Value))
            lSQLOperator = CInt(G_objService.SB_MyVal(aRec.Fields("SQLOperator").Value))
            ' Text columns go through SB_MyTrim instead of a numeric conversion.
            strDefaultSet = G_objService.SB_MyTrim(aRec.Fields("DefaultSet").Value)
            strSubComponent = G_objService.SB_MyTrim(aRec.Fields("SubComponent").Value)
            strAttachSQL = G_objService.SB_MyTrim(aRec.Fields("AttachSQL").Value)
            lBracketLeft = CInt(G_objService.SB_MyVal(aRec.Fields("BracketLeft").Value))
            lBracketRight = CInt(G_objService.SB_MyVal(aRec.Fields("BracketRight").Value))
            lConditionType = CInt(G_objService.SB_MyVal(aRec.Fields("ConditionType").Value))
            lColorType = CInt(G_objService.SB_MyVal(aRec.Fields("ColorType").Value))
            strColorScript = G_objService.SB_MyTrim(aRec.Fields("ColorScript").Value)
        End If
        Exit Function

SysError:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Numeric fields are written bare and text fields inside single quotes after
    ''' SB_FormatSQLString; the key column itself is only in the Where clause, never in the Set
    ''' list.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysListDetail Set "
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ","
        strSQL = strSQL & "DBFieldIndex=" & lDBFieldIndex & ","
        strSQL = strSQL & "OrderIndex=" & lOrderIndex & ","
        strSQL = strSQL & "Width=" & lWidth & ","
        strSQL = strSQL & "DeleteFlag=" & lDeleteFlag & ","
        strSQL = strSQL & "SQLOperator=" & lSQLOperator & ","
        strSQL = strSQL & "DefaultSet='" & G_objService.SB_FormatSQLString(strDefaultSet) & "',"
        strSQL = strSQL & "SubComponent='" & G_objService.SB_FormatSQLString(strSubComponent) & "',"
        strSQL = strSQL & "AttachSQL='" & G_objService.SB_FormatSQLString(strAttachSQL) & "',"
        strSQL = strSQL & "BracketLeft=" & lBracketLeft & ","
        strSQL = strSQL & "BracketRight=" & lBracketRight & ","
        strSQL = strSQL & "ConditionType=" & lConditionType & ","
        strSQL = strSQL & "ColorType=" & lColorType & ","
        ' The last Set item has no trailing comma, so any column added here must keep the comma on
        ' the item before it.
        strSQL = strSQL & "ColorScript='" & G_objService.SB_FormatSQLString(strColorScript) & "'"

        strSQL = strSQL & " Where ListDetailID=" & lListDetailID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' ListDetailID is absent from the column list; its value comes back through DB_GetInsertID in
    ''' SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysListDetail ("
        strSQL = strSQL & "FormListIndex,"
        strSQL = strSQL & "DBFieldIndex,"
        strSQL = strSQL & "OrderIndex,"
        strSQL = strSQL & "Width,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "SQLOperator,"
        strSQL = strSQL & "DefaultSet,"
        strSQL = strSQL & "SubComponent,"
        strSQL = strSQL & "AttachSQL,"
        strSQL = strSQL & "BracketLeft,"
        strSQL = strSQL & "BracketRight,"
        strSQL = strSQL & "ConditionType,"
        strSQL = strSQL & "ColorType,"
        strSQL = strSQL & "ColorScript"
        ' The Values list must keep the same order and count as the fourteen columns above; e.g.
        ' FormListIndex 3 and DefaultSet "abc" produce "Values(3,...,'abc',...".
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lFormListIndex & ","
        strSQL = strSQL & lDBFieldIndex & ","
        strSQL = strSQL & lOrderIndex & ","
        strSQL = strSQL & lWidth & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & lSQLOperator & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDefaultSet) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubComponent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAttachSQL) & "',"
        strSQL = strSQL & lBracketLeft & ","
        strSQL = strSQL & lBracketRight & ","
        strSQL = strSQL & lConditionType & ","
        strSQL = strSQL & lColorType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strColorScript) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to zero or empty and makes the object unbound, which LoadFromDB, Delete
    ''' and the constructor depend on after failure, deletion or creation.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
        lListDetailID = -1
        lFormListIndex = 0
        lDBFieldIndex = 0
        lOrderIndex = 0
        lWidth = 0
        lDeleteFlag = 0
        lSQLOperator = 0
        strDefaultSet = ""
        strSubComponent = ""
        strAttachSQL = ""
        lBracketLeft = 0
        lBracketRight = 0
        lConditionType = 0
        lColorType = 0
        strColorScript = ""
    End Sub

    Private Sub SetDefaultNew()
        Call ClearData(bCopy:=False)
    End Sub

    ''' <summary>
    ''' Only saved becomes update; new stays new so the pending INSERT carries the changes, and
    ''' update and deleted are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_update
            Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_new
            Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_saved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.fe_obj_update
            Case CalvoBex.SysConst.SysObjStatusConstants.fe_obj_deleted
        End Select
    End Sub
#End Region

End Class
