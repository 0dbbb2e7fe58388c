' Keeps one row of the SysPreviligeQrySQL table in memory: a form list index and a privilege ID,
' paired with an SQL string and its description. lObjStatus records whether the row is new
' (Default), unchanged since loading (Load) or edited (Updated), and SaveToDB uses it to choose an
' insert, an update or no work. Property setters move a loaded object to Updated. Every database
' call goes through G_objService, so SetService must supply a connected SysServer first.
' MakePrvQrySQL inserts a blank row for a form and privilege pair only when that pair has no row
' yet.
Option Strict Off
Option Explicit On

Imports Fennoza.CalvoBex.SysConst

Public Class SysPreviligeQrySQL
    Inherits CalvoBex.SysBaseCargo
    
    ''' <summary>
    ''' Decides what SaveToDB does. Loads, saves, deletes and ClearData change it, and the setters
    ''' can change it only from Load to Updated.
    ''' </summary>
    Private lObjStatus AS SysObjStatusConstants
    ''' <summary>
    ''' Failing methods append to this text and nothing shown clears it, so older messages stay in
    ''' front of newer ones.
    ''' </summary>
    Private strErrorMsg AS String
    
    Private lPrvPrvQrySQLID As Integer
    Private lFormListIndex As Integer
    Private lPreviligeID As Integer
    Private strSQLString As String
    Private strSQLDesc As String
 
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Keeps objSvc only when it reports a live connection. On False, any service set earlier stays
    ''' in use.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' Setting the status directly bypasses ChangeObjStatus, so a caller can force SaveToDB into an
    ''' insert with Default or an update with Updated.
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
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' This setter does not call ChangeObjStatus, so assigning only an ID never marks the object as
    ''' edited. It sets the key that LoadFromDB, CopyFromDB and Delete use when called without one.
    ''' </summary>
    Public Property PrvPrvQrySQLID() As Integer
        Get
            PrvPrvQrySQLID = lPrvPrvQrySQLID
        End Get
        Set(ByVal Value As Integer)
            lPrvPrvQrySQLID = Value
        End Set
    End Property
    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            If lFormListIndex <> Value Then
               lFormListIndex = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreviligeID() As Integer
        Get
            PreviligeID = lPreviligeID
        End Get
        Set(ByVal Value As Integer)
            If lPreviligeID <> Value Then
               lPreviligeID = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SQLString() As String
        Get
            SQLString = strSQLString
        End Get
        Set(ByVal Value As String)
            If strSQLString <> Value Then
               strSQLString = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SQLDesc() As String
        Get
            SQLDesc = strSQLDesc
        End Get
        Set(ByVal Value As String)
            If strSQLDesc <> Value Then
               strSQLDesc = Value
               ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative lKey, the default -1, means the current ID. If that ID is also negative, the call
    ''' returns False and changes nothing. On success the fields hold the row and the status is
    ''' Load. Any failure, including a missing row, ends in ClearData, which leaves a blank Default
    ''' object with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo on_err
        If lKey < 0 Then lKey = lPrvPrvQrySQLID
        If lKey < 0 Then
           LoadFromDB = False : Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
           If LoadDataFromDB(lKey) = False Then GoTo on_err
           lPrvPrvQrySQLID = lKey
           LoadFromDB = True
        Else
           strErrorMsg = "没有数据库联结!"
           GoTo on_err
        End If

        lObjStatus = SysObjStatusConstants.SysObjStatusLoad 
        Exit Function
on_err:
        ClearData()
        ' ErrorToString() adds the text of the current runtime error, if one was raised, after any
        ' message set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved copy: the data stays, but the ID becomes -1 and the
    ''' status Default, so the next SaveToDB inserts a new row. With ID 7 in the Load state,
    ''' CopyFromDB() or CopyFromDB(7) only resets the ID and the status, while CopyFromDB(9) reads
    ''' row 9 first.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
       If lKey < 0 Then lKey = lPrvPrvQrySQLID
       If lKey < 0 Then
          CopyFromDB = False
       ElseIf lKey = lPrvPrvQrySQLID And lObjStatus = SysObjStatusConstants.SysObjStatusLoad Then
          lPrvPrvQrySQLID = -1
          lObjStatus = SysObjStatusConstants.SysObjStatusDefault
          CopyFromDB = True
       ElseIf LoadFromDB(lKey) Then
          lPrvPrvQrySQLID = -1
          lObjStatus = SysObjStatusConstants.SysObjStatusDefault
          CopyFromDB = True
       Else
          CopyFromDB = False
       End If
    End Function

    ''' <summary>
    ''' In the Default state the row is inserted and the new ID is stored, and in the Updated state
    ''' it is rewritten by ID. In the Load state the method returns True with no SQL, and any other
    ''' status fails. Success leaves the status at Load, so a second call does nothing until a
    ''' setter changes a field.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo on_err
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
           Select Case lObjStatus
              Case SysObjStatusConstants.SysObjStatusDefault
                 strSQL = GetInsertSQL()
                 lPrvPrvQrySQLID = G_objService.DB_GetInsertID(strSQL)
                 ' A returned key of zero or less counts as a failed insert, and that value
                 ' remains in the ID field.
                 If lPrvPrvQrySQLID > 0 Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                 Else
                    strErrorMsg = "新增数据错误!"
                    GoTo on_err
                 End If
              Case SysObjStatusConstants.SysObjStatusUpdated
                 strSQL = GetUpdateSQL()
                 If G_objService.DB_ExecUpdateSQL(strSQL) Then
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                 Else
                    strErrorMsg = "更新数据错误!"
                    GoTo on_err
                 End If
              Case SysObjStatusConstants.SysObjStatusLoad 
                 SaveToDB = True
              Case Else
                 strErrorMsg = "当前对象状态错误!"
                 GoTo on_err
           End Select
        Else
           strErrorMsg = "没有数据库联结!"
           GoTo on_err
        End If
        Exit Function

on_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes by lKey, or by the current ID when lKey is negative. After a successful delete,
    ''' ClearData resets this object even when lKey named another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo on_err
        Dim strSQL As String

        If lKey < 0 Then lKey = lPrvPrvQrySQLID
        If lKey < 0 Then
           Delete = False
           strErrorMsg = "请输入编号!"
           Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
           strSQL = "Delete From SysPreviligeQrySQL Where PrvPrvQrySQLID= " & lKey
           If G_objService.DB_ExecUpdateSQL(strSQL) Then
              lObjStatus = SysObjStatusConstants.SysObjStatusDefault
              Delete = True
           Else
              strErrorMsg = "删除数据错误!"
              GoTo on_err
           End If
           Delete = True
        Else
           strErrorMsg = "没有数据库联结!"
           GoTo on_err
        End If
        Call ClearData()
        Exit Function

on_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Copies one row into the fields without touching the status. Returns False when no row
    ''' matches, and the recordset is closed on both paths.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo on_err
        Dim objRec As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From SysPreviligeQrySQL Where PrvPrvQrySQLID = " & lKey
        objRec = G_objService.DB_ExecSelectSQL(strSQL)
        If objRec.EOF Then
           objRec.Close()
           LoadDataFromDB = False
           Exit Function
        End If
        LoadDataFromDB = True

        lPrvPrvQrySQLID = G_objService.SB_MyVal(objRec.Fields("PrvPrvQrySQLID").Value)
        lFormListIndex = G_objService.SB_MyVal(objRec.Fields("FormListIndex").Value)
        lPreviligeID = G_objService.SB_MyVal(objRec.Fields("PreviligeID").Value)
        strSQLString = G_objService.SB_MyTrim(objRec.Fields("SQLString").Value)
        strSQLDesc = G_objService.SB_MyTrim(objRec.Fields("SQLDesc").Value)
        objRec.Close()
        Exit Function

on_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRec Is Nothing AndAlso objRec.State = ADODB.ObjectStateEnum.adStateOpen Then objRec.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Numbers are concatenated as they are, and strings go in single quotes after
    ''' SB_FormatSQLString. The row is picked by the current ID.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPreviligeQrySQL Set "
        strSQL = strSQL & "FormListIndex=" & lFormListIndex & ","
        strSQL = strSQL & "PreviligeID=" & lPreviligeID & ","
        strSQL = strSQL & "SQLString='" & G_objService.SB_FormatSQLString(strSQLString) & "',"
        strSQL = strSQL & "SQLDesc='" & G_objService.SB_FormatSQLString(strSQLDesc) & "'"
        strSQL = strSQL & " Where PrvPrvQrySQLID=" & lPrvPrvQrySQLID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' The key column is left out, because SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPreviligeQrySQL ("
        strSQL = strSQL & "FormListIndex,"
        strSQL = strSQL & "PreviligeID,"
        strSQL = strSQL & "SQLString,"
        strSQL = strSQL & "SQLDesc"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lFormListIndex & ","
        strSQL = strSQL & lPreviligeID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSQLString) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSQLDesc) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
  ''' <summary>
  ''' Writes the fields directly rather than through the setters, so the status stays Default. The
  ''' defaults are ID -1, form list index 0, privilege ID -1 and empty texts, and the error message
  ''' is kept.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

      lObjStatus = SysObjStatusConstants.SysObjStatusDefault

        lPrvPrvQrySQLID = -1
        lFormListIndex = 0
        lPreviligeID = -1
        strSQLString = ""
        strSQLDesc = ""
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only a Load object becomes Updated. Default stays Default, so edits to a new object still
    ''' lead to an insert.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
           Case SysObjStatusConstants.SysObjStatusDefault, SysObjStatusConstants.SysObjStatusUpdated
           Case SysObjStatusConstants.SysObjStatusLoad
                lObjStatus = SysObjStatusConstants.SysObjStatusUpdated
           Case SysObjStatusConstants.SysObjStatusAppend
        End Select
    End Sub

    ''' <summary>
    ''' Both arguments must be positive, and a pair that already has a row is refused. The new row
    ''' gets an empty SQL string and description. The insert runs on a separate object, so an insert
    ''' failure is reported in that object's ErrorMessage, not this one's. No On Error handler is
    ''' present, so a runtime error from the lookup reaches the caller.
    ''' </summary>
    Public Function MakePrvQrySQL(ByVal lMyFormListIndex As Integer, ByVal lMyPreviligeID As Integer) As Boolean
        Dim objTrans As SysPreviligeQrySQL
        Dim objRec As ADODB.Recordset
        Dim strSQL As String

        If lMyFormListIndex <= 0 Or lMyPreviligeID <= 0 Then
            strErrorMsg = "参数错误!"
            MakePrvQrySQL = False
            Exit Function
        End If

        strSQL = "Select * From SysPreviligeQrySQL Where FormListIndex=" & lMyFormListIndex & " And PreviligeID=" & lMyPreviligeID
        objRec = G_objService.DB_ExecSelectSQL(strSQL)
        If objRec.EOF = False Then
            objRec.Close()
            strErrorMsg = "已经有数据，不可操作!"
            MakePrvQrySQL = False
            Exit Function
        End If
        objRec.Close()

        objTrans = New SysPreviligeQrySQL()
        objTrans.SetService(G_objService)
        ' These setters act on a fresh Default object and leave its status unchanged, so SaveToDB
        ' below takes the insert path.
        objTrans.FormListIndex = lMyFormListIndex
        objTrans.PreviligeID = lMyPreviligeID
        MakePrvQrySQL = objTrans.SaveToDB
    End Function
End Class
