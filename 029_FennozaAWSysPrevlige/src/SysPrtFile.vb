' Keeps one row of the SysPrtFile table in memory: a template index, an order index, two names, a
' note, maker and last-editor stamps, a department and a large TempletData text. Setters and
' SaveToDB use the same Default, Load and Updated status pattern, while bDataChange separately
' records whether TempletData must be written. SaveToDB sends the ordinary columns in one SQL
' statement. SaveAttachData then writes TempletData through an ADO recordset with AppendChunk, so
' the template never travels inside the insert or update SQL. SetService must supply a connected
' service before any load, save or delete.
Option Strict Off
Option Explicit On

Imports Fennoza.CalvoBex.SysConst

Public Class SysPrtFile
    Inherits CalvoBex.SysBaseCargo
    
    Private lObjStatus As SysObjStatusConstants
    Private strErrorMsg As String
    
    Private lSysPrtFileID As Integer
    Private lTempletIdx As Integer
    Private lOrderIdx As Integer
    Private strFileName As String
    Private strInnerName As String
    Private strTempletData As String
    Private strFileNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private strDepartmentNo As String

    ''' <summary>
    ''' True when SaveAttachData must write TempletData. The TempletData setter sets it, and so do
    ''' ClearData and the constructor through that setter, as does CopyFromDB. LoadFromDB clears it,
    ''' and so does a completed write.
    ''' </summary>
    Private bDataChange As Boolean = False

    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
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
    ''' <summary>
    ''' Read-only. Failing methods append to this text and nothing shown clears it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Assigning the key does not mark the object as edited. The update SQL, SaveAttachData, and
    ''' LoadFromDB and Delete called without a key all act on this key.
    ''' </summary>
    Public Property SysPrtFileID() As Integer
        Get
            SysPrtFileID = lSysPrtFileID
        End Get
        Set(ByVal Value As Integer)
            lSysPrtFileID = Value
        End Set
    End Property
    Public Property TempletIdx() As Integer
        Get
            TempletIdx = lTempletIdx
        End Get
        Set(ByVal Value As Integer)
            If lTempletIdx <> Value Then
               lTempletIdx = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderIdx() As Integer
        Get
            OrderIdx = lOrderIdx
        End Get
        Set(ByVal Value As Integer)
            If lOrderIdx <> Value Then
               lOrderIdx = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FileName() As String
        Get
            FileName = strFileName
        End Get
        Set(ByVal Value As String)
            If strFileName <> Value Then
               strFileName = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InnerName() As String
        Get
            InnerName = strInnerName
        End Get
        Set(ByVal Value As String)
            If strInnerName <> Value Then
               strInnerName = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' This setter has no equality check. Every assignment, even of the current value, marks a
    ''' loaded object Updated and sets bDataChange, so the next save rewrites the template.
    ''' </summary>
    Public Property TempletData() As String
        Get
            TempletData = strTempletData
        End Get
        Set(ByVal Value As String)
            strTempletData = Value
            ChangeObjStatus()
            bDataChange = true
        End Set
    End Property
    Public Property FileNote() As String
        Get
            FileNote = strFileNote
        End Get
        Set(ByVal Value As String)
            If strFileNote <> Value Then
               strFileNote = Value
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
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
               dtLatestDate = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
               strLatestPersonNo = Value
               ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
               strDepartmentNo = Value
               ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A negative lKey means the current ID, and if both are negative the call returns False and
    ''' changes nothing. A successful read sets the status to Load and clears bDataChange, because
    ''' the template in memory now matches the stored one. Any failure runs ClearData, which leaves
    ''' a blank Default object with bDataChange True.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo on_err
        If lKey < 0 Then lKey = lSysPrtFileID
        If lKey < 0 Then
           LoadFromDB = False : Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
           If LoadDataFromDB(lKey) = False Then GoTo on_err
           lSysPrtFileID = lKey
           LoadFromDB = True
        Else
           strErrorMsg = "没有数据库联结!"
           GoTo on_err
        End If

        lObjStatus = SysObjStatusConstants.SysObjStatusLoad 
        bDataChange = False
        Exit Function
on_err:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Keeps the data but sets the ID to -1 and the status to Default, so the next SaveToDB inserts
    ''' a new row. bDataChange is set because the insert SQL carries no TempletData, so the copied
    ''' template must follow through SaveAttachData. When lKey is this object's own loaded ID, no
    ''' read is made.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
       If lKey < 0 Then lKey = lSysPrtFileID
       If lKey < 0 Then
          CopyFromDB = False
       ElseIf lKey = lSysPrtFileID And lObjStatus = SysObjStatusConstants.SysObjStatusLoad Then
          lSysPrtFileID = -1
          bDataChange = True
          lObjStatus = SysObjStatusConstants.SysObjStatusDefault
          CopyFromDB = True
       ElseIf LoadFromDB(lKey) Then
          lSysPrtFileID = -1
          bDataChange = True
          lObjStatus = SysObjStatusConstants.SysObjStatusDefault
          CopyFromDB = True
       Else
          CopyFromDB = False
       End If
    End Function

    ''' <summary>
    ''' In the Default state the row is inserted and then the template is written. In both the Load
    ''' and Updated states the update SQL and the template write run, so saving an unchanged loaded
    ''' object still rewrites the row and its LatestDate. Any other status fails. CheckInitDep runs
    ''' before either SQL statement is built.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo on_err
        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
           Select Case lObjStatus
              Case SysObjStatusConstants.SysObjStatusDefault
                 Call CheckInitDep()
                 strSQL = GetInsertSQL()
                 lSysPrtFileID = G_objService.DB_GetInsertID(strSQL)
                 If lSysPrtFileID > 0 Then
                    ' The template is written only after the row exists, because the insert leaves
                    ' TempletData out and SaveAttachData needs the new ID. The status is Updated
                    ' during this step, so a retry after a failed write updates the stored row.
                    lObjStatus = SysObjStatusConstants.SysObjStatusUpdated
                    Call SaveAttachData(lSysPrtFileID)
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                 Else
                    strErrorMsg = "新增数据错误!"
                    GoTo on_err
                 End If
              Case SysObjStatusConstants.SysObjStatusLoad, SysObjStatusConstants.SysObjStatusUpdated 
                 Call CheckInitDep()
                 strSQL = GetUpdateSQL()
                 If G_objService.DB_ExecUpdateSQL(strSQL) Then
                    ' An exception thrown in SaveAttachData jumps to on_err. The method then
                    ' returns False, although the ordinary columns are already updated.
                    Call SaveAttachData(lSysPrtFileID)
                    lObjStatus = SysObjStatusConstants.SysObjStatusLoad
                    SaveToDB = True
                 Else
                    strErrorMsg = "更新数据错误!"
                    GoTo on_err
                 End If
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
    ''' Deletes by lKey, or by the current ID when lKey is negative. Success runs ClearData on this
    ''' object even if lKey named another row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo on_err
        Dim strSQL As String

        If lKey < 0 Then lKey = lSysPrtFileID
        If lKey < 0 Then
           Delete = False
           strErrorMsg = "请输入编号!"
           Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
           strSQL = "Delete From SysPrtFile Where SysPrtFileID= " & lKey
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
    ''' Fills every field except the ID, which LoadFromDB sets from the key. The status and
    ''' bDataChange are left to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo on_err
        Dim objRec As ADODB.Recordset
        Dim strSQL As String

        strSQL = "Select * From SysPrtFile Where SysPrtFileID = " & lKey
        objRec = G_objService.DB_ExecSelectSQL(strSQL)
        If objRec.EOF Then
           LoadDataFromDB = False
           objRec.Close()
           Exit Function
        End If
        LoadDataFromDB = True

        lTempletIdx = G_objService.SB_MyVal(objRec.Fields("TempletIdx").Value)
        lOrderIdx = G_objService.SB_MyVal(objRec.Fields("OrderIdx").Value)
        strFileName = G_objService.SB_MyTrim(objRec.Fields("FileName").Value)
        strInnerName = G_objService.SB_MyTrim(objRec.Fields("InnerName").Value)
        ' A single GetChunk call reads at most 1,000,000 bytes or characters, so no more than that
        ' of the stored TempletData reaches the field.
        strTempletData = G_objService.SB_MyTrim(objRec.Fields("TempletData").GetChunk(1000000))
        strFileNote = G_objService.SB_MyTrim(objRec.Fields("FileNote").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objRec.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRec.Fields("LatestPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        objRec.Close()
        Exit Function

on_err:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Numbers are concatenated as they are, texts go in single quotes after SB_FormatSQLString,
    ''' and MakingDate is written as yyyy-MM-dd HH:mm:ss. LatestDate takes the service's current
    ''' time rather than dtLatestDate, so the field in memory keeps its old value until a reload.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SysPrtFile Set "
        strSQL = strSQL & "TempletIdx=" & lTempletIdx & ","
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
        strSQL = strSQL & "FileName='" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "InnerName='" & G_objService.SB_FormatSQLString(strInnerName) & "',"
        strSQL = strSQL & "FileNote='" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        strSQL = strSQL & " Where SysPrtFileID=" & lSysPrtFileID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Uses the same value rules as GetUpdateSQL. The key column is left out because SaveToDB takes
    ''' the new key from DB_GetInsertID, and TempletData is written afterwards.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SysPrtFile ("
        strSQL = strSQL & "TempletIdx,"
        strSQL = strSQL & "OrderIdx,"
        strSQL = strSQL & "FileName,"
        strSQL = strSQL & "InnerName,"
        strSQL = strSQL & "FileNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "DepartmentNo"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lTempletIdx & ","
        strSQL = strSQL & lOrderIdx & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInnerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFileNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
  ''' <summary>
  ''' The status becomes Default before TempletData is assigned through its setter. The setter's
  ''' ChangeObjStatus therefore leaves the status at Default, while bDataChange becomes True, so a
  ''' new or cleared object writes its empty template on its first insert. The other fields are
  ''' written directly, and the error message is kept.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

      lObjStatus = SysObjStatusConstants.SysObjStatusDefault

        lSysPrtFileID = -1
        lTempletIdx = 0
        lOrderIdx = 0
        strFileName = ""
        strInnerName = ""
        TempletData = ""
        strFileNote = ""
        ' Option Strict is Off, so this string is converted to a Date implicitly. It serves as the
        ' default date that both SQL builders format.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        strDepartmentNo = ""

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
    ''' Writes only for a positive key and only while bDataChange is set. The row's TempletData is
    ''' opened through a static, optimistically locked recordset. The first AppendChunk on a field
    ''' replaces its stored value, and Update commits the change. If no row matches, nothing is
    ''' written, but the flag is still cleared.
    ''' </summary>
    Private Sub SaveAttachData(ByVal lKey As Integer)
      Dim objRec As New ADODB.Recordset
      Dim strSQL As String

      If lKey>0 And bDataChange Then
        strSQL = "Select TempletData From SysPrtFile Where SysPrtFileID=" & lKey
        G_objService.DB_GetRecordSet(objRec, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockOptimistic)
        Try
          if objRec.eof=false Then
            objRec.Fields("TempletData").AppendChunk(strTempletData)
            objRec.update()
          end if
        Finally
          ' Runs even when AppendChunk or Update throws. A pending edit is cancelled before the
          ' recordset closes. The exception then skips the flag reset below, so a later save
          ' writes the template again.
          If objRec.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If objRec.EditMode <> ADODB.EditModeEnum.adEditNone Then objRec.CancelUpdate()
            objRec.close()
          End If
        End Try

        bDataChange = False
      End If
    End Sub
    ''' <summary>
    ''' Fills an empty department from service parameter 100, so both the insert and update SQL use
    ''' that value. A non-empty department is kept.
    ''' </summary>
    Private Sub CheckInitDep()
       If Len(strDepartmentNo)=0 Then
          strDepartmentNo = G_objService.LG_GetParaStr(100)
       End If
    End Sub

End Class
