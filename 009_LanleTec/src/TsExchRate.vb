' Maps one row of the TsExchRate table to private fields and keeps a status that decides what
' SaveToDB sends to the database. A new object starts cleared: its id is -1 and its status is New.
' SetService must attach a connected SysServer before any database call, because every load, save,
' delete and copy goes through G_objService. LoadFromDB fills the fields and marks the object
' Saved. Each column setter that changes a value moves Saved to Load. SaveToDB then inserts when
' the status is New, updates when it is Load, and does nothing when it is Saved.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst
Imports System.Data
Imports CalvoBex.DBData
Imports VB = Microsoft.VisualBasic

Public Class TsExchRate
    Inherits SysBaseCargo

    ''' <summary>
    ''' Status drives SaveToDB. It is New after clearing, Saved after a successful load or save, and
    ''' Load once a column changes on a Saved object.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Holds the text of the last failure from SaveToDB, Delete or Copyanly. A later success does
    ''' not clear it, so read it only after a False return.
    ''' </summary>
    Private strErrorMsg As String

    '== Table Column Define Area ==
    Private lExchRateID As Integer
    Private dtExchDate As Date
    Private strMakingPersonNo As String
    Private lCurrInit As Integer
    Private lCurrTo As Integer
    Private cExchRate As Decimal
    Private strExchNote As String
    Private strDepartmentNo As String
    Private strBaseCurrText As String

    '== 程序设置area ==
    Public Sub New() '建構式
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The service is stored only when DB_IsConnect reports a live connection. On False, any
    ''' service attached earlier stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '== Property Area ==
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal value As SysObjStatusConstants)
            ' Callers can set the status directly. For example, setting it to Load makes the next
            ' SaveToDB run an update even though no column changed.
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '== Table Column Property Area ==
    Public Property ExchRateID() As Integer
        Get
            ExchRateID = lExchRateID
        End Get
        Set(ByVal value As Integer)
            ' The key setter does not call ChangeObjStatus, so a new id alone never makes a Saved
            ' object save again. It does, however, change the Where clause that GetUpdateSQL
            ' builds.
            lExchRateID = value
        End Set
    End Property
    Public Property ExchDate() As Date
        Get
            ExchDate = dtExchDate
        End Get
        Set(ByVal value As Date)
            ' Assigning the value the field already holds leaves the status alone. A Saved object
            ' therefore stays Saved and SaveToDB skips the database.
            If dtExchDate <> value Then
                dtExchDate = value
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
    Public Property CurrInit() As Integer
        Get
            CurrInit = lCurrInit
        End Get
        Set(ByVal value As Integer)
            If lCurrInit <> value Then
                lCurrInit = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrTo() As Integer
        Get
            CurrTo = lCurrTo
        End Get
        Set(ByVal value As Integer)
            If lCurrTo <> value Then
                lCurrTo = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExchRate() As Decimal
        Get
            ExchRate = cExchRate
        End Get
        Set(ByVal value As Decimal)
            If cExchRate <> value Then
                cExchRate = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExchNote() As String
        Get
            ExchNote = strExchNote
        End Get
        Set(ByVal value As String)
            If strExchNote <> value Then
                strExchNote = value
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
    Public Property BaseCurrText() As String
        Get
            BaseCurrText = strBaseCurrText
        End Get
        Set(ByVal value As String)
            If strBaseCurrText <> value Then
                strBaseCurrText = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '== 以下寫存取資料庫程式，前面Load/Save/Delete/... ==
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A negative argument means "use the current key". For example, LoadFromDB() on an object
        ' holding id 15 reloads row 15. On a fresh object the key is still -1, so the call returns
        ' False without querying.
        If lKey < 0 Then
            lKey = lExchRateID
        End If

        If lKey < 0 Then
            Return (False)
        End If

        ' LoadDataFromDB fills only the columns, so the key and the Saved status are set here. On
        ' a miss, ClearData resets everything, including the id, which becomes -1.
        If LoadDataFromDB(lKey) Then
            lExchRateID = lKey
            lObjStatus = SysObjStatusConstants.sysObjStatusSaved
            Return (True)
        Else
            ClearData(False)
            Return (False)
        End If
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lExchRateID
        End If

        If lKey < 0 Then
            Return (False)
        End If

        ' The object was just saved under this same id, so its fields already match the row. As
        ' on the reload path, the id goes to -1 and the status back to New, and the next SaveToDB
        ' inserts a copy.
        If lKey = lExchRateID And lObjStatus = SysObjStatusConstants.sysObjStatusSaved Then
            lExchRateID = -1
            lObjStatus = SysObjStatusConstants.sysObjStatusNew
            Return (True)
        Else
            ' The copy first loads the row normally. It then drops the key and returns to New so
            ' that SaveToDB inserts a fresh row holding these values.
            If LoadFromDB(lKey) Then
                lExchRateID = -1
                lObjStatus = SysObjStatusConstants.sysObjStatusNew
                Return (True)
            Else
                Return (False)
            End If
        End If
    End Function
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            Select Case lObjStatus
                ' For New, the insert's returned identity becomes the object's key. Any value of 0
                ' or less counts as failure, and that value still replaces lExchRateID.
                Case SysObjStatusConstants.sysObjStatusNew
                    strSQL = GetInsertSQL()
                    lExchRateID = G_objService.DB_GetInsertID(strSQL)
                    If lExchRateID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysObjStatusSaved
                        Return (True)
                    Else
                        strErrorMsg = "新增数据错误!"
                        Return (False)
                    End If
                ' Load means a loaded row was edited. GetUpdateSQL rewrites every column for the
                ' current key. For example, loading id 7 and setting ExchRate to 6.5 sends
                ' "ExchRate =6.5" with "Where ExchRateID =7".
                Case SysObjStatusConstants.sysObjStatusLoad
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then
                        lObjStatus = SysObjStatusConstants.sysObjStatusSaved
                        Return (True)
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return (False)
                    End If
                ' Nothing changed since the last load or save, so no SQL runs.
                Case SysObjStatusConstants.sysObjStatusSaved

                    Return (True)
                ' Covers OnlyRead and any other status, which cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return (False)
            End Select

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return (False)
        End Try
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty

        If lKey < 0 Then
            lKey = lExchRateID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return (False)
        End If
        ' The row is loaded before deleting, so a missing key fails here and the delete statement
        ' is never sent.
        If Not LoadDataFromDB(lKey) Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return (False)
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lExchRateID = lKey
        lObjStatus = SysObjStatusConstants.sysObjStatusSaved

        strSQL = "Delete From TsExchRate Where ExchRateID= " & lKey

        Try
            If G_objService.DB_ExecUpdateSQL(strSQL) Then
                ' After a successful delete the object is reset to an empty New object, with id
                ' -1.
                lObjStatus = SysObjStatusConstants.sysObjStatusNew
                ClearData(False)
                Return (True)
            Else
                strErrorMsg = "删除数据错误!"
                Return (False)
            End If

        Catch ex As Exception
            strErrorMsg = ex.Message
            Return (False)
        End Try
    End Function

    '== 内部程序 ==
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objData As DataTable

        Try
            objData = G_objService.DB_ExecSelectSQLTable("Select * From TsExchRate Where ExchRateID= " & lKey)
            ' A Nothing result is treated as a database error, and an empty table as "no such
            ' row". Both return False and leave the fields unchanged.
            If objData Is Nothing Then 'DB Error
                Return (False)
            End If

            If objData.Rows.Count = 0 Then
                Return (False)
            End If

            'Load Data To Class
            dtExchDate = G_objService.DB_MyDate(objData.Rows(0)("ExchDate"))
            strMakingPersonNo = G_objService.SB_MyTrim(objData.Rows(0)("MakingPersonNo"))
            lCurrInit = G_objService.SB_MyVal(objData.Rows(0)("CurrInit"))
            lCurrTo = G_objService.SB_MyVal(objData.Rows(0)("CurrTo"))
            cExchRate = G_objService.SB_MyVal(objData.Rows(0)("ExchRate"))
            strExchNote = G_objService.SB_MyTrim(objData.Rows(0)("ExchNote"))
            strDepartmentNo = G_objService.SB_MyTrim(objData.Rows(0)("DepartmentNo"))
            strBaseCurrText = G_objService.SB_MyTrim(objData.Rows(0)("BaseCurrText"))
            Return (True)
        Catch ex As Exception
            ' Exceptions are written to the debug log rather than to strErrorMsg. LoadFromDB and
            ' Delete then supply their own handling of the False result.
            G_objService.Sys_WriteDebug("TsExchRate.LoadDataFromDB", ex.Message)
            Return (False)
        End Try
    End Function
    Public Function GetUpdateSQL() As String
        ' Every column is written back, not only the changed ones. Text values go through
        ' SB_FormatSQLString before being quoted into the statement.
        Dim strSQL As String = "Update TsExchRate Set "

        strSQL = strSQL & "ExchDate ='" & Format(dtExchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CurrInit =" & lCurrInit & ","
        strSQL = strSQL & "CurrTo =" & lCurrTo & ","
        strSQL = strSQL & "ExchRate =" & cExchRate & ","
        strSQL = strSQL & "ExchNote ='" & G_objService.SB_FormatSQLString(strExchNote) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "BaseCurrText ='" & G_objService.SB_FormatSQLString(strBaseCurrText) & "'"

        strSQL = strSQL & " Where ExchRateID =" & lExchRateID

        GetUpdateSQL = strSQL
    End Function
    Public Function GetInsertSQL() As String
        ' ExchRateID is left out, so the database assigns the key that SaveToDB reads back through
        ' DB_GetInsertID. The column list and the values list must stay in the same order.
        Dim strSQL As String = "Insert Into TsExchRate ("

        strSQL = strSQL & "ExchDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CurrInit,"
        strSQL = strSQL & "CurrTo,"
        strSQL = strSQL & "ExchRate,"
        strSQL = strSQL & "ExchNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "BaseCurrText"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & Format(dtExchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & lCurrInit & ","
        strSQL = strSQL & lCurrTo & ","
        strSQL = strSQL & cExchRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExchNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBaseCurrText) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to a blank New state. An id of -1 is the "no key" value that
        ' LoadFromDB, CopyFromDB and Delete test for, and 1900-01-01 is the empty date.
        lObjStatus = SysObjStatusConstants.sysObjStatusNew

        lExchRateID = -1
        dtExchDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        lCurrInit = 0
        lCurrTo = 0
        cExchRate = 0
        strExchNote = ""
        strDepartmentNo = ""
        strBaseCurrText = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    Private Sub ChangeObjStatus()
        ' Only Saved changes, moving to Load so the next save updates. New stays New so an unsaved
        ' object still inserts, and Load and OnlyRead stay as they are.
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjStatusNew
            Case SysObjStatusConstants.sysObjStatusLoad
            Case SysObjStatusConstants.sysObjStatusSaved
                lObjStatus = SysObjStatusConstants.sysObjStatusLoad
            Case SysObjStatusConstants.sysObjStatusOnlyRead
        End Select
    End Sub
    ''' <summary>
    ''' Copies row lexcID into a new row entirely inside the database, using INSERT ... SELECT.
    ''' DepartmentNo and ExchDate are replaced by the arguments, and BaseCurrText is not among the
    ''' copied columns. The object's own fields and status are not touched.
    ''' </summary>
    Public Function Copyanly(ByVal lexcID As Integer, ByVal departmentNO As String, ByVal exchdate As Date) As Boolean
        Dim lInsertID As Integer
        Dim strsql As String = "insert into TsExchRate(MakingPersonNo,CurrInit,CurrTo,ExchRate,ExchNote,DepartmentNo,ExchDate)"

        ' The date is formatted with the invariant culture, so the SQL text does not depend on the
        ' machine's regional settings.
        strsql += "select MakingPersonNo,CurrInit,CurrTo,ExchRate,ExchNote,'" & G_objService.SB_FormatSQLString(departmentNO) & "','" & exchdate.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) & "' from TsExchRate where ExchRateID= " & lexcID
        G_objService.Sys_WriteDebug("xzll", strsql)
        lInsertID = G_objService.DB_GetInsertID(strsql)
        ' As in SaveToDB, a returned identity of 0 or less counts as a failed insert.
        If lInsertID > 0 Then
            Return True
        Else
            strErrorMsg = "添加失败，请检查！"
            Return False
        End If
    End Function


End Class
